''' <summary>
''' Edits one Fanuc point. The caller fills the boxes and sets mPDat.index; on OK mPDat holds the
''' checked values for DatListCtrlF.replacePdat. The one UF/UT pair is also given to groups 2 to 4.
''' </summary>
Public Class DatEditDlgF

    Public mPDat As New PDat

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Dim aInt As Integer
        For Each tb As TextBox In {TbNo, tbUF, tbUT}
            If Not Integer.TryParse(tb.Text, aInt) AndAlso Not (tb IsNot TbNo AndAlso tb.Text = "") Then
                MsgBox("Ungültiger Zahlenwert für " & Controls("Label" & (Array.IndexOf({TbNo, tbUF, tbUT}, tb) + 1)).Text)
                Return
            End If
        Next
        ' Axis values are required, extra axes and groups may stay empty.
        For Each tb As TextBox In {tbXJ1, tbYJ2, tbZJ3, tbWJ4, tbPJ5, tbRJ6, tbE1, tbE2, tbE3, tbG2J1, tbG3J1, tbG4J1, tbG5J1}
            Try
                If tb.Text.Trim <> "" OrElse tb.Name Like "tb?J?" Then parseDouble(tb.Text)
            Catch ex As Exception
                MsgBox("Ungültiger Zahlenwert für " & tb.Name.Substring(2))
                Return
            End Try
        Next
        With mPDat
            .no = TbNo.Text.Trim : .UF = tbUF.Text.Trim : .UT = tbUT.Text.Trim : .Config = tbConfig.Text
            .XJ1 = tbXJ1.Text.Trim : .YJ2 = tbYJ2.Text.Trim : .ZJ3 = tbZJ3.Text.Trim
            .WJ4 = tbWJ4.Text.Trim : .PJ5 = tbPJ5.Text.Trim : .RJ6 = tbRJ6.Text.Trim
            .Gp1E1 = tbE1.Text.Trim : .Gp1E2 = tbE2.Text.Trim : .Gp1E3 = tbE3.Text.Trim
            .Gp2J = tbG2J1.Text : .Gp3J = tbG3J1.Text : .Gp4J = tbG4J1.Text : .Gp5J = tbG5J1.Text
            .UF2 = .UF : .UF3 = .UF : .UF4 = .UF
            .UT2 = .UT : .UT3 = .UT : .UT4 = .UT
        End With
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

End Class
