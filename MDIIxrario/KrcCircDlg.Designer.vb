<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class KrcCircDlg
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
        Me.TbCoord1 = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.TbCoord2 = New System.Windows.Forms.TextBox()
        Me.CbCont = New System.Windows.Forms.CheckBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.TbVel = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.TbCpdat = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.TbToolNo = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.TbBaseNo = New System.Windows.Forms.TextBox()
        Me.CbextTcp = New System.Windows.Forms.CheckBox()
        Me.CbCollDect = New System.Windows.Forms.CheckBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.TbAcc = New System.Windows.Forms.TextBox()
        Me.RbHand = New System.Windows.Forms.RadioButton()
        Me.RbKonstant = New System.Windows.Forms.RadioButton()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 15)
        Me.Label1.Name = "Label1"
        Me.Label1.Text = "Hilfspunkt"
        '
        'TbCoord1
        '
        Me.TbCoord1.Location = New System.Drawing.Point(150, 12)
        Me.TbCoord1.Name = "TbCoord1"
        Me.TbCoord1.Size = New System.Drawing.Size(162, 20)
        Me.TbCoord1.TabIndex = 0
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 41)
        Me.Label2.Name = "Label2"
        Me.Label2.Text = "Zielpunkt"
        '
        'TbCoord2
        '
        Me.TbCoord2.Location = New System.Drawing.Point(150, 38)
        Me.TbCoord2.Name = "TbCoord2"
        Me.TbCoord2.Size = New System.Drawing.Size(162, 20)
        Me.TbCoord2.TabIndex = 1
        '
        'CbCont
        '
        Me.CbCont.AutoSize = True
        Me.CbCont.Location = New System.Drawing.Point(12, 64)
        Me.CbCont.Name = "CbCont"
        Me.CbCont.TabIndex = 2
        Me.CbCont.Text = "Überschleifen (CONT)"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(12, 91)
        Me.Label3.Name = "Label3"
        Me.Label3.Text = "Geschwindigkeit"
        '
        'TbVel
        '
        Me.TbVel.Location = New System.Drawing.Point(150, 88)
        Me.TbVel.Name = "TbVel"
        Me.TbVel.Size = New System.Drawing.Size(162, 20)
        Me.TbVel.TabIndex = 3
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(12, 117)
        Me.Label4.Name = "Label4"
        Me.Label4.Text = "Bewegungsdatensatz"
        '
        'TbCpdat
        '
        Me.TbCpdat.Location = New System.Drawing.Point(150, 114)
        Me.TbCpdat.Name = "TbCpdat"
        Me.TbCpdat.Size = New System.Drawing.Size(162, 20)
        Me.TbCpdat.TabIndex = 4
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(12, 143)
        Me.Label5.Name = "Label5"
        Me.Label5.Text = "Werkzeug"
        '
        'TbToolNo
        '
        Me.TbToolNo.Location = New System.Drawing.Point(150, 140)
        Me.TbToolNo.Name = "TbToolNo"
        Me.TbToolNo.Size = New System.Drawing.Size(162, 20)
        Me.TbToolNo.TabIndex = 5
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(12, 169)
        Me.Label6.Name = "Label6"
        Me.Label6.Text = "Basis"
        '
        'TbBaseNo
        '
        Me.TbBaseNo.Location = New System.Drawing.Point(150, 166)
        Me.TbBaseNo.Name = "TbBaseNo"
        Me.TbBaseNo.Size = New System.Drawing.Size(162, 20)
        Me.TbBaseNo.TabIndex = 6
        '
        'CbextTcp
        '
        Me.CbextTcp.AutoSize = True
        Me.CbextTcp.Location = New System.Drawing.Point(12, 192)
        Me.CbextTcp.Name = "CbextTcp"
        Me.CbextTcp.TabIndex = 7
        Me.CbextTcp.Text = "Externer TCP"
        '
        'CbCollDect
        '
        Me.CbCollDect.AutoSize = True
        Me.CbCollDect.Location = New System.Drawing.Point(12, 216)
        Me.CbCollDect.Name = "CbCollDect"
        Me.CbCollDect.TabIndex = 8
        Me.CbCollDect.Text = "Kollisionserkennung (CD)"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(12, 243)
        Me.Label7.Name = "Label7"
        Me.Label7.Text = "Beschleunigung"
        '
        'TbAcc
        '
        Me.TbAcc.Location = New System.Drawing.Point(150, 240)
        Me.TbAcc.Name = "TbAcc"
        Me.TbAcc.Size = New System.Drawing.Size(162, 20)
        Me.TbAcc.TabIndex = 9
        '
        'RbHand
        '
        Me.RbHand.AutoSize = True
        Me.RbHand.Location = New System.Drawing.Point(12, 266)
        Me.RbHand.Name = "RbHand"
        Me.RbHand.TabIndex = 10
        Me.RbHand.Text = "Orientierung variabel (#VAR)"
        '
        'RbKonstant
        '
        Me.RbKonstant.AutoSize = True
        Me.RbKonstant.Location = New System.Drawing.Point(12, 290)
        Me.RbKonstant.Name = "RbKonstant"
        Me.RbKonstant.TabIndex = 11
        Me.RbKonstant.Text = "Orientierung konstant"
        '
        'OK_Button
        '
        Me.OK_Button.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.OK_Button.Location = New System.Drawing.Point(164, 322)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(71, 23)
        Me.OK_Button.TabIndex = 12
        Me.OK_Button.Text = "OK"
        '
        'Cancel_Button
        '
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(241, 322)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(71, 23)
        Me.Cancel_Button.TabIndex = 13
        Me.Cancel_Button.Text = "Abbrechen"
        '
        'KrcCircDlg
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(324, 357)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.TbCoord1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.TbCoord2)
        Me.Controls.Add(Me.CbCont)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.TbVel)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.TbCpdat)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.TbToolNo)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.TbBaseNo)
        Me.Controls.Add(Me.CbextTcp)
        Me.Controls.Add(Me.CbCollDect)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.TbAcc)
        Me.Controls.Add(Me.RbHand)
        Me.Controls.Add(Me.RbKonstant)
        Me.Controls.Add(Me.OK_Button)
        Me.Controls.Add(Me.Cancel_Button)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "KrcCircDlg"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "CIRC Bewegung"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TbCoord1 As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents TbCoord2 As System.Windows.Forms.TextBox
    Friend WithEvents CbCont As System.Windows.Forms.CheckBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents TbVel As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents TbCpdat As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents TbToolNo As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents TbBaseNo As System.Windows.Forms.TextBox
    Friend WithEvents CbextTcp As System.Windows.Forms.CheckBox
    Friend WithEvents CbCollDect As System.Windows.Forms.CheckBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents TbAcc As System.Windows.Forms.TextBox
    Friend WithEvents RbHand As System.Windows.Forms.RadioButton
    Friend WithEvents RbKonstant As System.Windows.Forms.RadioButton

End Class
