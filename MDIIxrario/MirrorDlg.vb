''' <summary>
''' Asks how the point list is mirrored. The three check boxes exclude each other; the point range
''' belongs to the hand-axis option alone and is checked only for it.
''' </summary>
Public Class MirrorDlg

    Public Sub New(ByVal aVon As String, ByVal aBis As String)
        InitializeComponent()
        TbVon.Text = aVon
        TbBis.Text = aBis
        TbVon.Enabled = False
        TbBis.Enabled = False
    End Sub

    Private Sub Cb_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles CbHandAxOri.CheckedChanged, CbProgMitHandAxOri.CheckedChanged, CbProgOhneHandAxOri.CheckedChanged
        If CType(sender, CheckBox).Checked Then
            For Each aCb As CheckBox In {CbHandAxOri, CbProgMitHandAxOri, CbProgOhneHandAxOri}
                If aCb IsNot sender Then aCb.Checked = False
            Next
        End If
        TbVon.Enabled = CbHandAxOri.Checked
        TbBis.Enabled = CbHandAxOri.Checked
    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Dim von, bis As Integer
        If CbHandAxOri.Checked AndAlso Not (Integer.TryParse(TbVon.Text, von) AndAlso Integer.TryParse(TbBis.Text, bis) AndAlso von <= bis) Then
            MsgBox("Ungültiger Punktbereich")
            Return
        End If
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

End Class
