Imports System.Windows.Forms

''' <summary>
''' Pops up a combo box listing the command collection with suggest autocompletion; once the user
''' confirms or cancels, the control is used up.
''' </summary>
Public Class CommandSelector
    Inherits ComboBox

    Private mAbbTextBox As AbbTextBox
    Private mAbbCommands As AutoCompleteStringCollection

    Public Sub New(ByRef abbTextBox As AbbTextBox, ByVal abbCommands As AutoCompleteStringCollection)
        MyBase.New()
        mAbbCommands = abbCommands
        mAbbTextBox = abbTextBox

        Me.AutoCompleteMode = AutoCompleteMode.Suggest
        Me.AutoCompleteSource = AutoCompleteSource.ListItems
        Me.DataSource = mAbbCommands
        Me.Cursor = Cursors.Arrow
    End Sub

    ''' <summary>
    ''' Enter hands the typed or chosen text to the text box before the selector hides and disposes
    ''' itself; Escape disposes it without inserting anything.
    ''' </summary>
    Private Sub CommandSelector_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Enter Then
            mAbbTextBox.handleCommandsKeyDown(Me.Text)
            Me.Hide()
            Me.Dispose()
        ElseIf e.KeyCode = Keys.Escape Then
            Me.Hide()
            Me.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Each selection change looks up the comment for the chosen command and shows it as the
    ''' tooltip, with the command name as the title.
    ''' </summary>
    Private Sub CommandSelector_SelChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.SelectedIndexChanged
        Dim aInfoText As String
        aInfoText = mAbbTextBox.getAbbComment(Me.Text)
        mAbbTextBox.mToolTip.SetToolTip(Me, aInfoText)
        mAbbTextBox.mToolTip.ToolTipTitle = Me.Text
    End Sub

End Class
