<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SettingsDlg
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
        Me.GbEditor = New System.Windows.Forms.GroupBox()
        Me.LbSprache = New System.Windows.Forms.Label()
        Me.RbDeutsch = New System.Windows.Forms.RadioButton()
        Me.RbEnglish = New System.Windows.Forms.RadioButton()
        Me.LbNeustart = New System.Windows.Forms.Label()
        Me.LbSchrift = New System.Windows.Forms.Label()
        Me.LbFontName = New System.Windows.Forms.Label()
        Me.BtFont = New System.Windows.Forms.Button()
        Me.CbFensterMerken = New System.Windows.Forms.CheckBox()
        Me.CbDoublClickDialog = New System.Windows.Forms.CheckBox()
        Me.CbDirektuebersetzen = New System.Windows.Forms.CheckBox()
        Me.CbUebersetzenLang = New System.Windows.Forms.CheckBox()
        Me.GbPfade = New System.Windows.Forms.GroupBox()
        Me.TlpPfade = New System.Windows.Forms.TableLayoutPanel()
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.GbEditor.SuspendLayout()
        Me.GbPfade.SuspendLayout()
        Me.SuspendLayout()
        '
        'GbEditor
        '
        Me.GbEditor.Controls.Add(Me.LbSprache)
        Me.GbEditor.Controls.Add(Me.RbDeutsch)
        Me.GbEditor.Controls.Add(Me.RbEnglish)
        Me.GbEditor.Controls.Add(Me.LbNeustart)
        Me.GbEditor.Controls.Add(Me.LbSchrift)
        Me.GbEditor.Controls.Add(Me.LbFontName)
        Me.GbEditor.Controls.Add(Me.BtFont)
        Me.GbEditor.Controls.Add(Me.CbFensterMerken)
        Me.GbEditor.Controls.Add(Me.CbDoublClickDialog)
        Me.GbEditor.Controls.Add(Me.CbDirektuebersetzen)
        Me.GbEditor.Controls.Add(Me.CbUebersetzenLang)
        Me.GbEditor.Location = New System.Drawing.Point(12, 12)
        Me.GbEditor.Name = "GbEditor"
        Me.GbEditor.Size = New System.Drawing.Size(496, 185)
        Me.GbEditor.Text = "Editor"
        '
        'LbSprache
        '
        Me.LbSprache.AutoSize = True
        Me.LbSprache.Location = New System.Drawing.Point(10, 24)
        Me.LbSprache.Name = "LbSprache"
        Me.LbSprache.Text = "Sprache"
        '
        'RbDeutsch
        '
        Me.RbDeutsch.AutoSize = True
        Me.RbDeutsch.Location = New System.Drawing.Point(100, 22)
        Me.RbDeutsch.Name = "RbDeutsch"
        Me.RbDeutsch.Size = New System.Drawing.Size(75, 20)
        Me.RbDeutsch.Text = "Deutsch"
        '
        'RbEnglish
        '
        Me.RbEnglish.AutoSize = True
        Me.RbEnglish.Location = New System.Drawing.Point(180, 22)
        Me.RbEnglish.Name = "RbEnglish"
        Me.RbEnglish.Size = New System.Drawing.Size(75, 20)
        Me.RbEnglish.Text = "English"
        '
        'LbNeustart
        '
        Me.LbNeustart.AutoSize = True
        Me.LbNeustart.Location = New System.Drawing.Point(260, 24)
        Me.LbNeustart.Name = "LbNeustart"
        Me.LbNeustart.Text = "(gilt nach einem Neustart)"
        '
        'LbSchrift
        '
        Me.LbSchrift.AutoSize = True
        Me.LbSchrift.Location = New System.Drawing.Point(10, 54)
        Me.LbSchrift.Name = "LbSchrift"
        Me.LbSchrift.Text = "Schrift"
        '
        'LbFontName
        '
        Me.LbFontName.AutoSize = True
        Me.LbFontName.Location = New System.Drawing.Point(100, 54)
        Me.LbFontName.Name = "LbFontName"
        '
        'BtFont
        '
        Me.BtFont.Location = New System.Drawing.Point(260, 49)
        Me.BtFont.Name = "BtFont"
        Me.BtFont.Size = New System.Drawing.Size(30, 22)
        Me.BtFont.Text = "..."
        '
        'CbFensterMerken
        '
        Me.CbFensterMerken.AutoSize = True
        Me.CbFensterMerken.Location = New System.Drawing.Point(10, 84)
        Me.CbFensterMerken.Name = "CbFensterMerken"
        Me.CbFensterMerken.Text = "Fenster merken und beim Start wieder öffnen"
        '
        'CbDoublClickDialog
        '
        Me.CbDoublClickDialog.AutoSize = True
        Me.CbDoublClickDialog.Location = New System.Drawing.Point(10, 108)
        Me.CbDoublClickDialog.Name = "CbDoublClickDialog"
        Me.CbDoublClickDialog.Text = "Hinweis bei Doppelklick nicht anzeigen (bis zum Neustart)"
        '
        'CbDirektuebersetzen
        '
        Me.CbDirektuebersetzen.AutoSize = True
        Me.CbDirektuebersetzen.Location = New System.Drawing.Point(10, 132)
        Me.CbDirektuebersetzen.Name = "CbDirektuebersetzen"
        Me.CbDirektuebersetzen.Text = "Zeile beim Verlassen direkt übersetzen"
        '
        'CbUebersetzenLang
        '
        Me.CbUebersetzenLang.AutoSize = True
        Me.CbUebersetzenLang.Location = New System.Drawing.Point(10, 156)
        Me.CbUebersetzenLang.Name = "CbUebersetzenLang"
        Me.CbUebersetzenLang.Text = "Beim Übersetzen Langtexte einfügen"
        '
        'GbPfade
        '
        Me.GbPfade.Controls.Add(Me.TlpPfade)
        Me.GbPfade.Location = New System.Drawing.Point(12, 205)
        Me.GbPfade.Name = "GbPfade"
        Me.GbPfade.Size = New System.Drawing.Size(496, 200)
        Me.GbPfade.Text = "Dateien"
        '
        'TlpPfade
        '
        Me.TlpPfade.ColumnCount = 3
        Me.TlpPfade.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 170.0!))
        Me.TlpPfade.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TlpPfade.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 36.0!))
        Me.TlpPfade.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TlpPfade.Name = "TlpPfade"
        '
        'OK_Button
        '
        Me.OK_Button.Location = New System.Drawing.Point(352, 415)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(75, 23)
        Me.OK_Button.Text = "OK"
        '
        'Cancel_Button
        '
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(433, 415)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(75, 23)
        Me.Cancel_Button.Text = "Abbrechen"
        '
        'SettingsDlg
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(520, 450)
        Me.Controls.Add(Me.GbEditor)
        Me.Controls.Add(Me.GbPfade)
        Me.Controls.Add(Me.OK_Button)
        Me.Controls.Add(Me.Cancel_Button)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "SettingsDlg"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Einstellungen"
        Me.GbEditor.ResumeLayout(False)
        Me.GbEditor.PerformLayout()
        Me.GbPfade.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GbEditor As System.Windows.Forms.GroupBox
    Friend WithEvents LbSprache As System.Windows.Forms.Label
    Friend WithEvents RbDeutsch As System.Windows.Forms.RadioButton
    Friend WithEvents RbEnglish As System.Windows.Forms.RadioButton
    Friend WithEvents LbNeustart As System.Windows.Forms.Label
    Friend WithEvents LbSchrift As System.Windows.Forms.Label
    Friend WithEvents LbFontName As System.Windows.Forms.Label
    Friend WithEvents BtFont As System.Windows.Forms.Button
    Friend WithEvents CbFensterMerken As System.Windows.Forms.CheckBox
    Friend WithEvents CbDoublClickDialog As System.Windows.Forms.CheckBox
    Friend WithEvents CbDirektuebersetzen As System.Windows.Forms.CheckBox
    Friend WithEvents CbUebersetzenLang As System.Windows.Forms.CheckBox
    Friend WithEvents GbPfade As System.Windows.Forms.GroupBox
    Friend WithEvents TlpPfade As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button

End Class
