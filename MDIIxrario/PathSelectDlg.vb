''' <summary>
''' Lets the user pick the folder of the archive below which the search runs. mSearchRoot holds
''' the chosen folder, at first the archive root.
''' </summary>
Public Class PathSelectDlg

    Public mSearchRoot As String
    Private WithEvents mTree As ProjFoldersTree

    Public Sub New(ByVal aMainForm As MainFormExt)
        InitializeComponent()
        Text = PTFolders
        If mMDIParent.mSettings.English Then Cancel_Button.Text = "Cancel"
        mSearchRoot = aMainForm.mUnzippedPath
        mTree = New ProjFoldersTree(aMainForm)
        mTree.Dock = DockStyle.Fill
        Controls.Add(mTree)
        mTree.BringToFront()
    End Sub

    Private Sub mTree_AfterSelect(ByVal sender As Object, ByVal e As TreeViewEventArgs) Handles mTree.AfterSelect
        mSearchRoot = e.Node.FullPath
    End Sub

End Class
