Partial Class MDIParent1
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MDIParent1))
        Me.MenuStrip = New System.Windows.Forms.MenuStrip()
        Me.FileMenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.NeuToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ÖffnenDateiToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ÖffnenArchivToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EntpackenArchivToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ImportToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ImportVKRC2VKRC4ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ImportVKRC4VKRC2ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MakroAusTXTToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.VKRCFANUCMakroToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FanucMakroToVKRCToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.SaveFileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ArchivSpeichernToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SaveAsFileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SaveAsArchivToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SchließenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.PrintToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PrintPreviewToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator9 = New System.Windows.Forms.ToolStripSeparator()
        Me.WordExportToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.ExitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EditMenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.UndoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RedoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator()
        Me.CutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CopyToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PasteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator7 = New System.Windows.Forms.ToolStripSeparator()
        Me.SelectAllToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SuchenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LöschenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AllesÜbersetzenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ÄndernToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ViewMenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolBarToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.StatusBarToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SPSAnzeigenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolboxToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ZweiterReiterToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RückwärtsNavigierenF3ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.VorwärtsNavigierenF4ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MadaToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.BefehleToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.StandardBewegungToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PTPToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LINToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CIRCToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TechnologieBewegungToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.KLINToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.KCIRCToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SUCHLAUFToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MAKROUPZangeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MAKROToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.UPToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ZangeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ServozangeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MAKROSchleifeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.UPSchleifeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SPSToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.IToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.BinToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSTOPToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.VergleichToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PulsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PositionsFlagToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.WarteFBToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FBONLToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.WarteOnlToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.WarteBisToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.WarteZeitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.VerriegelungToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.VerriegelungAUSToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FBPSPSToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.IBusAlternativToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ANABSPendelnToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AnaKonstToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AnaVpropToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AnaVpropDelayToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AnaToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PendelnToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.BSAFToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.BSBinanaToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.USERToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MakroUserToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.UserRToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.UserSToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.KommentarToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.BewegungsKommentarToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SPSKommentarToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SprungToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SpsSprungToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MovSprungToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MarkeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SpsMarkeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MovMarkeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SchrittToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.WeiterschaltbedingungToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.VEXPERTToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.VFanucBefehleToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SpsBausteineToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.KRCBefehleToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.BewegungToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PTPToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.LINToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.CIRCToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.SPLINEBlockToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SPLToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SLINToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SCIRCToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.BewegungsparameterToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MomentüberwachungToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LogikToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.WAITToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.WAITFORToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OUTToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.IBUSSegmentAnabkoppelnToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AnalogausgabeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.StatischToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DynamischToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.KommentarToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.NormalToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.StempelToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.KRCTechnologieToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ArcTechDigitalToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ArcOnToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PTPA20ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LINA20ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CIRCA20ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ArcSwitchToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LINA20SwToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CIRCA20SwToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ArcOffToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LINA20OffToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CIRCA20OffToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolsMenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.EditorToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LizenzdatenToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.LizenzdateiWählenToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.LizenzPrüfenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EinstellungenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LangtexteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.QuelleÄndernToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.QuelleErneutLadenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.HinzufügenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExportierenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.QuelleÖffnenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.QuelleExternÖffnenMitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SpsBausteineÖffnenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.QuelleÄndernToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.BausteineEditierenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.QuelleÄndernVFANUCToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.BausteineEditierenVFANUCToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.UserIniFilesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.UserIniFile7ParameterToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.UserIniFile10ParameterToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MakroUserRIniFile10ParameterToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MakroUserSIniFile10ParameterToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ArgnamedtWählenVFANUCToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.E1KalibrierungToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AllesÜbersetzenToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.BewegungUmdrehenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AutoTestToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.BaseToolVerschiebungToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.VisualisierungToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ProzesspunkteKopierenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.IOReflisteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MakroReflisteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.UpReflisteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RepairDownloadToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PunkteBereinigenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FanucPunkteNummerierenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.WindowsMenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.CascadeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TileVerticalToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TileHorizontalToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CloseAllToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.HelpMenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.ContentsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.BedienungsanleitungToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AnleitungToolBaseUmrechnungToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.VKRCToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FANUCToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ABBRapidDokuToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator8 = New System.Windows.Forms.ToolStripSeparator()
        Me.AboutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolS = New System.Windows.Forms.ToolStrip()
        Me.BtEntpacken = New System.Windows.Forms.ToolStripButton()
        Me.SaveFileToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.BtSchliessen = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.BtPrint = New System.Windows.Forms.ToolStripButton()
        Me.BtPrintPreview = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.btRueckgaengig = New System.Windows.Forms.ToolStripButton()
        Me.btWiederholen = New System.Windows.Forms.ToolStripButton()
        Me.BtCut = New System.Windows.Forms.ToolStripButton()
        Me.BtCopy = New System.Windows.Forms.ToolStripButton()
        Me.BtPaste = New System.Windows.Forms.ToolStripButton()
        Me.BtSearch = New System.Windows.Forms.ToolStripButton()
        Me.BtZurueck = New System.Windows.Forms.ToolStripButton()
        Me.BtVorw = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator10 = New System.Windows.Forms.ToolStripSeparator()
        Me.BtAllesUebersetzen = New System.Windows.Forms.ToolStripButton()
        Me.BtUebersetzenLang = New System.Windows.Forms.ToolStripButton()
        Me.BtDirektuebersetzen = New System.Windows.Forms.ToolStripButton()
        Me.BtEditorZwei = New System.Windows.Forms.ToolStripButton()
        Me.BtEdit2Sync = New System.Windows.Forms.ToolStripButton()
        Me.BtToolBox = New System.Windows.Forms.ToolStripButton()
        Me.BtInsertUnits = New System.Windows.Forms.ToolStripButton()
        Me.BtAddUnits = New System.Windows.Forms.ToolStripButton()
        Me.BtLastCommand = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator11 = New System.Windows.Forms.ToolStripSeparator()
        Me.BtHelp = New System.Windows.Forms.ToolStripButton()
        Me.StatusStrip = New System.Windows.Forms.StatusStrip()
        Me.ToolStripStatusLabel = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripLangtext = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusCursorPos = New System.Windows.Forms.ToolStripStatusLabel()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.PrintDialog1 = New System.Windows.Forms.PrintDialog()
        Me.PrintPreviewDialog1 = New System.Windows.Forms.PrintPreviewDialog()
        Me.PrintDocument1 = New System.Drawing.Printing.PrintDocument()
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.ToolStripButton1 = New System.Windows.Forms.ToolStripButton()
        Me.MenuStrip.SuspendLayout()
        Me.ToolS.SuspendLayout()
        Me.StatusStrip.SuspendLayout()
        Me.SuspendLayout()
        '
        'MenuStrip
        '
        Me.MenuStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileMenu, Me.EditMenu, Me.ViewMenu, Me.BefehleToolStripMenuItem, Me.VFanucBefehleToolStripMenuItem, Me.SpsBausteineToolStripMenuItem, Me.KRCBefehleToolStripMenuItem, Me.KRCTechnologieToolStripMenuItem, Me.ToolsMenu, Me.WindowsMenu, Me.HelpMenu})
        resources.ApplyResources(Me.MenuStrip, "MenuStrip")
        Me.MenuStrip.MdiWindowListItem = Me.WindowsMenu
        Me.MenuStrip.Name = "MenuStrip"
        '
        'FileMenu
        '
        Me.FileMenu.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NeuToolStripMenuItem, Me.ÖffnenDateiToolStripMenuItem, Me.ÖffnenArchivToolStripMenuItem, Me.EntpackenArchivToolStripMenuItem, Me.ImportToolStripMenuItem, Me.ToolStripSeparator3, Me.SaveFileToolStripMenuItem, Me.ArchivSpeichernToolStripMenuItem, Me.SaveAsFileToolStripMenuItem, Me.SaveAsArchivToolStripMenuItem, Me.SchließenToolStripMenuItem, Me.ToolStripSeparator4, Me.PrintToolStripMenuItem, Me.PrintPreviewToolStripMenuItem, Me.ToolStripSeparator9, Me.WordExportToolStripMenuItem, Me.ToolStripSeparator5, Me.ExitToolStripMenuItem})
        resources.ApplyResources(Me.FileMenu, "FileMenu")
        Me.FileMenu.Name = "FileMenu"
        '
        'NeuToolStripMenuItem
        '
        Me.NeuToolStripMenuItem.Name = "NeuToolStripMenuItem"
        resources.ApplyResources(Me.NeuToolStripMenuItem, "NeuToolStripMenuItem")
        '
        'ÖffnenDateiToolStripMenuItem
        '
        Me.ÖffnenDateiToolStripMenuItem.Name = "ÖffnenDateiToolStripMenuItem"
        resources.ApplyResources(Me.ÖffnenDateiToolStripMenuItem, "ÖffnenDateiToolStripMenuItem")
        '
        'ÖffnenArchivToolStripMenuItem
        '
        resources.ApplyResources(Me.ÖffnenArchivToolStripMenuItem, "ÖffnenArchivToolStripMenuItem")
        Me.ÖffnenArchivToolStripMenuItem.Name = "ÖffnenArchivToolStripMenuItem"
        '
        'EntpackenArchivToolStripMenuItem
        '
        resources.ApplyResources(Me.EntpackenArchivToolStripMenuItem, "EntpackenArchivToolStripMenuItem")
        Me.EntpackenArchivToolStripMenuItem.Name = "EntpackenArchivToolStripMenuItem"
        '
        'ImportToolStripMenuItem
        '
        Me.ImportToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ImportVKRC2VKRC4ToolStripMenuItem, Me.ImportVKRC4VKRC2ToolStripMenuItem, Me.MakroAusTXTToolStripMenuItem, Me.VKRCFANUCMakroToolStripMenuItem, Me.FanucMakroToVKRCToolStripMenuItem})
        Me.ImportToolStripMenuItem.Name = "ImportToolStripMenuItem"
        resources.ApplyResources(Me.ImportToolStripMenuItem, "ImportToolStripMenuItem")
        '
        'ImportVKRC2VKRC4ToolStripMenuItem
        '
        Me.ImportVKRC2VKRC4ToolStripMenuItem.Name = "ImportVKRC2VKRC4ToolStripMenuItem"
        resources.ApplyResources(Me.ImportVKRC2VKRC4ToolStripMenuItem, "ImportVKRC2VKRC4ToolStripMenuItem")
        '
        'ImportVKRC4VKRC2ToolStripMenuItem
        '
        Me.ImportVKRC4VKRC2ToolStripMenuItem.Name = "ImportVKRC4VKRC2ToolStripMenuItem"
        resources.ApplyResources(Me.ImportVKRC4VKRC2ToolStripMenuItem, "ImportVKRC4VKRC2ToolStripMenuItem")
        '
        'MakroAusTXTToolStripMenuItem
        '
        Me.MakroAusTXTToolStripMenuItem.Name = "MakroAusTXTToolStripMenuItem"
        resources.ApplyResources(Me.MakroAusTXTToolStripMenuItem, "MakroAusTXTToolStripMenuItem")
        '
        'VKRCFANUCMakroToolStripMenuItem
        '
        Me.VKRCFANUCMakroToolStripMenuItem.Name = "VKRCFANUCMakroToolStripMenuItem"
        resources.ApplyResources(Me.VKRCFANUCMakroToolStripMenuItem, "VKRCFANUCMakroToolStripMenuItem")
        '
        'FanucMakroToVKRCToolStripMenuItem
        '
        Me.FanucMakroToVKRCToolStripMenuItem.Name = "FanucMakroToVKRCToolStripMenuItem"
        resources.ApplyResources(Me.FanucMakroToVKRCToolStripMenuItem, "FanucMakroToVKRCToolStripMenuItem")
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        resources.ApplyResources(Me.ToolStripSeparator3, "ToolStripSeparator3")
        '
        'SaveFileToolStripMenuItem
        '
        resources.ApplyResources(Me.SaveFileToolStripMenuItem, "SaveFileToolStripMenuItem")
        Me.SaveFileToolStripMenuItem.Name = "SaveFileToolStripMenuItem"
        '
        'ArchivSpeichernToolStripMenuItem
        '
        resources.ApplyResources(Me.ArchivSpeichernToolStripMenuItem, "ArchivSpeichernToolStripMenuItem")
        Me.ArchivSpeichernToolStripMenuItem.Name = "ArchivSpeichernToolStripMenuItem"
        '
        'SaveAsFileToolStripMenuItem
        '
        resources.ApplyResources(Me.SaveAsFileToolStripMenuItem, "SaveAsFileToolStripMenuItem")
        Me.SaveAsFileToolStripMenuItem.Name = "SaveAsFileToolStripMenuItem"
        '
        'SaveAsArchivToolStripMenuItem
        '
        resources.ApplyResources(Me.SaveAsArchivToolStripMenuItem, "SaveAsArchivToolStripMenuItem")
        Me.SaveAsArchivToolStripMenuItem.Name = "SaveAsArchivToolStripMenuItem"
        '
        'SchließenToolStripMenuItem
        '
        resources.ApplyResources(Me.SchließenToolStripMenuItem, "SchließenToolStripMenuItem")
        Me.SchließenToolStripMenuItem.Name = "SchließenToolStripMenuItem"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        resources.ApplyResources(Me.ToolStripSeparator4, "ToolStripSeparator4")
        '
        'PrintToolStripMenuItem
        '
        resources.ApplyResources(Me.PrintToolStripMenuItem, "PrintToolStripMenuItem")
        Me.PrintToolStripMenuItem.Name = "PrintToolStripMenuItem"
        '
        'PrintPreviewToolStripMenuItem
        '
        resources.ApplyResources(Me.PrintPreviewToolStripMenuItem, "PrintPreviewToolStripMenuItem")
        Me.PrintPreviewToolStripMenuItem.Name = "PrintPreviewToolStripMenuItem"
        '
        'ToolStripSeparator9
        '
        Me.ToolStripSeparator9.Name = "ToolStripSeparator9"
        resources.ApplyResources(Me.ToolStripSeparator9, "ToolStripSeparator9")
        '
        'WordExportToolStripMenuItem
        '
        resources.ApplyResources(Me.WordExportToolStripMenuItem, "WordExportToolStripMenuItem")
        Me.WordExportToolStripMenuItem.Name = "WordExportToolStripMenuItem"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        resources.ApplyResources(Me.ToolStripSeparator5, "ToolStripSeparator5")
        '
        'ExitToolStripMenuItem
        '
        Me.ExitToolStripMenuItem.Name = "ExitToolStripMenuItem"
        resources.ApplyResources(Me.ExitToolStripMenuItem, "ExitToolStripMenuItem")
        '
        'EditMenu
        '
        Me.EditMenu.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.UndoToolStripMenuItem, Me.RedoToolStripMenuItem, Me.ToolStripSeparator6, Me.CutToolStripMenuItem, Me.CopyToolStripMenuItem, Me.PasteToolStripMenuItem, Me.ToolStripSeparator7, Me.SelectAllToolStripMenuItem, Me.SuchenToolStripMenuItem, Me.LöschenToolStripMenuItem, Me.AllesÜbersetzenToolStripMenuItem, Me.ÄndernToolStripMenuItem})
        Me.EditMenu.Name = "EditMenu"
        resources.ApplyResources(Me.EditMenu, "EditMenu")
        '
        'UndoToolStripMenuItem
        '
        resources.ApplyResources(Me.UndoToolStripMenuItem, "UndoToolStripMenuItem")
        Me.UndoToolStripMenuItem.Name = "UndoToolStripMenuItem"
        '
        'RedoToolStripMenuItem
        '
        resources.ApplyResources(Me.RedoToolStripMenuItem, "RedoToolStripMenuItem")
        Me.RedoToolStripMenuItem.Name = "RedoToolStripMenuItem"
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        resources.ApplyResources(Me.ToolStripSeparator6, "ToolStripSeparator6")
        '
        'CutToolStripMenuItem
        '
        resources.ApplyResources(Me.CutToolStripMenuItem, "CutToolStripMenuItem")
        Me.CutToolStripMenuItem.Name = "CutToolStripMenuItem"
        '
        'CopyToolStripMenuItem
        '
        resources.ApplyResources(Me.CopyToolStripMenuItem, "CopyToolStripMenuItem")
        Me.CopyToolStripMenuItem.Name = "CopyToolStripMenuItem"
        '
        'PasteToolStripMenuItem
        '
        resources.ApplyResources(Me.PasteToolStripMenuItem, "PasteToolStripMenuItem")
        Me.PasteToolStripMenuItem.Name = "PasteToolStripMenuItem"
        '
        'ToolStripSeparator7
        '
        Me.ToolStripSeparator7.Name = "ToolStripSeparator7"
        resources.ApplyResources(Me.ToolStripSeparator7, "ToolStripSeparator7")
        '
        'SelectAllToolStripMenuItem
        '
        resources.ApplyResources(Me.SelectAllToolStripMenuItem, "SelectAllToolStripMenuItem")
        Me.SelectAllToolStripMenuItem.Name = "SelectAllToolStripMenuItem"
        '
        'SuchenToolStripMenuItem
        '
        resources.ApplyResources(Me.SuchenToolStripMenuItem, "SuchenToolStripMenuItem")
        Me.SuchenToolStripMenuItem.Name = "SuchenToolStripMenuItem"
        '
        'LöschenToolStripMenuItem
        '
        resources.ApplyResources(Me.LöschenToolStripMenuItem, "LöschenToolStripMenuItem")
        Me.LöschenToolStripMenuItem.Name = "LöschenToolStripMenuItem"
        '
        'AllesÜbersetzenToolStripMenuItem
        '
        Me.AllesÜbersetzenToolStripMenuItem.Name = "AllesÜbersetzenToolStripMenuItem"
        resources.ApplyResources(Me.AllesÜbersetzenToolStripMenuItem, "AllesÜbersetzenToolStripMenuItem")
        '
        'ÄndernToolStripMenuItem
        '
        Me.ÄndernToolStripMenuItem.Name = "ÄndernToolStripMenuItem"
        resources.ApplyResources(Me.ÄndernToolStripMenuItem, "ÄndernToolStripMenuItem")
        '
        'ViewMenu
        '
        Me.ViewMenu.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolBarToolStripMenuItem, Me.StatusBarToolStripMenuItem, Me.SPSAnzeigenToolStripMenuItem, Me.ToolboxToolStripMenuItem, Me.ZweiterReiterToolStripMenuItem, Me.RückwärtsNavigierenF3ToolStripMenuItem, Me.VorwärtsNavigierenF4ToolStripMenuItem, Me.MadaToolStripMenuItem})
        Me.ViewMenu.Name = "ViewMenu"
        resources.ApplyResources(Me.ViewMenu, "ViewMenu")
        '
        'ToolBarToolStripMenuItem
        '
        Me.ToolBarToolStripMenuItem.Checked = True
        Me.ToolBarToolStripMenuItem.CheckOnClick = True
        Me.ToolBarToolStripMenuItem.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ToolBarToolStripMenuItem.Name = "ToolBarToolStripMenuItem"
        resources.ApplyResources(Me.ToolBarToolStripMenuItem, "ToolBarToolStripMenuItem")
        '
        'StatusBarToolStripMenuItem
        '
        Me.StatusBarToolStripMenuItem.Checked = True
        Me.StatusBarToolStripMenuItem.CheckOnClick = True
        Me.StatusBarToolStripMenuItem.CheckState = System.Windows.Forms.CheckState.Checked
        Me.StatusBarToolStripMenuItem.Name = "StatusBarToolStripMenuItem"
        resources.ApplyResources(Me.StatusBarToolStripMenuItem, "StatusBarToolStripMenuItem")
        '
        'SPSAnzeigenToolStripMenuItem
        '
        Me.SPSAnzeigenToolStripMenuItem.Checked = True
        Me.SPSAnzeigenToolStripMenuItem.CheckOnClick = True
        Me.SPSAnzeigenToolStripMenuItem.CheckState = System.Windows.Forms.CheckState.Checked
        Me.SPSAnzeigenToolStripMenuItem.Name = "SPSAnzeigenToolStripMenuItem"
        resources.ApplyResources(Me.SPSAnzeigenToolStripMenuItem, "SPSAnzeigenToolStripMenuItem")
        '
        'ToolboxToolStripMenuItem
        '
        Me.ToolboxToolStripMenuItem.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolboxToolStripMenuItem.Name = "ToolboxToolStripMenuItem"
        resources.ApplyResources(Me.ToolboxToolStripMenuItem, "ToolboxToolStripMenuItem")
        '
        'ZweiterReiterToolStripMenuItem
        '
        resources.ApplyResources(Me.ZweiterReiterToolStripMenuItem, "ZweiterReiterToolStripMenuItem")
        Me.ZweiterReiterToolStripMenuItem.Name = "ZweiterReiterToolStripMenuItem"
        '
        'RückwärtsNavigierenF3ToolStripMenuItem
        '
        Me.RückwärtsNavigierenF3ToolStripMenuItem.Name = "RückwärtsNavigierenF3ToolStripMenuItem"
        resources.ApplyResources(Me.RückwärtsNavigierenF3ToolStripMenuItem, "RückwärtsNavigierenF3ToolStripMenuItem")
        '
        'VorwärtsNavigierenF4ToolStripMenuItem
        '
        Me.VorwärtsNavigierenF4ToolStripMenuItem.Name = "VorwärtsNavigierenF4ToolStripMenuItem"
        resources.ApplyResources(Me.VorwärtsNavigierenF4ToolStripMenuItem, "VorwärtsNavigierenF4ToolStripMenuItem")
        '
        'MadaToolStripMenuItem
        '
        resources.ApplyResources(Me.MadaToolStripMenuItem, "MadaToolStripMenuItem")
        Me.MadaToolStripMenuItem.Name = "MadaToolStripMenuItem"
        '
        'BefehleToolStripMenuItem
        '
        Me.BefehleToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.StandardBewegungToolStripMenuItem, Me.TechnologieBewegungToolStripMenuItem, Me.MAKROUPZangeToolStripMenuItem, Me.SPSToolStripMenuItem, Me.WarteFBToolStripMenuItem, Me.ANABSPendelnToolStripMenuItem, Me.USERToolStripMenuItem, Me.MakroUserToolStripMenuItem, Me.KommentarToolStripMenuItem1, Me.SprungToolStripMenuItem, Me.MarkeToolStripMenuItem, Me.SchrittToolStripMenuItem, Me.WeiterschaltbedingungToolStripMenuItem, Me.VEXPERTToolStripMenuItem})
        Me.BefehleToolStripMenuItem.Name = "BefehleToolStripMenuItem"
        resources.ApplyResources(Me.BefehleToolStripMenuItem, "BefehleToolStripMenuItem")
        '
        'StandardBewegungToolStripMenuItem
        '
        Me.StandardBewegungToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.PTPToolStripMenuItem, Me.LINToolStripMenuItem, Me.CIRCToolStripMenuItem})
        Me.StandardBewegungToolStripMenuItem.Name = "StandardBewegungToolStripMenuItem"
        resources.ApplyResources(Me.StandardBewegungToolStripMenuItem, "StandardBewegungToolStripMenuItem")
        '
        'PTPToolStripMenuItem
        '
        resources.ApplyResources(Me.PTPToolStripMenuItem, "PTPToolStripMenuItem")
        Me.PTPToolStripMenuItem.Name = "PTPToolStripMenuItem"
        '
        'LINToolStripMenuItem
        '
        resources.ApplyResources(Me.LINToolStripMenuItem, "LINToolStripMenuItem")
        Me.LINToolStripMenuItem.Name = "LINToolStripMenuItem"
        '
        'CIRCToolStripMenuItem
        '
        resources.ApplyResources(Me.CIRCToolStripMenuItem, "CIRCToolStripMenuItem")
        Me.CIRCToolStripMenuItem.Name = "CIRCToolStripMenuItem"
        '
        'TechnologieBewegungToolStripMenuItem
        '
        Me.TechnologieBewegungToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.KLINToolStripMenuItem, Me.KCIRCToolStripMenuItem, Me.SUCHLAUFToolStripMenuItem})
        Me.TechnologieBewegungToolStripMenuItem.Name = "TechnologieBewegungToolStripMenuItem"
        resources.ApplyResources(Me.TechnologieBewegungToolStripMenuItem, "TechnologieBewegungToolStripMenuItem")
        '
        'KLINToolStripMenuItem
        '
        resources.ApplyResources(Me.KLINToolStripMenuItem, "KLINToolStripMenuItem")
        Me.KLINToolStripMenuItem.Name = "KLINToolStripMenuItem"
        '
        'KCIRCToolStripMenuItem
        '
        resources.ApplyResources(Me.KCIRCToolStripMenuItem, "KCIRCToolStripMenuItem")
        Me.KCIRCToolStripMenuItem.Name = "KCIRCToolStripMenuItem"
        '
        'SUCHLAUFToolStripMenuItem
        '
        resources.ApplyResources(Me.SUCHLAUFToolStripMenuItem, "SUCHLAUFToolStripMenuItem")
        Me.SUCHLAUFToolStripMenuItem.Name = "SUCHLAUFToolStripMenuItem"
        '
        'MAKROUPZangeToolStripMenuItem
        '
        Me.MAKROUPZangeToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MAKROToolStripMenuItem, Me.UPToolStripMenuItem, Me.ZangeToolStripMenuItem, Me.ServozangeToolStripMenuItem, Me.MAKROSchleifeToolStripMenuItem, Me.UPSchleifeToolStripMenuItem})
        Me.MAKROUPZangeToolStripMenuItem.Name = "MAKROUPZangeToolStripMenuItem"
        resources.ApplyResources(Me.MAKROUPZangeToolStripMenuItem, "MAKROUPZangeToolStripMenuItem")
        '
        'MAKROToolStripMenuItem
        '
        resources.ApplyResources(Me.MAKROToolStripMenuItem, "MAKROToolStripMenuItem")
        Me.MAKROToolStripMenuItem.Name = "MAKROToolStripMenuItem"
        '
        'UPToolStripMenuItem
        '
        resources.ApplyResources(Me.UPToolStripMenuItem, "UPToolStripMenuItem")
        Me.UPToolStripMenuItem.Name = "UPToolStripMenuItem"
        '
        'ZangeToolStripMenuItem
        '
        resources.ApplyResources(Me.ZangeToolStripMenuItem, "ZangeToolStripMenuItem")
        Me.ZangeToolStripMenuItem.Name = "ZangeToolStripMenuItem"
        '
        'ServozangeToolStripMenuItem
        '
        resources.ApplyResources(Me.ServozangeToolStripMenuItem, "ServozangeToolStripMenuItem")
        Me.ServozangeToolStripMenuItem.Name = "ServozangeToolStripMenuItem"
        '
        'MAKROSchleifeToolStripMenuItem
        '
        resources.ApplyResources(Me.MAKROSchleifeToolStripMenuItem, "MAKROSchleifeToolStripMenuItem")
        Me.MAKROSchleifeToolStripMenuItem.Name = "MAKROSchleifeToolStripMenuItem"
        '
        'UPSchleifeToolStripMenuItem
        '
        resources.ApplyResources(Me.UPSchleifeToolStripMenuItem, "UPSchleifeToolStripMenuItem")
        Me.UPSchleifeToolStripMenuItem.Name = "UPSchleifeToolStripMenuItem"
        '
        'SPSToolStripMenuItem
        '
        Me.SPSToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AToolStripMenuItem, Me.MToolStripMenuItem, Me.FToolStripMenuItem, Me.IToolStripMenuItem, Me.BinToolStripMenuItem, Me.TToolStripMenuItem, Me.TSTOPToolStripMenuItem, Me.VergleichToolStripMenuItem, Me.PulsToolStripMenuItem, Me.PositionsFlagToolStripMenuItem})
        Me.SPSToolStripMenuItem.Name = "SPSToolStripMenuItem"
        resources.ApplyResources(Me.SPSToolStripMenuItem, "SPSToolStripMenuItem")
        '
        'AToolStripMenuItem
        '
        resources.ApplyResources(Me.AToolStripMenuItem, "AToolStripMenuItem")
        Me.AToolStripMenuItem.Name = "AToolStripMenuItem"
        '
        'MToolStripMenuItem
        '
        resources.ApplyResources(Me.MToolStripMenuItem, "MToolStripMenuItem")
        Me.MToolStripMenuItem.Name = "MToolStripMenuItem"
        '
        'FToolStripMenuItem
        '
        resources.ApplyResources(Me.FToolStripMenuItem, "FToolStripMenuItem")
        Me.FToolStripMenuItem.Name = "FToolStripMenuItem"
        '
        'IToolStripMenuItem
        '
        resources.ApplyResources(Me.IToolStripMenuItem, "IToolStripMenuItem")
        Me.IToolStripMenuItem.Name = "IToolStripMenuItem"
        '
        'BinToolStripMenuItem
        '
        resources.ApplyResources(Me.BinToolStripMenuItem, "BinToolStripMenuItem")
        Me.BinToolStripMenuItem.Name = "BinToolStripMenuItem"
        '
        'TToolStripMenuItem
        '
        resources.ApplyResources(Me.TToolStripMenuItem, "TToolStripMenuItem")
        Me.TToolStripMenuItem.Name = "TToolStripMenuItem"
        '
        'TSTOPToolStripMenuItem
        '
        resources.ApplyResources(Me.TSTOPToolStripMenuItem, "TSTOPToolStripMenuItem")
        Me.TSTOPToolStripMenuItem.Name = "TSTOPToolStripMenuItem"
        '
        'VergleichToolStripMenuItem
        '
        resources.ApplyResources(Me.VergleichToolStripMenuItem, "VergleichToolStripMenuItem")
        Me.VergleichToolStripMenuItem.Name = "VergleichToolStripMenuItem"
        '
        'PulsToolStripMenuItem
        '
        resources.ApplyResources(Me.PulsToolStripMenuItem, "PulsToolStripMenuItem")
        Me.PulsToolStripMenuItem.Name = "PulsToolStripMenuItem"
        '
        'PositionsFlagToolStripMenuItem
        '
        resources.ApplyResources(Me.PositionsFlagToolStripMenuItem, "PositionsFlagToolStripMenuItem")
        Me.PositionsFlagToolStripMenuItem.Name = "PositionsFlagToolStripMenuItem"
        '
        'WarteFBToolStripMenuItem
        '
        Me.WarteFBToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FBONLToolStripMenuItem, Me.WarteOnlToolStripMenuItem, Me.WarteBisToolStripMenuItem, Me.WarteZeitToolStripMenuItem, Me.VerriegelungToolStripMenuItem, Me.VerriegelungAUSToolStripMenuItem, Me.FBPSPSToolStripMenuItem, Me.IBusAlternativToolStripMenuItem})
        Me.WarteFBToolStripMenuItem.Name = "WarteFBToolStripMenuItem"
        resources.ApplyResources(Me.WarteFBToolStripMenuItem, "WarteFBToolStripMenuItem")
        '
        'FBONLToolStripMenuItem
        '
        resources.ApplyResources(Me.FBONLToolStripMenuItem, "FBONLToolStripMenuItem")
        Me.FBONLToolStripMenuItem.Name = "FBONLToolStripMenuItem"
        '
        'WarteOnlToolStripMenuItem
        '
        resources.ApplyResources(Me.WarteOnlToolStripMenuItem, "WarteOnlToolStripMenuItem")
        Me.WarteOnlToolStripMenuItem.Name = "WarteOnlToolStripMenuItem"
        '
        'WarteBisToolStripMenuItem
        '
        resources.ApplyResources(Me.WarteBisToolStripMenuItem, "WarteBisToolStripMenuItem")
        Me.WarteBisToolStripMenuItem.Name = "WarteBisToolStripMenuItem"
        '
        'WarteZeitToolStripMenuItem
        '
        resources.ApplyResources(Me.WarteZeitToolStripMenuItem, "WarteZeitToolStripMenuItem")
        Me.WarteZeitToolStripMenuItem.Name = "WarteZeitToolStripMenuItem"
        '
        'VerriegelungToolStripMenuItem
        '
        resources.ApplyResources(Me.VerriegelungToolStripMenuItem, "VerriegelungToolStripMenuItem")
        Me.VerriegelungToolStripMenuItem.Name = "VerriegelungToolStripMenuItem"
        '
        'VerriegelungAUSToolStripMenuItem
        '
        resources.ApplyResources(Me.VerriegelungAUSToolStripMenuItem, "VerriegelungAUSToolStripMenuItem")
        Me.VerriegelungAUSToolStripMenuItem.Name = "VerriegelungAUSToolStripMenuItem"
        '
        'FBPSPSToolStripMenuItem
        '
        resources.ApplyResources(Me.FBPSPSToolStripMenuItem, "FBPSPSToolStripMenuItem")
        Me.FBPSPSToolStripMenuItem.Name = "FBPSPSToolStripMenuItem"
        '
        'IBusAlternativToolStripMenuItem
        '
        resources.ApplyResources(Me.IBusAlternativToolStripMenuItem, "IBusAlternativToolStripMenuItem")
        Me.IBusAlternativToolStripMenuItem.Name = "IBusAlternativToolStripMenuItem"
        '
        'ANABSPendelnToolStripMenuItem
        '
        Me.ANABSPendelnToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AnaKonstToolStripMenuItem, Me.AnaVpropToolStripMenuItem, Me.AnaVpropDelayToolStripMenuItem, Me.AnaToolStripMenuItem, Me.PendelnToolStripMenuItem, Me.BSAFToolStripMenuItem, Me.BSBinanaToolStripMenuItem})
        Me.ANABSPendelnToolStripMenuItem.Name = "ANABSPendelnToolStripMenuItem"
        resources.ApplyResources(Me.ANABSPendelnToolStripMenuItem, "ANABSPendelnToolStripMenuItem")
        '
        'AnaKonstToolStripMenuItem
        '
        resources.ApplyResources(Me.AnaKonstToolStripMenuItem, "AnaKonstToolStripMenuItem")
        Me.AnaKonstToolStripMenuItem.Name = "AnaKonstToolStripMenuItem"
        '
        'AnaVpropToolStripMenuItem
        '
        resources.ApplyResources(Me.AnaVpropToolStripMenuItem, "AnaVpropToolStripMenuItem")
        Me.AnaVpropToolStripMenuItem.Name = "AnaVpropToolStripMenuItem"
        '
        'AnaVpropDelayToolStripMenuItem
        '
        Me.AnaVpropDelayToolStripMenuItem.Name = "AnaVpropDelayToolStripMenuItem"
        resources.ApplyResources(Me.AnaVpropDelayToolStripMenuItem, "AnaVpropDelayToolStripMenuItem")
        '
        'AnaToolStripMenuItem
        '
        resources.ApplyResources(Me.AnaToolStripMenuItem, "AnaToolStripMenuItem")
        Me.AnaToolStripMenuItem.Name = "AnaToolStripMenuItem"
        '
        'PendelnToolStripMenuItem
        '
        resources.ApplyResources(Me.PendelnToolStripMenuItem, "PendelnToolStripMenuItem")
        Me.PendelnToolStripMenuItem.Name = "PendelnToolStripMenuItem"
        '
        'BSAFToolStripMenuItem
        '
        resources.ApplyResources(Me.BSAFToolStripMenuItem, "BSAFToolStripMenuItem")
        Me.BSAFToolStripMenuItem.Name = "BSAFToolStripMenuItem"
        '
        'BSBinanaToolStripMenuItem
        '
        resources.ApplyResources(Me.BSBinanaToolStripMenuItem, "BSBinanaToolStripMenuItem")
        Me.BSBinanaToolStripMenuItem.Name = "BSBinanaToolStripMenuItem"
        '
        'USERToolStripMenuItem
        '
        resources.ApplyResources(Me.USERToolStripMenuItem, "USERToolStripMenuItem")
        Me.USERToolStripMenuItem.Name = "USERToolStripMenuItem"
        '
        'MakroUserToolStripMenuItem
        '
        Me.MakroUserToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.UserRToolStripMenuItem, Me.UserSToolStripMenuItem})
        Me.MakroUserToolStripMenuItem.Name = "MakroUserToolStripMenuItem"
        resources.ApplyResources(Me.MakroUserToolStripMenuItem, "MakroUserToolStripMenuItem")
        '
        'UserRToolStripMenuItem
        '
        Me.UserRToolStripMenuItem.Name = "UserRToolStripMenuItem"
        resources.ApplyResources(Me.UserRToolStripMenuItem, "UserRToolStripMenuItem")
        '
        'UserSToolStripMenuItem
        '
        Me.UserSToolStripMenuItem.Name = "UserSToolStripMenuItem"
        resources.ApplyResources(Me.UserSToolStripMenuItem, "UserSToolStripMenuItem")
        '
        'KommentarToolStripMenuItem1
        '
        Me.KommentarToolStripMenuItem1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.BewegungsKommentarToolStripMenuItem, Me.SPSKommentarToolStripMenuItem})
        Me.KommentarToolStripMenuItem1.Name = "KommentarToolStripMenuItem1"
        resources.ApplyResources(Me.KommentarToolStripMenuItem1, "KommentarToolStripMenuItem1")
        '
        'BewegungsKommentarToolStripMenuItem
        '
        resources.ApplyResources(Me.BewegungsKommentarToolStripMenuItem, "BewegungsKommentarToolStripMenuItem")
        Me.BewegungsKommentarToolStripMenuItem.Name = "BewegungsKommentarToolStripMenuItem"
        '
        'SPSKommentarToolStripMenuItem
        '
        resources.ApplyResources(Me.SPSKommentarToolStripMenuItem, "SPSKommentarToolStripMenuItem")
        Me.SPSKommentarToolStripMenuItem.Name = "SPSKommentarToolStripMenuItem"
        '
        'SprungToolStripMenuItem
        '
        Me.SprungToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SpsSprungToolStripMenuItem, Me.MovSprungToolStripMenuItem})
        Me.SprungToolStripMenuItem.Name = "SprungToolStripMenuItem"
        resources.ApplyResources(Me.SprungToolStripMenuItem, "SprungToolStripMenuItem")
        '
        'SpsSprungToolStripMenuItem
        '
        resources.ApplyResources(Me.SpsSprungToolStripMenuItem, "SpsSprungToolStripMenuItem")
        Me.SpsSprungToolStripMenuItem.Name = "SpsSprungToolStripMenuItem"
        '
        'MovSprungToolStripMenuItem
        '
        resources.ApplyResources(Me.MovSprungToolStripMenuItem, "MovSprungToolStripMenuItem")
        Me.MovSprungToolStripMenuItem.Name = "MovSprungToolStripMenuItem"
        '
        'MarkeToolStripMenuItem
        '
        Me.MarkeToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SpsMarkeToolStripMenuItem, Me.MovMarkeToolStripMenuItem})
        Me.MarkeToolStripMenuItem.Name = "MarkeToolStripMenuItem"
        resources.ApplyResources(Me.MarkeToolStripMenuItem, "MarkeToolStripMenuItem")
        '
        'SpsMarkeToolStripMenuItem
        '
        resources.ApplyResources(Me.SpsMarkeToolStripMenuItem, "SpsMarkeToolStripMenuItem")
        Me.SpsMarkeToolStripMenuItem.Name = "SpsMarkeToolStripMenuItem"
        '
        'MovMarkeToolStripMenuItem
        '
        resources.ApplyResources(Me.MovMarkeToolStripMenuItem, "MovMarkeToolStripMenuItem")
        Me.MovMarkeToolStripMenuItem.Name = "MovMarkeToolStripMenuItem"
        '
        'SchrittToolStripMenuItem
        '
        resources.ApplyResources(Me.SchrittToolStripMenuItem, "SchrittToolStripMenuItem")
        Me.SchrittToolStripMenuItem.Name = "SchrittToolStripMenuItem"
        '
        'WeiterschaltbedingungToolStripMenuItem
        '
        resources.ApplyResources(Me.WeiterschaltbedingungToolStripMenuItem, "WeiterschaltbedingungToolStripMenuItem")
        Me.WeiterschaltbedingungToolStripMenuItem.Name = "WeiterschaltbedingungToolStripMenuItem"
        '
        'VEXPERTToolStripMenuItem
        '
        Me.VEXPERTToolStripMenuItem.Name = "VEXPERTToolStripMenuItem"
        resources.ApplyResources(Me.VEXPERTToolStripMenuItem, "VEXPERTToolStripMenuItem")
        '
        'VFanucBefehleToolStripMenuItem
        '
        Me.VFanucBefehleToolStripMenuItem.Name = "VFanucBefehleToolStripMenuItem"
        resources.ApplyResources(Me.VFanucBefehleToolStripMenuItem, "VFanucBefehleToolStripMenuItem")
        '
        'SpsBausteineToolStripMenuItem
        '
        Me.SpsBausteineToolStripMenuItem.Name = "SpsBausteineToolStripMenuItem"
        resources.ApplyResources(Me.SpsBausteineToolStripMenuItem, "SpsBausteineToolStripMenuItem")
        '
        'KRCBefehleToolStripMenuItem
        '
        Me.KRCBefehleToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.BewegungToolStripMenuItem, Me.BewegungsparameterToolStripMenuItem, Me.LogikToolStripMenuItem, Me.AnalogausgabeToolStripMenuItem, Me.KommentarToolStripMenuItem})
        Me.KRCBefehleToolStripMenuItem.Name = "KRCBefehleToolStripMenuItem"
        resources.ApplyResources(Me.KRCBefehleToolStripMenuItem, "KRCBefehleToolStripMenuItem")
        '
        'BewegungToolStripMenuItem
        '
        Me.BewegungToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.PTPToolStripMenuItem1, Me.LINToolStripMenuItem1, Me.CIRCToolStripMenuItem1, Me.SPLINEBlockToolStripMenuItem, Me.SPLToolStripMenuItem, Me.SLINToolStripMenuItem, Me.SCIRCToolStripMenuItem})
        Me.BewegungToolStripMenuItem.Name = "BewegungToolStripMenuItem"
        resources.ApplyResources(Me.BewegungToolStripMenuItem, "BewegungToolStripMenuItem")
        '
        'PTPToolStripMenuItem1
        '
        Me.PTPToolStripMenuItem1.Name = "PTPToolStripMenuItem1"
        resources.ApplyResources(Me.PTPToolStripMenuItem1, "PTPToolStripMenuItem1")
        '
        'LINToolStripMenuItem1
        '
        Me.LINToolStripMenuItem1.Name = "LINToolStripMenuItem1"
        resources.ApplyResources(Me.LINToolStripMenuItem1, "LINToolStripMenuItem1")
        '
        'CIRCToolStripMenuItem1
        '
        Me.CIRCToolStripMenuItem1.Name = "CIRCToolStripMenuItem1"
        resources.ApplyResources(Me.CIRCToolStripMenuItem1, "CIRCToolStripMenuItem1")
        '
        'SPLINEBlockToolStripMenuItem
        '
        Me.SPLINEBlockToolStripMenuItem.Name = "SPLINEBlockToolStripMenuItem"
        resources.ApplyResources(Me.SPLINEBlockToolStripMenuItem, "SPLINEBlockToolStripMenuItem")
        '
        'SPLToolStripMenuItem
        '
        Me.SPLToolStripMenuItem.Name = "SPLToolStripMenuItem"
        resources.ApplyResources(Me.SPLToolStripMenuItem, "SPLToolStripMenuItem")
        '
        'SLINToolStripMenuItem
        '
        Me.SLINToolStripMenuItem.Name = "SLINToolStripMenuItem"
        resources.ApplyResources(Me.SLINToolStripMenuItem, "SLINToolStripMenuItem")
        '
        'SCIRCToolStripMenuItem
        '
        Me.SCIRCToolStripMenuItem.Name = "SCIRCToolStripMenuItem"
        resources.ApplyResources(Me.SCIRCToolStripMenuItem, "SCIRCToolStripMenuItem")
        '
        'BewegungsparameterToolStripMenuItem
        '
        Me.BewegungsparameterToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MomentüberwachungToolStripMenuItem})
        Me.BewegungsparameterToolStripMenuItem.Name = "BewegungsparameterToolStripMenuItem"
        resources.ApplyResources(Me.BewegungsparameterToolStripMenuItem, "BewegungsparameterToolStripMenuItem")
        '
        'MomentüberwachungToolStripMenuItem
        '
        Me.MomentüberwachungToolStripMenuItem.Name = "MomentüberwachungToolStripMenuItem"
        resources.ApplyResources(Me.MomentüberwachungToolStripMenuItem, "MomentüberwachungToolStripMenuItem")
        '
        'LogikToolStripMenuItem
        '
        Me.LogikToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.WAITToolStripMenuItem, Me.WAITFORToolStripMenuItem, Me.OUTToolStripMenuItem, Me.IBUSSegmentAnabkoppelnToolStripMenuItem})
        Me.LogikToolStripMenuItem.Name = "LogikToolStripMenuItem"
        resources.ApplyResources(Me.LogikToolStripMenuItem, "LogikToolStripMenuItem")
        '
        'WAITToolStripMenuItem
        '
        Me.WAITToolStripMenuItem.Name = "WAITToolStripMenuItem"
        resources.ApplyResources(Me.WAITToolStripMenuItem, "WAITToolStripMenuItem")
        '
        'WAITFORToolStripMenuItem
        '
        Me.WAITFORToolStripMenuItem.Name = "WAITFORToolStripMenuItem"
        resources.ApplyResources(Me.WAITFORToolStripMenuItem, "WAITFORToolStripMenuItem")
        '
        'OUTToolStripMenuItem
        '
        Me.OUTToolStripMenuItem.Name = "OUTToolStripMenuItem"
        resources.ApplyResources(Me.OUTToolStripMenuItem, "OUTToolStripMenuItem")
        '
        'IBUSSegmentAnabkoppelnToolStripMenuItem
        '
        Me.IBUSSegmentAnabkoppelnToolStripMenuItem.Name = "IBUSSegmentAnabkoppelnToolStripMenuItem"
        resources.ApplyResources(Me.IBUSSegmentAnabkoppelnToolStripMenuItem, "IBUSSegmentAnabkoppelnToolStripMenuItem")
        '
        'AnalogausgabeToolStripMenuItem
        '
        Me.AnalogausgabeToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.StatischToolStripMenuItem, Me.DynamischToolStripMenuItem})
        Me.AnalogausgabeToolStripMenuItem.Name = "AnalogausgabeToolStripMenuItem"
        resources.ApplyResources(Me.AnalogausgabeToolStripMenuItem, "AnalogausgabeToolStripMenuItem")
        '
        'StatischToolStripMenuItem
        '
        Me.StatischToolStripMenuItem.Name = "StatischToolStripMenuItem"
        resources.ApplyResources(Me.StatischToolStripMenuItem, "StatischToolStripMenuItem")
        '
        'DynamischToolStripMenuItem
        '
        Me.DynamischToolStripMenuItem.Name = "DynamischToolStripMenuItem"
        resources.ApplyResources(Me.DynamischToolStripMenuItem, "DynamischToolStripMenuItem")
        '
        'KommentarToolStripMenuItem
        '
        Me.KommentarToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NormalToolStripMenuItem, Me.StempelToolStripMenuItem})
        Me.KommentarToolStripMenuItem.Name = "KommentarToolStripMenuItem"
        resources.ApplyResources(Me.KommentarToolStripMenuItem, "KommentarToolStripMenuItem")
        '
        'NormalToolStripMenuItem
        '
        Me.NormalToolStripMenuItem.Name = "NormalToolStripMenuItem"
        resources.ApplyResources(Me.NormalToolStripMenuItem, "NormalToolStripMenuItem")
        '
        'StempelToolStripMenuItem
        '
        Me.StempelToolStripMenuItem.Name = "StempelToolStripMenuItem"
        resources.ApplyResources(Me.StempelToolStripMenuItem, "StempelToolStripMenuItem")
        '
        'KRCTechnologieToolStripMenuItem
        '
        Me.KRCTechnologieToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ArcTechDigitalToolStripMenuItem})
        Me.KRCTechnologieToolStripMenuItem.Name = "KRCTechnologieToolStripMenuItem"
        resources.ApplyResources(Me.KRCTechnologieToolStripMenuItem, "KRCTechnologieToolStripMenuItem")
        '
        'ArcTechDigitalToolStripMenuItem
        '
        Me.ArcTechDigitalToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ArcOnToolStripMenuItem, Me.ArcSwitchToolStripMenuItem, Me.ArcOffToolStripMenuItem})
        Me.ArcTechDigitalToolStripMenuItem.Name = "ArcTechDigitalToolStripMenuItem"
        resources.ApplyResources(Me.ArcTechDigitalToolStripMenuItem, "ArcTechDigitalToolStripMenuItem")
        '
        'ArcOnToolStripMenuItem
        '
        Me.ArcOnToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.PTPA20ToolStripMenuItem, Me.LINA20ToolStripMenuItem, Me.CIRCA20ToolStripMenuItem})
        Me.ArcOnToolStripMenuItem.Name = "ArcOnToolStripMenuItem"
        resources.ApplyResources(Me.ArcOnToolStripMenuItem, "ArcOnToolStripMenuItem")
        '
        'PTPA20ToolStripMenuItem
        '
        Me.PTPA20ToolStripMenuItem.Name = "PTPA20ToolStripMenuItem"
        resources.ApplyResources(Me.PTPA20ToolStripMenuItem, "PTPA20ToolStripMenuItem")
        '
        'LINA20ToolStripMenuItem
        '
        Me.LINA20ToolStripMenuItem.Name = "LINA20ToolStripMenuItem"
        resources.ApplyResources(Me.LINA20ToolStripMenuItem, "LINA20ToolStripMenuItem")
        '
        'CIRCA20ToolStripMenuItem
        '
        Me.CIRCA20ToolStripMenuItem.Name = "CIRCA20ToolStripMenuItem"
        resources.ApplyResources(Me.CIRCA20ToolStripMenuItem, "CIRCA20ToolStripMenuItem")
        '
        'ArcSwitchToolStripMenuItem
        '
        Me.ArcSwitchToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.LINA20SwToolStripMenuItem, Me.CIRCA20SwToolStripMenuItem})
        Me.ArcSwitchToolStripMenuItem.Name = "ArcSwitchToolStripMenuItem"
        resources.ApplyResources(Me.ArcSwitchToolStripMenuItem, "ArcSwitchToolStripMenuItem")
        '
        'LINA20SwToolStripMenuItem
        '
        Me.LINA20SwToolStripMenuItem.Name = "LINA20SwToolStripMenuItem"
        resources.ApplyResources(Me.LINA20SwToolStripMenuItem, "LINA20SwToolStripMenuItem")
        '
        'CIRCA20SwToolStripMenuItem
        '
        Me.CIRCA20SwToolStripMenuItem.Name = "CIRCA20SwToolStripMenuItem"
        resources.ApplyResources(Me.CIRCA20SwToolStripMenuItem, "CIRCA20SwToolStripMenuItem")
        '
        'ArcOffToolStripMenuItem
        '
        Me.ArcOffToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.LINA20OffToolStripMenuItem, Me.CIRCA20OffToolStripMenuItem})
        Me.ArcOffToolStripMenuItem.Name = "ArcOffToolStripMenuItem"
        resources.ApplyResources(Me.ArcOffToolStripMenuItem, "ArcOffToolStripMenuItem")
        '
        'LINA20OffToolStripMenuItem
        '
        Me.LINA20OffToolStripMenuItem.Name = "LINA20OffToolStripMenuItem"
        resources.ApplyResources(Me.LINA20OffToolStripMenuItem, "LINA20OffToolStripMenuItem")
        '
        'CIRCA20OffToolStripMenuItem
        '
        Me.CIRCA20OffToolStripMenuItem.Name = "CIRCA20OffToolStripMenuItem"
        resources.ApplyResources(Me.CIRCA20OffToolStripMenuItem, "CIRCA20OffToolStripMenuItem")
        '
        'ToolsMenu
        '
        Me.ToolsMenu.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.EditorToolStripMenuItem, Me.LangtexteToolStripMenuItem, Me.SpsBausteineÖffnenToolStripMenuItem, Me.UserIniFilesToolStripMenuItem, Me.ArgnamedtWählenVFANUCToolStripMenuItem, Me.E1KalibrierungToolStripMenuItem, Me.AllesÜbersetzenToolStripMenuItem1, Me.BewegungUmdrehenToolStripMenuItem, Me.AutoTestToolStripMenuItem, Me.BaseToolVerschiebungToolStripMenuItem, Me.VisualisierungToolStripMenuItem, Me.ProzesspunkteKopierenToolStripMenuItem, Me.IOReflisteToolStripMenuItem, Me.MakroReflisteToolStripMenuItem, Me.UpReflisteToolStripMenuItem, Me.RepairDownloadToolStripMenuItem, Me.PunkteBereinigenToolStripMenuItem, Me.FanucPunkteNummerierenToolStripMenuItem})
        Me.ToolsMenu.Name = "ToolsMenu"
        resources.ApplyResources(Me.ToolsMenu, "ToolsMenu")
        '
        'EditorToolStripMenuItem
        '
        Me.EditorToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.LizenzdatenToolStripMenuItem1, Me.LizenzdateiWählenToolStripMenuItem1, Me.LizenzPrüfenToolStripMenuItem, Me.EinstellungenToolStripMenuItem})
        Me.EditorToolStripMenuItem.Name = "EditorToolStripMenuItem"
        resources.ApplyResources(Me.EditorToolStripMenuItem, "EditorToolStripMenuItem")
        '
        'LizenzdatenToolStripMenuItem1
        '
        Me.LizenzdatenToolStripMenuItem1.Name = "LizenzdatenToolStripMenuItem1"
        resources.ApplyResources(Me.LizenzdatenToolStripMenuItem1, "LizenzdatenToolStripMenuItem1")
        '
        'LizenzdateiWählenToolStripMenuItem1
        '
        Me.LizenzdateiWählenToolStripMenuItem1.Name = "LizenzdateiWählenToolStripMenuItem1"
        resources.ApplyResources(Me.LizenzdateiWählenToolStripMenuItem1, "LizenzdateiWählenToolStripMenuItem1")
        '
        'LizenzPrüfenToolStripMenuItem
        '
        Me.LizenzPrüfenToolStripMenuItem.Name = "LizenzPrüfenToolStripMenuItem"
        resources.ApplyResources(Me.LizenzPrüfenToolStripMenuItem, "LizenzPrüfenToolStripMenuItem")
        '
        'EinstellungenToolStripMenuItem
        '
        Me.EinstellungenToolStripMenuItem.Name = "EinstellungenToolStripMenuItem"
        resources.ApplyResources(Me.EinstellungenToolStripMenuItem, "EinstellungenToolStripMenuItem")
        '
        'LangtexteToolStripMenuItem
        '
        Me.LangtexteToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.QuelleÄndernToolStripMenuItem1, Me.QuelleErneutLadenToolStripMenuItem, Me.HinzufügenToolStripMenuItem, Me.ExportierenToolStripMenuItem, Me.QuelleÖffnenToolStripMenuItem, Me.QuelleExternÖffnenMitToolStripMenuItem})
        resources.ApplyResources(Me.LangtexteToolStripMenuItem, "LangtexteToolStripMenuItem")
        Me.LangtexteToolStripMenuItem.Name = "LangtexteToolStripMenuItem"
        '
        'QuelleÄndernToolStripMenuItem1
        '
        Me.QuelleÄndernToolStripMenuItem1.Name = "QuelleÄndernToolStripMenuItem1"
        resources.ApplyResources(Me.QuelleÄndernToolStripMenuItem1, "QuelleÄndernToolStripMenuItem1")
        '
        'QuelleErneutLadenToolStripMenuItem
        '
        Me.QuelleErneutLadenToolStripMenuItem.Name = "QuelleErneutLadenToolStripMenuItem"
        resources.ApplyResources(Me.QuelleErneutLadenToolStripMenuItem, "QuelleErneutLadenToolStripMenuItem")
        '
        'HinzufügenToolStripMenuItem
        '
        Me.HinzufügenToolStripMenuItem.Name = "HinzufügenToolStripMenuItem"
        resources.ApplyResources(Me.HinzufügenToolStripMenuItem, "HinzufügenToolStripMenuItem")
        '
        'ExportierenToolStripMenuItem
        '
        Me.ExportierenToolStripMenuItem.Name = "ExportierenToolStripMenuItem"
        resources.ApplyResources(Me.ExportierenToolStripMenuItem, "ExportierenToolStripMenuItem")
        '
        'QuelleÖffnenToolStripMenuItem
        '
        Me.QuelleÖffnenToolStripMenuItem.Name = "QuelleÖffnenToolStripMenuItem"
        resources.ApplyResources(Me.QuelleÖffnenToolStripMenuItem, "QuelleÖffnenToolStripMenuItem")
        '
        'QuelleExternÖffnenMitToolStripMenuItem
        '
        Me.QuelleExternÖffnenMitToolStripMenuItem.Name = "QuelleExternÖffnenMitToolStripMenuItem"
        resources.ApplyResources(Me.QuelleExternÖffnenMitToolStripMenuItem, "QuelleExternÖffnenMitToolStripMenuItem")
        '
        'SpsBausteineÖffnenToolStripMenuItem
        '
        Me.SpsBausteineÖffnenToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.QuelleÄndernToolStripMenuItem, Me.BausteineEditierenToolStripMenuItem, Me.QuelleÄndernVFANUCToolStripMenuItem, Me.BausteineEditierenVFANUCToolStripMenuItem})
        Me.SpsBausteineÖffnenToolStripMenuItem.Name = "SpsBausteineÖffnenToolStripMenuItem"
        resources.ApplyResources(Me.SpsBausteineÖffnenToolStripMenuItem, "SpsBausteineÖffnenToolStripMenuItem")
        '
        'QuelleÄndernToolStripMenuItem
        '
        Me.QuelleÄndernToolStripMenuItem.Name = "QuelleÄndernToolStripMenuItem"
        resources.ApplyResources(Me.QuelleÄndernToolStripMenuItem, "QuelleÄndernToolStripMenuItem")
        '
        'BausteineEditierenToolStripMenuItem
        '
        Me.BausteineEditierenToolStripMenuItem.Name = "BausteineEditierenToolStripMenuItem"
        resources.ApplyResources(Me.BausteineEditierenToolStripMenuItem, "BausteineEditierenToolStripMenuItem")
        '
        'QuelleÄndernVFANUCToolStripMenuItem
        '
        Me.QuelleÄndernVFANUCToolStripMenuItem.Name = "QuelleÄndernVFANUCToolStripMenuItem"
        resources.ApplyResources(Me.QuelleÄndernVFANUCToolStripMenuItem, "QuelleÄndernVFANUCToolStripMenuItem")
        '
        'BausteineEditierenVFANUCToolStripMenuItem
        '
        Me.BausteineEditierenVFANUCToolStripMenuItem.Name = "BausteineEditierenVFANUCToolStripMenuItem"
        resources.ApplyResources(Me.BausteineEditierenVFANUCToolStripMenuItem, "BausteineEditierenVFANUCToolStripMenuItem")
        '
        'UserIniFilesToolStripMenuItem
        '
        Me.UserIniFilesToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.UserIniFile7ParameterToolStripMenuItem, Me.UserIniFile10ParameterToolStripMenuItem, Me.MakroUserRIniFile10ParameterToolStripMenuItem, Me.MakroUserSIniFile10ParameterToolStripMenuItem})
        Me.UserIniFilesToolStripMenuItem.Name = "UserIniFilesToolStripMenuItem"
        resources.ApplyResources(Me.UserIniFilesToolStripMenuItem, "UserIniFilesToolStripMenuItem")
        '
        'UserIniFile7ParameterToolStripMenuItem
        '
        Me.UserIniFile7ParameterToolStripMenuItem.Name = "UserIniFile7ParameterToolStripMenuItem"
        resources.ApplyResources(Me.UserIniFile7ParameterToolStripMenuItem, "UserIniFile7ParameterToolStripMenuItem")
        '
        'UserIniFile10ParameterToolStripMenuItem
        '
        Me.UserIniFile10ParameterToolStripMenuItem.Name = "UserIniFile10ParameterToolStripMenuItem"
        resources.ApplyResources(Me.UserIniFile10ParameterToolStripMenuItem, "UserIniFile10ParameterToolStripMenuItem")
        '
        'MakroUserRIniFile10ParameterToolStripMenuItem
        '
        Me.MakroUserRIniFile10ParameterToolStripMenuItem.Name = "MakroUserRIniFile10ParameterToolStripMenuItem"
        resources.ApplyResources(Me.MakroUserRIniFile10ParameterToolStripMenuItem, "MakroUserRIniFile10ParameterToolStripMenuItem")
        '
        'MakroUserSIniFile10ParameterToolStripMenuItem
        '
        Me.MakroUserSIniFile10ParameterToolStripMenuItem.Name = "MakroUserSIniFile10ParameterToolStripMenuItem"
        resources.ApplyResources(Me.MakroUserSIniFile10ParameterToolStripMenuItem, "MakroUserSIniFile10ParameterToolStripMenuItem")
        '
        'ArgnamedtWählenVFANUCToolStripMenuItem
        '
        Me.ArgnamedtWählenVFANUCToolStripMenuItem.Name = "ArgnamedtWählenVFANUCToolStripMenuItem"
        resources.ApplyResources(Me.ArgnamedtWählenVFANUCToolStripMenuItem, "ArgnamedtWählenVFANUCToolStripMenuItem")
        '
        'E1KalibrierungToolStripMenuItem
        '
        Me.E1KalibrierungToolStripMenuItem.Name = "E1KalibrierungToolStripMenuItem"
        resources.ApplyResources(Me.E1KalibrierungToolStripMenuItem, "E1KalibrierungToolStripMenuItem")
        '
        'AllesÜbersetzenToolStripMenuItem1
        '
        Me.AllesÜbersetzenToolStripMenuItem1.Name = "AllesÜbersetzenToolStripMenuItem1"
        resources.ApplyResources(Me.AllesÜbersetzenToolStripMenuItem1, "AllesÜbersetzenToolStripMenuItem1")
        '
        'BewegungUmdrehenToolStripMenuItem
        '
        Me.BewegungUmdrehenToolStripMenuItem.Name = "BewegungUmdrehenToolStripMenuItem"
        resources.ApplyResources(Me.BewegungUmdrehenToolStripMenuItem, "BewegungUmdrehenToolStripMenuItem")
        '
        'AutoTestToolStripMenuItem
        '
        Me.AutoTestToolStripMenuItem.Name = "AutoTestToolStripMenuItem"
        resources.ApplyResources(Me.AutoTestToolStripMenuItem, "AutoTestToolStripMenuItem")
        '
        'BaseToolVerschiebungToolStripMenuItem
        '
        Me.BaseToolVerschiebungToolStripMenuItem.Name = "BaseToolVerschiebungToolStripMenuItem"
        resources.ApplyResources(Me.BaseToolVerschiebungToolStripMenuItem, "BaseToolVerschiebungToolStripMenuItem")
        '
        'VisualisierungToolStripMenuItem
        '
        resources.ApplyResources(Me.VisualisierungToolStripMenuItem, "VisualisierungToolStripMenuItem")
        Me.VisualisierungToolStripMenuItem.Name = "VisualisierungToolStripMenuItem"
        '
        'ProzesspunkteKopierenToolStripMenuItem
        '
        Me.ProzesspunkteKopierenToolStripMenuItem.Name = "ProzesspunkteKopierenToolStripMenuItem"
        resources.ApplyResources(Me.ProzesspunkteKopierenToolStripMenuItem, "ProzesspunkteKopierenToolStripMenuItem")
        '
        'IOReflisteToolStripMenuItem
        '
        Me.IOReflisteToolStripMenuItem.Name = "IOReflisteToolStripMenuItem"
        resources.ApplyResources(Me.IOReflisteToolStripMenuItem, "IOReflisteToolStripMenuItem")
        '
        'MakroReflisteToolStripMenuItem
        '
        Me.MakroReflisteToolStripMenuItem.Name = "MakroReflisteToolStripMenuItem"
        resources.ApplyResources(Me.MakroReflisteToolStripMenuItem, "MakroReflisteToolStripMenuItem")
        '
        'UpReflisteToolStripMenuItem
        '
        Me.UpReflisteToolStripMenuItem.Name = "UpReflisteToolStripMenuItem"
        resources.ApplyResources(Me.UpReflisteToolStripMenuItem, "UpReflisteToolStripMenuItem")
        '
        'RepairDownloadToolStripMenuItem
        '
        Me.RepairDownloadToolStripMenuItem.Name = "RepairDownloadToolStripMenuItem"
        resources.ApplyResources(Me.RepairDownloadToolStripMenuItem, "RepairDownloadToolStripMenuItem")
        '
        'PunkteBereinigenToolStripMenuItem
        '
        Me.PunkteBereinigenToolStripMenuItem.Name = "PunkteBereinigenToolStripMenuItem"
        resources.ApplyResources(Me.PunkteBereinigenToolStripMenuItem, "PunkteBereinigenToolStripMenuItem")
        '
        'FanucPunkteNummerierenToolStripMenuItem
        '
        Me.FanucPunkteNummerierenToolStripMenuItem.Name = "FanucPunkteNummerierenToolStripMenuItem"
        resources.ApplyResources(Me.FanucPunkteNummerierenToolStripMenuItem, "FanucPunkteNummerierenToolStripMenuItem")
        '
        'WindowsMenu
        '
        Me.WindowsMenu.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CascadeToolStripMenuItem, Me.TileVerticalToolStripMenuItem, Me.TileHorizontalToolStripMenuItem, Me.CloseAllToolStripMenuItem})
        Me.WindowsMenu.Name = "WindowsMenu"
        resources.ApplyResources(Me.WindowsMenu, "WindowsMenu")
        '
        'CascadeToolStripMenuItem
        '
        resources.ApplyResources(Me.CascadeToolStripMenuItem, "CascadeToolStripMenuItem")
        Me.CascadeToolStripMenuItem.Name = "CascadeToolStripMenuItem"
        '
        'TileVerticalToolStripMenuItem
        '
        resources.ApplyResources(Me.TileVerticalToolStripMenuItem, "TileVerticalToolStripMenuItem")
        Me.TileVerticalToolStripMenuItem.Name = "TileVerticalToolStripMenuItem"
        '
        'TileHorizontalToolStripMenuItem
        '
        resources.ApplyResources(Me.TileHorizontalToolStripMenuItem, "TileHorizontalToolStripMenuItem")
        Me.TileHorizontalToolStripMenuItem.Name = "TileHorizontalToolStripMenuItem"
        '
        'CloseAllToolStripMenuItem
        '
        resources.ApplyResources(Me.CloseAllToolStripMenuItem, "CloseAllToolStripMenuItem")
        Me.CloseAllToolStripMenuItem.Name = "CloseAllToolStripMenuItem"
        '
        'HelpMenu
        '
        Me.HelpMenu.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ContentsToolStripMenuItem, Me.BedienungsanleitungToolStripMenuItem, Me.AnleitungToolBaseUmrechnungToolStripMenuItem, Me.ABBRapidDokuToolStripMenuItem, Me.ToolStripSeparator8, Me.AboutToolStripMenuItem})
        Me.HelpMenu.Name = "HelpMenu"
        resources.ApplyResources(Me.HelpMenu, "HelpMenu")
        '
        'ContentsToolStripMenuItem
        '
        Me.ContentsToolStripMenuItem.Name = "ContentsToolStripMenuItem"
        resources.ApplyResources(Me.ContentsToolStripMenuItem, "ContentsToolStripMenuItem")
        '
        'BedienungsanleitungToolStripMenuItem
        '
        Me.BedienungsanleitungToolStripMenuItem.Name = "BedienungsanleitungToolStripMenuItem"
        resources.ApplyResources(Me.BedienungsanleitungToolStripMenuItem, "BedienungsanleitungToolStripMenuItem")
        '
        'AnleitungToolBaseUmrechnungToolStripMenuItem
        '
        Me.AnleitungToolBaseUmrechnungToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.VKRCToolStripMenuItem, Me.FANUCToolStripMenuItem})
        Me.AnleitungToolBaseUmrechnungToolStripMenuItem.Name = "AnleitungToolBaseUmrechnungToolStripMenuItem"
        resources.ApplyResources(Me.AnleitungToolBaseUmrechnungToolStripMenuItem, "AnleitungToolBaseUmrechnungToolStripMenuItem")
        '
        'VKRCToolStripMenuItem
        '
        Me.VKRCToolStripMenuItem.Name = "VKRCToolStripMenuItem"
        resources.ApplyResources(Me.VKRCToolStripMenuItem, "VKRCToolStripMenuItem")
        '
        'FANUCToolStripMenuItem
        '
        Me.FANUCToolStripMenuItem.Name = "FANUCToolStripMenuItem"
        resources.ApplyResources(Me.FANUCToolStripMenuItem, "FANUCToolStripMenuItem")
        '
        'ABBRapidDokuToolStripMenuItem
        '
        Me.ABBRapidDokuToolStripMenuItem.Name = "ABBRapidDokuToolStripMenuItem"
        resources.ApplyResources(Me.ABBRapidDokuToolStripMenuItem, "ABBRapidDokuToolStripMenuItem")
        '
        'ToolStripSeparator8
        '
        Me.ToolStripSeparator8.Name = "ToolStripSeparator8"
        resources.ApplyResources(Me.ToolStripSeparator8, "ToolStripSeparator8")
        '
        'AboutToolStripMenuItem
        '
        Me.AboutToolStripMenuItem.Name = "AboutToolStripMenuItem"
        resources.ApplyResources(Me.AboutToolStripMenuItem, "AboutToolStripMenuItem")
        '
        'ToolS
        '
        Me.ToolS.AllowDrop = True
        Me.ToolS.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.BtEntpacken, Me.SaveFileToolStripButton, Me.BtSchliessen, Me.ToolStripSeparator1, Me.BtPrint, Me.BtPrintPreview, Me.ToolStripSeparator2, Me.btRueckgaengig, Me.btWiederholen, Me.BtCut, Me.BtCopy, Me.BtPaste, Me.BtSearch, Me.BtZurueck, Me.BtVorw, Me.ToolStripSeparator10, Me.BtAllesUebersetzen, Me.BtUebersetzenLang, Me.BtDirektuebersetzen, Me.BtEditorZwei, Me.BtEdit2Sync, Me.BtToolBox, Me.BtInsertUnits, Me.BtAddUnits, Me.BtLastCommand, Me.ToolStripButton1, Me.ToolStripSeparator11, Me.BtHelp})
        resources.ApplyResources(Me.ToolS, "ToolS")
        Me.ToolS.Name = "ToolS"
        Me.ToolS.Stretch = True
        '
        'BtEntpacken
        '
        Me.BtEntpacken.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.BtEntpacken, "BtEntpacken")
        Me.BtEntpacken.Name = "BtEntpacken"
        '
        'SaveFileToolStripButton
        '
        Me.SaveFileToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.SaveFileToolStripButton, "SaveFileToolStripButton")
        Me.SaveFileToolStripButton.Name = "SaveFileToolStripButton"
        '
        'BtSchliessen
        '
        Me.BtSchliessen.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.BtSchliessen, "BtSchliessen")
        Me.BtSchliessen.Name = "BtSchliessen"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        resources.ApplyResources(Me.ToolStripSeparator1, "ToolStripSeparator1")
        '
        'BtPrint
        '
        Me.BtPrint.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.BtPrint, "BtPrint")
        Me.BtPrint.Name = "BtPrint"
        '
        'BtPrintPreview
        '
        Me.BtPrintPreview.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.BtPrintPreview, "BtPrintPreview")
        Me.BtPrintPreview.Name = "BtPrintPreview"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        resources.ApplyResources(Me.ToolStripSeparator2, "ToolStripSeparator2")
        '
        'btRueckgaengig
        '
        Me.btRueckgaengig.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.btRueckgaengig, "btRueckgaengig")
        Me.btRueckgaengig.Name = "btRueckgaengig"
        '
        'btWiederholen
        '
        Me.btWiederholen.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.btWiederholen, "btWiederholen")
        Me.btWiederholen.Name = "btWiederholen"
        '
        'BtCut
        '
        Me.BtCut.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.BtCut, "BtCut")
        Me.BtCut.Name = "BtCut"
        '
        'BtCopy
        '
        Me.BtCopy.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.BtCopy, "BtCopy")
        Me.BtCopy.Name = "BtCopy"
        '
        'BtPaste
        '
        Me.BtPaste.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.BtPaste, "BtPaste")
        Me.BtPaste.Name = "BtPaste"
        '
        'BtSearch
        '
        Me.BtSearch.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.BtSearch, "BtSearch")
        Me.BtSearch.Name = "BtSearch"
        '
        'BtZurueck
        '
        Me.BtZurueck.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.BtZurueck, "BtZurueck")
        Me.BtZurueck.Name = "BtZurueck"
        '
        'BtVorw
        '
        Me.BtVorw.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.BtVorw, "BtVorw")
        Me.BtVorw.Name = "BtVorw"
        '
        'ToolStripSeparator10
        '
        Me.ToolStripSeparator10.Name = "ToolStripSeparator10"
        resources.ApplyResources(Me.ToolStripSeparator10, "ToolStripSeparator10")
        '
        'BtAllesUebersetzen
        '
        Me.BtAllesUebersetzen.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.BtAllesUebersetzen, "BtAllesUebersetzen")
        Me.BtAllesUebersetzen.Name = "BtAllesUebersetzen"
        '
        'BtUebersetzenLang
        '
        Me.BtUebersetzenLang.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.BtUebersetzenLang, "BtUebersetzenLang")
        Me.BtUebersetzenLang.Name = "BtUebersetzenLang"
        '
        'BtDirektuebersetzen
        '
        Me.BtDirektuebersetzen.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.BtDirektuebersetzen, "BtDirektuebersetzen")
        Me.BtDirektuebersetzen.Name = "BtDirektuebersetzen"
        '
        'BtEditorZwei
        '
        Me.BtEditorZwei.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.BtEditorZwei, "BtEditorZwei")
        Me.BtEditorZwei.Name = "BtEditorZwei"
        '
        'BtEdit2Sync
        '
        Me.BtEdit2Sync.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.BtEdit2Sync, "BtEdit2Sync")
        Me.BtEdit2Sync.Name = "BtEdit2Sync"
        '
        'BtToolBox
        '
        Me.BtToolBox.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.BtToolBox, "BtToolBox")
        Me.BtToolBox.Name = "BtToolBox"
        '
        'BtInsertUnits
        '
        Me.BtInsertUnits.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.BtInsertUnits, "BtInsertUnits")
        Me.BtInsertUnits.Name = "BtInsertUnits"
        '
        'BtAddUnits
        '
        Me.BtAddUnits.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.BtAddUnits, "BtAddUnits")
        Me.BtAddUnits.Name = "BtAddUnits"
        '
        'BtLastCommand
        '
        Me.BtLastCommand.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.BtLastCommand, "BtLastCommand")
        Me.BtLastCommand.Name = "BtLastCommand"
        '
        'ToolStripSeparator11
        '
        Me.ToolStripSeparator11.Name = "ToolStripSeparator11"
        resources.ApplyResources(Me.ToolStripSeparator11, "ToolStripSeparator11")
        '
        'BtHelp
        '
        Me.BtHelp.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.BtHelp, "BtHelp")
        Me.BtHelp.Name = "BtHelp"
        '
        'StatusStrip
        '
        Me.StatusStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripStatusLabel, Me.ToolStripLangtext, Me.ToolStripStatusCursorPos})
        resources.ApplyResources(Me.StatusStrip, "StatusStrip")
        Me.StatusStrip.Name = "StatusStrip"
        '
        'ToolStripStatusLabel
        '
        Me.ToolStripStatusLabel.Name = "ToolStripStatusLabel"
        resources.ApplyResources(Me.ToolStripStatusLabel, "ToolStripStatusLabel")
        '
        'ToolStripLangtext
        '
        Me.ToolStripLangtext.Name = "ToolStripLangtext"
        resources.ApplyResources(Me.ToolStripLangtext, "ToolStripLangtext")
        '
        'ToolStripStatusCursorPos
        '
        Me.ToolStripStatusCursorPos.Name = "ToolStripStatusCursorPos"
        resources.ApplyResources(Me.ToolStripStatusCursorPos, "ToolStripStatusCursorPos")
        Me.ToolStripStatusCursorPos.Spring = True
        '
        'Timer1
        '
        Me.Timer1.Enabled = True
        Me.Timer1.Interval = 2000
        '
        'PrintDialog1
        '
        Me.PrintDialog1.UseEXDialog = True
        '
        'PrintPreviewDialog1
        '
        resources.ApplyResources(Me.PrintPreviewDialog1, "PrintPreviewDialog1")
        Me.PrintPreviewDialog1.Name = "PrintPreviewDialog1"
        '
        'ToolStripButton1
        '
        Me.ToolStripButton1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.ToolStripButton1, "ToolStripButton1")
        Me.ToolStripButton1.Name = "ToolStripButton1"
        '
        'MDIParent1
        '
        Me.AllowDrop = True
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.ToolS)
        Me.Controls.Add(Me.MenuStrip)
        Me.Controls.Add(Me.StatusStrip)
        Me.IsMdiContainer = True
        Me.MainMenuStrip = Me.MenuStrip
        Me.Name = "MDIParent1"
        Me.MenuStrip.ResumeLayout(False)
        Me.MenuStrip.PerformLayout()
        Me.ToolS.ResumeLayout(False)
        Me.ToolS.PerformLayout()
        Me.StatusStrip.ResumeLayout(False)
        Me.StatusStrip.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
