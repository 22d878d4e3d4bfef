''' <summary>
''' Asks, for each coordinate, whether it is kept, set, shifted or negated, and stores the answer in
''' Globals.mCalValues for CoordUnit.CalValues. The list position of a mode is its CalMode value.
''' RbAll and RbAllProgs tell the caller which points to recalculate; otherwise the selected ones.
''' </summary>
Public Class CalDlg

    Private mModes As New List(Of ComboBox)
    Private mValues As New List(Of TextBox)

    Public Sub New()
        InitializeComponent()
        For Each aName As String In getNamen()
            Dim aMode As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList, .Width = 100}
            aMode.Items.AddRange({"keine", "setzen", "addieren", "Vorzeichen"})
            aMode.SelectedIndex = 0
            Dim aValue As New TextBox With {.Text = "0", .Width = 90}
            TlpWerte.Controls.Add(New Label With {.Text = aName, .AutoSize = True, .Anchor = AnchorStyles.Left})
            TlpWerte.Controls.Add(aMode)
            TlpWerte.Controls.Add(aValue)
            mModes.Add(aMode)
            mValues.Add(aValue)
        Next
    End Sub

    Protected Overridable Function getNamen() As String()
        Return {"X", "Y", "Z", "A", "B", "C", "S", "T", "E1", "E2", "E3", "E4", "E5", "E6"}
    End Function

    Protected Overridable Sub setCalValues(ByVal m() As Integer, ByVal v() As Double)
        Dim cr = Function(i As Integer) New Calrec With {.mode = m(i), .value = v(i)}
        Dim r As CalDlgRec
        With r
            .xdat = cr(0) : .ydat = cr(1) : .zdat = cr(2) : .adat = cr(3) : .bdat = cr(4) : .cdat = cr(5) : .sdat = cr(6)
            .tdat = cr(7) : .e1dat = cr(8) : .e2dat = cr(9) : .e3dat = cr(10) : .e4dat = cr(11) : .e5dat = cr(12) : .e6dat = cr(13)
        End With
        mCalValues = r
    End Sub

    ''' <summary>
    ''' Values are read only where the mode sets or adds them; a bad one is reported and keeps the
    ''' dialog open.
    ''' </summary>
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Dim m(mModes.Count - 1) As Integer
        Dim v(mModes.Count - 1) As Double
        For i As Integer = 0 To mModes.Count - 1
            m(i) = mModes(i).SelectedIndex
            If m(i) = 1 Or m(i) = 2 Then
                Try
                    v(i) = parseDouble(mValues(i).Text)
                Catch ex As Exception
                    MsgBox("Ungültiger Zahlenwert für " & getNamen()(i))
                    Return
                End Try
            End If
        Next
        setCalValues(m, v)
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

End Class
