<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CompareDlg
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
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.LbFirst = New System.Windows.Forms.Label()
        Me.LbSecond = New System.Windows.Forms.Label()
        Me.RtbFirst = New System.Windows.Forms.RichTextBox()
        Me.RtbSecond = New System.Windows.Forms.RichTextBox()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.LbFirst, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.LbSecond, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.RtbFirst, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.RtbSecond, 1, 1)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 2
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        '
        'LbFirst
        '
        Me.LbFirst.AutoEllipsis = True
        Me.LbFirst.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LbFirst.Name = "LbFirst"
        '
        'LbSecond
        '
        Me.LbSecond.AutoEllipsis = True
        Me.LbSecond.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LbSecond.Name = "LbSecond"
        '
        'RtbFirst
        '
        Me.RtbFirst.Dock = System.Windows.Forms.DockStyle.Fill
        Me.RtbFirst.Font = New System.Drawing.Font("Courier New", 9.0!)
        Me.RtbFirst.Name = "RtbFirst"
        Me.RtbFirst.ReadOnly = True
        Me.RtbFirst.WordWrap = False
        '
        'RtbSecond
        '
        Me.RtbSecond.Dock = System.Windows.Forms.DockStyle.Fill
        Me.RtbSecond.Font = New System.Drawing.Font("Courier New", 9.0!)
        Me.RtbSecond.Name = "RtbSecond"
        Me.RtbSecond.ReadOnly = True
        Me.RtbSecond.WordWrap = False
        '
        'CompareDlg
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1000, 650)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Name = "CompareDlg"
        Me.ShowInTaskbar = False
        Me.Text = "Vergleich"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents LbFirst As System.Windows.Forms.Label
    Friend WithEvents LbSecond As System.Windows.Forms.Label
    Friend WithEvents RtbFirst As System.Windows.Forms.RichTextBox
    Friend WithEvents RtbSecond As System.Windows.Forms.RichTextBox

End Class
