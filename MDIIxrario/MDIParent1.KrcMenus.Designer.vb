Partial Class MDIParent1
    Inherits System.Windows.Forms.Form

    Friend WithEvents UserRToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents UserSToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ServozangeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BedienungsanleitungToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents EditorToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents NeuToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BaseToolVerschiebungToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents VisualisierungToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AllesÜbersetzenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btRueckgaengig As System.Windows.Forms.ToolStripButton
    Friend WithEvents btWiederholen As System.Windows.Forms.ToolStripButton
    Friend WithEvents BewegungUmdrehenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ÄndernToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents KRCBefehleToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BewegungToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PTPToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LINToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CIRCToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SPLINEBlockToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SPLToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SLINToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SCIRCToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BewegungsparameterToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MomentüberwachungToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LogikToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents WAITToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents WAITFORToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OUTToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents IBUSSegmentAnabkoppelnToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AnalogausgabeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents StatischToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DynamischToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents KommentarToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents NormalToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents StempelToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents KRCTechnologieToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ArcTechDigitalToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ArcOnToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PTPA20ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LINA20ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CIRCA20ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ArcSwitchToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LINA20SwToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
End Class
