''' <summary>
''' Modal prompt telling the user an expression is defined in the ABB Rapid documentation; the
''' caller reads OK or Cancel from DialogResult once it closes.
''' </summary>
Public Class AbbDefsDlg

    Public Sub New()
        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' The designer's German texts stay unless the English setting is on, which replaces
        ' caption, button and label.
        If mMDIParent.mSettings.English Then
            Me.Text = "ABB Rapid Dokumentation"
            Me.OK_Button.Text = "Open ABB Rapid Doku"
            Me.Label1.Text = "The expression is defined in the ABB Rapid dokumentation"
        End If
    End Sub

    ' Dialog OK
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    ' Dialog Cancel
    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

End Class
