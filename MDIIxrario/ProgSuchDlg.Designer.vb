<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ProgSuchDlg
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ProgSuchDlg))
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.BtErsetzen = New System.Windows.Forms.Button()
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.BtAlleErsetzen = New System.Windows.Forms.Button()
        Me.BtZeigen = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.CheckBoxFolgen = New System.Windows.Forms.CheckBox()
        Me.CheckBoxUPs = New System.Windows.Forms.CheckBox()
        Me.CheckBoxMakros = New System.Windows.Forms.CheckBox()
        Me.CbAll = New System.Windows.Forms.CheckBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.TbErsetzen = New System.Windows.Forms.TextBox()
        Me.cbCaseSensitive = New System.Windows.Forms.CheckBox()
        Me.ListView1 = New System.Windows.Forms.ListView()
        Me.CbCurrent = New System.Windows.Forms.CheckBox()
        Me.CheckBoxExactSearch = New System.Windows.Forms.CheckBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.CoSearchText = New System.Windows.Forms.ComboBox()
        Me.CbRegex = New System.Windows.Forms.CheckBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.TbPath = New System.Windows.Forms.TextBox()
        Me.BtChangePath = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.RbTopLevel = New System.Windows.Forms.RadioButton()
        Me.RbTransparent = New System.Windows.Forms.RadioButton()
        Me.RbHide = New System.Windows.Forms.RadioButton()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 4
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 45.16129!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 54.83871!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 133.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 156.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.BtErsetzen, 2, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.OK_Button, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.BtAlleErsetzen, 3, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.BtZeigen, 0, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(277, 323)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(526, 29)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'BtErsetzen
        '
        Me.BtErsetzen.Enabled = False
        Me.BtErsetzen.Location = New System.Drawing.Point(239, 3)
        Me.BtErsetzen.Name = "BtErsetzen"
        Me.BtErsetzen.Size = New System.Drawing.Size(116, 23)
        Me.BtErsetzen.TabIndex = 10
        Me.BtErsetzen.Text = "Ersetzen (Replace)"
        Me.BtErsetzen.UseVisualStyleBackColor = True
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.OK_Button.Enabled = False
        Me.OK_Button.Location = New System.Drawing.Point(122, 3)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(99, 23)
        Me.OK_Button.TabIndex = 0
        Me.OK_Button.Text = "Suchen (Search)"
        '
        'BtAlleErsetzen
        '
        Me.BtAlleErsetzen.Enabled = False
        Me.BtAlleErsetzen.Location = New System.Drawing.Point(372, 3)
        Me.BtAlleErsetzen.Name = "BtAlleErsetzen"
        Me.BtAlleErsetzen.Size = New System.Drawing.Size(148, 23)
        Me.BtAlleErsetzen.TabIndex = 11
        Me.BtAlleErsetzen.Text = "Alle ersetzen (Replace all)"
        Me.BtAlleErsetzen.UseVisualStyleBackColor = True
        '
        'BtZeigen
        '
        Me.BtZeigen.Location = New System.Drawing.Point(3, 3)
        Me.BtZeigen.Name = "BtZeigen"
        Me.BtZeigen.Size = New System.Drawing.Size(92, 23)
        Me.BtZeigen.TabIndex = 12
        Me.BtZeigen.Text = "Gehe zu (GoTo)"
        Me.BtZeigen.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(71, 13)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Suchen nach"
        '
        'CheckBoxFolgen
        '
        Me.CheckBoxFolgen.AutoSize = True
        Me.CheckBoxFolgen.Checked = True
        Me.CheckBoxFolgen.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxFolgen.Location = New System.Drawing.Point(15, 161)
        Me.CheckBoxFolgen.Name = "CheckBoxFolgen"
        Me.CheckBoxFolgen.Size = New System.Drawing.Size(58, 17)
        Me.CheckBoxFolgen.TabIndex = 3
        Me.CheckBoxFolgen.Text = "Folgen"
        Me.CheckBoxFolgen.UseVisualStyleBackColor = True
        '
        'CheckBoxUPs
        '
        Me.CheckBoxUPs.AutoSize = True
        Me.CheckBoxUPs.Checked = True
        Me.CheckBoxUPs.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxUPs.Location = New System.Drawing.Point(15, 184)
        Me.CheckBoxUPs.Name = "CheckBoxUPs"
        Me.CheckBoxUPs.Size = New System.Drawing.Size(46, 17)
        Me.CheckBoxUPs.TabIndex = 4
        Me.CheckBoxUPs.Text = "UPs"
        Me.CheckBoxUPs.UseVisualStyleBackColor = True
        '
        'CheckBoxMakros
        '
        Me.CheckBoxMakros.AutoSize = True
        Me.CheckBoxMakros.Location = New System.Drawing.Point(15, 207)
        Me.CheckBoxMakros.Name = "CheckBoxMakros"
        Me.CheckBoxMakros.Size = New System.Drawing.Size(61, 17)
        Me.CheckBoxMakros.TabIndex = 5
        Me.CheckBoxMakros.Text = "Makros"
        Me.CheckBoxMakros.UseVisualStyleBackColor = True
        '
        'CbAll
        '
        Me.CbAll.AutoSize = True
        Me.CbAll.Location = New System.Drawing.Point(15, 98)
        Me.CbAll.Name = "CbAll"
        Me.CbAll.Size = New System.Drawing.Size(130, 17)
        Me.CbAll.TabIndex = 8
        Me.CbAll.Text = "Alle Dateien (All Files):"
        Me.CbAll.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 41)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(78, 13)
        Me.Label2.TabIndex = 9
        Me.Label2.Text = "Ersetzen durch"
        '
        'TbErsetzen
        '
        Me.TbErsetzen.Location = New System.Drawing.Point(117, 41)
        Me.TbErsetzen.Name = "TbErsetzen"
        Me.TbErsetzen.Size = New System.Drawing.Size(683, 20)
        Me.TbErsetzen.TabIndex = 2
        '
        'cbCaseSensitive
        '
        Me.cbCaseSensitive.AutoSize = True
        Me.cbCaseSensitive.Location = New System.Drawing.Point(15, 75)
        Me.cbCaseSensitive.Name = "cbCaseSensitive"
        Me.cbCaseSensitive.Size = New System.Drawing.Size(256, 17)
        Me.cbCaseSensitive.TabIndex = 10
        Me.cbCaseSensitive.Text = "Groß/Kleinschreibung beachten (Case Sensitive)"
        Me.cbCaseSensitive.UseVisualStyleBackColor = True
        '
        'ListView1
        '
        Me.ListView1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.ListView1.Location = New System.Drawing.Point(117, 121)
        Me.ListView1.Name = "ListView1"
        Me.ListView1.Size = New System.Drawing.Size(686, 191)
        Me.ListView1.TabIndex = 9
        Me.ListView1.UseCompatibleStateImageBehavior = False
        Me.ListView1.View = System.Windows.Forms.View.Details
        '
        'CbCurrent
        '
        Me.CbCurrent.AutoSize = True
        Me.CbCurrent.Location = New System.Drawing.Point(15, 121)
        Me.CbCurrent.Name = "CbCurrent"
        Me.CbCurrent.Size = New System.Drawing.Size(91, 17)
        Me.CbCurrent.TabIndex = 11
        Me.CbCurrent.Text = "aktuelle Datei"
        Me.CbCurrent.UseVisualStyleBackColor = True
        '
        'CheckBoxExactSearch
        '
        Me.CheckBoxExactSearch.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.CheckBoxExactSearch.AutoSize = True
        Me.CheckBoxExactSearch.Location = New System.Drawing.Point(15, 330)
        Me.CheckBoxExactSearch.Name = "CheckBoxExactSearch"
        Me.CheckBoxExactSearch.Size = New System.Drawing.Size(161, 17)
        Me.CheckBoxExactSearch.TabIndex = 12
        Me.CheckBoxExactSearch.Text = "Ganze Wörter (Whole Word)"
        Me.CheckBoxExactSearch.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(12, 22)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(62, 13)
        Me.Label3.TabIndex = 13
        Me.Label3.Text = "(Search for)"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(12, 54)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(67, 13)
        Me.Label4.TabIndex = 14
        Me.Label4.Text = "(Replace by)"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(32, 141)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(66, 13)
        Me.Label6.TabIndex = 16
        Me.Label6.Text = "(Current File)"
        '
        'CoSearchText
        '
        Me.CoSearchText.FormattingEnabled = True
        Me.CoSearchText.Location = New System.Drawing.Point(117, 9)
        Me.CoSearchText.Name = "CoSearchText"
        Me.CoSearchText.Size = New System.Drawing.Size(683, 21)
        Me.CoSearchText.TabIndex = 18
        '
        'CbRegex
        '
        Me.CbRegex.AutoSize = True
        Me.CbRegex.Location = New System.Drawing.Point(349, 75)
        Me.CbRegex.Name = "CbRegex"
        Me.CbRegex.Size = New System.Drawing.Size(161, 17)
        Me.CbRegex.TabIndex = 19
        Me.CbRegex.Text = "Regulären Ausdruck suchen"
        Me.CbRegex.UseVisualStyleBackColor = True
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(516, 76)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(281, 13)
        Me.Label8.TabIndex = 20
        Me.Label8.Text = "vor ! # $ % & ' ( ) * + , - . / : ; < = > ? @ [ \ ] ^ ` { | } ~ muss \"
        '
        'TbPath
        '
        Me.TbPath.Location = New System.Drawing.Point(151, 96)
        Me.TbPath.Name = "TbPath"
        Me.TbPath.Size = New System.Drawing.Size(587, 20)
        Me.TbPath.TabIndex = 21
        '
        'BtChangePath
        '
        Me.BtChangePath.Location = New System.Drawing.Point(744, 94)
        Me.BtChangePath.Name = "BtChangePath"
        Me.BtChangePath.Size = New System.Drawing.Size(59, 23)
        Me.BtChangePath.TabIndex = 22
        Me.BtChangePath.Text = "Ändern"
        Me.BtChangePath.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.RbTopLevel)
        Me.GroupBox1.Controls.Add(Me.RbTransparent)
        Me.GroupBox1.Controls.Add(Me.RbHide)
        Me.GroupBox1.Location = New System.Drawing.Point(15, 230)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(91, 94)
        Me.GroupBox1.TabIndex = 23
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Display Style"
        '
        'RbTopLevel
        '
        Me.RbTopLevel.AutoSize = True
        Me.RbTopLevel.Location = New System.Drawing.Point(6, 65)
        Me.RbTopLevel.Name = "RbTopLevel"
        Me.RbTopLevel.Size = New System.Drawing.Size(83, 17)
        Me.RbTopLevel.TabIndex = 2
        Me.RbTopLevel.TabStop = True
        Me.RbTopLevel.Text = "Background"
        Me.RbTopLevel.UseVisualStyleBackColor = True
        '
        'RbTransparent
        '
        Me.RbTransparent.AutoSize = True
        Me.RbTransparent.Location = New System.Drawing.Point(6, 42)
        Me.RbTransparent.Name = "RbTransparent"
        Me.RbTransparent.Size = New System.Drawing.Size(82, 17)
        Me.RbTransparent.TabIndex = 1
        Me.RbTransparent.TabStop = True
        Me.RbTransparent.Text = "Transparent"
        Me.RbTransparent.UseVisualStyleBackColor = True
        '
        'RbHide
        '
        Me.RbHide.AutoSize = True
        Me.RbHide.Location = New System.Drawing.Point(6, 19)
        Me.RbHide.Name = "RbHide"
        Me.RbHide.Size = New System.Drawing.Size(47, 17)
        Me.RbHide.TabIndex = 0
        Me.RbHide.TabStop = True
        Me.RbHide.Text = "Hide"
        Me.RbHide.UseVisualStyleBackColor = True
        '
        'ProgSuchDlg
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(824, 364)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.BtChangePath)
        Me.Controls.Add(Me.TbPath)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.CbRegex)
        Me.Controls.Add(Me.CoSearchText)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.CheckBoxExactSearch)
        Me.Controls.Add(Me.CbCurrent)
        Me.Controls.Add(Me.cbCaseSensitive)
        Me.Controls.Add(Me.TbErsetzen)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.CbAll)
        Me.Controls.Add(Me.ListView1)
        Me.Controls.Add(Me.CheckBoxMakros)
        Me.Controls.Add(Me.CheckBoxUPs)
        Me.Controls.Add(Me.CheckBoxFolgen)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(743, 300)
        Me.Name = "ProgSuchDlg"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Suchen und Ersetzen"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents CheckBoxFolgen As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxUPs As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxMakros As System.Windows.Forms.CheckBox
    Friend WithEvents ListView1 As System.Windows.Forms.ListView
    Friend WithEvents CbAll As System.Windows.Forms.CheckBox
    Friend WithEvents BtErsetzen As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents TbErsetzen As System.Windows.Forms.TextBox
    Friend WithEvents BtAlleErsetzen As System.Windows.Forms.Button
    Friend WithEvents cbCaseSensitive As System.Windows.Forms.CheckBox
    Friend WithEvents CbCurrent As System.Windows.Forms.CheckBox
    Friend WithEvents BtZeigen As System.Windows.Forms.Button
    Friend WithEvents CheckBoxExactSearch As System.Windows.Forms.CheckBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents CoSearchText As System.Windows.Forms.ComboBox
    Friend WithEvents CbRegex As System.Windows.Forms.CheckBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents TbPath As System.Windows.Forms.TextBox
    Friend WithEvents BtChangePath As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents RbTopLevel As System.Windows.Forms.RadioButton
    Friend WithEvents RbTransparent As System.Windows.Forms.RadioButton
    Friend WithEvents RbHide As System.Windows.Forms.RadioButton
End Class
