Namespace My.Resources
    
    '''<summary>
    '''  Eine stark typisierte Ressourcenklasse zum Suchen von lokalisierten Zeichenfolgen usw.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),  _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()>  _
    Public Module Resources
        
        Private resourceMan As Global.System.Resources.ResourceManager
        
        Private resourceCulture As Global.System.Globalization.CultureInfo
        
        '''<summary>
        '''  Gibt die zwischengespeicherte ResourceManager-Instanz zurück, die von dieser Klasse verwendet wird.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("MDIIxrario.Resources", GetType(Resources).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property
        
        '''<summary>
        '''  Überschreibt die CurrentUICulture-Eigenschaft des aktuellen Threads für alle
        '''  Ressourcenzuordnungen, die diese stark typisierte Ressourcenklasse verwenden.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
                resourceCulture = value
            End Set
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap.
        '''</summary>
        Public ReadOnly Property _35FLOPPY() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_35FLOPPY", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge.
        '''</summary>
        Public ReadOnly Property CBTSysFile() As String
            Get
                Return ResourceManager.GetString("CBTSysFile", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge.
        '''</summary>
        Public ReadOnly Property CBTSysFile1() As String
            Get
                Return ResourceManager.GetString("CBTSysFile1", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge.
        '''</summary>
        Public ReadOnly Property CBTSysFile2() As String
            Get
                Return ResourceManager.GetString("CBTSysFile2", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge.
        '''</summary>
        Public ReadOnly Property CBTSysFile3() As String
            Get
                Return ResourceManager.GetString("CBTSysFile3", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap.
        '''</summary>
        Public ReadOnly Property CLSDFOLD() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("CLSDFOLD", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge.
        '''</summary>
        Public ReadOnly Property CUEmptyRow() As String
            Get
                Return ResourceManager.GetString("CUEmptyRow", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge.
        '''</summary>
        Public ReadOnly Property CUInvalidValues() As String
            Get
                Return ResourceManager.GetString("CUInvalidValues", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge.
        '''</summary>
        Public ReadOnly Property CUNoData() As String
            Get
                Return ResourceManager.GetString("CUNoData", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge.
        '''</summary>
        Public ReadOnly Property DFNoCoord() As String
            Get
                Return ResourceManager.GetString("DFNoCoord", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge.
        '''</summary>
        Public ReadOnly Property DFParaNotFound() As String
            Get
                Return ResourceManager.GetString("DFParaNotFound", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge.
        '''</summary>
        Public ReadOnly Property DFParaorZp() As String
            Get
                Return ResourceManager.GetString("DFParaorZp", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge.
        '''</summary>
        Public ReadOnly Property DLCDatenAendern() As String
            Get
                Return ResourceManager.GetString("DLCDatenAendern", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge.
        '''</summary>
        Public ReadOnly Property DLCDatenErsetzen() As String
            Get
                Return ResourceManager.GetString("DLCDatenErsetzen", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge.
        '''</summary>
        Public ReadOnly Property DLCDatenKopieren() As String
            Get
                Return ResourceManager.GetString("DLCDatenKopieren", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge.
        '''</summary>
        Public ReadOnly Property DLCListFehler1() As String
            Get
                Return ResourceManager.GetString("DLCListFehler1", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge.
        '''</summary>
        Public ReadOnly Property DLCListFehler2() As String
            Get
                Return ResourceManager.GetString("DLCListFehler2", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap.
        '''</summary>
        Public ReadOnly Property DOC() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("DOC", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge.
        '''</summary>
        Public ReadOnly Property EAContent() As String
            Get
                Return ResourceManager.GetString("EAContent", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge.
        '''</summary>
        Public ReadOnly Property EACreateTitle() As String
            Get
                Return ResourceManager.GetString("EACreateTitle", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge.
        '''</summary>
        Public ReadOnly Property EAOverview() As String
            Get
                Return ResourceManager.GetString("EAOverview", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge.
        '''</summary>
        Public ReadOnly Property EAWordErr() As String
            Get
                Return ResourceManager.GetString("EAWordErr", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge.
        '''</summary>
        Public ReadOnly Property EAWordStartErr() As String
            Get
                Return ResourceManager.GetString("EAWordStartErr", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge.
        '''</summary>
        Public ReadOnly Property EBAllesUebersetzen() As String
            Get
                Return ResourceManager.GetString("EBAllesUebersetzen", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge.
        '''</summary>
        Public ReadOnly Property EBAusschneiden() As String
            Get
                Return ResourceManager.GetString("EBAusschneiden", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge.
        '''</summary>
        Public ReadOnly Property EBEinfuegen() As String
            Get
                Return ResourceManager.GetString("EBEinfuegen", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge.
        '''</summary>
        Public ReadOnly Property EBFbOnlNo1() As String
            Get
                Return ResourceManager.GetString("EBFbOnlNo1", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge.
        '''</summary>
        Public ReadOnly Property EBFbOnlNo2() As String
            Get
                Return ResourceManager.GetString("EBFbOnlNo2", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge.
        '''</summary>
        Public ReadOnly Property EBFileSaveErr() As String
            Get
                Return ResourceManager.GetString("EBFileSaveErr", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge.
        '''</summary>
        Public ReadOnly Property EBFileSaveErr1() As String
            Get
                Return ResourceManager.GetString("EBFileSaveErr1", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge.
        '''</summary>
        Public ReadOnly Property EBFileSaveErr2() As String
            Get
                Return ResourceManager.GetString("EBFileSaveErr2", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge.
        '''</summary>
        Public ReadOnly Property EBFileSaveTitle() As String
            Get
                Return ResourceManager.GetString("EBFileSaveTitle", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge.
        '''</summary>
        Public ReadOnly Property EBKopieren() As String
            Get
                Return ResourceManager.GetString("EBKopieren", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge.
        '''</summary>
        Public ReadOnly Property EBLoeschen() As String
            Get
                Return ResourceManager.GetString("EBLoeschen", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge.
        '''</summary>
        Public ReadOnly Property EBNoComment() As String
            Get
                Return ResourceManager.GetString("EBNoComment", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge.
        '''</summary>
        Public ReadOnly Property EBNoLangtext() As String
            Get
                Return ResourceManager.GetString("EBNoLangtext", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge.
        '''</summary>
        Public ReadOnly Property EBReady() As String
            Get
                Return ResourceManager.GetString("EBReady", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge.
        '''</summary>
        Public ReadOnly Property EBSuchen() As String
            Get
                Return ResourceManager.GetString("EBSuchen", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge.
        '''</summary>
        Public ReadOnly Property ECAtRow() As String
            Get
                Return ResourceManager.GetString("ECAtRow", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap.
        '''</summary>
        Public ReadOnly Property EXE() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("EXE", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap.
        '''</summary>
        Public ReadOnly Property FOLGE() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("FOLGE", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge.
        '''</summary>
        Public ReadOnly Property FTBAendern() As String
            Get
                Return ResourceManager.GetString("FTBAendern", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge.
        '''</summary>
        Public ReadOnly Property FTBDatOrder1() As String
            Get
                Return ResourceManager.GetString("FTBDatOrder1", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge.
        '''</summary>
        Public ReadOnly Property FTBDatOrder2() As String
            Get
                Return ResourceManager.GetString("FTBDatOrder2", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge.
        '''</summary>
        Public ReadOnly Property FTBDatOrder3() As String
            Get
                Return ResourceManager.GetString("FTBDatOrder3", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge.
        '''</summary>
        Public ReadOnly Property FTBDelErr() As String
            Get
                Return ResourceManager.GetString("FTBDelErr", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge.
        '''</summary>
        Public ReadOnly Property FTBDeleted() As String
            Get
                Return ResourceManager.GetString("FTBDeleted", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge.
        '''</summary>
        Public ReadOnly Property FTBDelFirstMov() As String
            Get
                Return ResourceManager.GetString("FTBDelFirstMov", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge.
        '''</summary>
        Public ReadOnly Property FTBDelFolgestart() As String
            Get
                Return ResourceManager.GetString("FTBDelFolgestart", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge.
        '''</summary>
        Public ReadOnly Property FTBDelMovComment1() As String
            Get
                Return ResourceManager.GetString("FTBDelMovComment1", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge.
        '''</summary>
        Public ReadOnly Property FTBDelMovComment2() As String
            Get
                Return ResourceManager.GetString("FTBDelMovComment2", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge.
        '''</summary>
        Public ReadOnly Property FTBErrNoSave() As String
            Get
                Return ResourceManager.GetString("FTBErrNoSave", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge.
        '''</summary>
        Public ReadOnly Property FTBErrPaste() As String
            Get
                Return ResourceManager.GetString("FTBErrPaste", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge.
        '''</summary>
        Public ReadOnly Property FTBFsNoMov() As String
            Get
                Return ResourceManager.GetString("FTBFsNoMov", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge.
        '''</summary>
        Public ReadOnly Property FTBInvalidName() As String
            Get
                Return ResourceManager.GetString("FTBInvalidName", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge.
        '''</summary>
        Public ReadOnly Property FTBInvInsPos() As String
            Get
                Return ResourceManager.GetString("FTBInvInsPos", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge.
        '''</summary>
        Public ReadOnly Property FTBJumpFs() As String
            Get
                Return ResourceManager.GetString("FTBJumpFs", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge.
        '''</summary>
        Public ReadOnly Property FTBMovRowNotFound() As String
            Get
                Return ResourceManager.GetString("FTBMovRowNotFound", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge.
        '''</summary>
        Public ReadOnly Property FTBMustShowSps() As String
            Get
                Return ResourceManager.GetString("FTBMustShowSps", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge.
        '''</summary>
        Public ReadOnly Property FTBNoMovNew() As String
            Get
                Return ResourceManager.GetString("FTBNoMovNew", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge.
        '''</summary>
        Public ReadOnly Property FTBNoPaste1() As String
            Get
                Return ResourceManager.GetString("FTBNoPaste1", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge.
        '''</summary>
        Public ReadOnly Property FTBNoPaste2() As String
            Get
                Return ResourceManager.GetString("FTBNoPaste2", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge.
        '''</summary>
        Public ReadOnly Property FTBNoSps() As String
            Get
                Return ResourceManager.GetString("FTBNoSps", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge.
        '''</summary>
        Public ReadOnly Property FTBNotDelMovComment1() As String
            Get
                Return ResourceManager.GetString("FTBNotDelMovComment1", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge.
        '''</summary>
        Public ReadOnly Property FTBNotDelMovComment2() As String
            Get
                Return ResourceManager.GetString("FTBNotDelMovComment2", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge.
        '''</summary>
        Public ReadOnly Property FTBNoUserEdit1() As String
            Get
                Return ResourceManager.GetString("FTBNoUserEdit1", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge.
        '''</summary>
        Public ReadOnly Property FTBNoUserEdit2() As String
            Get
                Return ResourceManager.GetString("FTBNoUserEdit2", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge.
        '''</summary>
        Public ReadOnly Property FTBNoUserini() As String
            Get
                Return ResourceManager.GetString("FTBNoUserini", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge.
        '''</summary>
        Public ReadOnly Property FTBOnlOne() As String
            Get
                Return ResourceManager.GetString("FTBOnlOne", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge.
        '''</summary>
        Public ReadOnly Property FTBToolChanged() As String
            Get
                Return ResourceManager.GetString("FTBToolChanged", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge.
        '''</summary>
        Public ReadOnly Property FTBToolChangedPoint() As String
            Get
                Return ResourceManager.GetString("FTBToolChangedPoint", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge.
        '''</summary>
        Public ReadOnly Property FTBToolCheckPoints() As String
            Get
                Return ResourceManager.GetString("FTBToolCheckPoints", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge.
        '''</summary>
        Public ReadOnly Property FTBToolCount() As String
            Get
                Return ResourceManager.GetString("FTBToolCount", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge.
        '''</summary>
        Public ReadOnly Property FTBUebersetzung() As String
            Get
                Return ResourceManager.GetString("FTBUebersetzung", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge.
        '''</summary>
        Public ReadOnly Property FTBUngFolge() As String
            Get
                Return ResourceManager.GetString("FTBUngFolge", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge.
        '''</summary>
        Public ReadOnly Property FTBUnknownSps() As String
            Get
                Return ResourceManager.GetString("FTBUnknownSps", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge.
        '''</summary>
        Public ReadOnly Property LTTSearch() As String
            Get
                Return ResourceManager.GetString("LTTSearch", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge.
        '''</summary>
        Public ReadOnly Property LTTTree() As String
            Get
                Return ResourceManager.GetString("LTTTree", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge.
        '''</summary>
        Public ReadOnly Property MBTPBase() As String
            Get
                Return ResourceManager.GetString("MBTPBase", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge.
        '''</summary>
        Public ReadOnly Property MBTPBinio() As String
            Get
                Return ResourceManager.GetString("MBTPBinio", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge.
        '''</summary>
        Public ReadOnly Property MBTPCarcoord() As String
            Get
                Return ResourceManager.GetString("MBTPCarcoord", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge.
        '''</summary>
        Public ReadOnly Property MBTPIn() As String
            Get
                Return ResourceManager.GetString("MBTPIn", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge.
        '''</summary>
        Public ReadOnly Property MBTPNum() As String
            Get
                Return ResourceManager.GetString("MBTPNum", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge.
        '''</summary>
        Public ReadOnly Property MBTPOut() As String
            Get
                Return ResourceManager.GetString("MBTPOut", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge.
        '''</summary>
        Public ReadOnly Property MCTPAchse() As String
            Get
                Return ResourceManager.GetString("MCTPAchse", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge.
        '''</summary>
        Public ReadOnly Property MCTPCal() As String
            Get
                Return ResourceManager.GetString("MCTPCal", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge.
        '''</summary>
        Public ReadOnly Property MCTPInvalidArchiv() As String
            Get
                Return ResourceManager.GetString("MCTPInvalidArchiv", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge.
        '''</summary>
        Public ReadOnly Property MCTPToolNum() As String
            Get
                Return ResourceManager.GetString("MCTPToolNum", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge.
        '''</summary>
        Public ReadOnly Property METPInput() As String
            Get
                Return ResourceManager.GetString("METPInput", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge.
        '''</summary>
        Public ReadOnly Property METPOutput() As String
            Get
                Return ResourceManager.GetString("METPOutput", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge.
        '''</summary>
        Public ReadOnly Property MSETPDrehm() As String
            Get
                Return ResourceManager.GetString("MSETPDrehm", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge.
        '''</summary>
        Public ReadOnly Property MSETPKommando() As String
            Get
                Return ResourceManager.GetString("MSETPKommando", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge.
        '''</summary>
        Public ReadOnly Property MSETPProgram() As String
            Get
                Return ResourceManager.GetString("MSETPProgram", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge.
        '''</summary>
        Public ReadOnly Property MSETPSoftEnd() As String
            Get
                Return ResourceManager.GetString("MSETPSoftEnd", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge.
        '''</summary>
        Public ReadOnly Property MTBErrSave() As String
            Get
                Return ResourceManager.GetString("MTBErrSave", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge.
        '''</summary>
        Public ReadOnly Property MTBInvalidMakroName() As String
            Get
                Return ResourceManager.GetString("MTBInvalidMakroName", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge.
        '''</summary>
        Public ReadOnly Property MTBJumpErr() As String
            Get
                Return ResourceManager.GetString("MTBJumpErr", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge.
        '''</summary>
        Public ReadOnly Property MTBJumpOnce() As String
            Get
                Return ResourceManager.GetString("MTBJumpOnce", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge.
        '''</summary>
        Public ReadOnly Property MTBJumpUnused() As String
            Get
                Return ResourceManager.GetString("MTBJumpUnused", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge.
        '''</summary>
        Public ReadOnly Property MTBMissingUserFile() As String
            Get
                Return ResourceManager.GetString("MTBMissingUserFile", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge.
        '''</summary>
        Public ReadOnly Property MTBUserExpected() As String
            Get
                Return ResourceManager.GetString("MTBUserExpected", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge.
        '''</summary>
        Public ReadOnly Property MTCSchliessen() As String
            Get
                Return ResourceManager.GetString("MTCSchliessen", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge.
        '''</summary>
        Public ReadOnly Property MTCUnexp() As String
            Get
                Return ResourceManager.GetString("MTCUnexp", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge.
        '''</summary>
        Public ReadOnly Property MTPDatenstand() As String
            Get
                Return ResourceManager.GetString("MTPDatenstand", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge.
        '''</summary>
        Public ReadOnly Property MTTPTool() As String
            Get
                Return ResourceManager.GetString("MTTPTool", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge.
        '''</summary>
        Public ReadOnly Property MU100Exp() As String
            Get
                Return ResourceManager.GetString("MU100Exp", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge.
        '''</summary>
        Public ReadOnly Property MU8BaseExp() As String
            Get
                Return ResourceManager.GetString("MU8BaseExp", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge.
        '''</summary>
        Public ReadOnly Property MU8RobWzgExp() As String
            Get
                Return ResourceManager.GetString("MU8RobWzgExp", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge.
        '''</summary>
        Public ReadOnly Property MUAccExp() As String
            Get
                Return ResourceManager.GetString("MUAccExp", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge.
        '''</summary>
        Public ReadOnly Property MUCoord2notFound() As String
            Get
                Return ResourceManager.GetString("MUCoord2notFound", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge.
        '''</summary>
        Public ReadOnly Property MUCoordnotFound() As String
            Get
                Return ResourceManager.GetString("MUCoordnotFound", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge.
        '''</summary>
        Public ReadOnly Property MUEMExp() As String
            Get
                Return ResourceManager.GetString("MUEMExp", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge.
        '''</summary>
        Public ReadOnly Property MUFernExp() As String
            Get
                Return ResourceManager.GetString("MUFernExp", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge.
        '''</summary>
        Public ReadOnly Property MUGenauExp() As String
            Get
                Return ResourceManager.GetString("MUGenauExp", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge.
        '''</summary>
        Public ReadOnly Property MUGoLabExp() As String
            Get
                Return ResourceManager.GetString("MUGoLabExp", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge.
        '''</summary>
        Public ReadOnly Property MUIsExp() As String
            Get
                Return ResourceManager.GetString("MUIsExp", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge.
        '''</summary>
        Public ReadOnly Property MULabelExp() As String
            Get
                Return ResourceManager.GetString("MULabelExp", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge.
        '''</summary>
        Public ReadOnly Property MULabelUnused() As String
            Get
                Return ResourceManager.GetString("MULabelUnused", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge.
        '''</summary>
        Public ReadOnly Property MULinSuchenExp() As String
            Get
                Return ResourceManager.GetString("MULinSuchenExp", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge.
        '''</summary>
        Public ReadOnly Property MUmmExp() As String
            Get
                Return ResourceManager.GetString("MUmmExp", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge.
        '''</summary>
        Public ReadOnly Property MUmmsExp() As String
            Get
                Return ResourceManager.GetString("MUmmsExp", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge.
        '''</summary>
        Public ReadOnly Property MUNahExp() As String
            Get
                Return ResourceManager.GetString("MUNahExp", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge.
        '''</summary>
        Public ReadOnly Property MUnoGoal() As String
            Get
                Return ResourceManager.GetString("MUnoGoal", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge.
        '''</summary>
        Public ReadOnly Property MUNoPoint1() As String
            Get
                Return ResourceManager.GetString("MUNoPoint1", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge.
        '''</summary>
        Public ReadOnly Property MUNoTypeChange() As String
            Get
                Return ResourceManager.GetString("MUNoTypeChange", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge.
        '''</summary>
        Public ReadOnly Property MUooExp() As String
            Get
                Return ResourceManager.GetString("MUooExp", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge.
        '''</summary>
        Public ReadOnly Property MUPara12() As String
            Get
                Return ResourceManager.GetString("MUPara12", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge.
        '''</summary>
        Public ReadOnly Property MUSpsInvalid() As String
            Get
                Return ResourceManager.GetString("MUSpsInvalid", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge.
        '''</summary>
        Public ReadOnly Property MUSpstrigExp() As String
            Get
                Return ResourceManager.GetString("MUSpstrigExp", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge.
        '''</summary>
        Public ReadOnly Property MUssExp() As String
            Get
                Return ResourceManager.GetString("MUssExp", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge.
        '''</summary>
        Public ReadOnly Property MUUnknownPara() As String
            Get
                Return ResourceManager.GetString("MUUnknownPara", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge.
        '''</summary>
        Public ReadOnly Property MUUserRSelect() As String
            Get
                Return ResourceManager.GetString("MUUserRSelect", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge.
        '''</summary>
        Public ReadOnly Property MUUserSselect() As String
            Get
                Return ResourceManager.GetString("MUUserSselect", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge.
        '''</summary>
        Public ReadOnly Property MUVbExp() As String
            Get
                Return ResourceManager.GetString("MUVbExp", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge.
        '''</summary>
        Public ReadOnly Property MUVeExp() As String
            Get
                Return ResourceManager.GetString("MUVeExp", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge.
        '''</summary>
        Public ReadOnly Property MUVredExp() As String
            Get
                Return ResourceManager.GetString("MUVredExp", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge.
        '''</summary>
        Public ReadOnly Property MUWrongPara() As String
            Get
                Return ResourceManager.GetString("MUWrongPara", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge.
        '''</summary>
        Public ReadOnly Property MUWzgExp() As String
            Get
                Return ResourceManager.GetString("MUWzgExp", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge.
        '''</summary>
        Public ReadOnly Property MZTPIZange() As String
            Get
                Return ResourceManager.GetString("MZTPIZange", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge.
        '''</summary>
        Public ReadOnly Property MZTPSegment() As String
            Get
                Return ResourceManager.GetString("MZTPSegment", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge.
        '''</summary>
        Public ReadOnly Property MZTPTeiln() As String
            Get
                Return ResourceManager.GetString("MZTPTeiln", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge.
        '''</summary>
        Public ReadOnly Property MZTPZange() As String
            Get
                Return ResourceManager.GetString("MZTPZange", resourceCulture)
            End Get
        End Property
        
        Public ReadOnly Property NEPfeil() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("NEPfeil", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap.
        '''</summary>
        Public ReadOnly Property OPENFOLD() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("OPENFOLD", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge.
        '''</summary>
        Public ReadOnly Property PTDuplicate() As String
            Get
                Return ResourceManager.GetString("PTDuplicate", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge.
        '''</summary>
        Public ReadOnly Property PTDuplicateSave() As String
            Get
                Return ResourceManager.GetString("PTDuplicateSave", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge.
        '''</summary>
        Public ReadOnly Property PTExtOpen() As String
            Get
                Return ResourceManager.GetString("PTExtOpen", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge.
        '''</summary>
        Public ReadOnly Property PTExtOpenWith() As String
            Get
                Return ResourceManager.GetString("PTExtOpenWith", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge.
        '''</summary>
        Public ReadOnly Property PTFileExists1() As String
            Get
                Return ResourceManager.GetString("PTFileExists1", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge.
        '''</summary>
        Public ReadOnly Property PTFileExists2() As String
            Get
                Return ResourceManager.GetString("PTFileExists2", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge.
        '''</summary>
        Public ReadOnly Property PTFolgenOnly() As String
            Get
                Return ResourceManager.GetString("PTFolgenOnly", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge.
        '''</summary>
        Public ReadOnly Property PTOnlySrc() As String
            Get
                Return ResourceManager.GetString("PTOnlySrc", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge.
        '''</summary>
        Public ReadOnly Property PTOpen() As String
            Get
                Return ResourceManager.GetString("PTOpen", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge.
        '''</summary>
        Public ReadOnly Property PTOtherVersion1() As String
            Get
                Return ResourceManager.GetString("PTOtherVersion1", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge.
        '''</summary>
        Public ReadOnly Property PTOtherVersion2() As String
            Get
                Return ResourceManager.GetString("PTOtherVersion2", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge.
        '''</summary>
        Public ReadOnly Property PTSrcOnly() As String
            Get
                Return ResourceManager.GetString("PTSrcOnly", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge.
        '''</summary>
        Public ReadOnly Property StrKeinArchiv() As String
            Get
                Return ResourceManager.GetString("StrKeinArchiv", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge.
        '''</summary>
        Public ReadOnly Property StrNotSave() As String
            Get
                Return ResourceManager.GetString("StrNotSave", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge.
        '''</summary>
        Public ReadOnly Property StrStandard() As String
            Get
                Return ResourceManager.GetString("StrStandard", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge.
        '''</summary>
        Public ReadOnly Property StrUebersEinfuegen() As String
            Get
                Return ResourceManager.GetString("StrUebersEinfuegen", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge.
        '''</summary>
        Public ReadOnly Property StrUebersKopieren() As String
            Get
                Return ResourceManager.GetString("StrUebersKopieren", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge.
        '''</summary>
        Public ReadOnly Property StrUebersLoeschen() As String
            Get
                Return ResourceManager.GetString("StrUebersLoeschen", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge.
        '''</summary>
        Public ReadOnly Property SU10sExp() As String
            Get
                Return ResourceManager.GetString("SU10sExp", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge.
        '''</summary>
        Public ReadOnly Property SUAufZuExp() As String
            Get
                Return ResourceManager.GetString("SUAufZuExp", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge.
        '''</summary>
        Public ReadOnly Property SUAusrKlExp() As String
            Get
                Return ResourceManager.GetString("SUAusrKlExp", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge.
        '''</summary>
        Public ReadOnly Property SUBinNumExp() As String
            Get
                Return ResourceManager.GetString("SUBinNumExp", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge.
        '''</summary>
        Public ReadOnly Property SUKlExp() As String
            Get
                Return ResourceManager.GetString("SUKlExp", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge.
        '''</summary>
        Public ReadOnly Property SUMissingParas() As String
            Get
                Return ResourceManager.GetString("SUMissingParas", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge.
        '''</summary>
        Public ReadOnly Property SUVerEinExp() As String
            Get
                Return ResourceManager.GetString("SUVerEinExp", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge.
        '''</summary>
        Public ReadOnly Property SUWarte3ZeitExp() As String
            Get
                Return ResourceManager.GetString("SUWarte3ZeitExp", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge.
        '''</summary>
        Public ReadOnly Property SUZeitExp() As String
            Get
                Return ResourceManager.GetString("SUZeitExp", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap.
        '''</summary>
        Public ReadOnly Property IxrarioLogo2() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("IxrarioLogo2", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
