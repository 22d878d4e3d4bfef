<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DatEditDlgF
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
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TbNo = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.tbUF = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.tbUT = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.tbConfig = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.tbXJ1 = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.tbYJ2 = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.tbZJ3 = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.tbWJ4 = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.tbPJ5 = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.tbRJ6 = New System.Windows.Forms.TextBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.tbE1 = New System.Windows.Forms.TextBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.tbE2 = New System.Windows.Forms.TextBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.tbE3 = New System.Windows.Forms.TextBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.tbG2J1 = New System.Windows.Forms.TextBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.tbG3J1 = New System.Windows.Forms.TextBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.tbG4J1 = New System.Windows.Forms.TextBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.tbG5J1 = New System.Windows.Forms.TextBox()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Punkt"
        '
        'TbNo
        '
        Me.TbNo.Location = New System.Drawing.Point(12, 25)
        Me.TbNo.Name = "TbNo"
        Me.TbNo.Size = New System.Drawing.Size(80, 20)
        Me.TbNo.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(104, 9)
        Me.Label2.Name = "Label2"
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "UF"
        '
        'tbUF
        '
        Me.tbUF.Location = New System.Drawing.Point(104, 25)
        Me.tbUF.Name = "tbUF"
        Me.tbUF.Size = New System.Drawing.Size(80, 20)
        Me.tbUF.TabIndex = 3
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(196, 9)
        Me.Label3.Name = "Label3"
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "UT"
        '
        'tbUT
        '
        Me.tbUT.Location = New System.Drawing.Point(196, 25)
        Me.tbUT.Name = "tbUT"
        Me.tbUT.Size = New System.Drawing.Size(80, 20)
        Me.tbUT.TabIndex = 5
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(288, 9)
        Me.Label4.Name = "Label4"
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "Config"
        '
        'tbConfig
        '
        Me.tbConfig.Location = New System.Drawing.Point(288, 25)
        Me.tbConfig.Name = "tbConfig"
        Me.tbConfig.Size = New System.Drawing.Size(80, 20)
        Me.tbConfig.TabIndex = 7
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(12, 55)
        Me.Label5.Name = "Label5"
        Me.Label5.TabIndex = 8
        Me.Label5.Text = "X/J1"
        '
        'tbXJ1
        '
        Me.tbXJ1.Location = New System.Drawing.Point(12, 71)
        Me.tbXJ1.Name = "tbXJ1"
        Me.tbXJ1.Size = New System.Drawing.Size(80, 20)
        Me.tbXJ1.TabIndex = 9
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(104, 55)
        Me.Label6.Name = "Label6"
        Me.Label6.TabIndex = 10
        Me.Label6.Text = "Y/J2"
        '
        'tbYJ2
        '
        Me.tbYJ2.Location = New System.Drawing.Point(104, 71)
        Me.tbYJ2.Name = "tbYJ2"
        Me.tbYJ2.Size = New System.Drawing.Size(80, 20)
        Me.tbYJ2.TabIndex = 11
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(196, 55)
        Me.Label7.Name = "Label7"
        Me.Label7.TabIndex = 12
        Me.Label7.Text = "Z/J3"
        '
        'tbZJ3
        '
        Me.tbZJ3.Location = New System.Drawing.Point(196, 71)
        Me.tbZJ3.Name = "tbZJ3"
        Me.tbZJ3.Size = New System.Drawing.Size(80, 20)
        Me.tbZJ3.TabIndex = 13
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(12, 101)
        Me.Label8.Name = "Label8"
        Me.Label8.TabIndex = 14
        Me.Label8.Text = "W/J4"
        '
        'tbWJ4
        '
        Me.tbWJ4.Location = New System.Drawing.Point(12, 117)
        Me.tbWJ4.Name = "tbWJ4"
        Me.tbWJ4.Size = New System.Drawing.Size(80, 20)
        Me.tbWJ4.TabIndex = 15
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(104, 101)
        Me.Label9.Name = "Label9"
        Me.Label9.TabIndex = 16
        Me.Label9.Text = "P/J5"
        '
        'tbPJ5
        '
        Me.tbPJ5.Location = New System.Drawing.Point(104, 117)
        Me.tbPJ5.Name = "tbPJ5"
        Me.tbPJ5.Size = New System.Drawing.Size(80, 20)
        Me.tbPJ5.TabIndex = 17
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(196, 101)
        Me.Label10.Name = "Label10"
        Me.Label10.TabIndex = 18
        Me.Label10.Text = "R/J6"
        '
        'tbRJ6
        '
        Me.tbRJ6.Location = New System.Drawing.Point(196, 117)
        Me.tbRJ6.Name = "tbRJ6"
        Me.tbRJ6.Size = New System.Drawing.Size(80, 20)
        Me.tbRJ6.TabIndex = 19
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(12, 147)
        Me.Label11.Name = "Label11"
        Me.Label11.TabIndex = 20
        Me.Label11.Text = "E1"
        '
        'tbE1
        '
        Me.tbE1.Location = New System.Drawing.Point(12, 163)
        Me.tbE1.Name = "tbE1"
        Me.tbE1.Size = New System.Drawing.Size(80, 20)
        Me.tbE1.TabIndex = 21
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(104, 147)
        Me.Label12.Name = "Label12"
        Me.Label12.TabIndex = 22
        Me.Label12.Text = "E2"
        '
        'tbE2
        '
        Me.tbE2.Location = New System.Drawing.Point(104, 163)
        Me.tbE2.Name = "tbE2"
        Me.tbE2.Size = New System.Drawing.Size(80, 20)
        Me.tbE2.TabIndex = 23
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(196, 147)
        Me.Label13.Name = "Label13"
        Me.Label13.TabIndex = 24
        Me.Label13.Text = "E3"
        '
        'tbE3
        '
        Me.tbE3.Location = New System.Drawing.Point(196, 163)
        Me.tbE3.Name = "tbE3"
        Me.tbE3.Size = New System.Drawing.Size(80, 20)
        Me.tbE3.TabIndex = 25
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(12, 193)
        Me.Label14.Name = "Label14"
        Me.Label14.TabIndex = 26
        Me.Label14.Text = "G2/J1"
        '
        'tbG2J1
        '
        Me.tbG2J1.Location = New System.Drawing.Point(12, 209)
        Me.tbG2J1.Name = "tbG2J1"
        Me.tbG2J1.Size = New System.Drawing.Size(80, 20)
        Me.tbG2J1.TabIndex = 27
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(104, 193)
        Me.Label15.Name = "Label15"
        Me.Label15.TabIndex = 28
        Me.Label15.Text = "G3/J1"
        '
        'tbG3J1
        '
        Me.tbG3J1.Location = New System.Drawing.Point(104, 209)
        Me.tbG3J1.Name = "tbG3J1"
        Me.tbG3J1.Size = New System.Drawing.Size(80, 20)
        Me.tbG3J1.TabIndex = 29
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(196, 193)
        Me.Label16.Name = "Label16"
        Me.Label16.TabIndex = 30
        Me.Label16.Text = "G4/J1"
        '
        'tbG4J1
        '
        Me.tbG4J1.Location = New System.Drawing.Point(196, 209)
        Me.tbG4J1.Name = "tbG4J1"
        Me.tbG4J1.Size = New System.Drawing.Size(80, 20)
        Me.tbG4J1.TabIndex = 31
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(288, 193)
        Me.Label17.Name = "Label17"
        Me.Label17.TabIndex = 32
        Me.Label17.Text = "G5/J1"
        '
        'tbG5J1
        '
        Me.tbG5J1.Location = New System.Drawing.Point(288, 209)
        Me.tbG5J1.Name = "tbG5J1"
        Me.tbG5J1.Size = New System.Drawing.Size(80, 20)
        Me.tbG5J1.TabIndex = 33
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Controls.Add(Me.Cancel_Button, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.OK_Button, 0, 0)
        Me.TableLayoutPanel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(228, 245)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(146, 29)
        Me.TableLayoutPanel1.TabIndex = 34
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
        'DatEditDlgF
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(386, 286)
        Me.Text = "Punkt Koordinaten"
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Controls.Add(Me.tbG5J1)
        Me.Controls.Add(Me.Label17)
        Me.Controls.Add(Me.tbG4J1)
        Me.Controls.Add(Me.Label16)
        Me.Controls.Add(Me.tbG3J1)
        Me.Controls.Add(Me.Label15)
        Me.Controls.Add(Me.tbG2J1)
        Me.Controls.Add(Me.Label14)
        Me.Controls.Add(Me.tbE3)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.tbE2)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.tbE1)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.tbRJ6)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.tbPJ5)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.tbWJ4)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.tbZJ3)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.tbYJ2)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.tbXJ1)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.tbConfig)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.tbUT)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.tbUF)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.TbNo)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DatEditDlgF"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TbNo As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents tbUF As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents tbUT As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents tbConfig As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents tbXJ1 As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents tbYJ2 As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents tbZJ3 As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents tbWJ4 As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents tbPJ5 As System.Windows.Forms.TextBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents tbRJ6 As System.Windows.Forms.TextBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents tbE1 As System.Windows.Forms.TextBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents tbE2 As System.Windows.Forms.TextBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents tbE3 As System.Windows.Forms.TextBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents tbG2J1 As System.Windows.Forms.TextBox
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents tbG3J1 As System.Windows.Forms.TextBox
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents tbG4J1 As System.Windows.Forms.TextBox
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents tbG5J1 As System.Windows.Forms.TextBox
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button

End Class
