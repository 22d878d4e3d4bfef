''' <summary>
''' Shown when a program's TPVW version differs from the archive's. The answer is the
''' DialogResult: Yes writes the archive version into this file, No leaves it, Retry writes this
''' file's version into all programs of the archive, Cancel stops further checks.
''' </summary>
Public Class VersionCheckDlg

    Public Sub New()
        InitializeComponent()
        Text = PTOtherVersion1.Trim.TrimEnd(":"c)
        LabelFile.Text = MFPath
        If mMDIParent.mSettings.English Then
            LabelArchiv.Text = "Archive version"
            LabelDatei.Text = "File version"
            BtYes.Text = "Write archive version"
            BtNo.Text = "Leave file unchanged"
            BtRetry.Text = "Set all files to file version"
            BtCancel.Text = "Stop checking"
        End If
    End Sub

End Class
