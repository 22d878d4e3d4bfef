<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DuplicateDlg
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
        Me.LabelOld = New System.Windows.Forms.Label()
        Me.TBFilenameOld = New System.Windows.Forms.TextBox()
        Me.LabelNew = New System.Windows.Forms.Label()
        Me.LabelFilenameHeader = New System.Windows.Forms.Label()
        Me.TbFolgeNum = New System.Windows.Forms.TextBox()
        Me.LabelExt = New System.Windows.Forms.Label()
        Me.LabelComment = New System.Windows.Forms.Label()
        Me.TbComment = New System.Windows.Forms.TextBox()
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'LabelOld
        '
        Me.LabelOld.AutoSize = True
        Me.LabelOld.Location = New System.Drawing.Point(12, 15)
        Me.LabelOld.Name = "LabelOld"
        Me.LabelOld.Text = "Datei"
        '
        'TBFilenameOld
        '
        Me.TBFilenameOld.Location = New System.Drawing.Point(90, 12)
        Me.TBFilenameOld.Name = "TBFilenameOld"
        Me.TBFilenameOld.ReadOnly = True
        Me.TBFilenameOld.Size = New System.Drawing.Size(255, 20)
        '
        'LabelNew
        '
        Me.LabelNew.AutoSize = True
        Me.LabelNew.Location = New System.Drawing.Point(12, 45)
        Me.LabelNew.Name = "LabelNew"
        Me.LabelNew.Text = "Neuer Name"
        '
        'LabelFilenameHeader
        '
        Me.LabelFilenameHeader.Location = New System.Drawing.Point(90, 42)
        Me.LabelFilenameHeader.Name = "LabelFilenameHeader"
        Me.LabelFilenameHeader.Size = New System.Drawing.Size(85, 20)
        Me.LabelFilenameHeader.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TbFolgeNum
        '
        Me.TbFolgeNum.Location = New System.Drawing.Point(178, 42)
        Me.TbFolgeNum.Name = "TbFolgeNum"
        Me.TbFolgeNum.Size = New System.Drawing.Size(60, 20)
        '
        'LabelExt
        '
        Me.LabelExt.AutoSize = True
        Me.LabelExt.Location = New System.Drawing.Point(242, 45)
        Me.LabelExt.Name = "LabelExt"
        Me.LabelExt.Text = ".src"
        '
        'LabelComment
        '
        Me.LabelComment.AutoSize = True
        Me.LabelComment.Location = New System.Drawing.Point(12, 75)
        Me.LabelComment.Name = "LabelComment"
        Me.LabelComment.Text = "Kommentar"
        '
        'TbComment
        '
        Me.TbComment.Location = New System.Drawing.Point(90, 72)
        Me.TbComment.Name = "TbComment"
        Me.TbComment.Size = New System.Drawing.Size(255, 20)
        '
        'OK_Button
        '
        Me.OK_Button.Location = New System.Drawing.Point(189, 108)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(75, 23)
        Me.OK_Button.Text = "OK"
        '
        'Cancel_Button
        '
        Me.Cancel_Button.CausesValidation = False
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(270, 108)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(75, 23)
        Me.Cancel_Button.Text = "Abbrechen"
        '
        'DuplicateDlg
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(360, 143)
        Me.Controls.Add(Me.LabelOld)
        Me.Controls.Add(Me.TBFilenameOld)
        Me.Controls.Add(Me.LabelNew)
        Me.Controls.Add(Me.LabelFilenameHeader)
        Me.Controls.Add(Me.TbFolgeNum)
        Me.Controls.Add(Me.LabelExt)
        Me.Controls.Add(Me.LabelComment)
        Me.Controls.Add(Me.TbComment)
        Me.Controls.Add(Me.OK_Button)
        Me.Controls.Add(Me.Cancel_Button)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DuplicateDlg"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents LabelOld As System.Windows.Forms.Label
    Friend WithEvents TBFilenameOld As System.Windows.Forms.TextBox
    Friend WithEvents LabelNew As System.Windows.Forms.Label
    Friend WithEvents LabelFilenameHeader As System.Windows.Forms.Label
    Friend WithEvents TbFolgeNum As System.Windows.Forms.TextBox
    Friend WithEvents LabelExt As System.Windows.Forms.Label
    Friend WithEvents LabelComment As System.Windows.Forms.Label
    Friend WithEvents TbComment As System.Windows.Forms.TextBox
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button

End Class
