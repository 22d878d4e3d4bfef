<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MirrorDlg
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
        Me.GbAchse = New System.Windows.Forms.GroupBox()
        Me.Rbx = New System.Windows.Forms.RadioButton()
        Me.Rby = New System.Windows.Forms.RadioButton()
        Me.CbProgMitHandAxOri = New System.Windows.Forms.CheckBox()
        Me.CbProgOhneHandAxOri = New System.Windows.Forms.CheckBox()
        Me.CbHandAxOri = New System.Windows.Forms.CheckBox()
        Me.LbVon = New System.Windows.Forms.Label()
        Me.TbVon = New System.Windows.Forms.TextBox()
        Me.LbBis = New System.Windows.Forms.Label()
        Me.TbBis = New System.Windows.Forms.TextBox()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.GbAchse.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'GbAchse
        '
        Me.GbAchse.Controls.Add(Me.Rby)
        Me.GbAchse.Controls.Add(Me.Rbx)
        Me.GbAchse.Location = New System.Drawing.Point(12, 12)
        Me.GbAchse.Name = "GbAchse"
        Me.GbAchse.Size = New System.Drawing.Size(260, 48)
        Me.GbAchse.TabIndex = 0
        Me.GbAchse.TabStop = False
        Me.GbAchse.Text = "Spiegelung"
        '
        'Rbx
        '
        Me.Rbx.AutoSize = True
        Me.Rbx.Location = New System.Drawing.Point(10, 20)
        Me.Rbx.Name = "Rbx"
        Me.Rbx.TabIndex = 0
        Me.Rbx.Text = "in X"
        '
        'Rby
        '
        Me.Rby.AutoSize = True
        Me.Rby.Checked = True
        Me.Rby.Location = New System.Drawing.Point(130, 20)
        Me.Rby.Name = "Rby"
        Me.Rby.TabIndex = 1
        Me.Rby.Text = "in Y"
        '
        'CbProgMitHandAxOri
        '
        Me.CbProgMitHandAxOri.AutoSize = True
        Me.CbProgMitHandAxOri.Checked = True
        Me.CbProgMitHandAxOri.Location = New System.Drawing.Point(12, 70)
        Me.CbProgMitHandAxOri.Name = "CbProgMitHandAxOri"
        Me.CbProgMitHandAxOri.TabIndex = 1
        Me.CbProgMitHandAxOri.Text = "Programm spiegeln mit Handachsorientierung"
        '
        'CbProgOhneHandAxOri
        '
        Me.CbProgOhneHandAxOri.AutoSize = True
        Me.CbProgOhneHandAxOri.Location = New System.Drawing.Point(12, 93)
        Me.CbProgOhneHandAxOri.Name = "CbProgOhneHandAxOri"
        Me.CbProgOhneHandAxOri.TabIndex = 2
        Me.CbProgOhneHandAxOri.Text = "Programm spiegeln ohne Handachsorientierung"
        '
        'CbHandAxOri
        '
        Me.CbHandAxOri.AutoSize = True
        Me.CbHandAxOri.Location = New System.Drawing.Point(12, 116)
        Me.CbHandAxOri.Name = "CbHandAxOri"
        Me.CbHandAxOri.TabIndex = 3
        Me.CbHandAxOri.Text = "Nur Handachsorientierung umschalten"
        '
        'LbVon
        '
        Me.LbVon.AutoSize = True
        Me.LbVon.Location = New System.Drawing.Point(30, 145)
        Me.LbVon.Name = "LbVon"
        Me.LbVon.TabIndex = 4
        Me.LbVon.Text = "von Punkt"
        '
        'TbVon
        '
        Me.TbVon.Location = New System.Drawing.Point(95, 142)
        Me.TbVon.Name = "TbVon"
        Me.TbVon.Size = New System.Drawing.Size(60, 20)
        Me.TbVon.TabIndex = 5
        '
        'LbBis
        '
        Me.LbBis.AutoSize = True
        Me.LbBis.Location = New System.Drawing.Point(165, 145)
        Me.LbBis.Name = "LbBis"
        Me.LbBis.TabIndex = 6
        Me.LbBis.Text = "bis"
        '
        'TbBis
        '
        Me.TbBis.Location = New System.Drawing.Point(195, 142)
        Me.TbBis.Name = "TbBis"
        Me.TbBis.Size = New System.Drawing.Size(60, 20)
        Me.TbBis.TabIndex = 7
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Controls.Add(Me.Cancel_Button, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.OK_Button, 0, 0)
        Me.TableLayoutPanel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(126, 178)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(146, 29)
        Me.TableLayoutPanel1.TabIndex = 8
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
        'MirrorDlg
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(284, 219)
        Me.Text = "Programmspiegelung"
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Controls.Add(Me.TbBis)
        Me.Controls.Add(Me.LbBis)
        Me.Controls.Add(Me.TbVon)
        Me.Controls.Add(Me.LbVon)
        Me.Controls.Add(Me.CbHandAxOri)
        Me.Controls.Add(Me.CbProgOhneHandAxOri)
        Me.Controls.Add(Me.CbProgMitHandAxOri)
        Me.Controls.Add(Me.GbAchse)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "MirrorDlg"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.GbAchse.ResumeLayout(False)
        Me.GbAchse.PerformLayout()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents GbAchse As System.Windows.Forms.GroupBox
    Friend WithEvents Rbx As System.Windows.Forms.RadioButton
    Friend WithEvents Rby As System.Windows.Forms.RadioButton
    Friend WithEvents CbProgMitHandAxOri As System.Windows.Forms.CheckBox
    Friend WithEvents CbProgOhneHandAxOri As System.Windows.Forms.CheckBox
    Friend WithEvents CbHandAxOri As System.Windows.Forms.CheckBox
    Friend WithEvents LbVon As System.Windows.Forms.Label
    Friend WithEvents TbVon As System.Windows.Forms.TextBox
    Friend WithEvents LbBis As System.Windows.Forms.Label
    Friend WithEvents TbBis As System.Windows.Forms.TextBox
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button

End Class
