<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class NewFileDlg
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
        Me.GbZiel = New System.Windows.Forms.GroupBox()
        Me.RbArchiv = New System.Windows.Forms.RadioButton()
        Me.RbEigeneDateien = New System.Windows.Forms.RadioButton()
        Me.GbArt = New System.Windows.Forms.GroupBox()
        Me.RbFolge = New System.Windows.Forms.RadioButton()
        Me.RbUp = New System.Windows.Forms.RadioButton()
        Me.RbMakro = New System.Windows.Forms.RadioButton()
        Me.LbPfadText = New System.Windows.Forms.Label()
        Me.TbPfad = New System.Windows.Forms.TextBox()
        Me.BtPfad = New System.Windows.Forms.Button()
        Me.LbNameText = New System.Windows.Forms.Label()
        Me.LbFilename = New System.Windows.Forms.Label()
        Me.TbZiffern = New System.Windows.Forms.TextBox()
        Me.LbExt = New System.Windows.Forms.Label()
        Me.LbCommentText = New System.Windows.Forms.Label()
        Me.TbComment = New System.Windows.Forms.TextBox()
        Me.LbVersionText = New System.Windows.Forms.Label()
        Me.TbVersion = New System.Windows.Forms.TextBox()
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.GbZiel.SuspendLayout()
        Me.GbArt.SuspendLayout()
        Me.SuspendLayout()
        '
        'GbZiel
        '
        Me.GbZiel.Controls.Add(Me.RbArchiv)
        Me.GbZiel.Controls.Add(Me.RbEigeneDateien)
        Me.GbZiel.Location = New System.Drawing.Point(12, 12)
        Me.GbZiel.Name = "GbZiel"
        Me.GbZiel.Size = New System.Drawing.Size(160, 70)
        Me.GbZiel.Text = "Ziel"
        '
        'RbArchiv
        '
        Me.RbArchiv.AutoSize = True
        Me.RbArchiv.Location = New System.Drawing.Point(10, 20)
        Me.RbArchiv.Name = "RbArchiv"
        Me.RbArchiv.Text = "Archiv"
        '
        'RbEigeneDateien
        '
        Me.RbEigeneDateien.AutoSize = True
        Me.RbEigeneDateien.Checked = True
        Me.RbEigeneDateien.Location = New System.Drawing.Point(10, 43)
        Me.RbEigeneDateien.Name = "RbEigeneDateien"
        Me.RbEigeneDateien.Text = "Eigene Dateien"
        '
        'GbArt
        '
        Me.GbArt.Controls.Add(Me.RbFolge)
        Me.GbArt.Controls.Add(Me.RbUp)
        Me.GbArt.Controls.Add(Me.RbMakro)
        Me.GbArt.Location = New System.Drawing.Point(185, 12)
        Me.GbArt.Name = "GbArt"
        Me.GbArt.Size = New System.Drawing.Size(160, 70)
        Me.GbArt.Text = "Art"
        '
        'RbFolge
        '
        Me.RbFolge.AutoSize = True
        Me.RbFolge.Location = New System.Drawing.Point(10, 20)
        Me.RbFolge.Name = "RbFolge"
        Me.RbFolge.Tag = "Folge"
        Me.RbFolge.Text = "Folge"
        '
        'RbUp
        '
        Me.RbUp.AutoSize = True
        Me.RbUp.Location = New System.Drawing.Point(85, 20)
        Me.RbUp.Name = "RbUp"
        Me.RbUp.Tag = "Up"
        Me.RbUp.Text = "UP"
        '
        'RbMakro
        '
        Me.RbMakro.AutoSize = True
        Me.RbMakro.Checked = True
        Me.RbMakro.Location = New System.Drawing.Point(10, 43)
        Me.RbMakro.Name = "RbMakro"
        Me.RbMakro.Tag = "Makro"
        Me.RbMakro.Text = "Makro"
        '
        'LbPfadText
        '
        Me.LbPfadText.AutoSize = True
        Me.LbPfadText.Location = New System.Drawing.Point(12, 96)
        Me.LbPfadText.Name = "LbPfadText"
        Me.LbPfadText.Text = "Pfad"
        '
        'TbPfad
        '
        Me.TbPfad.Location = New System.Drawing.Point(90, 93)
        Me.TbPfad.Name = "TbPfad"
        Me.TbPfad.Size = New System.Drawing.Size(220, 20)
        '
        'BtPfad
        '
        Me.BtPfad.Location = New System.Drawing.Point(315, 92)
        Me.BtPfad.Name = "BtPfad"
        Me.BtPfad.Size = New System.Drawing.Size(30, 22)
        Me.BtPfad.Text = "..."
        '
        'LbNameText
        '
        Me.LbNameText.AutoSize = True
        Me.LbNameText.Location = New System.Drawing.Point(12, 126)
        Me.LbNameText.Name = "LbNameText"
        Me.LbNameText.Text = "Dateiname"
        '
        'LbFilename
        '
        Me.LbFilename.Location = New System.Drawing.Point(90, 123)
        Me.LbFilename.Name = "LbFilename"
        Me.LbFilename.Size = New System.Drawing.Size(85, 20)
        Me.LbFilename.Text = "Makro"
        Me.LbFilename.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TbZiffern
        '
        Me.TbZiffern.Location = New System.Drawing.Point(178, 123)
        Me.TbZiffern.Name = "TbZiffern"
        Me.TbZiffern.Size = New System.Drawing.Size(60, 20)
        '
        'LbExt
        '
        Me.LbExt.AutoSize = True
        Me.LbExt.Location = New System.Drawing.Point(242, 126)
        Me.LbExt.Name = "LbExt"
        Me.LbExt.Text = ".src"
        '
        'LbCommentText
        '
        Me.LbCommentText.AutoSize = True
        Me.LbCommentText.Location = New System.Drawing.Point(12, 156)
        Me.LbCommentText.Name = "LbCommentText"
        Me.LbCommentText.Text = "Kommentar"
        '
        'TbComment
        '
        Me.TbComment.Location = New System.Drawing.Point(90, 153)
        Me.TbComment.Name = "TbComment"
        Me.TbComment.Size = New System.Drawing.Size(255, 20)
        '
        'LbVersionText
        '
        Me.LbVersionText.AutoSize = True
        Me.LbVersionText.Location = New System.Drawing.Point(12, 186)
        Me.LbVersionText.Name = "LbVersionText"
        Me.LbVersionText.Text = "TPVW Version"
        '
        'TbVersion
        '
        Me.TbVersion.Location = New System.Drawing.Point(90, 183)
        Me.TbVersion.Name = "TbVersion"
        Me.TbVersion.Size = New System.Drawing.Size(60, 20)
        '
        'OK_Button
        '
        Me.OK_Button.Location = New System.Drawing.Point(189, 220)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(75, 23)
        Me.OK_Button.Text = "OK"
        '
        'Cancel_Button
        '
        Me.Cancel_Button.CausesValidation = False
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(270, 220)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(75, 23)
        Me.Cancel_Button.Text = "Abbrechen"
        '
        'NewFileDlg
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(360, 255)
        Me.Controls.Add(Me.GbZiel)
        Me.Controls.Add(Me.GbArt)
        Me.Controls.Add(Me.LbPfadText)
        Me.Controls.Add(Me.TbPfad)
        Me.Controls.Add(Me.BtPfad)
        Me.Controls.Add(Me.LbNameText)
        Me.Controls.Add(Me.LbFilename)
        Me.Controls.Add(Me.TbZiffern)
        Me.Controls.Add(Me.LbExt)
        Me.Controls.Add(Me.LbCommentText)
        Me.Controls.Add(Me.TbComment)
        Me.Controls.Add(Me.LbVersionText)
        Me.Controls.Add(Me.TbVersion)
        Me.Controls.Add(Me.OK_Button)
        Me.Controls.Add(Me.Cancel_Button)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "NewFileDlg"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Neue Datei"
        Me.GbZiel.ResumeLayout(False)
        Me.GbZiel.PerformLayout()
        Me.GbArt.ResumeLayout(False)
        Me.GbArt.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents GbZiel As System.Windows.Forms.GroupBox
    Friend WithEvents RbArchiv As System.Windows.Forms.RadioButton
    Friend WithEvents RbEigeneDateien As System.Windows.Forms.RadioButton
    Friend WithEvents GbArt As System.Windows.Forms.GroupBox
    Friend WithEvents RbFolge As System.Windows.Forms.RadioButton
    Friend WithEvents RbUp As System.Windows.Forms.RadioButton
    Friend WithEvents RbMakro As System.Windows.Forms.RadioButton
    Friend WithEvents LbPfadText As System.Windows.Forms.Label
    Friend WithEvents TbPfad As System.Windows.Forms.TextBox
    Friend WithEvents BtPfad As System.Windows.Forms.Button
    Friend WithEvents LbNameText As System.Windows.Forms.Label
    Friend WithEvents LbFilename As System.Windows.Forms.Label
    Friend WithEvents TbZiffern As System.Windows.Forms.TextBox
    Friend WithEvents LbExt As System.Windows.Forms.Label
    Friend WithEvents LbCommentText As System.Windows.Forms.Label
    Friend WithEvents TbComment As System.Windows.Forms.TextBox
    Friend WithEvents LbVersionText As System.Windows.Forms.Label
    Friend WithEvents TbVersion As System.Windows.Forms.TextBox
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button

End Class
