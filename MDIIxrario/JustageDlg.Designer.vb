<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class JustageDlg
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
        Me.ListView1 = New System.Windows.Forms.ListView
        Me.ListView2 = New System.Windows.Forms.ListView
        Me.BtEinfg1 = New System.Windows.Forms.Button
        Me.BtEinfg2 = New System.Windows.Forms.Button
        Me.BtClose = New System.Windows.Forms.Button
        Me.TbResult = New System.Windows.Forms.TextBox
        Me.SuspendLayout()
        '
        'ListView1
        '
        Me.ListView1.FullRowSelect = True
        Me.ListView1.GridLines = True
        Me.ListView1.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.ListView1.HideSelection = False
        Me.ListView1.LabelWrap = False
        Me.ListView1.Location = New System.Drawing.Point(92, 34)
        Me.ListView1.MultiSelect = False
        Me.ListView1.Name = "ListView1"
        Me.ListView1.Size = New System.Drawing.Size(361, 97)
        Me.ListView1.TabIndex = 1
        Me.ListView1.UseCompatibleStateImageBehavior = False
        Me.ListView1.View = System.Windows.Forms.View.Details
        '
        'ListView2
        '
        Me.ListView2.FullRowSelect = True
        Me.ListView2.GridLines = True
        Me.ListView2.HideSelection = False
        Me.ListView2.LabelWrap = False
        Me.ListView2.Location = New System.Drawing.Point(92, 150)
        Me.ListView2.MultiSelect = False
        Me.ListView2.Name = "ListView2"
        Me.ListView2.Size = New System.Drawing.Size(361, 97)
        Me.ListView2.TabIndex = 2
        Me.ListView2.UseCompatibleStateImageBehavior = False
        Me.ListView2.View = System.Windows.Forms.View.Details
        '
        'BtEinfg1
        '
        Me.BtEinfg1.Location = New System.Drawing.Point(488, 34)
        Me.BtEinfg1.Name = "BtEinfg1"
        Me.BtEinfg1.Size = New System.Drawing.Size(75, 23)
        Me.BtEinfg1.TabIndex = 3
        Me.BtEinfg1.Text = "Einfuegen"
        Me.BtEinfg1.UseVisualStyleBackColor = True
        '
        'BtEinfg2
        '
        Me.BtEinfg2.Location = New System.Drawing.Point(488, 150)
        Me.BtEinfg2.Name = "BtEinfg2"
        Me.BtEinfg2.Size = New System.Drawing.Size(75, 23)
        Me.BtEinfg2.TabIndex = 4
        Me.BtEinfg2.Text = "Einfuegen"
        Me.BtEinfg2.UseVisualStyleBackColor = True
        '
        'BtClose
        '
        Me.BtClose.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.BtClose.Location = New System.Drawing.Point(488, 277)
        Me.BtClose.Name = "BtClose"
        Me.BtClose.Size = New System.Drawing.Size(75, 23)
        Me.BtClose.TabIndex = 5
        Me.BtClose.Text = "Rechnen"
        Me.BtClose.UseVisualStyleBackColor = True
        '
        'TbResult
        '
        Me.TbResult.Location = New System.Drawing.Point(92, 280)
        Me.TbResult.Name = "TbResult"
        Me.TbResult.Size = New System.Drawing.Size(361, 20)
        Me.TbResult.TabIndex = 6
        '
        'JustageDlg
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(578, 315)
        Me.Controls.Add(Me.TbResult)
        Me.Controls.Add(Me.BtClose)
        Me.Controls.Add(Me.BtEinfg2)
        Me.Controls.Add(Me.BtEinfg1)
        Me.Controls.Add(Me.ListView2)
        Me.Controls.Add(Me.ListView1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "JustageDlg"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "JustageDlg"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ListView1 As System.Windows.Forms.ListView
    Friend WithEvents ListView2 As System.Windows.Forms.ListView
    Friend WithEvents BtEinfg1 As System.Windows.Forms.Button
    Friend WithEvents BtEinfg2 As System.Windows.Forms.Button
    Friend WithEvents BtClose As System.Windows.Forms.Button
    Friend WithEvents TbResult As System.Windows.Forms.TextBox
End Class
