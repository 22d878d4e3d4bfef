Imports System.IO
Imports System.Reflection
Imports MDIIxrario
Imports Xunit

''' <summary>
''' Imports and translations into the open archive through its project tree, and "Neu" through the
''' main menu, as MDIParent1 calls them; the file dialogs' answers are given as their callers pass
''' them on.
''' </summary>
Public Class ImportTests

    ''' <summary>
    ''' Each process gets its own folder under the temp path, so test runs in separate processes do
    ''' not overwrite each other's source files.
    ''' </summary>
    Private Shared ReadOnly sTmp As String = Path.Combine(Path.GetTempPath(), "importtests_" & Process.GetCurrentProcess.Id)

    ''' <summary>
    ''' Builds the archive through OpenTests.vkrcArchiv, which places it under OpenTests.sRoot, and
    ''' then opens that folder.
    ''' </summary>
    Private Shared Function archiv(ByVal aName As String, ByVal aVersion As String) As MainFormExt
        OpenTests.vkrcArchiv(aName, aVersion)
        Return oeffne(Path.Combine(OpenTests.sRoot, aName))
    End Function

    ''' <summary>
    ''' Closes all MDI children first, so the last MainFormExt afterwards is the one just opened.
    ''' Meldungen is cleared after openFile so that messages raised while opening do not break the
    ''' later message-count checks.
    ''' </summary>
    Private Shared Function oeffne(ByVal aPfad As String) As MainFormExt
        Dim lMdi As MDIParent1 = Hauptfenster()
        For Each f As Form In lMdi.MdiChildren
            f.Close()
        Next
        lMdi.Show()
        lMdi.openFile(aPfad)
        Meldungen.Clear()
        Return lMdi.MdiChildren.OfType(Of MainFormExt).Last
    End Function

    ''' <summary>
    ''' Writes the lines into the per-process folder and returns the full path. The folder is
    ''' created on first use, and an existing file of the same name is overwritten.
    ''' </summary>
    Private Shared Function datei(ByVal aName As String, ByVal ParamArray aZeilen() As String) As String
        Directory.CreateDirectory(sTmp)
        datei = Path.Combine(sTmp, aName)
        File.WriteAllLines(datei, aZeilen)
    End Function

    ''' <summary>
    ''' Calls a non-public instance method by name through reflection. An unknown name yields
    ''' Nothing from GetMethod and then a NullReferenceException. Exceptions thrown inside the
    ''' method arrive wrapped in a TargetInvocationException.
    ''' </summary>
    Private Shared Function rufe(ByVal aObjekt As Object, ByVal aName As String, ByVal ParamArray aArgs() As Object) As Object
        Return aObjekt.GetType.GetMethod(aName, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(aObjekt, aArgs)
    End Function

    ''' <summary>
    ''' The tests write archive paths with backslashes; these are turned into forward slashes before
    ''' being joined to the unzipped archive path.
    ''' </summary>
    Private Shared Function inhalt(ByVal aMain As MainFormExt, ByVal aDatei As String) As String
        Return File.ReadAllText(Path.Combine(aMain.mUnzippedPath, aDatei.Replace("\", "/")))
    End Function

    ''' <summary>
    ''' Builds a minimal program: the version parameter, the DEF line, header folds, the SPS switch
    ''' fold and closing folds. The single motion line passed in is placed right after the switch
    ''' fold.
    ''' </summary>
    Private Shared Function programm(ByVal aVersion As String, ByVal aName As String, ByVal aBewegung As String) As String()
        Return {"&PARAM TPVW_VERSION = " & aVersion, "DEF " & aName & "( )", ";FOLD ;%{H}", ";ENDFOLD", ";FOLD ;%{H}", "SWITCH VW_SPS", "CASE 1", ";FOLD SPS_TRIG1{H}", ";ENDFOLD", "ENDSWITCH", ";ENDFOLD", aBewegung, ";FOLD 1: ;%{SE}%MKUKATPVW", ";ENDFOLD", ";FOLD {H}", ";ENDFOLD", ";ENDFOLD", "END"}
    End Function

    ''' <summary>
    ''' A PTP fold in the 5.x form, with fields 1 to 19. The 8.3 form asserted below renames Wzg to
    ''' RobWzg and inserts Base as fields 13/14. As a result, SPSTrig moves from 13 to 15 and the
    ''' last field from 19 to 21.
    ''' </summary>
    Private Const mPtp5 As String = ";FOLD PTP P1 VB=100% VE=0% ACC=100% Wzg=1 SPSTrig=0[1/100s] ;%{P}%MKUKATPVW,%CMOVE,%VPTP,%P 1:1, 2: VB=, 3:100, 4:%, 5: VE=, 6:0, 7:%, 8: ACC=, 9:100, 10:%, 11: Wzg=, 12:1, 13: SPSTrig=, 14:0, 15:[1/100s], 16: , 17:1, 18:-1, 19:1"

    <Fact>
    Public Sub Vkrc2NachVkrc4()
        Dim lMain As MainFormExt = archiv("Imp83", "8.3")
        Dim lQuelle As String = datei("Folge5.src", programm("5.4", "Folge5", mPtp5))
        datei("Folge5.dat", "&PARAM TPVW_VERSION = 5.4", "DEFDAT Folge5", "INT VW_MAX_SPS = 1", "ENDDAT")
        ' The source and its .dat lie side by side in the temp folder. The assertion on the
        ' imported .dat shows that the import converts the neighbouring .dat too.
        CType(lMain.mProjectTree, ProjectTree).import2ToVkrc4(lQuelle)
        Dim lSrc As String = inhalt(lMain, "KRC\R1\Folgen\Folge5.src")
        Assert.Contains("&PARAM TPVW_VERSION = 8.3", lSrc)
        Assert.Contains("Wzg=1 Base=0 SPSTrig=0[1/100s] ;%{P}%MKUKATPVW,%CMOVE8,%VPTP", lSrc)
        Assert.Contains("11: RobWzg=, 12:1, 13: Base=, 14:0, 15: SPSTrig=, 16:0, 17:[1/100s], 18: , 19:1, 20:-1, 21:1", lSrc)
        Assert.Contains("&PARAM TPVW_VERSION = 8.3", inhalt(lMain, "KRC\R1\Folgen\Folge5.dat"))
        ' The imported program must end up as the selected tab.
        Assert.EndsWith("Folge5.src", CType(lMain.mActiveMainTabControl.SelectedTab, BaseTabPage).mFileName)
    End Sub

    <Fact>
    Public Sub Vkrc4NachVkrc2()
        Dim lMain As MainFormExt = archiv("Imp5", "5.4")
        Dim lQuelle As String = datei("Up8.src", programm("8.3", "Up8", ";FOLD PTP P1 VB=100% VE=0% ACC=100% RobWzg=1 Base=0 SPSTrig=0[1/100s] ;%{P}%MKUKATPVW,%CMOVE8,%VPTP,%P 1:1, 2: VB=, 3:100, 4:%, 5: VE=, 6:0, 7:%, 8: ACC=, 9:100, 10:%, 11: RobWzg=, 12:1, 13: Base=, 14:0, 15: SPSTrig=, 16:0, 17:[1/100s], 18: , 19:1, 20:-1, 21:1"))
        datei("Up8.dat", "&PARAM TPVW_VERSION = 8.3", "DEFDAT Up8", "INT VW_MAX_SPS = 1", "ENDDAT")
        ' The UPs folder is created before the import, because the translated Up8 is expected
        ' inside it.
        Directory.CreateDirectory(Path.Combine(lMain.mUnzippedPath, "KRC/R1/UPs"))
        CType(lMain.mProjectTree, ProjectTree).import4ToVkrc2(lQuelle)
        Dim lSrc As String = inhalt(lMain, "KRC\R1\UPs\Up8.src")
        Assert.Contains("&PARAM TPVW_VERSION = 5.4", lSrc)
        ' Translating back to 5.4 must restore the 5.x PTP fold character for character.
        Assert.Contains(mPtp5, lSrc)
        Assert.Contains("&PARAM TPVW_VERSION = 5.4", inhalt(lMain, "KRC\R1\UPs\Up8.dat"))
    End Sub

    Private Shared Function textMakro(ByVal aMain As MainFormExt, ByVal aName As String, ByVal ParamArray aZeilen() As String) As BaseTextBox
        Dim lTree As ProjectTree = CType(aMain.mProjectTree, ProjectTree)
        ' Prepares the text file's lines first, then imports them as macro number "12" with the
        ' comment "Aus Text", in the order the two private methods need. No message may appear.
        ' The selected tab's editor is returned.
        Dim lZeilen As Object = rufe(lTree, "prepareTxtMakroLines", datei(aName & ".txt", aZeilen))
        rufe(lTree, "importTxtMakroKuka2", lZeilen, "8.3", aMain.mUnzippedPath, aName, "12", "Aus Text")
        Assert.True(Meldungen.Count = 0, String.Join(" || ", Meldungen))
        Return CType(aMain.mActiveMainTabControl.SelectedTab, BaseTabPage).mTextBox
    End Function

    <Fact>
    Public Sub TextMakroNachKukaMakro()
        Dim lMain As MainFormExt = archiv("Imp83", "8.3")
        Dim lBox As BaseTextBox = textMakro(lMain, "Makro12", "DEF MAKRO12()", "&COMMENT Alt", "A100 = EIN", ";FOLD WARTE BIS E7 {VW_USER:WARTE BIS E7}", "END")
        Dim lSrc As String = inhalt(lMain, "KRC\R1\Makros\Makro12.src")
        ' The comment passed to the import replaces the text's own &COMMENT. The DEF line takes
        ' the casing of the given name, not the MAKRO12 written in the text.
        Assert.Contains("&COMMENT Aus Text", lSrc)
        Assert.Contains("DEF Makro12( )", lSrc)
        Assert.Contains(";FOLD A100 = EIN ;%{E}%MKUKATPVW %CVW_SPS", lSrc)
        Assert.Contains(";FOLD Warte bis E7 ;%{E}", lSrc)
        ' The editor numbers the imported commands from 1. The VW_USER fold comes back in display
        ' case, as "Warte bis E7".
        Assert.Equal({"1: A100 = EIN", "2: Warte bis E7"}, lBox.Lines.Select(Function(z) z.Trim).Where(Function(z) z <> ""))
    End Sub

    <Fact>
    Public Sub TextTriggermakroBehaeltTriggerBeimUebernehmen()
        Dim lMain As MainFormExt = archiv("Imp83", "8.3")
        Dim lBox As TriggerTextBox = textMakro(lMain, "Makrotrigger12", "Trigger 1 : Wenn E5 dann", "A10 = EIN")
        Dim lSrc As String = inhalt(lMain, "KRC\R1\Makros\Makrotrigger12.src")
        ' The source must show text trigger 1 as a global interrupt declaration calling
        ' MAKROTRIGGER with 2 and 1, plus a "Trigger 2 : Wenn AUS dann" line. Whatever that
        ' numbering, Commit must keep the editor's own trigger line and its command.
        Assert.Contains("GLOBAL INTERRUPT DECL 31 WHEN $IN[5] DO MAKROTRIGGER(2,1)", lSrc)
        Assert.Contains("Trigger 2 : Wenn AUS dann", lSrc)
        lBox.Commit()
        Assert.Contains("Trigger 1 : Wenn E5", lBox.Text)
        Assert.Contains("A10 = EIN", lBox.Text)
        ' A second macro with four triggers checks that trigger 3 and the command after the
        ' triggers also survive the import.
        lBox = textMakro(lMain, "Makrotrigger13", "Trigger 1 : Wenn E1 dann", "Trigger 2 : Wenn E2 dann", "Trigger 3 : Wenn E3 dann", "Trigger 4 : Wenn E4 dann", "A11 = EIN")
        Assert.Contains("Trigger 3 : Wenn E3", lBox.Text)
        Assert.Contains("A11 = EIN", lBox.Text)
    End Sub

    <Fact>
    Public Sub VkrcMakroNachFanucMakro()
        ' An LS archive folder with an english subfolder; the translated macro is expected inside
        ' that subfolder.
        Dim lOrdner As String = Path.Combine(sTmp, "fanuc")
        Directory.CreateDirectory(Path.Combine(lOrdner, "english"))
        File.WriteAllLines(Path.Combine(lOrdner, "FOLGE1.LS"), {"/PROG  FOLGE1", "/ATTR", "COMMENT = ""Test"";", "/MN", "   1:  ! Kommentar ;", "/POS", "/END"})
        Dim lMain As MainFormExt = oeffne(lOrdner)
        Dim lQuelle As String = datei("Makro5.src", "&ACCESS RVP", "&COMMENT Greifer", "&PARAM TPVW_VERSION = 8.3", "DEF Makro5( )", ";FOLD MAKRO ANFANG ;%{H}", ";ENDFOLD",
            ";FOLD A100 = EIN ;%{E}%MKUKATPVW %CVW_SPS %VBOASG %P 2:A100 = EIN, 3: BOASG", "   $OUT[100] = TRUE", ";ENDFOLD", "END")
        ' The translator's output goes through the project tree's private import as Makro005, with
        ' number "005" and comment "Greifer".
        rufe(lMain.mProjectTree, "importVkrcToFanuc2", New VkrcFanucTranslator(lQuelle).translate, "Makro005", "005", "Greifer")
        Dim lLs As String = inhalt(lMain, "english/Makro005.ls")
        ' The program name is written in upper case. The single output assignment becomes step 1
        ' of /MN, followed by an empty /POS section.
        Assert.Contains("/PROG  MAKRO005", lLs)
        Assert.Contains("COMMENT		= ""Greifer"";", lLs)
        Assert.Matches("/MN\s+1: DO\[100\]=\( ON\);\s+/POS\s+/END", lLs)
        Assert.Contains("DO[100]=( ON)", CType(lMain.mActiveMainTabControl.SelectedTab, BaseTabPage).mTextBox.Text)
    End Sub

    <Fact>
    Public Sub FanucMakroNachVkrcMakro()
        Dim lMain As MainFormExt = archiv("Imp83", "8.3")
        Dim lQuelle As String = datei("MAKRO007.LS", "/PROG  MAKRO007	  Macro", "/ATTR", "COMMENT		= ""Greifer"";", "/MN", "   1:  DO[100]=ON ;", "   2:  WAIT DI[7]=ON ;", "   3:  PAUSE ;", "/POS", "/END")
        Dim lUebersetzer As New FanucVkrcTranslator(lQuelle)
        ' The comment is read from the parsed LS unit, so the .src's &COMMENT repeats the LS
        ' COMMENT attribute.
        rufe(lMain.mProjectTree, "importFanucToVkrc2", lUebersetzer.translate, "8.3", "Makro7", "7", lUebersetzer.mProgUnit.getComment)
        Assert.True(Meldungen.Count = 0, String.Join(" || ", Meldungen))
        Dim lSrc As String = inhalt(lMain, "KRC\R1\Makros\Makro7.src")
        Assert.Contains("&COMMENT Greifer", lSrc)
        Assert.Contains(";FOLD A100=EIN ;%{E}%MKUKATPVW %CVW_SPS %VBOASG", lSrc)
        Assert.Contains(";FOLD WARTE BIS E7=EIN ;%{E}%MKUKATPVW %CVW_SPS %VWBOASG", lSrc)
        ' PAUSE has no counterpart, so it is kept as a comment fold marked "???".
        Assert.Contains(";FOLD -- ??? PAUSE  -- ;%{E}%MKUKATPVW %CVW_COM %VCOMMENT", lSrc)
        Dim lBox As MakroTextBox = CType(lMain.mActiveMainTabControl.SelectedTab, MakroTabPage).mTextBox
        Assert.Equal({"1: A100=EIN", "2: WARTE BIS E7=EIN", "3: -- ??? PAUSE  --"}, lBox.Lines.Select(Function(z) z.Trim).Where(Function(z) z <> ""))
        ' After Commit, the macro's source units must hold the actual output statement behind
        ' A100=EIN.
        lBox.Commit()
        Assert.Contains("$OUT[100] = TRUE", String.Join(vbLf, lBox.mSrcUnit.mSrcUnits.Cast(Of SrcUnit).SelectMany(Function(u) u.GetLines.Cast(Of String))))
    End Sub

    <Fact>
    Public Sub FanucTimerStartMitZeitDesVergleichs()
        Dim lQuelle As String = datei("MAKRO008.LS", "/PROG  MAKRO008	  Macro", "/ATTR", "COMMENT		= ""Timer"";", "/MN", "   1:  TIMER[1]=START ;", "   2:  WAIT (TIMER[1]>100) ;", "/POS", "/END")
        ' The value 100 from the WAIT comparison is expected as 1000 in the [1/10Sek] unit of the
        ' t1 start line.
        Assert.Contains("t1 ( EIN ) = 1000[1/10Sek]", New FanucVkrcTranslator(lQuelle).translate)
    End Sub

    <Theory>
    <InlineData("RbFolge", "KRC/R1/Folgen/Folge4", GetType(FolgeTabPage83))>
    <InlineData("RbUp", "KRC/R1/UPs/Up4", GetType(FolgeTabPage83))>
    <InlineData("RbMakro", "KRC/R1/Makros/Makro4", GetType(MakroTabPage))>
    Public Sub NeuNachArt(ByVal aArt As String, ByVal aDatei As String, ByVal aSeite As Type)
        Dim lMain As MainFormExt = archiv("Neu83", "8.3")
        Directory.CreateDirectory(Path.Combine(lMain.mUnzippedPath, "KRC/R1/UPs"))
        ' The NewFileDlg answer picks the file kind by radio button name, enters number "4" and
        ' comment "Neu", then confirms. It is removed after the click so no later test receives
        ' it.
        Antworten("NewFileDlg") = Sub(lDlg)
                                      CType(lDlg.Controls.Find(aArt, True)(0), RadioButton).Checked = True
                                      lDlg.Controls.Find("TbZiffern", True)(0).Text = "4"
                                      lDlg.Controls.Find("TbComment", True)(0).Text = "Neu"
                                      CType(lDlg.Controls.Find("OK_Button", True)(0), Button).PerformClick()
                                  End Sub
        ' The menu handler is invoked through reflection with a Nothing sender, as a click would
        ' reach it.
        rufe(Hauptfenster(), "NeuToolStripMenuItem_Click", Nothing, EventArgs.Empty)
        Antworten.Remove("NewFileDlg")
        ' Meldungen must list exactly this one dialog, so no further message or dialog may appear.
        Assert.Equal({"NewFileDlg"}, Meldungen)
        ' Number 4 gives the names Folge4, Up4 or Makro4 in the folder that belongs to the chosen
        ' kind.
        Dim lSrc As String = inhalt(lMain, aDatei & ".src")
        Assert.Contains("&COMMENT Neu", lSrc)
        Assert.Contains("DEF " & Path.GetFileName(aDatei) & "( )", lSrc)
        Assert.Contains("&PARAM TPVW_VERSION = 8.3" & vbLf & "DEFDAT " & Path.GetFileName(aDatei), inhalt(lMain, aDatei & ".dat"))
        ' The chosen kind also decides the class of the new tab page.
        Assert.IsType(aSeite, lMain.mActiveMainTabControl.SelectedTab)
    End Sub

End Class
