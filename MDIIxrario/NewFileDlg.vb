Imports System.Text.RegularExpressions

''' <summary>
''' Asks where a new program goes (TbPfad: the archive root or a folder of the user's own files),
''' its kind, number, comment and TPVW version. The callers build the name from LbFilename (the
''' stem of the kind, or the stem they set) and TbZiffern.
''' </summary>
Public Class NewFileDlg

    Protected mMainForm As MainFormExt

    Public Sub New(ByVal aMainForm As MainFormExt)
        InitializeComponent()
        mMainForm = aMainForm
        If mMDIParent.mSettings.English Then
            Text = "New file"
            GbZiel.Text = "Destination"
            RbArchiv.Text = "Archive"
            RbEigeneDateien.Text = "Own files"
            GbArt.Text = "Kind"
            LbPfadText.Text = "Path"
            LbNameText.Text = "File name"
            LbCommentText.Text = "Comment"
            Cancel_Button.Text = "Cancel"
        End If
        ' Without an unpacked archive only the user's own files remain.
        RbArchiv.Enabled = mMainForm.mUnzippedPath <> ""
        RbArchiv.Checked = RbArchiv.Enabled
        RbArchiv_CheckedChanged(RbArchiv, EventArgs.Empty)
        If RbArchiv.Enabled Then TbVersion.Text = mMainForm.getVwSrcVersion
    End Sub

    Private Sub RbArchiv_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles RbArchiv.CheckedChanged
        TbPfad.ReadOnly = RbArchiv.Checked
        BtPfad.Enabled = Not RbArchiv.Checked
        If RbArchiv.Checked Then
            TbPfad.Text = mMainForm.mUnzippedPath
        Else
            TbPfad.Text = My.Computer.FileSystem.SpecialDirectories.MyDocuments
        End If
    End Sub

    ''' <summary>
    ''' Only a kind that gets checked sets the stem, so a stem set by the caller stays while the
    ''' kind already checked is checked again.
    ''' </summary>
    Private Sub RbArt_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles RbFolge.CheckedChanged, RbUp.CheckedChanged, RbMakro.CheckedChanged
        Dim lRb As RadioButton = CType(sender, RadioButton)
        If lRb.Checked Then LbFilename.Text = CStr(lRb.Tag)
    End Sub

    Private Sub BtPfad_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BtPfad.Click
        Dim lDlg As New FolderBrowserDialog
        lDlg.SelectedPath = TbPfad.Text
        If lDlg.ShowDialog(Me) = DialogResult.OK Then TbPfad.Text = lDlg.SelectedPath
    End Sub

    ''' <summary>
    ''' A caller that turns CausesValidation of TbZiffern off takes the number as it is, also an
    ''' empty one.
    ''' </summary>
    Private Sub OK_Button_Click(ByVal sender As Object, ByVal e As EventArgs) Handles OK_Button.Click
        If TbZiffern.CausesValidation AndAlso Not checkNumber(TbZiffern, LbFilename.Text) Then Return
        DialogResult = DialogResult.OK
        Close()
    End Sub

    ''' <summary>
    ''' A program number is one or more digits. Otherwise the name it would give is shown as
    ''' invalid and the box gets the focus.
    ''' </summary>
    Friend Shared Function checkNumber(ByVal aBox As TextBox, ByVal aStem As String) As Boolean
        If Regex.IsMatch(aBox.Text, "^\d+$") Then Return True
        If aStem.ToLower.Contains("makro") Then
            MsgBox("'" & aStem & aBox.Text & "'" & MTBInvalidMakroName)
        Else
            MsgBox("'" & aStem & aBox.Text & "'" & FTBInvalidName)
        End If
        aBox.Focus()
        Return False
    End Function

End Class
