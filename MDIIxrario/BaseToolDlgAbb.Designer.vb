<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class BaseToolDlgAbb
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
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.RbTool = New System.Windows.Forms.RadioButton()
        Me.RbBase = New System.Windows.Forms.RadioButton()
        Me.LabelNr = New System.Windows.Forms.Label()
        Me.TbNr = New System.Windows.Forms.TextBox()
        Me.LabelX = New System.Windows.Forms.Label()
        Me.LabelY = New System.Windows.Forms.Label()
        Me.LabelZ = New System.Windows.Forms.Label()
        Me.LabelA = New System.Windows.Forms.Label()
        Me.LabelB = New System.Windows.Forms.Label()
        Me.LabelC = New System.Windows.Forms.Label()
        Me.LabelAlt = New System.Windows.Forms.Label()
        Me.TbAltX = New System.Windows.Forms.TextBox()
        Me.TbAltY = New System.Windows.Forms.TextBox()
        Me.TbAltZ = New System.Windows.Forms.TextBox()
        Me.TbAltA = New System.Windows.Forms.TextBox()
        Me.TbAltB = New System.Windows.Forms.TextBox()
        Me.TbAltC = New System.Windows.Forms.TextBox()
        Me.LabelNeu = New System.Windows.Forms.Label()
        Me.TbNeuX = New System.Windows.Forms.TextBox()
        Me.TbNeuY = New System.Windows.Forms.TextBox()
        Me.TbNeuZ = New System.Windows.Forms.TextBox()
        Me.TbNeuA = New System.Windows.Forms.TextBox()
        Me.TbNeuB = New System.Windows.Forms.TextBox()
        Me.TbNeuC = New System.Windows.Forms.TextBox()
        Me.SuspendLayout()
        '
        'RbTool
        '
        Me.RbTool.AutoSize = True
        Me.RbTool.Checked = True
        Me.RbTool.Location = New System.Drawing.Point(12, 12)
        Me.RbTool.Name = "RbTool"
        Me.RbTool.TabIndex = 0
        Me.RbTool.Text = "Werkzeug"
        '
        'RbBase
        '
        Me.RbBase.AutoSize = True
        Me.RbBase.Location = New System.Drawing.Point(120, 12)
        Me.RbBase.Name = "RbBase"
        Me.RbBase.TabIndex = 1
        Me.RbBase.Text = "Basis"
        '
        'LabelNr
        '
        Me.LabelNr.AutoSize = True
        Me.LabelNr.Location = New System.Drawing.Point(12, 43)
        Me.LabelNr.Name = "LabelNr"
        Me.LabelNr.Text = "Nummer (-1 = alle)"
        '
        'TbNr
        '
        Me.TbNr.Location = New System.Drawing.Point(120, 40)
        Me.TbNr.Name = "TbNr"
        Me.TbNr.Size = New System.Drawing.Size(60, 20)
        Me.TbNr.TabIndex = 2
        Me.TbNr.Text = "-1"
        '
        'LabelX
        '
        Me.LabelX.AutoSize = True
        Me.LabelX.Location = New System.Drawing.Point(60, 70)
        Me.LabelX.Name = "LabelX"
        Me.LabelX.Text = "X"
        '
        'LabelY
        '
        Me.LabelY.AutoSize = True
        Me.LabelY.Location = New System.Drawing.Point(135, 70)
        Me.LabelY.Name = "LabelY"
        Me.LabelY.Text = "Y"
        '
        'LabelZ
        '
        Me.LabelZ.AutoSize = True
        Me.LabelZ.Location = New System.Drawing.Point(210, 70)
        Me.LabelZ.Name = "LabelZ"
        Me.LabelZ.Text = "Z"
        '
        'LabelA
        '
        Me.LabelA.AutoSize = True
        Me.LabelA.Location = New System.Drawing.Point(285, 70)
        Me.LabelA.Name = "LabelA"
        Me.LabelA.Text = "A"
        '
        'LabelB
        '
        Me.LabelB.AutoSize = True
        Me.LabelB.Location = New System.Drawing.Point(360, 70)
        Me.LabelB.Name = "LabelB"
        Me.LabelB.Text = "B"
        '
        'LabelC
        '
        Me.LabelC.AutoSize = True
        Me.LabelC.Location = New System.Drawing.Point(435, 70)
        Me.LabelC.Name = "LabelC"
        Me.LabelC.Text = "C"
        '
        'LabelAlt
        '
        Me.LabelAlt.AutoSize = True
        Me.LabelAlt.Location = New System.Drawing.Point(12, 93)
        Me.LabelAlt.Name = "LabelAlt"
        Me.LabelAlt.Text = "Alt"
        '
        'TbAltX
        '
        Me.TbAltX.Location = New System.Drawing.Point(45, 90)
        Me.TbAltX.Name = "TbAltX"
        Me.TbAltX.Size = New System.Drawing.Size(70, 20)
        Me.TbAltX.TabIndex = 3
        '
        'TbAltY
        '
        Me.TbAltY.Location = New System.Drawing.Point(120, 90)
        Me.TbAltY.Name = "TbAltY"
        Me.TbAltY.Size = New System.Drawing.Size(70, 20)
        Me.TbAltY.TabIndex = 4
        '
        'TbAltZ
        '
        Me.TbAltZ.Location = New System.Drawing.Point(195, 90)
        Me.TbAltZ.Name = "TbAltZ"
        Me.TbAltZ.Size = New System.Drawing.Size(70, 20)
        Me.TbAltZ.TabIndex = 5
        '
        'TbAltA
        '
        Me.TbAltA.Location = New System.Drawing.Point(270, 90)
        Me.TbAltA.Name = "TbAltA"
        Me.TbAltA.Size = New System.Drawing.Size(70, 20)
        Me.TbAltA.TabIndex = 6
        '
        'TbAltB
        '
        Me.TbAltB.Location = New System.Drawing.Point(345, 90)
        Me.TbAltB.Name = "TbAltB"
        Me.TbAltB.Size = New System.Drawing.Size(70, 20)
        Me.TbAltB.TabIndex = 7
        '
        'TbAltC
        '
        Me.TbAltC.Location = New System.Drawing.Point(420, 90)
        Me.TbAltC.Name = "TbAltC"
        Me.TbAltC.Size = New System.Drawing.Size(70, 20)
        Me.TbAltC.TabIndex = 8
        '
        'LabelNeu
        '
        Me.LabelNeu.AutoSize = True
        Me.LabelNeu.Location = New System.Drawing.Point(12, 119)
        Me.LabelNeu.Name = "LabelNeu"
        Me.LabelNeu.Text = "Neu"
        '
        'TbNeuX
        '
        Me.TbNeuX.Location = New System.Drawing.Point(45, 116)
        Me.TbNeuX.Name = "TbNeuX"
        Me.TbNeuX.Size = New System.Drawing.Size(70, 20)
        Me.TbNeuX.TabIndex = 9
        '
        'TbNeuY
        '
        Me.TbNeuY.Location = New System.Drawing.Point(120, 116)
        Me.TbNeuY.Name = "TbNeuY"
        Me.TbNeuY.Size = New System.Drawing.Size(70, 20)
        Me.TbNeuY.TabIndex = 10
        '
        'TbNeuZ
        '
        Me.TbNeuZ.Location = New System.Drawing.Point(195, 116)
        Me.TbNeuZ.Name = "TbNeuZ"
        Me.TbNeuZ.Size = New System.Drawing.Size(70, 20)
        Me.TbNeuZ.TabIndex = 11
        '
        'TbNeuA
        '
        Me.TbNeuA.Location = New System.Drawing.Point(270, 116)
        Me.TbNeuA.Name = "TbNeuA"
        Me.TbNeuA.Size = New System.Drawing.Size(70, 20)
        Me.TbNeuA.TabIndex = 12
        '
        'TbNeuB
        '
        Me.TbNeuB.Location = New System.Drawing.Point(345, 116)
        Me.TbNeuB.Name = "TbNeuB"
        Me.TbNeuB.Size = New System.Drawing.Size(70, 20)
        Me.TbNeuB.TabIndex = 13
        '
        'TbNeuC
        '
        Me.TbNeuC.Location = New System.Drawing.Point(420, 116)
        Me.TbNeuC.Name = "TbNeuC"
        Me.TbNeuC.Size = New System.Drawing.Size(70, 20)
        Me.TbNeuC.TabIndex = 14
        '
        'OK_Button
        '
        Me.OK_Button.Location = New System.Drawing.Point(380, 150)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(71, 23)
        Me.OK_Button.TabIndex = 15
        Me.OK_Button.Text = "OK"
        '
        'Cancel_Button
        '
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(457, 150)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(71, 23)
        Me.Cancel_Button.TabIndex = 16
        Me.Cancel_Button.Text = "Abbrechen"
        '
        'BaseToolDlgAbb
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(540, 185)
        Me.Controls.Add(Me.RbTool)
        Me.Controls.Add(Me.RbBase)
        Me.Controls.Add(Me.LabelNr)
        Me.Controls.Add(Me.TbNr)
        Me.Controls.Add(Me.LabelX)
        Me.Controls.Add(Me.LabelY)
        Me.Controls.Add(Me.LabelZ)
        Me.Controls.Add(Me.LabelA)
        Me.Controls.Add(Me.LabelB)
        Me.Controls.Add(Me.LabelC)
        Me.Controls.Add(Me.LabelAlt)
        Me.Controls.Add(Me.TbAltX)
        Me.Controls.Add(Me.TbAltY)
        Me.Controls.Add(Me.TbAltZ)
        Me.Controls.Add(Me.TbAltA)
        Me.Controls.Add(Me.TbAltB)
        Me.Controls.Add(Me.TbAltC)
        Me.Controls.Add(Me.LabelNeu)
        Me.Controls.Add(Me.TbNeuX)
        Me.Controls.Add(Me.TbNeuY)
        Me.Controls.Add(Me.TbNeuZ)
        Me.Controls.Add(Me.TbNeuA)
        Me.Controls.Add(Me.TbNeuB)
        Me.Controls.Add(Me.TbNeuC)
        Me.Controls.Add(Me.OK_Button)
        Me.Controls.Add(Me.Cancel_Button)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "BaseToolDlgAbb"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Tool/Base Korrektur"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents RbTool As System.Windows.Forms.RadioButton
    Friend WithEvents RbBase As System.Windows.Forms.RadioButton
    Friend WithEvents LabelNr As System.Windows.Forms.Label
    Friend WithEvents TbNr As System.Windows.Forms.TextBox
    Friend WithEvents LabelX As System.Windows.Forms.Label
    Friend WithEvents LabelY As System.Windows.Forms.Label
    Friend WithEvents LabelZ As System.Windows.Forms.Label
    Friend WithEvents LabelA As System.Windows.Forms.Label
    Friend WithEvents LabelB As System.Windows.Forms.Label
    Friend WithEvents LabelC As System.Windows.Forms.Label
    Friend WithEvents LabelAlt As System.Windows.Forms.Label
    Friend WithEvents TbAltX As System.Windows.Forms.TextBox
    Friend WithEvents TbAltY As System.Windows.Forms.TextBox
    Friend WithEvents TbAltZ As System.Windows.Forms.TextBox
    Friend WithEvents TbAltA As System.Windows.Forms.TextBox
    Friend WithEvents TbAltB As System.Windows.Forms.TextBox
    Friend WithEvents TbAltC As System.Windows.Forms.TextBox
    Friend WithEvents LabelNeu As System.Windows.Forms.Label
    Friend WithEvents TbNeuX As System.Windows.Forms.TextBox
    Friend WithEvents TbNeuY As System.Windows.Forms.TextBox
    Friend WithEvents TbNeuZ As System.Windows.Forms.TextBox
    Friend WithEvents TbNeuA As System.Windows.Forms.TextBox
    Friend WithEvents TbNeuB As System.Windows.Forms.TextBox
    Friend WithEvents TbNeuC As System.Windows.Forms.TextBox

End Class
