<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LinSuchenEditDlg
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
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.LabelVbunit = New System.Windows.Forms.Label()
        Me.LabelWzg = New System.Windows.Forms.Label()
        Me.TbWzg = New System.Windows.Forms.TextBox()
        Me.LabelVb = New System.Windows.Forms.Label()
        Me.TbVb = New System.Windows.Forms.TextBox()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.CoFern = New System.Windows.Forms.ComboBox()
        Me.TbFern = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.TbVred = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.CoNah = New System.Windows.Forms.ComboBox()
        Me.TbNah = New System.Windows.Forms.TextBox()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.OK_Button, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Cancel_Button, 1, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(502, 107)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(146, 29)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.OK_Button.Location = New System.Drawing.Point(3, 3)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(67, 23)
        Me.OK_Button.TabIndex = 8
        Me.OK_Button.Text = "OK"
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(76, 3)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(67, 23)
        Me.Cancel_Button.TabIndex = 9
        Me.Cancel_Button.Text = "Abbrechen"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(13, 25)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(75, 13)
        Me.Label1.TabIndex = 17
        Me.Label1.Text = "Bewegungsart"
        '
        'LabelVbunit
        '
        Me.LabelVbunit.AutoSize = True
        Me.LabelVbunit.Location = New System.Drawing.Point(195, 53)
        Me.LabelVbunit.Name = "LabelVbunit"
        Me.LabelVbunit.Size = New System.Drawing.Size(39, 13)
        Me.LabelVbunit.TabIndex = 32
        Me.LabelVbunit.Text = "[mm/s]"
        '
        'LabelWzg
        '
        Me.LabelWzg.AutoSize = True
        Me.LabelWzg.Location = New System.Drawing.Point(239, 25)
        Me.LabelWzg.Name = "LabelWzg"
        Me.LabelWzg.Size = New System.Drawing.Size(35, 13)
        Me.LabelWzg.TabIndex = 25
        Me.LabelWzg.Text = "Wzg="
        '
        'TbWzg
        '
        Me.TbWzg.Location = New System.Drawing.Point(242, 51)
        Me.TbWzg.Name = "TbWzg"
        Me.TbWzg.Size = New System.Drawing.Size(58, 20)
        Me.TbWzg.TabIndex = 2
        '
        'LabelVb
        '
        Me.LabelVb.AutoSize = True
        Me.LabelVb.Location = New System.Drawing.Point(120, 25)
        Me.LabelVb.Name = "LabelVb"
        Me.LabelVb.Size = New System.Drawing.Size(27, 13)
        Me.LabelVb.TabIndex = 30
        Me.LabelVb.Text = "VB="
        '
        'TbVb
        '
        Me.TbVb.Location = New System.Drawing.Point(123, 50)
        Me.TbVb.Name = "TbVb"
        Me.TbVb.Size = New System.Drawing.Size(66, 20)
        Me.TbVb.TabIndex = 1
        '
        'TextBox1
        '
        Me.TextBox1.Enabled = False
        Me.TextBox1.Location = New System.Drawing.Point(16, 50)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(94, 20)
        Me.TextBox1.TabIndex = 33
        Me.TextBox1.Text = "LIN SUCHEN"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(337, 25)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(34, 13)
        Me.Label2.TabIndex = 34
        Me.Label2.Text = "Fern="
        '
        'CoFern
        '
        Me.CoFern.FormattingEnabled = True
        Me.CoFern.Items.AddRange(New Object() {"E", "M"})
        Me.CoFern.Location = New System.Drawing.Point(340, 51)
        Me.CoFern.Name = "CoFern"
        Me.CoFern.Size = New System.Drawing.Size(44, 21)
        Me.CoFern.TabIndex = 3
        '
        'TbFern
        '
        Me.TbFern.Location = New System.Drawing.Point(390, 52)
        Me.TbFern.Name = "TbFern"
        Me.TbFern.Size = New System.Drawing.Size(51, 20)
        Me.TbFern.TabIndex = 4
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(461, 25)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(35, 13)
        Me.Label3.TabIndex = 37
        Me.Label3.Text = "Vred="
        '
        'TbVred
        '
        Me.TbVred.Location = New System.Drawing.Point(464, 51)
        Me.TbVred.Name = "TbVred"
        Me.TbVred.Size = New System.Drawing.Size(50, 20)
        Me.TbVred.TabIndex = 5
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(520, 55)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(15, 13)
        Me.Label4.TabIndex = 39
        Me.Label4.Text = "%"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(538, 25)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(33, 13)
        Me.Label5.TabIndex = 40
        Me.Label5.Text = "Nah="
        '
        'CoNah
        '
        Me.CoNah.FormattingEnabled = True
        Me.CoNah.Items.AddRange(New Object() {"E", "M"})
        Me.CoNah.Location = New System.Drawing.Point(541, 50)
        Me.CoNah.Name = "CoNah"
        Me.CoNah.Size = New System.Drawing.Size(42, 21)
        Me.CoNah.TabIndex = 6
        '
        'TbNah
        '
        Me.TbNah.Location = New System.Drawing.Point(589, 51)
        Me.TbNah.Name = "TbNah"
        Me.TbNah.Size = New System.Drawing.Size(56, 20)
        Me.TbNah.TabIndex = 7
        '
        'LinSuchenEditDlg
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(660, 148)
        Me.Controls.Add(Me.TbNah)
        Me.Controls.Add(Me.CoNah)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.TbVred)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.TbFern)
        Me.Controls.Add(Me.CoFern)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.TextBox1)
        Me.Controls.Add(Me.LabelVbunit)
        Me.Controls.Add(Me.TbVb)
        Me.Controls.Add(Me.LabelVb)
        Me.Controls.Add(Me.TbWzg)
        Me.Controls.Add(Me.LabelWzg)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "LinSuchenEditDlg"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "LIN SUCHEN editieren"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents LabelVbunit As System.Windows.Forms.Label
    Friend WithEvents LabelWzg As System.Windows.Forms.Label
    Friend WithEvents TbWzg As System.Windows.Forms.TextBox
    Friend WithEvents LabelVb As System.Windows.Forms.Label
    Friend WithEvents TbVb As System.Windows.Forms.TextBox
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents CoFern As System.Windows.Forms.ComboBox
    Friend WithEvents TbFern As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents TbVred As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents CoNah As System.Windows.Forms.ComboBox
    Friend WithEvents TbNah As System.Windows.Forms.TextBox
End Class
