<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MovEditDlgF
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
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.LbNo = New System.Windows.Forms.Label()
        Me.CoMovType = New System.Windows.Forms.ComboBox()
        Me.CoPoint = New System.Windows.Forms.ComboBox()
        Me.CoSpeed = New System.Windows.Forms.ComboBox()
        Me.CoFineCnt = New System.Windows.Forms.ComboBox()
        Me.TbOptions = New System.Windows.Forms.TextBox()
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 12)
        Me.Label1.Name = "Label1"
        Me.Label1.Text = "Zeile"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(60, 12)
        Me.Label2.Name = "Label2"
        Me.Label2.Text = "Typ"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(120, 12)
        Me.Label3.Name = "Label3"
        Me.Label3.Text = "Punkt P"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(230, 12)
        Me.Label4.Name = "Label4"
        Me.Label4.Text = "Geschwindigkeit"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(340, 12)
        Me.Label5.Name = "Label5"
        Me.Label5.Text = "FINE/CNT"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(430, 12)
        Me.Label6.Name = "Label6"
        Me.Label6.Text = "Optionen"
        '
        'LbNo
        '
        Me.LbNo.Location = New System.Drawing.Point(12, 33)
        Me.LbNo.Name = "LbNo"
        Me.LbNo.Size = New System.Drawing.Size(45, 20)
        '
        'CoMovType
        '
        Me.CoMovType.Items.AddRange(New Object() {"J", "L"})
        Me.CoMovType.Location = New System.Drawing.Point(60, 30)
        Me.CoMovType.Name = "CoMovType"
        Me.CoMovType.Size = New System.Drawing.Size(55, 21)
        Me.CoMovType.TabIndex = 0
        '
        'CoPoint
        '
        Me.CoPoint.Location = New System.Drawing.Point(120, 30)
        Me.CoPoint.Name = "CoPoint"
        Me.CoPoint.Size = New System.Drawing.Size(105, 21)
        Me.CoPoint.TabIndex = 1
        '
        'CoSpeed
        '
        Me.CoSpeed.Location = New System.Drawing.Point(230, 30)
        Me.CoSpeed.Name = "CoSpeed"
        Me.CoSpeed.Size = New System.Drawing.Size(105, 21)
        Me.CoSpeed.TabIndex = 2
        '
        'CoFineCnt
        '
        Me.CoFineCnt.Items.AddRange(New Object() {"FINE", "CNT0", "CNT50", "CNT100"})
        Me.CoFineCnt.Location = New System.Drawing.Point(340, 30)
        Me.CoFineCnt.Name = "CoFineCnt"
        Me.CoFineCnt.Size = New System.Drawing.Size(85, 21)
        Me.CoFineCnt.TabIndex = 3
        '
        'TbOptions
        '
        Me.TbOptions.Location = New System.Drawing.Point(430, 30)
        Me.TbOptions.Name = "TbOptions"
        Me.TbOptions.Size = New System.Drawing.Size(250, 20)
        Me.TbOptions.TabIndex = 4
        '
        'OK_Button
        '
        Me.OK_Button.Location = New System.Drawing.Point(524, 65)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(75, 23)
        Me.OK_Button.TabIndex = 5
        Me.OK_Button.Text = "OK"
        '
        'Cancel_Button
        '
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(605, 65)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(75, 23)
        Me.Cancel_Button.TabIndex = 6
        Me.Cancel_Button.Text = "Abbrechen"
        '
        'MovEditDlgF
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(692, 100)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.LbNo)
        Me.Controls.Add(Me.CoMovType)
        Me.Controls.Add(Me.CoPoint)
        Me.Controls.Add(Me.CoSpeed)
        Me.Controls.Add(Me.CoFineCnt)
        Me.Controls.Add(Me.TbOptions)
        Me.Controls.Add(Me.OK_Button)
        Me.Controls.Add(Me.Cancel_Button)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "MovEditDlgF"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Bewegung ändern"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents LbNo As System.Windows.Forms.Label
    Friend WithEvents CoMovType As System.Windows.Forms.ComboBox
    Friend WithEvents CoPoint As System.Windows.Forms.ComboBox
    Friend WithEvents CoSpeed As System.Windows.Forms.ComboBox
    Friend WithEvents CoFineCnt As System.Windows.Forms.ComboBox
    Friend WithEvents TbOptions As System.Windows.Forms.TextBox
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button

End Class
