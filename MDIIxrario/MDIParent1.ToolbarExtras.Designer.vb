Partial Class MDIParent1
    Inherits System.Windows.Forms.Form

    Friend WithEvents BSBinanaToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents USERToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents KommentarToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SprungToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MarkeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SchrittToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents WeiterschaltbedingungToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BewegungsKommentarToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SPSKommentarToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents VerriegelungAUSToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BtCut As System.Windows.Forms.ToolStripButton
    Friend WithEvents BtCopy As System.Windows.Forms.ToolStripButton
    Friend WithEvents BtPaste As System.Windows.Forms.ToolStripButton
    Friend WithEvents SuchenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SpsMarkeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MovMarkeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SpsSprungToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MovSprungToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripLangtext As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents BtSearch As System.Windows.Forms.ToolStripButton
    Friend WithEvents LöschenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ÖffnenDateiToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PrintDialog1 As System.Windows.Forms.PrintDialog
    Friend WithEvents PrintPreviewDialog1 As System.Windows.Forms.PrintPreviewDialog
    Friend WithEvents PrintDocument1 As System.Drawing.Printing.PrintDocument
    Friend WithEvents BtSchliessen As System.Windows.Forms.ToolStripButton
    Friend WithEvents ÖffnenArchivToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents ToolStripSeparator9 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents WordExportToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolboxToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ZweiterReiterToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BtEditorZwei As System.Windows.Forms.ToolStripButton
    Friend WithEvents BtToolBox As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator10 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator11 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MadaToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LangtexteToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SaveAsFileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents E1KalibrierungToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AutoTestToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MakroUserToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
End Class
