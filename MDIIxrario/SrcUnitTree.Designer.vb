Option Explicit On
Option Strict On

Partial Class SrcUnitTree
  Inherits System.Windows.Forms.TreeView

  Private Sub InitializeComponent()
    Me.SuspendLayout()
    '
    'SrcUnitTree
    '
    Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
    Me.ResumeLayout(False)
  End Sub

End Class
