''' <summary>
''' Small window that shows in Label1 what a long step (unpacking, loading, exporting) is doing.
''' The caller sets Label1 and calls Update, since the work runs on the UI thread.
''' </summary>
Public Class ProgressScreen
    Inherits System.Windows.Forms.Form

    Friend WithEvents Label1 As New Label

    Public Sub New()
        Me.FormBorderStyle = FormBorderStyle.FixedToolWindow
        Me.ControlBox = False
        Me.ShowInTaskbar = False
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.ClientSize = New Size(320, 60)
        Me.Text = "Ixrario"
        Label1.Dock = DockStyle.Fill
        Label1.TextAlign = ContentAlignment.MiddleCenter
        Label1.Text = "Bitte warten ..."
        Me.Controls.Add(Label1)
    End Sub
End Class

''' <summary>
''' Progress of the program part of a Word export: Label1 names the part, ProgressBar1 counts the
''' entries. Abbrechen sets mAbgebrochen of the export, which stops at its next entry.
''' </summary>
Public Class ProgressDlg
    Inherits ProgressScreen

    Friend WithEvents ProgressBar1 As New ProgressBar
    Friend WithEvents BtAbbrechen As New Button
    Private mExport As ExportAuswahl

    Public Sub New(ByVal aExport As ExportAuswahl)
        mExport = aExport
        Me.ClientSize = New Size(340, 100)
        Me.Text = "Export"
        Label1.Dock = DockStyle.None
        Label1.TextAlign = ContentAlignment.MiddleLeft
        Label1.SetBounds(10, 10, 320, 20)
        ProgressBar1.SetBounds(10, 35, 320, 20)
        BtAbbrechen.SetBounds(255, 65, 75, 25)
        BtAbbrechen.Text = "Abbrechen"
        Me.Controls.AddRange(New Control() {ProgressBar1, BtAbbrechen})
    End Sub

    Private Sub BtAbbrechen_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BtAbbrechen.Click
        mExport.mAbgebrochen = True
    End Sub
End Class
