<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PunktExportDlg
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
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

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.GbTrennzeichen = New System.Windows.Forms.GroupBox()
        Me.RbPunkt = New System.Windows.Forms.RadioButton()
        Me.RbKomma = New System.Windows.Forms.RadioButton()
        Me.GbTyp = New System.Windows.Forms.GroupBox()
        Me.RbComment = New System.Windows.Forms.RadioButton()
        Me.TbTextPart = New System.Windows.Forms.TextBox()
        Me.RbMakro = New System.Windows.Forms.RadioButton()
        Me.TbMakronr = New System.Windows.Forms.TextBox()
        Me.RbUser = New System.Windows.Forms.RadioButton()
        Me.TbUser = New System.Windows.Forms.TextBox()
        Me.LbRobName = New System.Windows.Forms.Label()
        Me.TbRobName = New System.Windows.Forms.TextBox()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.GbTrennzeichen.SuspendLayout()
        Me.GbTyp.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'GbTrennzeichen
        '
        Me.GbTrennzeichen.Controls.Add(Me.RbKomma)
        Me.GbTrennzeichen.Controls.Add(Me.RbPunkt)
        Me.GbTrennzeichen.Location = New System.Drawing.Point(12, 12)
        Me.GbTrennzeichen.Name = "GbTrennzeichen"
        Me.GbTrennzeichen.Size = New System.Drawing.Size(260, 48)
        Me.GbTrennzeichen.TabIndex = 0
        Me.GbTrennzeichen.TabStop = False
        Me.GbTrennzeichen.Text = "Dezimaltrennzeichen"
        '
        'RbPunkt
        '
        Me.RbPunkt.AutoSize = True
        Me.RbPunkt.Checked = True
        Me.RbPunkt.Location = New System.Drawing.Point(10, 20)
        Me.RbPunkt.Name = "RbPunkt"
        Me.RbPunkt.TabIndex = 0
        Me.RbPunkt.Text = "Punkt"
        '
        'RbKomma
        '
        Me.RbKomma.AutoSize = True
        Me.RbKomma.Location = New System.Drawing.Point(130, 20)
        Me.RbKomma.Name = "RbKomma"
        Me.RbKomma.TabIndex = 1
        Me.RbKomma.Text = "Komma"
        '
        'GbTyp
        '
        Me.GbTyp.Controls.Add(Me.TbUser)
        Me.GbTyp.Controls.Add(Me.RbUser)
        Me.GbTyp.Controls.Add(Me.TbMakronr)
        Me.GbTyp.Controls.Add(Me.RbMakro)
        Me.GbTyp.Controls.Add(Me.TbTextPart)
        Me.GbTyp.Controls.Add(Me.RbComment)
        Me.GbTyp.Location = New System.Drawing.Point(12, 66)
        Me.GbTyp.Name = "GbTyp"
        Me.GbTyp.Size = New System.Drawing.Size(260, 106)
        Me.GbTyp.TabIndex = 1
        Me.GbTyp.TabStop = False
        Me.GbTyp.Text = "Prozesspunkte"
        '
        'RbComment
        '
        Me.RbComment.AutoSize = True
        Me.RbComment.Checked = True
        Me.RbComment.Location = New System.Drawing.Point(10, 21)
        Me.RbComment.Name = "RbComment"
        Me.RbComment.TabIndex = 0
        Me.RbComment.Text = "Kommentar mit"
        '
        'TbTextPart
        '
        Me.TbTextPart.Location = New System.Drawing.Point(140, 18)
        Me.TbTextPart.Name = "TbTextPart"
        Me.TbTextPart.Size = New System.Drawing.Size(110, 20)
        Me.TbTextPart.TabIndex = 1
        '
        'RbMakro
        '
        Me.RbMakro.AutoSize = True
        Me.RbMakro.Location = New System.Drawing.Point(10, 49)
        Me.RbMakro.Name = "RbMakro"
        Me.RbMakro.TabIndex = 2
        Me.RbMakro.Text = "Makro Nr."
        '
        'TbMakronr
        '
        Me.TbMakronr.Location = New System.Drawing.Point(140, 46)
        Me.TbMakronr.Name = "TbMakronr"
        Me.TbMakronr.Size = New System.Drawing.Size(110, 20)
        Me.TbMakronr.TabIndex = 3
        '
        'RbUser
        '
        Me.RbUser.AutoSize = True
        Me.RbUser.Location = New System.Drawing.Point(10, 77)
        Me.RbUser.Name = "RbUser"
        Me.RbUser.TabIndex = 4
        Me.RbUser.Text = "User"
        '
        'TbUser
        '
        Me.TbUser.Location = New System.Drawing.Point(140, 74)
        Me.TbUser.Name = "TbUser"
        Me.TbUser.Size = New System.Drawing.Size(110, 20)
        Me.TbUser.TabIndex = 5
        '
        'LbRobName
        '
        Me.LbRobName.AutoSize = True
        Me.LbRobName.Location = New System.Drawing.Point(12, 185)
        Me.LbRobName.Name = "LbRobName"
        Me.LbRobName.TabIndex = 2
        Me.LbRobName.Text = "Robotername"
        '
        'TbRobName
        '
        Me.TbRobName.Location = New System.Drawing.Point(152, 182)
        Me.TbRobName.Name = "TbRobName"
        Me.TbRobName.Size = New System.Drawing.Size(120, 20)
        Me.TbRobName.TabIndex = 3
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Controls.Add(Me.Cancel_Button, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.OK_Button, 0, 0)
        Me.TableLayoutPanel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(126, 215)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(146, 29)
        Me.TableLayoutPanel1.TabIndex = 4
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.OK_Button.Location = New System.Drawing.Point(3, 3)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(67, 23)
        Me.OK_Button.TabIndex = 0
        Me.OK_Button.Text = "OK"
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(76, 3)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(67, 23)
        Me.Cancel_Button.TabIndex = 1
        Me.Cancel_Button.Text = "Abbrechen"
        '
        'PunktExportDlg
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(284, 256)
        Me.Text = "Prozesspunkte kopieren"
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Controls.Add(Me.TbRobName)
        Me.Controls.Add(Me.LbRobName)
        Me.Controls.Add(Me.GbTyp)
        Me.Controls.Add(Me.GbTrennzeichen)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "PunktExportDlg"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.GbTrennzeichen.ResumeLayout(False)
        Me.GbTrennzeichen.PerformLayout()
        Me.GbTyp.ResumeLayout(False)
        Me.GbTyp.PerformLayout()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents GbTrennzeichen As System.Windows.Forms.GroupBox
    Friend WithEvents RbPunkt As System.Windows.Forms.RadioButton
    Friend WithEvents RbKomma As System.Windows.Forms.RadioButton
    Friend WithEvents GbTyp As System.Windows.Forms.GroupBox
    Friend WithEvents RbComment As System.Windows.Forms.RadioButton
    Friend WithEvents TbTextPart As System.Windows.Forms.TextBox
    Friend WithEvents RbMakro As System.Windows.Forms.RadioButton
    Friend WithEvents TbMakronr As System.Windows.Forms.TextBox
    Friend WithEvents RbUser As System.Windows.Forms.RadioButton
    Friend WithEvents TbUser As System.Windows.Forms.TextBox
    Friend WithEvents LbRobName As System.Windows.Forms.Label
    Friend WithEvents TbRobName As System.Windows.Forms.TextBox
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button

End Class
