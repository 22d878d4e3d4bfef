<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class VersionCheckDlg
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.LabelFile = New System.Windows.Forms.Label()
        Me.LbFilename = New System.Windows.Forms.Label()
        Me.LabelArchiv = New System.Windows.Forms.Label()
        Me.LbArchivvers = New System.Windows.Forms.Label()
        Me.LabelDatei = New System.Windows.Forms.Label()
        Me.LbDateivers = New System.Windows.Forms.Label()
        Me.BtYes = New System.Windows.Forms.Button()
        Me.BtNo = New System.Windows.Forms.Button()
        Me.BtRetry = New System.Windows.Forms.Button()
        Me.BtCancel = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'LabelFile
        '
        Me.LabelFile.AutoSize = True
        Me.LabelFile.Location = New System.Drawing.Point(12, 12)
        Me.LabelFile.Name = "LabelFile"
        '
        'LbFilename
        '
        Me.LbFilename.AutoSize = True
        Me.LbFilename.Location = New System.Drawing.Point(110, 12)
        Me.LbFilename.Name = "LbFilename"
        '
        'LabelArchiv
        '
        Me.LabelArchiv.AutoSize = True
        Me.LabelArchiv.Location = New System.Drawing.Point(12, 36)
        Me.LabelArchiv.Name = "LabelArchiv"
        Me.LabelArchiv.Text = "Archivversion"
        '
        'LbArchivvers
        '
        Me.LbArchivvers.AutoSize = True
        Me.LbArchivvers.Location = New System.Drawing.Point(110, 36)
        Me.LbArchivvers.Name = "LbArchivvers"
        '
        'LabelDatei
        '
        Me.LabelDatei.AutoSize = True
        Me.LabelDatei.Location = New System.Drawing.Point(12, 60)
        Me.LabelDatei.Name = "LabelDatei"
        Me.LabelDatei.Text = "Dateiversion"
        '
        'LbDateivers
        '
        Me.LbDateivers.AutoSize = True
        Me.LbDateivers.Location = New System.Drawing.Point(110, 60)
        Me.LbDateivers.Name = "LbDateivers"
        '
        'BtYes
        '
        Me.BtYes.DialogResult = System.Windows.Forms.DialogResult.Yes
        Me.BtYes.Location = New System.Drawing.Point(12, 92)
        Me.BtYes.Name = "BtYes"
        Me.BtYes.Size = New System.Drawing.Size(200, 23)
        Me.BtYes.Text = "Archivversion eintragen"
        '
        'BtNo
        '
        Me.BtNo.DialogResult = System.Windows.Forms.DialogResult.No
        Me.BtNo.Location = New System.Drawing.Point(218, 92)
        Me.BtNo.Name = "BtNo"
        Me.BtNo.Size = New System.Drawing.Size(200, 23)
        Me.BtNo.Text = "Datei nicht ändern"
        '
        'BtRetry
        '
        Me.BtRetry.DialogResult = System.Windows.Forms.DialogResult.Retry
        Me.BtRetry.Location = New System.Drawing.Point(12, 121)
        Me.BtRetry.Name = "BtRetry"
        Me.BtRetry.Size = New System.Drawing.Size(200, 23)
        Me.BtRetry.Text = "Alle Dateien auf Dateiversion"
        '
        'BtCancel
        '
        Me.BtCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.BtCancel.Location = New System.Drawing.Point(218, 121)
        Me.BtCancel.Name = "BtCancel"
        Me.BtCancel.Size = New System.Drawing.Size(200, 23)
        Me.BtCancel.Text = "Nicht mehr prüfen"
        '
        'VersionCheckDlg
        '
        Me.AcceptButton = Me.BtYes
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.BtCancel
        Me.ClientSize = New System.Drawing.Size(430, 156)
        Me.Controls.Add(Me.LabelFile)
        Me.Controls.Add(Me.LbFilename)
        Me.Controls.Add(Me.LabelArchiv)
        Me.Controls.Add(Me.LbArchivvers)
        Me.Controls.Add(Me.LabelDatei)
        Me.Controls.Add(Me.LbDateivers)
        Me.Controls.Add(Me.BtYes)
        Me.Controls.Add(Me.BtNo)
        Me.Controls.Add(Me.BtRetry)
        Me.Controls.Add(Me.BtCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "VersionCheckDlg"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents LabelFile As System.Windows.Forms.Label
    Friend WithEvents LbFilename As System.Windows.Forms.Label
    Friend WithEvents LabelArchiv As System.Windows.Forms.Label
    Friend WithEvents LbArchivvers As System.Windows.Forms.Label
    Friend WithEvents LabelDatei As System.Windows.Forms.Label
    Friend WithEvents LbDateivers As System.Windows.Forms.Label
    Friend WithEvents BtYes As System.Windows.Forms.Button
    Friend WithEvents BtNo As System.Windows.Forms.Button
    Friend WithEvents BtRetry As System.Windows.Forms.Button
    Friend WithEvents BtCancel As System.Windows.Forms.Button

End Class
