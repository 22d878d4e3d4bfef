<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class vw_user_spsDialog8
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
        Me.tbP7 = New System.Windows.Forms.TextBox()
        Me.cbP7Not = New System.Windows.Forms.CheckBox()
        Me.coP7UPType = New System.Windows.Forms.ComboBox()
        Me.coP6UPType = New System.Windows.Forms.ComboBox()
        Me.coP4UPType = New System.Windows.Forms.ComboBox()
        Me.coP2UPType = New System.Windows.Forms.ComboBox()
        Me.coP5UPType = New System.Windows.Forms.ComboBox()
        Me.coP3UPType = New System.Windows.Forms.ComboBox()
        Me.coP1UPType = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.LabelP7 = New System.Windows.Forms.Label()
        Me.coP6 = New System.Windows.Forms.ComboBox()
        Me.LabelP6 = New System.Windows.Forms.Label()
        Me.coP5 = New System.Windows.Forms.ComboBox()
        Me.LabelP5 = New System.Windows.Forms.Label()
        Me.coP4 = New System.Windows.Forms.ComboBox()
        Me.LabelP4 = New System.Windows.Forms.Label()
        Me.coP3 = New System.Windows.Forms.ComboBox()
        Me.LabelP3 = New System.Windows.Forms.Label()
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.coP2 = New System.Windows.Forms.ComboBox()
        Me.LabelP2 = New System.Windows.Forms.Label()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.coP1 = New System.Windows.Forms.ComboBox()
        Me.LabelP1 = New System.Windows.Forms.Label()
        Me.coUnterGruppe = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.coHauptGruppe = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'tbP7
        '
        Me.tbP7.Location = New System.Drawing.Point(468, 282)
        Me.tbP7.Name = "tbP7"
        Me.tbP7.Size = New System.Drawing.Size(51, 20)
        Me.tbP7.TabIndex = 18
        '
        'cbP7Not
        '
        Me.cbP7Not.AutoSize = True
        Me.cbP7Not.Location = New System.Drawing.Point(280, 285)
        Me.cbP7Not.Name = "cbP7Not"
        Me.cbP7Not.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.cbP7Not.Size = New System.Drawing.Size(52, 17)
        Me.cbP7Not.TabIndex = 16
        Me.cbP7Not.Text = "NOT!"
        Me.cbP7Not.UseVisualStyleBackColor = True
        '
        'coP7UPType
        '
        Me.coP7UPType.FormattingEnabled = True
        Me.coP7UPType.Location = New System.Drawing.Point(338, 281)
        Me.coP7UPType.Name = "coP7UPType"
        Me.coP7UPType.Size = New System.Drawing.Size(116, 21)
        Me.coP7UPType.TabIndex = 17
        '
        'coP6UPType
        '
        Me.coP6UPType.FormattingEnabled = True
        Me.coP6UPType.Location = New System.Drawing.Point(455, 190)
        Me.coP6UPType.Name = "coP6UPType"
        Me.coP6UPType.Size = New System.Drawing.Size(67, 21)
        Me.coP6UPType.TabIndex = 14
        '
        'coP4UPType
        '
        Me.coP4UPType.FormattingEnabled = True
        Me.coP4UPType.Location = New System.Drawing.Point(455, 62)
        Me.coP4UPType.Name = "coP4UPType"
        Me.coP4UPType.Size = New System.Drawing.Size(67, 21)
        Me.coP4UPType.TabIndex = 10
        '
        'coP2UPType
        '
        Me.coP2UPType.FormattingEnabled = True
        Me.coP2UPType.Location = New System.Drawing.Point(193, 127)
        Me.coP2UPType.Name = "coP2UPType"
        Me.coP2UPType.Size = New System.Drawing.Size(66, 21)
        Me.coP2UPType.TabIndex = 6
        '
        'coP5UPType
        '
        Me.coP5UPType.FormattingEnabled = True
        Me.coP5UPType.Location = New System.Drawing.Point(458, 127)
        Me.coP5UPType.Name = "coP5UPType"
        Me.coP5UPType.Size = New System.Drawing.Size(64, 21)
        Me.coP5UPType.TabIndex = 12
        '
        'coP3UPType
        '
        Me.coP3UPType.FormattingEnabled = True
        Me.coP3UPType.Location = New System.Drawing.Point(193, 190)
        Me.coP3UPType.Name = "coP3UPType"
        Me.coP3UPType.Size = New System.Drawing.Size(66, 21)
        Me.coP3UPType.TabIndex = 8
        '
        'coP1UPType
        '
        Me.coP1UPType.FormattingEnabled = True
        Me.coP1UPType.Location = New System.Drawing.Point(193, 62)
        Me.coP1UPType.Name = "coP1UPType"
        Me.coP1UPType.Size = New System.Drawing.Size(66, 21)
        Me.coP1UPType.TabIndex = 4
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(21, 329)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(279, 13)
        Me.Label3.TabIndex = 47
        Me.Label3.Text = "Bei * einen Wert eintragen, sonst aus der Liste auswählen"
        '
        'LabelP7
        '
        Me.LabelP7.AutoSize = True
        Me.LabelP7.Location = New System.Drawing.Point(277, 258)
        Me.LabelP7.Name = "LabelP7"
        Me.LabelP7.Size = New System.Drawing.Size(26, 13)
        Me.LabelP7.TabIndex = 46
        Me.LabelP7.Text = "[P7]"
        '
        'coP6
        '
        Me.coP6.CausesValidation = False
        Me.coP6.FormattingEnabled = True
        Me.coP6.Location = New System.Drawing.Point(280, 217)
        Me.coP6.Name = "coP6"
        Me.coP6.Size = New System.Drawing.Size(242, 21)
        Me.coP6.TabIndex = 15
        '
        'LabelP6
        '
        Me.LabelP6.AutoSize = True
        Me.LabelP6.Location = New System.Drawing.Point(277, 193)
        Me.LabelP6.Name = "LabelP6"
        Me.LabelP6.Size = New System.Drawing.Size(26, 13)
        Me.LabelP6.TabIndex = 44
        Me.LabelP6.Text = "[P6]"
        '
        'coP5
        '
        Me.coP5.CausesValidation = False
        Me.coP5.FormattingEnabled = True
        Me.coP5.Location = New System.Drawing.Point(280, 154)
        Me.coP5.Name = "coP5"
        Me.coP5.Size = New System.Drawing.Size(242, 21)
        Me.coP5.TabIndex = 13
        '
        'LabelP5
        '
        Me.LabelP5.AutoSize = True
        Me.LabelP5.Location = New System.Drawing.Point(277, 127)
        Me.LabelP5.Name = "LabelP5"
        Me.LabelP5.Size = New System.Drawing.Size(26, 13)
        Me.LabelP5.TabIndex = 42
        Me.LabelP5.Text = "[P5]"
        '
        'coP4
        '
        Me.coP4.CausesValidation = False
        Me.coP4.FormattingEnabled = True
        Me.coP4.Location = New System.Drawing.Point(280, 89)
        Me.coP4.Name = "coP4"
        Me.coP4.Size = New System.Drawing.Size(242, 21)
        Me.coP4.TabIndex = 11
        '
        'LabelP4
        '
        Me.LabelP4.AutoSize = True
        Me.LabelP4.Location = New System.Drawing.Point(277, 62)
        Me.LabelP4.Name = "LabelP4"
        Me.LabelP4.Size = New System.Drawing.Size(26, 13)
        Me.LabelP4.TabIndex = 40
        Me.LabelP4.Text = "[P4]"
        '
        'coP3
        '
        Me.coP3.CausesValidation = False
        Me.coP3.FormattingEnabled = True
        Me.coP3.Location = New System.Drawing.Point(24, 217)
        Me.coP3.Name = "coP3"
        Me.coP3.Size = New System.Drawing.Size(235, 21)
        Me.coP3.TabIndex = 9
        '
        'LabelP3
        '
        Me.LabelP3.AutoSize = True
        Me.LabelP3.Location = New System.Drawing.Point(21, 193)
        Me.LabelP3.Name = "LabelP3"
        Me.LabelP3.Size = New System.Drawing.Size(26, 13)
        Me.LabelP3.TabIndex = 38
        Me.LabelP3.Text = "[P3]"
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
        'coP2
        '
        Me.coP2.CausesValidation = False
        Me.coP2.FormattingEnabled = True
        Me.coP2.Location = New System.Drawing.Point(24, 154)
        Me.coP2.Name = "coP2"
        Me.coP2.Size = New System.Drawing.Size(235, 21)
        Me.coP2.TabIndex = 7
        '
        'LabelP2
        '
        Me.LabelP2.AutoSize = True
        Me.LabelP2.Location = New System.Drawing.Point(21, 127)
        Me.LabelP2.Name = "LabelP2"
        Me.LabelP2.Size = New System.Drawing.Size(26, 13)
        Me.LabelP2.TabIndex = 36
        Me.LabelP2.Text = "[P2]"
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
        'coP1
        '
        Me.coP1.CausesValidation = False
        Me.coP1.FormattingEnabled = True
        Me.coP1.Location = New System.Drawing.Point(24, 89)
        Me.coP1.Name = "coP1"
        Me.coP1.Size = New System.Drawing.Size(235, 21)
        Me.coP1.TabIndex = 5
        '
        'LabelP1
        '
        Me.LabelP1.AutoSize = True
        Me.LabelP1.Location = New System.Drawing.Point(21, 62)
        Me.LabelP1.Name = "LabelP1"
        Me.LabelP1.Size = New System.Drawing.Size(26, 13)
        Me.LabelP1.TabIndex = 34
        Me.LabelP1.Text = "[P1]"
        '
        'coUnterGruppe
        '
        Me.coUnterGruppe.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.coUnterGruppe.FormattingEnabled = True
        Me.coUnterGruppe.Location = New System.Drawing.Point(280, 25)
        Me.coUnterGruppe.Name = "coUnterGruppe"
        Me.coUnterGruppe.Size = New System.Drawing.Size(242, 21)
        Me.coUnterGruppe.TabIndex = 3
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(277, 9)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(121, 13)
        Me.Label2.TabIndex = 32
        Me.Label2.Text = "Untergruppe (Subgroup)"
        '
        'coHauptGruppe
        '
        Me.coHauptGruppe.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.coHauptGruppe.FormattingEnabled = True
        Me.coHauptGruppe.Location = New System.Drawing.Point(24, 25)
        Me.coHauptGruppe.Name = "coHauptGruppe"
        Me.coHauptGruppe.Size = New System.Drawing.Size(235, 21)
        Me.coHauptGruppe.TabIndex = 2
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(21, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(128, 13)
        Me.Label1.TabIndex = 30
        Me.Label1.Text = "Hauptgruppe (Maingroup)"
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.OK_Button, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Cancel_Button, 1, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(379, 332)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(146, 29)
        Me.TableLayoutPanel1.TabIndex = 29
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(21, 294)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(228, 13)
        Me.Label4.TabIndex = 48
        Me.Label4.Text = "At *  please enter a value, else select a list item"
        '
        'vw_user_spsDialog8
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(546, 370)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.tbP7)
        Me.Controls.Add(Me.cbP7Not)
        Me.Controls.Add(Me.coP7UPType)
        Me.Controls.Add(Me.coP6UPType)
        Me.Controls.Add(Me.coP4UPType)
        Me.Controls.Add(Me.coP2UPType)
        Me.Controls.Add(Me.coP5UPType)
        Me.Controls.Add(Me.coP3UPType)
        Me.Controls.Add(Me.coP1UPType)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.LabelP7)
        Me.Controls.Add(Me.coP6)
        Me.Controls.Add(Me.LabelP6)
        Me.Controls.Add(Me.coP5)
        Me.Controls.Add(Me.LabelP5)
        Me.Controls.Add(Me.coP4)
        Me.Controls.Add(Me.LabelP4)
        Me.Controls.Add(Me.coP3)
        Me.Controls.Add(Me.LabelP3)
        Me.Controls.Add(Me.coP2)
        Me.Controls.Add(Me.LabelP2)
        Me.Controls.Add(Me.coP1)
        Me.Controls.Add(Me.LabelP1)
        Me.Controls.Add(Me.coUnterGruppe)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.coHauptGruppe)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "vw_user_spsDialog8"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "User Dialog"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents tbP7 As System.Windows.Forms.TextBox
    Friend WithEvents cbP7Not As System.Windows.Forms.CheckBox
    Friend WithEvents coP7UPType As System.Windows.Forms.ComboBox
    Friend WithEvents coP6UPType As System.Windows.Forms.ComboBox
    Friend WithEvents coP4UPType As System.Windows.Forms.ComboBox
    Friend WithEvents coP2UPType As System.Windows.Forms.ComboBox
    Friend WithEvents coP5UPType As System.Windows.Forms.ComboBox
    Friend WithEvents coP3UPType As System.Windows.Forms.ComboBox
    Friend WithEvents coP1UPType As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents LabelP7 As System.Windows.Forms.Label
    Friend WithEvents coP6 As System.Windows.Forms.ComboBox
    Friend WithEvents LabelP6 As System.Windows.Forms.Label
    Friend WithEvents coP5 As System.Windows.Forms.ComboBox
    Friend WithEvents LabelP5 As System.Windows.Forms.Label
    Friend WithEvents coP4 As System.Windows.Forms.ComboBox
    Friend WithEvents LabelP4 As System.Windows.Forms.Label
    Friend WithEvents coP3 As System.Windows.Forms.ComboBox
    Friend WithEvents LabelP3 As System.Windows.Forms.Label
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents coP2 As System.Windows.Forms.ComboBox
    Friend WithEvents LabelP2 As System.Windows.Forms.Label
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents coP1 As System.Windows.Forms.ComboBox
    Friend WithEvents LabelP1 As System.Windows.Forms.Label
    Friend WithEvents coUnterGruppe As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents coHauptGruppe As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Label4 As System.Windows.Forms.Label

End Class
