<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SplineDlg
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
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TbFdat = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.TbVel = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.TbCpdat = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.TbToolNo = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.TbBaseNo = New System.Windows.Forms.TextBox()
        Me.CbextTcp = New System.Windows.Forms.CheckBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.TbAcc = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.TbRuck = New System.Windows.Forms.TextBox()
        Me.RbHand = New System.Windows.Forms.RadioButton()
        Me.RbKonstant = New System.Windows.Forms.RadioButton()
        Me.GbKreis = New System.Windows.Forms.GroupBox()
        Me.RbBasis = New System.Windows.Forms.RadioButton()
        Me.RbBahn = New System.Windows.Forms.RadioButton()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 15)
        Me.Label1.Name = "Label1"
        Me.Label1.Text = "Zielpunkt"
        '
        'TbFdat
        '
        Me.TbFdat.Location = New System.Drawing.Point(150, 12)
        Me.TbFdat.Name = "TbFdat"
        Me.TbFdat.Size = New System.Drawing.Size(162, 20)
        Me.TbFdat.TabIndex = 0
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 41)
        Me.Label2.Name = "Label2"
        Me.Label2.Text = "Geschwindigkeit"
        '
        'TbVel
        '
        Me.TbVel.Location = New System.Drawing.Point(150, 38)
        Me.TbVel.Name = "TbVel"
        Me.TbVel.Size = New System.Drawing.Size(162, 20)
        Me.TbVel.TabIndex = 1
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(12, 67)
        Me.Label3.Name = "Label3"
        Me.Label3.Text = "Bewegungsdatensatz"
        '
        'TbCpdat
        '
        Me.TbCpdat.Location = New System.Drawing.Point(150, 64)
        Me.TbCpdat.Name = "TbCpdat"
        Me.TbCpdat.Size = New System.Drawing.Size(162, 20)
        Me.TbCpdat.TabIndex = 2
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(12, 93)
        Me.Label4.Name = "Label4"
        Me.Label4.Text = "Werkzeug"
        '
        'TbToolNo
        '
        Me.TbToolNo.Location = New System.Drawing.Point(150, 90)
        Me.TbToolNo.Name = "TbToolNo"
        Me.TbToolNo.Size = New System.Drawing.Size(162, 20)
        Me.TbToolNo.TabIndex = 3
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(12, 119)
        Me.Label5.Name = "Label5"
        Me.Label5.Text = "Basis"
        '
        'TbBaseNo
        '
        Me.TbBaseNo.Location = New System.Drawing.Point(150, 116)
        Me.TbBaseNo.Name = "TbBaseNo"
        Me.TbBaseNo.Size = New System.Drawing.Size(162, 20)
        Me.TbBaseNo.TabIndex = 4
        '
        'CbextTcp
        '
        Me.CbextTcp.AutoSize = True
        Me.CbextTcp.Location = New System.Drawing.Point(12, 142)
        Me.CbextTcp.Name = "CbextTcp"
        Me.CbextTcp.TabIndex = 5
        Me.CbextTcp.Text = "Externer TCP"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(12, 169)
        Me.Label6.Name = "Label6"
        Me.Label6.Text = "Beschleunigung"
        '
        'TbAcc
        '
        Me.TbAcc.Location = New System.Drawing.Point(150, 166)
        Me.TbAcc.Name = "TbAcc"
        Me.TbAcc.Size = New System.Drawing.Size(162, 20)
        Me.TbAcc.TabIndex = 6
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(12, 195)
        Me.Label7.Name = "Label7"
        Me.Label7.Text = "Ruckbegrenzung"
        '
        'TbRuck
        '
        Me.TbRuck.Location = New System.Drawing.Point(150, 192)
        Me.TbRuck.Name = "TbRuck"
        Me.TbRuck.Size = New System.Drawing.Size(162, 20)
        Me.TbRuck.TabIndex = 7
        '
        'RbHand
        '
        Me.RbHand.AutoSize = True
        Me.RbHand.Location = New System.Drawing.Point(12, 218)
        Me.RbHand.Name = "RbHand"
        Me.RbHand.TabIndex = 8
        Me.RbHand.Text = "Orientierung variabel (#VAR)"
        '
        'RbKonstant
        '
        Me.RbKonstant.AutoSize = True
        Me.RbKonstant.Location = New System.Drawing.Point(12, 242)
        Me.RbKonstant.Name = "RbKonstant"
        Me.RbKonstant.TabIndex = 9
        Me.RbKonstant.Text = "Orientierung konstant"
        '
        'GbKreis
        '
        Me.GbKreis.Location = New System.Drawing.Point(12, 266)
        Me.GbKreis.Name = "GbKreis"
        Me.GbKreis.Size = New System.Drawing.Size(300, 72)
        Me.GbKreis.TabIndex = 10
        Me.GbKreis.TabStop = False
        Me.GbKreis.Text = "Kreisorientierung"
        '
        'RbBasis
        '
        Me.RbBasis.AutoSize = True
        Me.RbBasis.Location = New System.Drawing.Point(8, 20)
        Me.RbBasis.Name = "RbBasis"
        Me.RbBasis.TabIndex = 11
        Me.RbBasis.Text = "Basisbezogen (#BASE)"
        Me.GbKreis.Controls.Add(Me.RbBasis)
        '
        'RbBahn
        '
        Me.RbBahn.AutoSize = True
        Me.RbBahn.Location = New System.Drawing.Point(8, 44)
        Me.RbBahn.Name = "RbBahn"
        Me.RbBahn.TabIndex = 12
        Me.RbBahn.Text = "Bahnbezogen (#PATH)"
        Me.GbKreis.Controls.Add(Me.RbBahn)
        '
        'OK_Button
        '
        Me.OK_Button.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.OK_Button.Location = New System.Drawing.Point(164, 354)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(71, 23)
        Me.OK_Button.TabIndex = 13
        Me.OK_Button.Text = "OK"
        '
        'Cancel_Button
        '
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(241, 354)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(71, 23)
        Me.Cancel_Button.TabIndex = 14
        Me.Cancel_Button.Text = "Abbrechen"
        '
        'SplineDlg
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(324, 389)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.TbFdat)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.TbVel)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.TbCpdat)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.TbToolNo)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.TbBaseNo)
        Me.Controls.Add(Me.CbextTcp)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.TbAcc)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.TbRuck)
        Me.Controls.Add(Me.RbHand)
        Me.Controls.Add(Me.RbKonstant)
        Me.Controls.Add(Me.GbKreis)
        Me.Controls.Add(Me.OK_Button)
        Me.Controls.Add(Me.Cancel_Button)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "SplineDlg"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "SPLINE Bewegung"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TbFdat As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents TbVel As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents TbCpdat As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents TbToolNo As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents TbBaseNo As System.Windows.Forms.TextBox
    Friend WithEvents CbextTcp As System.Windows.Forms.CheckBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents TbAcc As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents TbRuck As System.Windows.Forms.TextBox
    Friend WithEvents RbHand As System.Windows.Forms.RadioButton
    Friend WithEvents RbKonstant As System.Windows.Forms.RadioButton
    Friend WithEvents GbKreis As System.Windows.Forms.GroupBox
    Friend WithEvents RbBasis As System.Windows.Forms.RadioButton
    Friend WithEvents RbBahn As System.Windows.Forms.RadioButton

End Class
