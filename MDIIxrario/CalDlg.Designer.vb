<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CalDlg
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
        Me.TlpWerte = New System.Windows.Forms.TableLayoutPanel()
        Me.GbBereich = New System.Windows.Forms.GroupBox()
        Me.RbSel = New System.Windows.Forms.RadioButton()
        Me.RbAll = New System.Windows.Forms.RadioButton()
        Me.RbAllProgs = New System.Windows.Forms.RadioButton()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.TlpWerte.SuspendLayout()
        Me.GbBereich.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'TlpWerte
        '
        Me.TlpWerte.ColumnCount = 3
        Me.TlpWerte.Location = New System.Drawing.Point(12, 12)
        Me.TlpWerte.Name = "TlpWerte"
        Me.TlpWerte.Size = New System.Drawing.Size(250, 372)
        Me.TlpWerte.TabIndex = 0
        '
        'GbBereich
        '
        Me.GbBereich.Controls.Add(Me.RbAllProgs)
        Me.GbBereich.Controls.Add(Me.RbAll)
        Me.GbBereich.Controls.Add(Me.RbSel)
        Me.GbBereich.Location = New System.Drawing.Point(275, 12)
        Me.GbBereich.Name = "GbBereich"
        Me.GbBereich.Size = New System.Drawing.Size(200, 98)
        Me.GbBereich.TabIndex = 1
        Me.GbBereich.TabStop = False
        Me.GbBereich.Text = "Berechnen für"
        '
        'RbSel
        '
        Me.RbSel.AutoSize = True
        Me.RbSel.Location = New System.Drawing.Point(10, 20)
        Me.RbSel.Name = "RbSel"
        Me.RbSel.TabIndex = 0
        Me.RbSel.Text = "Markierte Punkte"
        '
        'RbAll
        '
        Me.RbAll.AutoSize = True
        Me.RbAll.Checked = True
        Me.RbAll.Location = New System.Drawing.Point(10, 44)
        Me.RbAll.Name = "RbAll"
        Me.RbAll.TabIndex = 1
        Me.RbAll.Text = "Alle Punkte des Programms"
        '
        'RbAllProgs
        '
        Me.RbAllProgs.AutoSize = True
        Me.RbAllProgs.Location = New System.Drawing.Point(10, 68)
        Me.RbAllProgs.Name = "RbAllProgs"
        Me.RbAllProgs.TabIndex = 2
        Me.RbAllProgs.Text = "Alle Programme"
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Controls.Add(Me.Cancel_Button, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.OK_Button, 0, 0)
        Me.TableLayoutPanel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(329, 355)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(146, 29)
        Me.TableLayoutPanel1.TabIndex = 2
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
        'CalDlg
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(487, 396)
        Me.Text = "Kalibrieren"
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Controls.Add(Me.GbBereich)
        Me.Controls.Add(Me.TlpWerte)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "CalDlg"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.TlpWerte.ResumeLayout(False)
        Me.GbBereich.ResumeLayout(False)
        Me.GbBereich.PerformLayout()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TlpWerte As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents GbBereich As System.Windows.Forms.GroupBox
    Friend WithEvents RbSel As System.Windows.Forms.RadioButton
    Friend WithEvents RbAll As System.Windows.Forms.RadioButton
    Friend WithEvents RbAllProgs As System.Windows.Forms.RadioButton
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button

End Class
