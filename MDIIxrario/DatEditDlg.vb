' A modal dialog that checks fourteen text boxes before it closes with OK. The OK handler calls
' getValues, which runs the boxes through parseDouble or parseInteger in a fixed order and throws
' on the first one that fails. The parsed numbers are not kept, so only the text boxes hold the
' values.
Imports System.Globalization

Public Class DatEditDlg

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Try
            ' If validation throws, the message box shows the reason and the dialog stays open
            ' with DialogResult unset.
            getValues()
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub getValues()
        ' The checks stop at the first invalid box, so the user sees one error per click, in order
        ' X through E6.
        If (Not parseDouble(TextBoxX.Text)) Then Throw New Exception("Ungültiger Zahlenwert für X")
        If (Not parseDouble(TextBoxY.Text)) Then Throw New Exception("Ungültiger Zahlenwert für Y")
        If (Not parseDouble(TextBoxZ.Text)) Then Throw New Exception("Ungültiger Zahlenwert für Z")
        If (Not parseDouble(TextBoxA.Text)) Then Throw New Exception("Ungültiger Zahlenwert für A")
        If (Not parseDouble(TextBoxB.Text)) Then Throw New Exception("Ungültiger Zahlenwert für B")
        If (Not parseDouble(TextBoxC.Text)) Then Throw New Exception("Ungültiger Zahlenwert für C")
        ' S and T must be whole numbers; a decimal such as "2.5" fails here.
        If (Not parseInteger(TextBoxS.Text)) Then Throw New Exception("Ungültiger Zahlenwert für S")
        If (Not parseInteger(TextBoxT.Text)) Then Throw New Exception("Ungültiger Zahlenwert für T")
        If (Not parseDouble(TextBoxE1.Text)) Then Throw New Exception("Ungültiger Zahlenwert für E1")
        If (Not parseDouble(TextBoxE2.Text)) Then Throw New Exception("Ungültiger Zahlenwert für E2")
        If (Not parseDouble(TextBoxE3.Text)) Then Throw New Exception("Ungültiger Zahlenwert für E3")
        If (Not parseDouble(TextBoxE4.Text)) Then Throw New Exception("Ungültiger Zahlenwert für E4")
        If (Not parseDouble(TextBoxE5.Text)) Then Throw New Exception("Ungültiger Zahlenwert für E5")
        If (Not parseDouble(TextBoxE6.Text)) Then Throw New Exception("Ungültiger Zahlenwert für E6")
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        ' Closing with Cancel does no validation.
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Public Sub New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.

    End Sub


    Function parseDouble(ByRef aText As String) As Boolean
        ' A comma is rejected with its own message box, so input like "1,5" shows this hint and
        ' then the caller's error.
        If aText.IndexOf(",") <> -1 Then
            MsgBox("'.' als Dezimal-Trennzeichen verwenden")
            Return False
        End If

        Dim cString As String = aText
        ' The separator is swapped to match the current culture, so "1.5" becomes "1,5" under a
        ' comma culture and still parses.
        Dim cc As Char = NumberFormatInfo.CurrentInfo.NumberDecimalSeparator(0)
        If cc = "," Then
            cString = aText.Replace(".", ",")
        ElseIf cc = "." Then
            cString = aText.Replace(",", ".")
        End If

        Try
            Dim d As Double = Double.Parse(cString)

        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function

    Function parseInteger(ByRef aText As String) As Boolean
        Try
            Dim i As Integer = Integer.Parse(aText)
            ' Because the Text property is passed ByRef, VB writes the normalised value back to
            ' the box, so " 007" shows as "7".
            aText = CStr(i)
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function

End Class
