<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DistanceDlg
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.TbX1 = New System.Windows.Forms.TextBox
        Me.TbY1 = New System.Windows.Forms.TextBox
        Me.TbZ1 = New System.Windows.Forms.TextBox
        Me.TbX2 = New System.Windows.Forms.TextBox
        Me.TbY2 = New System.Windows.Forms.TextBox
        Me.TbZ2 = New System.Windows.Forms.TextBox
        Me.BtRecalc = New System.Windows.Forms.Button
        Me.TbDiff = New System.Windows.Forms.TextBox
        Me.LbDistanz = New System.Windows.Forms.Label
        Me.LbP1 = New System.Windows.Forms.Label
        Me.LbP2 = New System.Windows.Forms.Label
        Me.OK_Button = New System.Windows.Forms.Button
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel
        Me.BtCopyClose = New System.Windows.Forms.Button
        Me.TableLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(106, 10)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(14, 13)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "X"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(225, 10)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(14, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Y"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(333, 10)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(14, 13)
        Me.Label3.TabIndex = 3
        Me.Label3.Text = "Z"
        '
        'TbX1
        '
        Me.TbX1.Location = New System.Drawing.Point(66, 42)
        Me.TbX1.Name = "TbX1"
        Me.TbX1.Size = New System.Drawing.Size(100, 20)
        Me.TbX1.TabIndex = 4
        '
        'TbY1
        '
        Me.TbY1.Location = New System.Drawing.Point(186, 42)
        Me.TbY1.Name = "TbY1"
        Me.TbY1.Size = New System.Drawing.Size(100, 20)
        Me.TbY1.TabIndex = 5
        '
        'TbZ1
        '
        Me.TbZ1.Location = New System.Drawing.Point(302, 42)
        Me.TbZ1.Name = "TbZ1"
        Me.TbZ1.Size = New System.Drawing.Size(100, 20)
        Me.TbZ1.TabIndex = 6
        '
        'TbX2
        '
        Me.TbX2.Location = New System.Drawing.Point(66, 80)
        Me.TbX2.Name = "TbX2"
        Me.TbX2.Size = New System.Drawing.Size(100, 20)
        Me.TbX2.TabIndex = 7
        '
        'TbY2
        '
        Me.TbY2.Location = New System.Drawing.Point(186, 80)
        Me.TbY2.Name = "TbY2"
        Me.TbY2.Size = New System.Drawing.Size(100, 20)
        Me.TbY2.TabIndex = 8
        '
        'TbZ2
        '
        Me.TbZ2.Location = New System.Drawing.Point(302, 80)
        Me.TbZ2.Name = "TbZ2"
        Me.TbZ2.Size = New System.Drawing.Size(100, 20)
        Me.TbZ2.TabIndex = 9
        '
        'BtRecalc
        '
        Me.BtRecalc.Location = New System.Drawing.Point(66, 158)
        Me.BtRecalc.Name = "BtRecalc"
        Me.BtRecalc.Size = New System.Drawing.Size(85, 23)
        Me.BtRecalc.TabIndex = 10
        Me.BtRecalc.Text = "Nachrechnen"
        Me.BtRecalc.UseVisualStyleBackColor = True
        '
        'TbDiff
        '
        Me.TbDiff.Location = New System.Drawing.Point(66, 117)
        Me.TbDiff.Name = "TbDiff"
        Me.TbDiff.Size = New System.Drawing.Size(100, 20)
        Me.TbDiff.TabIndex = 11
        '
        'LbDistanz
        '
        Me.LbDistanz.AutoSize = True
        Me.LbDistanz.Location = New System.Drawing.Point(12, 120)
        Me.LbDistanz.Name = "LbDistanz"
        Me.LbDistanz.Size = New System.Drawing.Size(42, 13)
        Me.LbDistanz.TabIndex = 12
        Me.LbDistanz.Text = "Distanz"
        '
        'LbP1
        '
        Me.LbP1.Location = New System.Drawing.Point(12, 45)
        Me.LbP1.Name = "LbP1"
        Me.LbP1.Size = New System.Drawing.Size(42, 13)
        Me.LbP1.TabIndex = 13
        Me.LbP1.Text = "P1"
        '
        'LbP2
        '
        Me.LbP2.Location = New System.Drawing.Point(12, 83)
        Me.LbP2.Name = "LbP2"
        Me.LbP2.Size = New System.Drawing.Size(42, 13)
        Me.LbP2.TabIndex = 14
        Me.LbP2.Text = "P2"
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.OK_Button.Location = New System.Drawing.Point(140, 3)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(67, 23)
        Me.OK_Button.TabIndex = 0
        Me.OK_Button.Text = "Schliessen"
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 62.32558!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 37.67442!))
        Me.TableLayoutPanel1.Controls.Add(Me.OK_Button, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.BtCopyClose, 0, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(186, 155)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(215, 29)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'BtCopyClose
        '
        Me.BtCopyClose.Location = New System.Drawing.Point(3, 3)
        Me.BtCopyClose.Name = "BtCopyClose"
        Me.BtCopyClose.Size = New System.Drawing.Size(127, 23)
        Me.BtCopyClose.TabIndex = 1
        Me.BtCopyClose.Text = "Kopieren + Schliessen"
        Me.BtCopyClose.UseVisualStyleBackColor = True
        '
        'DistanceDlg
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(413, 196)
        Me.Controls.Add(Me.LbP2)
        Me.Controls.Add(Me.LbP1)
        Me.Controls.Add(Me.LbDistanz)
        Me.Controls.Add(Me.TbDiff)
        Me.Controls.Add(Me.BtRecalc)
        Me.Controls.Add(Me.TbZ2)
        Me.Controls.Add(Me.TbY2)
        Me.Controls.Add(Me.TbX2)
        Me.Controls.Add(Me.TbZ1)
        Me.Controls.Add(Me.TbY1)
        Me.Controls.Add(Me.TbX1)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DistanceDlg"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "DistanceDlg"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents TbX1 As System.Windows.Forms.TextBox
    Friend WithEvents TbY1 As System.Windows.Forms.TextBox
    Friend WithEvents TbZ1 As System.Windows.Forms.TextBox
    Friend WithEvents TbX2 As System.Windows.Forms.TextBox
    Friend WithEvents TbY2 As System.Windows.Forms.TextBox
    Friend WithEvents TbZ2 As System.Windows.Forms.TextBox
    Friend WithEvents BtRecalc As System.Windows.Forms.Button
    Friend WithEvents TbDiff As System.Windows.Forms.TextBox
    Friend WithEvents LbDistanz As System.Windows.Forms.Label
    Friend WithEvents LbP1 As System.Windows.Forms.Label
    Friend WithEvents LbP2 As System.Windows.Forms.Label
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents BtCopyClose As System.Windows.Forms.Button
End Class
