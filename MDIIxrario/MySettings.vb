''' <summary>
''' Keeps the editor's user settings as public fields and stores them with the Visual Basic
''' SaveSetting and GetSetting functions, which use the current user's registry area under the name
''' in mApplicationName, split into the sections Editor, Files and Export. The constructor calls
''' readall, so each new instance starts with the stored values, or with per-field defaults where a
''' key is missing or cannot be parsed. Callers change the fields and then call saveall to write
''' them back. Values travel as text: Booleans, integers, the date, the point and the font are
''' written with ToString and turned back by getBoolSetting, getIntSetting, Date.Parse, readPoint
''' and getFont.
''' </summary>
Public Class MySettings


    'class to save settings under application tekrobedit

    Private ReadOnly mApplicationName As String = "RalviNia"

  
    ''' <summary>
    ''' Stored as True or False text under the Editor key ReturnDialog.
    ''' </summary>
    Public ReturnDialog As Boolean = False

    ''' <summary>
    ''' Writes each field as text, one SaveSetting call per key. The key strings here must match
    ''' those in readall, and several differ from their field names (ExportRobname,
    ''' DoubleClickDialog, KalSelection, ExportType, VwAbbDoku, MakroUserRFilename), so renaming a
    ''' field must not change its key, or the stored value is not found on the next read.
    ''' </summary>
    Public Sub saveall()

        ' One Try covers all writes: the first exception stops the rest, so keys written before it
        ' keep their new values, later ones keep their old values, and the user only sees a
        ' message box.
        Try
            SaveSetting(mApplicationName, "Editor", "ReturnDialog", ReturnDialog.ToString)
            ' The key name comes from mEinstieg, shared with readall. Date.ToString writes in the
            ' current culture and Date.Parse reads in the culture active at that time, so a change
            ' of regional settings between save and read can make readall fall back to today.
            SaveSetting(mApplicationName, "Editor", mEinstieg, Einstieg.ToString)
            SaveSetting(mApplicationName, "Editor", "Suchtext", Suchtext)
            SaveSetting(mApplicationName, "Editor", "Toolbox", Toolbox.ToString)
            ' Point.ToString produces text like {X=120,Y=-40}, which readPoint parses on the next
            ' start.
            SaveSetting(mApplicationName, "Editor", "ToolboxPos", ToolboxPos.ToString)
            SaveSetting(mApplicationName, "Editor", "MDIParentSetting", MDIParentSetting)
            ' Only the name and size from this Font.ToString text are restored by getFont; the
            ' other parts are ignored.
            SaveSetting(mApplicationName, "Editor", "Font", mFont.ToString)
            SaveSetting(mApplicationName, "Editor", "DoubleClickDialog", DoublClickDialog.ToString)
            SaveSetting(mApplicationName, "Editor", "TestIntroDialog", TestIntroDialog.ToString)
            SaveSetting(mApplicationName, "Editor", "Direktuebersetzen", Direktuebersetzen.ToString)
            SaveSetting(mApplicationName, "Editor", "ShowSpeichernUnter", ShowSpeichernUnter.ToString)
            SaveSetting(mApplicationName, "Editor", "DirectXDlg", DirectXDlg.ToString)
            SaveSetting(mApplicationName, "Editor", "English", English.ToString)
            SaveSetting(mApplicationName, "Editor", "ExportKomma", ExportKomma.ToString)
            SaveSetting(mApplicationName, "Editor", "ExportRobname", ExprotRobname)
            SaveSetting(mApplicationName, "Editor", "ExportKommentarTeil", ExportKommentarTeil)
            SaveSetting(mApplicationName, "Editor", "_avalonedit", _avalonedit.ToString)
            SaveSetting(mApplicationName, "Editor", "UebersetzenLang", UebersetzenLang.ToString)
            SaveSetting(mApplicationName, "Editor", "FensterMerken", FensterMerken.ToString)
            SaveSetting(mApplicationName, "Editor", "InsertUnits", InsertUnits.ToString)
            SaveSetting(mApplicationName, "Editor", "KalSelection", KalSelektion)
            SaveSetting(mApplicationName, "Editor", "AbbIoVkrcSorted", AbbIoVkrcSorted.ToString)
            SaveSetting(mApplicationName, "Editor", "SyncScrolling", SyncScrolling.ToString)
            SaveSetting(mApplicationName, "Files", "DokuPath", DokuPath)
            SaveSetting(mApplicationName, "Files", "VwAbbDoku", VWAbbDokuPath)
            SaveSetting(mApplicationName, "Files", "LastZipFolder", LastZipFolder)
            SaveSetting(mApplicationName, "Files", "LastOpenZipFolder", LastOpenZipFolder)
            SaveSetting(mApplicationName, "Files", "LangTextQuelle", LangTextQuelle)
            SaveSetting(mApplicationName, "Files", "UserIniFileName", UserIniFileName)
            SaveSetting(mApplicationName, "Files", "LastOpenFileFolder", LastOpenFileFolder)
            ' The same value is written under both UserIniFileName8 and UserIniFileName83.
            SaveSetting(mApplicationName, "Files", "UserIniFileName8", UserIniFileName10)
            SaveSetting(mApplicationName, "Files", "UserIniFileName83", UserIniFileName10)
            SaveSetting(mApplicationName, "Files", "MakroUserRFilename", MakroUserRFilename8)
            SaveSetting(mApplicationName, "Files", "MakroUserRFilename83", MakroUserRFilename83)
            SaveSetting(mApplicationName, "Files", "SpsBausteine", SpsBausteine)
            SaveSetting(mApplicationName, "Files", "UserDefinitionF", UserDefinitionF)
            SaveSetting(mApplicationName, "Files", "TempFolder", TempFolder)
            SaveSetting(mApplicationName, "Files", "SpsBausteineF", SpsBausteineF)
            SaveSetting(mApplicationName, "Files", "AbbDokuPath", AbbDokuPath)
            SaveSetting(mApplicationName, "Export", "ExportUmgebungserialize", ExportUmgebungserialize)
            SaveSetting(mApplicationName, "Export", "ExportAnlage", ExportAnlage)
            SaveSetting(mApplicationName, "Export", "ExportStation", ExportStation)
            SaveSetting(mApplicationName, "Export", "ExportApplikation", ExportApplikation)
            SaveSetting(mApplicationName, "Export", "ExportErsteller", ExportErsteller)
            SaveSetting(mApplicationName, "Export", "ExportTeile", ExportTeile.ToString)
            SaveSetting(mApplicationName, "Export", "ExportOrt", ExportOrt)
            SaveSetting(mApplicationName, "Export", "ExportProjekt", ExportProjekt)
            SaveSetting(mApplicationName, "Export", "ExportDatum", ExportDatum)
            SaveSetting(mApplicationName, "Export", "ExportKoordinaten", ExportKoordinaten)
            SaveSetting(mApplicationName, "Export", "ExportType", PunktExportType.ToString)
            SaveSetting(mApplicationName, "Export", "ExportUser", ExportUser)
            SaveSetting(mApplicationName, "Export", "ExportMakroNr", ExportMakroNr)
            SaveSetting(mApplicationName, "Editor", "ProgSuchDlgStyle", ProgSuchDlgStyle)

        Catch ex As Exception
            MsgBox("Save settings failed")
        End Try

    End Sub 'end saveall

    ''' <summary>
    ''' Rebuilds a Font from the lowercased Font.ToString text written by saveall. The name is the
    ''' text after name= up to the next comma; the size is the run of digits and dots after size=.
    ''' For [Font: Name=Consolas, Size=10.5, Units=3, ...] that gives consolas and 10.5, and New
    ''' Font receives the size text, which Visual Basic converts to a Single. Nothing is returned
    ''' when either marker is missing or found at index 0, and readall then uses Courier New 9.
    ''' </summary>
    Private Function getFont(ByVal text As String) As Font

        Dim foundFont As Font


        ' Lowercasing makes the marker search case-insensitive, so the font name reaches New Font
        ' in lower case.
        text = text.ToLower


        Dim fName As String = ""
        Dim fSize As String = ""
        Dim iCounter As Integer


        iCounter = text.IndexOf("name=")
        ' Index 0 is treated like not found; in Font.ToString text the marker follows [Font: and
        ' so lies further in.
        If (iCounter > 0) Then
            iCounter = iCounter + 5
            For ixx = iCounter To text.Length - 1 Step 1
                If (text(ixx) = ",") Then
                    Exit For
                End If
                fName = fName & text(ixx)
            Next
            iCounter = text.IndexOf("size=")
            If (iCounter > 0) Then
                iCounter = iCounter + 5
                For ixx = iCounter To text.Length - 1 Step 1
                    ' Stops at the first character that is not a digit or dot, such as the comma
                    ' before Units.
                    If Not (".0123456789".Contains(text(ixx))) Then
                        Exit For
                    End If
                    fSize = fSize & text(ixx)
                Next
                ' An empty size string, as when size= is followed directly by a comma, makes the
                ' conversion throw; readall's Catch then supplies the default font.
                foundFont = New Font(fName, fSize)
                Return foundFont
            End If
        End If

        Return Nothing

    End Function 'end getfont

    ''' <summary>
    ''' Returns True only for TRUE in any letter case, as Boolean.ToString writes it; the empty
    ''' default of a missing key, or any other text, gives False without throwing.
    ''' </summary>
    Private Function getBoolSetting(ByVal text As String) As Boolean

        Dim result As Boolean = False
        text = text.ToUpper
        If (text = "TRUE") Then
            result = True
        Else
            result = False
        End If

        Return result


    End Function 'end getbool

    ''' <summary>
    ''' Parses Point.ToString text such as {X=-15,Y=200}. After each X= or Y= marker it collects
    ''' digits, plus a minus sign only as the first character, and stops at the first other
    ''' character, here giving -15 and 200. A missing marker gives 0 for that axis alone. New Point
    ''' converts the strings to integers, so an empty run, as in {X=,Y=5}, throws and readall falls
    ''' back to (0, 0).
    ''' </summary>
    Private Function readPoint(ByVal sPoint As String) As Point

        Dim zahl As String = "0123456789"
        Dim sZahlX As String = ""
        Dim sZahlY As String = ""
        Dim iIndexkommt As Integer = 0

        ' IndexOf is case-sensitive, so only the upper-case markers written by Point.ToString are
        ' found.
        iIndexkommt = sPoint.IndexOf("X=")
        If (iIndexkommt > 0) Then
            iIndexkommt = iIndexkommt + 2
            For i = iIndexkommt To sPoint.Length - 1 Step 1
                ' Digits are taken, with one leading minus sign for positions left of or above
                ' the primary screen.
                If Not (zahl.Contains(sPoint(i)) OrElse (sPoint(i) = "-"c AndAlso sZahlX = "")) Then
                    Exit For
                End If
                sZahlX = sZahlX & sPoint(i)
            Next
        Else
            sZahlX = "0"
        End If

        iIndexkommt = sPoint.IndexOf("Y=")
        If (iIndexkommt > 0) Then
            iIndexkommt = iIndexkommt + 2
            For i = iIndexkommt To sPoint.Length - 1 Step 1
                If Not (zahl.Contains(sPoint(i)) OrElse (sPoint(i) = "-"c AndAlso sZahlY = "")) Then
                    Exit For
                End If
                sZahlY = sZahlY & sPoint(i)
            Next
        Else
            sZahlY = "0"
        End If

        Return New Point(sZahlX, sZahlY)

    End Function 'end readpoint

    ''' <summary>
    ''' Integer.Parse throws on an empty or non-numeric string, so each caller wraps it in Try and
    ''' supplies its own default; a missing KalSelection key gives 0.
    ''' </summary>
    Private Function getIntSetting(ByVal sInteger As String) As Integer
        Return Integer.Parse(sInteger)
    End Function 'endfunction getintsetting

    ''' <summary>
    ''' Loads every field from storage. String fields take GetSetting's missing-key default
    ''' directly, while parsed fields each sit in their own Try, so one bad value sets only that
    ''' field to its Catch default and the rest still load. Because New calls it, the field
    ''' initializers have already run, which lets the VwAbbDoku and AbbDokuPath reads pass the
    ''' fields' current values as defaults.
    ''' </summary>
    Public Sub readall()

        Try
            ReturnDialog = getBoolSetting(GetSetting(mApplicationName, "Editor", "ReturnDialog", ""))
        Catch ex As Exception
            ReturnDialog = False
        End Try


        Try
            ' A missing key gives an empty string, which Date.Parse rejects, so a first start
            ' selects today at midnight.
            Einstieg = Date.Parse(GetSetting(mApplicationName, "Editor", mEinstieg, ""))
        Catch ex As Exception
            Einstieg = New Date(Date.Now.Year, Date.Now.Month, Date.Now.Day)
        End Try
       

        Suchtext = GetSetting(mApplicationName, "Editor", "Suchtext", "")

        Try
            Toolbox = getBoolSetting(GetSetting(mApplicationName, "Editor", "Toolbox", ""))
        Catch ex As Exception
            Toolbox = False
        End Try
       
        Try
            ' readPoint throws on an empty number run; the Catch then places the toolbox at the
            ' origin.
            ToolboxPos = readPoint(GetSetting(mApplicationName, "Editor", "ToolboxPos", ""))
        Catch ex As Exception
            ToolboxPos = New Point(0, 0)
        End Try
      
        MDIParentSetting = GetSetting(mApplicationName, "Editor", "MDIParentSetting", "")

        Try
            Dim fSetting As String = ""
            fSetting = GetSetting(mApplicationName, "Editor", "Font", "")
            mFont = getFont(fSetting)
            ' getFont returns Nothing instead of throwing when the markers are absent, as on a
            ' first start, so both this check and the Catch are needed to end with Courier New 9.
            If (mFont Is Nothing) Then mFont = New Font("Courier New", 9)
        Catch ex As Exception
            mFont = New Font("Courier New", 9)
        End Try

       
        Try
            DoublClickDialog = getBoolSetting(GetSetting(mApplicationName, "Editor", "DoubleClickDialog", ""))
        Catch ex As Exception
            DoublClickDialog = False
        End Try
       
        Try
            TestIntroDialog = getBoolSetting(GetSetting(mApplicationName, "Editor", "TestIntroDialog", ""))
        Catch ex As Exception
            TestIntroDialog = False
        End Try
       
        Try
            Direktuebersetzen = getBoolSetting(GetSetting(mApplicationName, "Editor", "Direktuebersetzen", ""))
        Catch ex As Exception
            Direktuebersetzen = False
        End Try
       
        Try
            ShowSpeichernUnter = getBoolSetting(GetSetting(mApplicationName, "Editor", "ShowSpeichernUnter", ""))
        Catch ex As Exception
            ShowSpeichernUnter = False
        End Try
       
        Try
            DirectXDlg = getBoolSetting(GetSetting(mApplicationName, "Editor", "DirectXDlg", ""))
        Catch ex As Exception
            DirectXDlg = False
        End Try
       
        Try
            ' English is the one Boolean whose Catch default is True; a missing key still yields
            ' False, because getBoolSetting maps the empty default to False without throwing.
            English = getBoolSetting(GetSetting(mApplicationName, "Editor", "English", ""))
        Catch ex As Exception
            English = True
        End Try
       
        Try
            ExportKomma = getBoolSetting(GetSetting(mApplicationName, "Editor", "ExportKomma", ""))
        Catch ex As Exception
            ExportKomma = False
        End Try
       
        ExprotRobname = GetSetting(mApplicationName, "Editor", "ExportRobname", "")
        ExportKommentarTeil = GetSetting(mApplicationName, "Editor", "ExportKommentarTeil", "")
        Try
            _avalonedit = getBoolSetting(GetSetting(mApplicationName, "Editor", "_avalonedit", ""))
        Catch ex As Exception
            _avalonedit = False
        End Try
       
        Try
            UebersetzenLang = getBoolSetting(GetSetting(mApplicationName, "Editor", "UebersetzenLang", ""))
        Catch ex As Exception
            UebersetzenLang = False
        End Try
       
        Try
            FensterMerken = getBoolSetting(GetSetting(mApplicationName, "Editor", "FensterMerken", "False"))
        Catch ex As Exception
            FensterMerken = False
        End Try
        Try
            InsertUnits = getBoolSetting(GetSetting(mApplicationName, "Editor", "InsertUnits", "False"))
        Catch ex As Exception
            InsertUnits = False
        End Try
        Try
            KalSelektion = getIntSetting(GetSetting(mApplicationName, "Editor", "KalSelection", ""))
        Catch ex As Exception
            KalSelektion = 0
        End Try
        Try
            AbbIoVkrcSorted = getBoolSetting(GetSetting(mApplicationName, "Editor", "AbbIoVkrcSorted", ""))
        Catch ex As Exception
            AbbIoVkrcSorted = False
        End Try
        Try
            SyncScrolling = getBoolSetting(GetSetting(mApplicationName, "Editor", "SyncScrolling", ""))
        Catch ex As Exception
            SyncScrolling = False
        End Try
        
        DokuPath = GetSetting(mApplicationName, "Files", "DokuPath", "")
        Try
            ' A missing key keeps the field's initial path. The Catch value applies only if
            ' GetSetting throws.
            VWAbbDokuPath = GetSetting(mApplicationName, "Files", "VwAbbDoku", VWAbbDokuPath)
        Catch ex As Exception
            VWAbbDokuPath = "Unbekannt"
        End Try

        LastZipFolder = GetSetting(mApplicationName, "Files", "LastZipFolder", "")
        LastOpenZipFolder = GetSetting(mApplicationName, "Files", "LastOpenZipFolder", "")
        LangTextQuelle = GetSetting(mApplicationName, "Files", "LangTextQuelle", "")
        UserIniFileName = GetSetting(mApplicationName, "Files", "UserIniFileName", "")
        LastOpenFileFolder = GetSetting(mApplicationName, "Files", "LastOpenFileFolder", "")
        ' Both reads target UserIniFileName10, so the value under UserIniFileName83 is the one
        ' kept.
        UserIniFileName10 = GetSetting(mApplicationName, "Files", "UserIniFileName8", "")
        UserIniFileName10 = GetSetting(mApplicationName, "Files", "UserIniFileName83", "")
        MakroUserRFilename8 = GetSetting(mApplicationName, "Files", "MakroUserRFilename", "")
        MakroUserRFilename83 = GetSetting(mApplicationName, "Files", "MakroUserRFilename83", "")
        SpsBausteine = GetSetting(mApplicationName, "Files", "SpsBausteine", "")
        UserDefinitionF = GetSetting(mApplicationName, "Files", "UserDefinitionF", "")
        TempFolder = GetSetting(mApplicationName, "Files", "TempFolder", "")
        SpsBausteineF = GetSetting(mApplicationName, "Files", "SpsBausteineF", "")
        Try
            ' A missing key keeps the initial value. The Catch value applies only on an exception.
            AbbDokuPath = GetSetting(mApplicationName, "Files", "AbbDokuPath", AbbDokuPath)
        Catch ex As Exception
            AbbDokuPath = "https://library.e.abb.com/public/688894b98123f87bc1257cc50044e809/Technical%20reference%20manual_RAPID_3HAC16581-1_revJ_en.pdf"
        End Try

        ExportUmgebungserialize = GetSetting(mApplicationName, "Export", "ExportUmgebungserialize", "")
        ExportAnlage = GetSetting(mApplicationName, "Export", "ExportAnlage", "")
        ExportStation = GetSetting(mApplicationName, "Export", "ExportStation", "")
        ExportApplikation = GetSetting(mApplicationName, "Export", "ExportApplikation", "")
        ExportErsteller = GetSetting(mApplicationName, "Export", "ExportErsteller", "")
        Try
            ExportTeile = getIntSetting(GetSetting(mApplicationName, "Export", "ExportTeile", ""))
        Catch ex As Exception
            ExportTeile = 0
        End Try
        ExportOrt = GetSetting(mApplicationName, "Export", "ExportOrt", "")
        ExportProjekt = GetSetting(mApplicationName, "Export", "ExportProjekt", "")
        ExportDatum = GetSetting(mApplicationName, "Export", "ExportDatum", "")
        Try
            ExportKoordinaten = getBoolSetting(GetSetting(mApplicationName, "Export", "ExportKoordinaten", ""))
        Catch ex As Exception
            ExportKoordinaten = False
        End Try
        Try
            PunktExportType = getIntSetting(GetSetting(mApplicationName, "Export", "ExportType", ""))
        Catch ex As Exception
            PunktExportType = 0
        End Try
        ExportUser = GetSetting(mApplicationName, "Export", "ExportUser", "")
        ExportMakroNr = GetSetting(mApplicationName, "Export", "ExportMakroNr", "")
        Try
            ' The empty Catch leaves ProgSuchDlgStyle at its initial 0 when the key is missing or
            ' not numeric.
            ProgSuchDlgStyle = getIntSetting(GetSetting(mApplicationName, "Editor", "ProgSuchDlgStyle", ""))
        Catch ex As Exception
        End Try


    End Sub 'end readall
    ''' <summary>
    ''' Key name under which saveall and readall store Einstieg; changing it leaves the stored date
    ''' unread and readall falls back to today.
    ''' </summary>
    Private mEinstieg As String = "Einstieg9"
    Public Einstieg As Date = New Date(Date.Now.Year, Date.Now.Month, Date.Now.Day)  'Last selekted date in Monatskalendar
    Public DokuPath As String = "" ' Last abb-Dokupath
    Public Suchtext As String = ""


    Public LastZipFolder As String = ""
    Public LastOpenZipFolder As String = ""

    Public ExportUmgebungserialize As String = ""
    Public ExportAnlage As String = ""
    Public ExportStation As String = ""
    Public ExportApplikation As String = ""
    Public ExportErsteller As String = ""

    Public ExportTeile As Integer = 0

    Public Toolbox As Boolean = False

    ''' <summary>
    ''' Has no initializer, so it is (0, 0) until readall assigns it from the stored text or the (0,
    ''' 0) fallback.
    ''' </summary>
    Public ToolboxPos As Point

    Public MDIParentSetting As String = ""

    ''' <summary>
    ''' After construction this holds either the parsed font or Courier New at size 9.
    ''' </summary>
    Public mFont As Font

    Public DoublClickDialog As Boolean = False

    Public TestIntroDialog As Boolean = False

    Public LangTextQuelle As String = ""

    Public UserIniFileName As String = ""
    Public LastOpenFileFolder As String = ""
    Public UserIniFileName10 As String = ""
    Public MakroUserRFilename8 As String = ""
    Public MakroUserRFilename83 As String = ""
    Public MakroUserSFilename As String = ""
    Public Direktuebersetzen As Boolean = False
    Public ShowSpeichernUnter As Boolean = False

    Public ExportOrt As String = ""
    Public ExportProjekt As String = ""
    Public ExportDatum As String = ""
    Public ExportKoordinaten As Boolean = False
    Public DirectXDlg As Boolean = False
    Public English As Boolean = False
    Public SpsBausteine As String = ""
    Public UserDefinitionF As String = ""
    Public TempFolder As String = ""
    Public ExportKomma As Boolean = False
    Public ExprotRobname As String = ""
    Public ExportKommentarTeil As String = "" 'Beim Export Kommentare %Teil Name% mit Teilnamen Tauschen
    Public SpsBausteineF As String = ""
    Public PunktExportType As Integer = 0
    Public ExportUser As String = ""
    Public ExportMakroNr As String = ""
    Public _avalonedit As Boolean = False
    Public UebersetzenLang As Boolean = False
    Public FensterMerken As Boolean = False
    Public InsertUnits As Boolean = False
    Public KalSelektion As Integer = 0
    Public AbbIoVkrcSorted As Boolean = False
    Public SyncScrolling As Boolean = False
    Public ProgSuchDlgStyle As Integer = 0
    ''' <summary>
    ''' Also the default readall passes to GetSetting for the VwAbbDoku key, so it applies whenever
    ''' no path is stored.
    ''' </summary>
    Public VWAbbDokuPath As String = "C:\Dokumente und Einstellungen\Anwender\Eigene Dateien\Visual Studio 2010\Projects\EditorExtras\2016-12-12 ABB-Programmierrichtlinien\vers_RS_1_02_0000_07_ABB_2016_Release\KS_Teil_3_Rob_Programmier-Richtlinien"
    Public AbbDokuPath As String = "https://library.e.abb.com/public/688894b98123f87bc1257cc50044e809/Technical%20reference%20manual_RAPID_3HAC16581-1_revJ_en.pdf"

    ''' <summary>
    ''' Field initializers run first, then readall overwrites the fields from storage; nothing is
    ''' written back until saveall is called.
    ''' </summary>
    Public Sub New()

        readall()
       

    End Sub 'end new

End Class 'end settings
