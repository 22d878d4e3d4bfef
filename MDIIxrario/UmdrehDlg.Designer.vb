<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UmdrehDlg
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
        Me.LbVon = New System.Windows.Forms.Label()
        Me.TbVon = New System.Windows.Forms.TextBox()
        Me.LbBis = New System.Windows.Forms.Label()
        Me.TbBis = New System.Windows.Forms.TextBox()
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'LbVon
        '
        Me.LbVon.AutoSize = True
        Me.LbVon.Location = New System.Drawing.Point(12, 15)
        Me.LbVon.Name = "LbVon"
        Me.LbVon.Text = "Bewegung von"
        '
        'TbVon
        '
        Me.TbVon.Location = New System.Drawing.Point(110, 12)
        Me.TbVon.Name = "TbVon"
        Me.TbVon.Size = New System.Drawing.Size(60, 20)
        Me.TbVon.TabIndex = 0
        '
        'LbBis
        '
        Me.LbBis.AutoSize = True
        Me.LbBis.Location = New System.Drawing.Point(185, 15)
        Me.LbBis.Name = "LbBis"
        Me.LbBis.Text = "bis"
        '
        'TbBis
        '
        Me.TbBis.Location = New System.Drawing.Point(215, 12)
        Me.TbBis.Name = "TbBis"
        Me.TbBis.Size = New System.Drawing.Size(60, 20)
        Me.TbBis.TabIndex = 1
        '
        'OK_Button
        '
        Me.OK_Button.Location = New System.Drawing.Point(119, 50)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(75, 23)
        Me.OK_Button.TabIndex = 2
        Me.OK_Button.Text = "OK"
        '
        'Cancel_Button
        '
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(200, 50)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(75, 23)
        Me.Cancel_Button.TabIndex = 3
        Me.Cancel_Button.Text = "Abbrechen"
        '
        'UmdrehDlg
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(290, 85)
        Me.Controls.Add(Me.LbVon)
        Me.Controls.Add(Me.TbVon)
        Me.Controls.Add(Me.LbBis)
        Me.Controls.Add(Me.TbBis)
        Me.Controls.Add(Me.OK_Button)
        Me.Controls.Add(Me.Cancel_Button)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "UmdrehDlg"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Bewegungen umdrehen"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents LbVon As System.Windows.Forms.Label
    Friend WithEvents TbVon As System.Windows.Forms.TextBox
    Friend WithEvents LbBis As System.Windows.Forms.Label
    Friend WithEvents TbBis As System.Windows.Forms.TextBox
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button

End Class
