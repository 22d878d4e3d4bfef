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

    Private Shared ReadOnly sTmp As String = Path.Combine(Path.GetTempPath(), "importtests_" & Process.GetCurrentProcess.Id)

    ''' <summary>
    ''' The templates lie beside the program, which for the tests is the runner.
    ''' </summary>
    Shared Sub New()
        For Each lVorlage As String In Directory.GetFiles(Path.GetDirectoryName(GetType(MDIParent1).Assembly.Location), "Vorlage*")
            File.Copy(lVorlage, Path.Combine(Application.StartupPath, Path.GetFileName(lVorlage)), True)
        Next
    End Sub

    Private Shared Function archiv(ByVal aName As String, ByVal aVersion As String) As MainFormExt
        OpenTests.vkrcArchiv(aName, aVersion)
        Return oeffne(Path.Combine(OpenTests.sRoot, aName))
    End Function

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

    Private Shared Function datei(ByVal aName As String, ByVal ParamArray aZeilen() As String) As String
        Directory.CreateDirectory(sTmp)
        datei = Path.Combine(sTmp, aName)
        File.WriteAllLines(datei, aZeilen)
    End Function

    Private Shared Function rufe(ByVal aObjekt As Object, ByVal aName As String, ByVal ParamArray aArgs() As Object) As Object
        Return aObjekt.GetType.GetMethod(aName, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(aObjekt, aArgs)
    End Function

    Private Shared Function inhalt(ByVal aMain As MainFormExt, ByVal aDatei As String) As String
        Return File.ReadAllText(Path.Combine(aMain.mUnzippedPath, aDatei.Replace("\", "/")))
    End Function

    Private Shared Function programm(ByVal aVersion As String, ByVal aName As String, ByVal aBewegung As String) As String()
        Return {"&PARAM TPVW_VERSION = " & aVersion, "DEF " & aName & "( )", ";FOLD ;%{H}", ";ENDFOLD", ";FOLD ;%{H}", "SWITCH VW_SPS", "CASE 1", ";FOLD SPS_TRIG1{H}", ";ENDFOLD", "ENDSWITCH", ";ENDFOLD", aBewegung, ";FOLD 1: ;%{SE}%MKUKATPVW", ";ENDFOLD", ";FOLD {H}", ";ENDFOLD", ";ENDFOLD", "END"}
    End Function

    Private Const mPtp5 As String = ";FOLD PTP P1 VB=100% VE=0% ACC=100% Wzg=1 SPSTrig=0[1/100s] ;%{P}%MKUKATPVW,%CMOVE,%VPTP,%P 1:1, 2: VB=, 3:100, 4:%, 5: VE=, 6:0, 7:%, 8: ACC=, 9:100, 10:%, 11: Wzg=, 12:1, 13: SPSTrig=, 14:0, 15:[1/100s], 16: , 17:1, 18:-1, 19:1"

    <Fact>
    Public Sub Vkrc2NachVkrc4()
        Dim lMain As MainFormExt = archiv("Imp83", "8.3")
        Dim lQuelle As String = datei("Folge5.src", programm("5.4", "Folge5", mPtp5))
        datei("Folge5.dat", "&PARAM TPVW_VERSION = 5.4", "DEFDAT Folge5", "INT VW_MAX_SPS = 1", "ENDDAT")
        CType(lMain.mProjectTree, ProjectTree).import2ToVkrc4(lQuelle)
        Dim lSrc As String = inhalt(lMain, "KRC\R1\Folgen\Folge5.src")
        Assert.Contains("&PARAM TPVW_VERSION = 8.3", lSrc)
        Assert.Contains("Wzg=1 Base=0 SPSTrig=0[1/100s] ;%{P}%MKUKATPVW,%CMOVE8,%VPTP", lSrc)
        Assert.Contains("11: RobWzg=, 12:1, 13: Base=, 14:0, 15: SPSTrig=, 16:0, 17:[1/100s], 18: , 19:1, 20:-1, 21:1", lSrc)
        Assert.Contains("&PARAM TPVW_VERSION = 8.3", inhalt(lMain, "KRC\R1\Folgen\Folge5.dat"))
        Assert.EndsWith("Folge5.src", CType(lMain.mActiveMainTabControl.SelectedTab, BaseTabPage).mFileName)
    End Sub

    <Fact>
    Public Sub Vkrc4NachVkrc2()
        Dim lMain As MainFormExt = archiv("Imp5", "5.4")
        Dim lQuelle As String = datei("Up8.src", programm("8.3", "Up8", ";FOLD PTP P1 VB=100% VE=0% ACC=100% RobWzg=1 Base=0 SPSTrig=0[1/100s] ;%{P}%MKUKATPVW,%CMOVE8,%VPTP,%P 1:1, 2: VB=, 3:100, 4:%, 5: VE=, 6:0, 7:%, 8: ACC=, 9:100, 10:%, 11: RobWzg=, 12:1, 13: Base=, 14:0, 15: SPSTrig=, 16:0, 17:[1/100s], 18: , 19:1, 20:-1, 21:1"))
        datei("Up8.dat", "&PARAM TPVW_VERSION = 8.3", "DEFDAT Up8", "INT VW_MAX_SPS = 1", "ENDDAT")
        Directory.CreateDirectory(Path.Combine(lMain.mUnzippedPath, "KRC/R1/UPs"))
        CType(lMain.mProjectTree, ProjectTree).import4ToVkrc2(lQuelle)
        Dim lSrc As String = inhalt(lMain, "KRC\R1\UPs\Up8.src")
        Assert.Contains("&PARAM TPVW_VERSION = 5.4", lSrc)
        Assert.Contains(mPtp5, lSrc)
        Assert.Contains("&PARAM TPVW_VERSION = 5.4", inhalt(lMain, "KRC\R1\UPs\Up8.dat"))
    End Sub

    Private Shared Function textMakro(ByVal aMain As MainFormExt, ByVal aName As String, ByVal ParamArray aZeilen() As String) As BaseTextBox
        Dim lTree As ProjectTree = CType(aMain.mProjectTree, ProjectTree)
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
        Assert.Contains("&COMMENT Aus Text", lSrc)
        Assert.Contains("DEF Makro12( )", lSrc)
        Assert.Contains(";FOLD A100 = EIN ;%{E}%MKUKATPVW %CVW_SPS", lSrc)
        Assert.Contains(";FOLD Warte bis E7 ;%{E}", lSrc)
        Assert.Equal({"1: A100 = EIN", "2: Warte bis E7"}, lBox.Lines.Select(Function(z) z.Trim).Where(Function(z) z <> ""))
    End Sub

    <Fact>
    Public Sub TextTriggermakroBehaeltTriggerBeimUebernehmen()
        Dim lMain As MainFormExt = archiv("Imp83", "8.3")
        Dim lBox As TriggerTextBox = textMakro(lMain, "Makrotrigger12", "Trigger 1 : Wenn E5 dann", "A10 = EIN")
        Dim lSrc As String = inhalt(lMain, "KRC\R1\Makros\Makrotrigger12.src")
        Assert.Contains("GLOBAL INTERRUPT DECL 31 WHEN $IN[5] DO MAKROTRIGGER(2,1)", lSrc)
        Assert.Contains("Trigger 2 : Wenn AUS dann", lSrc)
        lBox.Commit()
        Assert.Contains("Trigger 1 : Wenn E5", lBox.Text)
        Assert.Contains("A10 = EIN", lBox.Text)
    End Sub

End Class
