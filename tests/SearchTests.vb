Imports System.IO
Imports System.Reflection
Imports MDIIxrario
Imports Xunit

''' <summary>
''' Search/replace, go to definition with back/forward, second editor and compare, toolbox and view
''' toggles, on tiny VKRC 5 and KRC archives opened as the program opens them.
''' </summary>
Public Class SearchTests

    ''' <summary>
    ''' The process id in the folder name keeps runs in parallel processes from writing into each
    ''' other's files.
    ''' </summary>
    Private Shared ReadOnly sRoot As String = Path.Combine(Path.GetTempPath(), "h4search" & Process.GetCurrentProcess.Id)
    Private Shared ReadOnly sVkrc As String = Path.Combine(sRoot, "v")
    Private Shared ReadOnly sKrc As String = Path.Combine(sRoot, "k")
    ''' <summary>
    ''' Version header placed as the first line of the VKRC files.
    ''' </summary>
    Private Const cV As String = "&PARAM TPVW_VERSION = 5.5"

    Private Shared Sub datei(ByVal aRoot As String, ByVal aName As String, ByVal ParamArray aZeilen() As String)
        Dim lPfad As String = Path.Combine(aRoot, aName.Replace("\", "/"))
        Directory.CreateDirectory(Path.GetDirectoryName(lPfad))
        ' WriteAllLines ends every given line, the last one included, with a line break.
        File.WriteAllLines(lPfad, aZeilen)
    End Sub

    Private Shared Function feld(ByVal o As Object, ByVal aName As String) As Object
        ' Looks for a property first and then a field, public or not, on the instance. A name that
        ' is neither makes GetField return Nothing, and the call on it throws.
        Const b As BindingFlags = BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public
        Dim p As PropertyInfo = o.GetType.GetProperty(aName, b)
        If p IsNot Nothing Then Return p.GetValue(o)
        Return o.GetType.GetField(aName, b).GetValue(o)
    End Function

    ''' <summary>
    ''' Builds a minimal VKRC tree. The Folge has one PTP fold with its point P1 in the .dat, and
    ''' the UP carries the comment "Greifer pruefen". vw_user.ini has seven P sections, and the
    ''' machine data files hold empty DEFDAT blocks.
    ''' </summary>
    Private Shared Sub vkrcArchiv(ByVal v As String)
        datei(v, "KRC\R1\System\vw.src", cV, "DEF VW()", "END")
        datei(v, "KRC\R1\System\$config.dat", cV, "DEFDAT $CONFIG", "INT P_TYPE=5", "ENDDAT")
        datei(v, "KRC\R1\Folgen\folge1.src", cV, "&COMMENT Testfolge", "DEF FOLGE1()", ";FOLD ;%{H}", ";ENDFOLD", ";FOLD ;%{H}", "SWITCH VW_SPS", "CASE 1", ";FOLD SPS_TRIG1{H}", ";ENDFOLD", "ENDSWITCH", ";ENDFOLD",
              ";FOLD PTP VB=100% VE=0% ACC=100% Wzg=1 SPSTrig=0[1/100s] ;%{P}%MKUKATPVW,%CMOVE,%VPTP,%P 1:1, 2: VB=, 3:100, 4:%, 5: VE=, 6:0, 7:%, 8: ACC=, 9:100, 10:%, 11: Wzg=, 12:1, 13: SPSTrig=, 14:0, 15:[1/100s], 16: , 17:1, 18:-1, 19:1",
              ";FOLD 1: ;%{SE}%MKUKATPVW", ";ENDFOLD", ";FOLD {H}", ";ENDFOLD", ";ENDFOLD", "END")
        datei(v, "KRC\R1\Folgen\folge1.dat", cV, "DEFDAT FOLGE1", "INT VW_MAX_SPS = 1", "DECL VW_MPARA_TYP P1_D={TOOL_NO 1,BASE_NO 0,VB 100,VE 0,ACC 100,TRG_TIME 0,MOVE_TYPE #PTP_MOTION}", "DECL E6POS P1={X 100.0,Y 200.0,Z 300.0,A 0.0,B 90.0,C 0.0,S 6,T 27,E1 0.0}", "ENDDAT")
        datei(v, "KRC\R1\UPs\up12.src", cV, "&COMMENT Greifer pruefen", "DEF UP12()", "END")
        datei(v, "KRC\R1\Makros\makro3.src", cV, "&COMMENT Makro drei", "DEF MAKRO3()", "END")
        datei(v, "KRC\R1\VW_User\vw_user.src", cV, "DEF VW_USER(A:IN,B:IN,C:IN,D:IN,E:IN,F:IN,G:IN,H:IN,I:IN)", "END")
        datei(v, "C\KRC\Roboter\Init\vw_user.ini", "TITEL = Greifer", "[UNTERGRUPPE1]", "NAME = Zange", "[P1]", "NAME = Nr", "1=eins", "[P2]", "[P3]", "[P4]", "[P5]", "[P6]", "[P7]")
        For Each lMada As String In {"KRC\R1\MADA\$machine.dat", "KRC\Steu\MADA\$custom.dat", "KRC\Steu\MADA\$option.dat", "KRC\Steu\MADA\$machine.dat"}
            datei(v, lMada, "DEFDAT X", "ENDDAT")
        Next
    End Sub

    ''' <summary>
    ''' A shared constructor runs once, before the first test of the class uses it. Both archives
    ''' therefore exist for all tests.
    ''' </summary>
    Shared Sub New()
        vkrcArchiv(sVkrc)
        ' These files get an empty DEFDAT. The two prog1 files are then overwritten with their
        ' real content below.
        For Each lName As String In {"KRC\R1\System\$config.dat", "KRC\Steu\MADA\$custom.dat", "KRC\Steu\MADA\$option.dat", "KRC\R1\Program\prog1.src", "KRC\R1\Program\prog1.dat"}
            datei(sKrc, lName, "DEFDAT X", "ENDDAT")
        Next
        ' The KRC archive has no version header; prog1.src assigns zaehler, which prog1.dat
        ' declares.
        datei(sKrc, "KRC\R1\Program\prog1.src", "DEF prog1( )", "zaehler = 1", "END")
        datei(sKrc, "KRC\R1\Program\prog1.dat", "DEFDAT prog1", "DECL INT zaehler = 0", "ENDDAT")
    End Sub

    Private Shared Function oeffnen(ByVal aPfad As String) As MainFormExt
        Dim lMdi As MDIParent1 = Hauptfenster()
        For Each f As Form In lMdi.MdiChildren
            f.Close()
        Next
        Meldungen.Clear()
        lMdi.openFile(aPfad)
        ' Shows the main window so that Activate and focus take effect, and DoEvents lets queued
        ' window messages run first.
        lMdi.Show()
        oeffnen = lMdi.MdiChildren.OfType(Of MainFormExt).Last
        oeffnen.Activate()
        Application.DoEvents()
    End Function

    Private Shared Function editor(ByVal aMain As MainFormExt) As BaseTextBox
        ' The selected tab is cast to BaseTabPage, so a tab of another kind throws here.
        Return CType(aMain.mActiveMainTabControl.SelectedTab, BaseTabPage).mTextBox
    End Function

    Private Shared Function suche(ByVal aMain As MainFormExt, ByVal aText As String, Optional ByVal aAlle As Boolean = False) As Object
        ' The search text goes in through mSettings.Suchtext before the dialog opens rather than
        ' being typed into it.
        Hauptfenster().mSettings.Suchtext = aText
        aMain.Suchen()
        Dim lDlg As Object = feld(aMain, "mSuchDlg")
        CType(feld(lDlg, "CbAll"), CheckBox).Checked = aAlle
        CType(feld(lDlg, "OK_Button"), Button).PerformClick()
        ' Returned as Object because its controls are only reached through feld.
        Return lDlg
    End Function

    <Fact>
    Public Sub SucheFindetKommentarImUpOrdner()
        ' Only the UP's comment line is expected as a hit, although vw_user.ini also contains the
        ' word.
        Dim lDlg As Object = suche(oeffnen(sVkrc), "Greifer")
        Dim lItems As ListView.ListViewItemCollection = CType(feld(lDlg, "ListView1"), ListView).Items
        Assert.Equal(1, lItems.Count)
        Assert.Equal("up12.src", lItems(0).Text)
        ' SubItems(2) is the column holding the text of the matching line.
        Assert.Equal("&COMMENT Greifer pruefen", lItems(0).SubItems(2).Text)
        CType(feld(lDlg, "CbRegex"), CheckBox).Checked = True
        ' An unbalanced "[" is not a valid regular expression.
        CType(feld(lDlg, "CoSearchText"), ComboBox).Text = "Greifer["
        CType(feld(lDlg, "OK_Button"), Button).PerformClick()
        ' The message carries the pattern in lower case, so the check looks for "greifer[".
        Assert.Contains(Meldungen, Function(m) m.Contains("greifer["))
        CType(lDlg, Form).Close()
    End Sub

    ''' <summary>
    ''' A search hit opens its file under KRC/R1/Folgen as the archive spells it.
    ''' </summary>
    <Fact>
    Public Sub SuchtrefferOeffnetDateiUnterKrc()
        Dim lMain As MainFormExt = oeffnen(sVkrc)
        Dim lDlg As Object = suche(lMain, "Testfolge")
        CType(feld(lDlg, "ListView1"), ListView).Items(0).Selected = True
        CType(feld(lDlg, "BtZeigen"), Button).PerformClick()
        CType(lDlg, Form).Close()
        ' On failure, every message is joined into the assert text.
        Assert.True(Meldungen.Count = 0, String.Join(" || ", Meldungen))
        ' The path is expected with the archive's own KRC/R1/Folgen spelling.
        Assert.Equal(Path.Combine(sVkrc, "KRC/R1/Folgen/folge1.src"), CType(lMain.mActiveMainTabControl.SelectedTab, BaseTabPage).mFileName)
    End Sub

    <Fact>
    Public Sub ErsetzenUndAlleErsetzen()
        File.WriteAllLines(Path.Combine(sVkrc, "notiz.txt"), {"alt eins", "alt zwei", "alt drei"})
        Dim lMain As MainFormExt = oeffnen(sVkrc)
        Dim lDlg As Object = suche(lMain, "alt", True)
        Dim lListe As ListView = CType(feld(lDlg, "ListView1"), ListView)
        Assert.Equal(3, lListe.Items.Count)
        CType(feld(lDlg, "TbErsetzen"), TextBox).Text = "neu"
        lListe.Items(0).Selected = True
        ' The private showaResult opens the selected hit in the editor, which Ersetzen then acts
        ' on.
        lDlg.GetType.GetMethod("showaResult", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(lDlg, Nothing)
        CType(feld(lDlg, "BtErsetzen"), Button).PerformClick()
        Assert.Equal("neu eins", editor(lMain).Lines(0))
        CType(feld(lDlg, "BtAlleErsetzen"), Button).PerformClick()
        Assert.Equal({"neu eins", "neu zwei", "neu drei"}, editor(lMain).Lines.Take(3))
        ' After replacing all, the hit list is empty.
        Assert.Equal(0, lListe.Items.Count)
        CType(lDlg, Form).Close()
    End Sub

    <Fact>
    Public Sub KontextsucheDefinitionZurueckVorZweiterEditorVergleich()
        Dim lMain As MainFormExt = oeffnen(sKrc)
        Dim lSrc As String = Path.Combine(sKrc, "KRC/R1/Program/prog1.src")
        Assert.True(lMain.mActiveMainTabControl.AddTextTab(lSrc))
        Dim lBox As BaseTextBox = editor(lMain)
        ' Line index 1 is "zaehler = 1"; two characters in puts the caret inside the word zaehler.
        lBox.SelectionStart = lBox.GetFirstCharIndexFromLine(1) + 2
        ' The protected OnMouseClick is raised through reflection, as a real click in the editor
        ' would raise it.
        GetType(Control).GetMethod("OnMouseClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(lBox, {New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0)})
        lBox.suchen()
        Dim lDlg As Form = CType(feld(lMain, "mSuchDlg"), Form)
        ' Context search finds exactly one hit, the assignment line in prog1.src.
        Assert.Equal("zaehler = 1", CType(feld(lDlg, "ListView1"), ListView).Items.Cast(Of ListViewItem).Single.SubItems(2).Text)
        lDlg.Close()
        ' F12 is sent through the protected OnKeyDown. It must open prog1.dat with the declaration
        ' up to the name selected.
        GetType(Control).GetMethod("OnKeyDown", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(lBox, {New KeyEventArgs(Keys.F12)})
        Dim lDat As BaseTextBox = editor(lMain)
        Assert.EndsWith("prog1.dat", lDat.mFilename.ToLower)
        Assert.Equal("DECL INT zaehler ", lDat.SelectedText)
        lMain.goBack()
        ' Back and forward must return the very same editor objects, not new ones.
        Assert.Same(lBox, editor(lMain))
        lMain.goForward()
        Assert.Same(lDat, editor(lMain))
        lMain.zweiterEditor()
        ' The second editor puts a SplitContainer into the right panel.
        Assert.IsType(Of SplitContainer)(CType(feld(lMain, "SplitContainer1"), SplitContainer).Panel2.Controls(0))
        Assert.Same(lDat, lMain.getOpenTextBox(lDat.mFilename))
        Dim lVergleich As New CompareDlg(lBox, lDat)
        Dim lRot As RichTextBox = CType(feld(lVergleich, "RtbFirst"), RichTextBox)
        ' Line index 1 differs between the two files ("zaehler = 1" against "DECL INT zaehler =
        ' 0"), so the first box must show it in red.
        lRot.Select(lRot.GetFirstCharIndexFromLine(1), 1)
        Assert.Equal(Color.Red, lRot.SelectionColor)
        lMain.zweiterEditorEntfernen()
        ' Removing the second editor puts a MainTabControl back in that panel.
        Assert.IsType(Of MainTabControl)(CType(feld(lMain, "SplitContainer1"), SplitContainer).Panel2.Controls(0))
    End Sub

    <Fact>
    Public Sub ToolboxLeistenUndSpsAnzeige()
        Dim lMdi As MDIParent1 = Hauptfenster()
        Dim lMain As MainFormExt = oeffnen(sVkrc)
        Assert.True(lMain.mActiveMainTabControl.AddTextTab(Path.Combine(sVkrc, "KRC/R1/Folgen/folge1.src")))
        Dim lBox As BaseTextBox = editor(lMain)
        Dim lZeilen As Integer = lBox.Lines.Length
        CType(feld(lMdi, "ToolboxToolStripMenuItem"), ToolStripMenuItem).PerformClick()
        Assert.True(lMdi.mToolBox.Visible)
        lMdi.mToolBox.Close()
        ' Closing the toolbox must clear the main window's reference to it.
        Assert.Null(lMdi.mToolBox)
        For Each lName As String In {"ToolBarToolStripMenuItem", "StatusBarToolStripMenuItem"}
            CType(feld(lMdi, lName), ToolStripMenuItem).PerformClick()
        Next
        ' After one click on each item both bars are hidden; a second click on each shows them
        ' again.
        Assert.False(CType(feld(lMdi, "ToolS"), ToolStrip).Visible)
        Assert.False(CType(feld(lMdi, "StatusStrip"), StatusStrip).Visible)
        For Each lName As String In {"ToolBarToolStripMenuItem", "StatusBarToolStripMenuItem"}
            CType(feld(lMdi, lName), ToolStripMenuItem).PerformClick()
        Next
        Assert.True(CType(feld(lMdi, "ToolS"), ToolStrip).Visible)
        CType(feld(lMdi, "SPSAnzeigenToolStripMenuItem"), ToolStripMenuItem).PerformClick()
        ' Showing the SPS view must shorten the editor text. A second click must restore the exact
        ' original line count.
        Assert.True(lBox.Lines.Length < lZeilen)
        CType(feld(lMdi, "SPSAnzeigenToolStripMenuItem"), ToolStripMenuItem).PerformClick()
        Assert.Equal(lZeilen, lBox.Lines.Length)
    End Sub

    <Fact>
    Public Sub MaschinendatenEinesVkrcArchivs()
        ' A separate folder m keeps the extra files away from the archive the other tests share.
        Dim m As String = Path.Combine(sRoot, "m")
        vkrcArchiv(m)
        datei(m, "KRC\R1\Folgen\cell.src", cV, "DEF CELL()", "FOLGE1()", "FOLGE7()", "END")
        datei(m, "KRC\R1\MADA\$robcor.dat", "$MODEL_NAME[]=""#KR16 C2""")
        ' The serial number 4711 matches the name of the calibration file 4711.cal written below.
        datei(m, "am.ini", "Date=01.02.2020", "IRSerialNr=4711", "Version=V5.6")
        Dim lAchsen As IEnumerable(Of Integer) = Enumerable.Range(1, 12)
        ' Holds soft limits for 12 axes with $SOFTN_END[i]=-i and $SOFTP_END[i]=i. For i=12 this
        ' gives SOFTP_END12 = "12".
        datei(m, "KRC\R1\MADA\$machine.dat", {"INT $NUM_AX=6", "INT $EX_AX_NUM=1"}.Concat(lAchsen.SelectMany(Function(i) {"$SOFTN_END[" & i & "]=-" & i, "$SOFTP_END[" & i & "]=" & i})).ToArray)
        datei(m, "KRC\R1\System\$config.dat", cV, "INT MAX_TOOL=2", "TOOL_NAME[2,]=""Greifer""", "DEF_ZANGE[1]={TYP 2,A_AUF 17,A_ZU 18,A_NAME_AUF[] ""Zange auf""}", "DEF_IBSZANGE[1]={SEGMENT 3,TEILNEHMER 4,IBS_MODE #AN,NAME[] ""Zange""}", "DECL INT B_FBIT[2]", "B_FBIT[2]=17")
        ' Replaces the empty $custom.dat from vkrcArchiv with torque values for all 12 axes.
        File.WriteAllLines(Path.Combine(m, "KRC/Steu/MADA/$custom.dat"), lAchsen.SelectMany(Function(i) {"$TORQMON_DEF[" & i & "]=200", "$TORQMON_COM_DEF[" & i & "]=100"}))
        datei(m, "C\KRC\Roboter\Ir_Spec\4711.cal", "[FirstEncoderValues]", "Axis1=123")
        Dim lMdi As MDIParent1 = Hauptfenster()
        Dim lMain As MainFormExt = oeffnen(m)
        Meldungen.Clear()
        CType(feld(lMdi, "MadaToolStripMenuItem"), ToolStripMenuItem).PerformClick()
        Application.DoEvents()
        ' Opening the machine data must raise no message.
        Assert.Empty(Meldungen)
        Dim lMada As MadaTabPage = Assert.IsType(Of MadaTabPage)(lMain.mActiveMainTabControl.SelectedTab)
        ' The type comes from $robcor.dat, while serial number and version come from am.ini.
        Assert.Equal({"#KR16 C2", "4711", "V5.6"}, {lMada.mTBTyp.Text, lMada.mTBRoboterSN.Text, lMada.mTBSoftwareVer.Text})
        ' Intern reads 6, the value of $NUM_AX.
        Assert.Equal("6", lMada.mMadaAllgTabPage.mMadaAllgPropertyClass.Intern)
        Assert.Equal("12", lMada.mSoftEndTabPage.mSoftEndPropertyClass.SOFTP_END12)
        ' Index 1 holds tool 2, whose name TOOL_NAME[2,] sets.
        Assert.Equal("Greifer", lMada.mToolTabPage.mToolPropertyClass.mToolDatas(1).mToolName)
        ' Index 1 holds B_FBIT[2], which is 17.
        Assert.Equal("17", lMada.mBinTabPage.mBinPropertyClass.mBinOutDatas(1).fbit)
        Assert.Equal("123", CType(feld(lMada.mMadaCalTabPage, "mFevAchse1Tb"), TextBox).Text)
        ' The only 17 in DEF_ZANGE[1] is A_AUF, and it is expected as the second entry of the
        ' first row.
        Assert.Equal("17", CType(lMada.mZangeTabPage.mZangePropertyClass.mZangeDatas(0), String())(1))
        Assert.Equal(10, lMada.Controls.OfType(Of TabControl).Single.TabCount)
    End Sub

    <Fact>
    Public Sub LangtexteLadenUndHinzufuegen()
        Dim lMdi As MDIParent1 = Hauptfenster()
        Dim lMain As MainFormExt = oeffnen(sVkrc)
        ' Changing only the source path has no effect until it is reloaded through the menu.
        lMain.mLangTextQuelle = Path.Combine(sRoot, "texte.txt")
        File.WriteAllLines(lMain.mLangTextQuelle, {"$OUT[12] Greifer zu", "$IN[3] Teil da"})
        CType(feld(lMdi, "QuelleErneutLadenToolStripMenuItem"), ToolStripMenuItem).PerformClick()
        Assert.Equal("Greifer zu", lMain.mLangTexteTree.getLangtext(IoTypes.digitOut, 12, -1))
        Dim lDazu As String = Path.Combine(sRoot, "dazu.txt")
        File.WriteAllLines(lDazu, {"$OUT[12] Greifer auf"})
        Assert.True(lMain.mLangTexteTree.addLangtexte(lDazu))
        ' Added texts override the same output number and keep the other entries.
        Assert.Equal({"Greifer auf", "Teil da"}, {lMain.mLangTexteTree.getLangtext(IoTypes.digitOut, 12, -1), lMain.mLangTexteTree.getLangtext(IoTypes.digitIn, 3, -1)})
        lMain.mLangTexteTree.reload()
        ' reload reads the source again, which discards the added text.
        Assert.Equal("Greifer zu", lMain.mLangTexteTree.getLangtext(IoTypes.digitOut, 12, -1))
    End Sub

    <Fact>
    Public Sub UserIniMitSiebenUndZehnParametern()
        Dim lIni As String = Path.Combine(sRoot, "user10.ini")
        ' Two subgroups and ten P sections, P1 to P10.
        File.WriteAllLines(lIni, {"TITEL = Greifer", "[UNTERGRUPPE1]", "NAME = Auf", "[UNTERGRUPPE2]", "NAME = Zu"}.Concat(Enumerable.Range(1, 10).Select(Function(i) "[P" & i & "]")).ToArray)
        Dim lZehn As New UserIniFile(lIni)
        Assert.Equal(10, lZehn.mParaCount)
        Assert.Equal("102", lZehn.getHauptUgrIndex("Greifer", "Zu"))
        ' The default line uses the first subgroup, CN=101, while Zu, the second subgroup, gave
        ' 102 above. P1 to P9 hold 1 and P10 holds EIN.
        Assert.Equal("1: Greifer.NZ CN=101 P1=1 P2=1 P3=1 P4=1 P5=1 P6=1 P7=1 P8=1 P9=1 P10=EIN", lZehn.getDefaultUser)
        ' The seven-parameter ini from vkrcArchiv produces a different default line, starting with
        ' UGR1 and "P1= 1".
        Dim lSieben As New UserIniFile(Path.Combine(sVkrc, "C/KRC/Roboter/Init/vw_user.ini"))
        Assert.Equal(7, lSieben.mParaCount)
        Assert.StartsWith("1: Greifer.UGR1 P1= 1", lSieben.getDefaultUser)
    End Sub

End Class
