<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ExpertFoldDlg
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
        Me.LbName = New System.Windows.Forms.Label()
        Me.TbExpertName = New System.Windows.Forms.TextBox()
        Me.LbCode = New System.Windows.Forms.Label()
        Me.TbExpertCode = New System.Windows.Forms.TextBox()
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'LbName
        '
        Me.LbName.AutoSize = True
        Me.LbName.Location = New System.Drawing.Point(12, 15)
        Me.LbName.Name = "LbName"
        Me.LbName.Text = "Name"
        '
        'TbExpertName
        '
        Me.TbExpertName.Location = New System.Drawing.Point(60, 12)
        Me.TbExpertName.Name = "TbExpertName"
        Me.TbExpertName.Size = New System.Drawing.Size(452, 20)
        Me.TbExpertName.TabIndex = 0
        '
        'LbCode
        '
        Me.LbCode.AutoSize = True
        Me.LbCode.Location = New System.Drawing.Point(12, 42)
        Me.LbCode.Name = "LbCode"
        Me.LbCode.Text = "Code"
        '
        'TbExpertCode
        '
        Me.TbExpertCode.AcceptsReturn = True
        Me.TbExpertCode.Font = New System.Drawing.Font("Courier New", 9.0!)
        Me.TbExpertCode.Location = New System.Drawing.Point(12, 60)
        Me.TbExpertCode.Multiline = True
        Me.TbExpertCode.Name = "TbExpertCode"
        Me.TbExpertCode.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.TbExpertCode.Size = New System.Drawing.Size(500, 250)
        Me.TbExpertCode.TabIndex = 1
        Me.TbExpertCode.WordWrap = False
        '
        'OK_Button
        '
        Me.OK_Button.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.OK_Button.Location = New System.Drawing.Point(356, 320)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(75, 23)
        Me.OK_Button.TabIndex = 2
        Me.OK_Button.Text = "OK"
        '
        'Cancel_Button
        '
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(437, 320)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(75, 23)
        Me.Cancel_Button.TabIndex = 3
        Me.Cancel_Button.Text = "Abbrechen"
        '
        'ExpertFoldDlg
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(524, 355)
        Me.Controls.Add(Me.LbName)
        Me.Controls.Add(Me.TbExpertName)
        Me.Controls.Add(Me.LbCode)
        Me.Controls.Add(Me.TbExpertCode)
        Me.Controls.Add(Me.OK_Button)
        Me.Controls.Add(Me.Cancel_Button)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ExpertFoldDlg"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Expertenfold"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents LbName As System.Windows.Forms.Label
    Friend WithEvents TbExpertName As System.Windows.Forms.TextBox
    Friend WithEvents LbCode As System.Windows.Forms.Label
    Friend WithEvents TbExpertCode As System.Windows.Forms.TextBox
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button

End Class
