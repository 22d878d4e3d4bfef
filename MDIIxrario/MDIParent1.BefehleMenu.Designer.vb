Partial Class MDIParent1
    Inherits System.Windows.Forms.Form

    Friend WithEvents BefehleToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripStatusCursorPos As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents StandardBewegungToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PTPToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LINToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CIRCToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TechnologieBewegungToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents KLINToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents KCIRCToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SUCHLAUFToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MAKROUPZangeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MAKROToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents UPToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ZangeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MAKROSchleifeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents UPSchleifeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SPSToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents IToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BinToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TSTOPToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents VergleichToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PulsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PositionsFlagToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents WarteFBToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FBONLToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents WarteOnlToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents WarteBisToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents WarteZeitToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents VerriegelungToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FBPSPSToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents IBusAlternativToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ANABSPendelnToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AnaKonstToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AnaVpropToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AnaToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PendelnToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BSAFToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
End Class
