<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SaveAllDlg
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
        Me.LblBez = New System.Windows.Forms.Label()
        Me.btJa = New System.Windows.Forms.Button()
        Me.btNein = New System.Windows.Forms.Button()
        Me.btAlleSpeichern = New System.Windows.Forms.Button()
        Me.btNoAll = New System.Windows.Forms.Button()
        Me.btAbbrechen = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'LblBez
        '
        Me.LblBez.Location = New System.Drawing.Point(12, 12)
        Me.LblBez.Name = "LblBez"
        Me.LblBez.Size = New System.Drawing.Size(480, 40)
        '
        'btJa
        '
        Me.btJa.DialogResult = System.Windows.Forms.DialogResult.Yes
        Me.btJa.Location = New System.Drawing.Point(12, 60)
        Me.btJa.Name = "btJa"
        Me.btJa.Size = New System.Drawing.Size(90, 23)
        Me.btJa.TabIndex = 0
        Me.btJa.Text = "Speichern"
        '
        'btNein
        '
        Me.btNein.DialogResult = System.Windows.Forms.DialogResult.No
        Me.btNein.Location = New System.Drawing.Point(108, 60)
        Me.btNein.Name = "btNein"
        Me.btNein.Size = New System.Drawing.Size(90, 23)
        Me.btNein.TabIndex = 1
        Me.btNein.Text = "Nicht speichern"
        '
        'btAlleSpeichern
        '
        Me.btAlleSpeichern.DialogResult = System.Windows.Forms.DialogResult.Retry
        Me.btAlleSpeichern.Location = New System.Drawing.Point(204, 60)
        Me.btAlleSpeichern.Name = "btAlleSpeichern"
        Me.btAlleSpeichern.Size = New System.Drawing.Size(90, 23)
        Me.btAlleSpeichern.TabIndex = 2
        Me.btAlleSpeichern.Text = "Alle speichern"
        '
        'btNoAll
        '
        Me.btNoAll.DialogResult = System.Windows.Forms.DialogResult.Abort
        Me.btNoAll.Location = New System.Drawing.Point(300, 60)
        Me.btNoAll.Name = "btNoAll"
        Me.btNoAll.Size = New System.Drawing.Size(96, 23)
        Me.btNoAll.TabIndex = 3
        Me.btNoAll.Text = "Keine speichern"
        '
        'btAbbrechen
        '
        Me.btAbbrechen.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btAbbrechen.Location = New System.Drawing.Point(402, 60)
        Me.btAbbrechen.Name = "btAbbrechen"
        Me.btAbbrechen.Size = New System.Drawing.Size(90, 23)
        Me.btAbbrechen.TabIndex = 4
        Me.btAbbrechen.Text = "Abbrechen"
        '
        'SaveAllDlg
        '
        Me.AcceptButton = Me.btJa
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btAbbrechen
        Me.ClientSize = New System.Drawing.Size(504, 95)
        Me.Controls.Add(Me.LblBez)
        Me.Controls.Add(Me.btJa)
        Me.Controls.Add(Me.btNein)
        Me.Controls.Add(Me.btAlleSpeichern)
        Me.Controls.Add(Me.btNoAll)
        Me.Controls.Add(Me.btAbbrechen)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "SaveAllDlg"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents LblBez As System.Windows.Forms.Label
    Friend WithEvents btJa As System.Windows.Forms.Button
    Friend WithEvents btNein As System.Windows.Forms.Button
    Friend WithEvents btAlleSpeichern As System.Windows.Forms.Button
    Friend WithEvents btNoAll As System.Windows.Forms.Button
    Friend WithEvents btAbbrechen As System.Windows.Forms.Button

End Class
