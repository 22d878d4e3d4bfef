Imports System.IO
Imports System.Reflection
Imports MDIIxrario
Imports Xunit

''' <summary>
''' Save as, closing a tab, the English texts and the trial start through the main window as the
''' program builds it.
''' </summary>
Public Class SaveExportTests

    Private Shared ReadOnly mDir As String = Path.Combine(Path.GetTempPath(), "h3save_tests")

    ''' <summary>
    ''' A second main window, made as on start: the texts come from the settings.
    ''' </summary>
    Private Shared Function neuesHauptfenster() As MDIParent1
        Dim lHaupt As MDIParent1 = Hauptfenster()
        neuesHauptfenster = New MDIParent1
        Globals.mMDIParent = lHaupt
    End Function

    Private Shared Function oeffne(ByVal aMdi As MDIParent1, ByVal aName As String, ByVal aText As String) As MainFormExt
        Dim lFile As String = Path.Combine(mDir, aName)
        File.WriteAllText(lFile, aText)
        For Each lChild As Form In aMdi.MdiChildren
            lChild.Close()
        Next
        aMdi.openFile(lFile)
        Return aMdi.MdiChildren(0)
    End Function

    <Fact>
    Public Sub SpeichernUnterSchreibtUndMeldetErfolg()
        Dim lMdi As MDIParent1 = Hauptfenster()
        For Each lName As String In {"notiz.txt", "werte.dat"}
            Dim lBox As BaseTextBox = oeffne(lMdi, lName, "Zeile 1" & vbLf & "Zeile 2").getActiveBaseTabPage().mTextBox
            Dim lZiel As String = Path.Combine(mDir, "kopie_" & lName)
            Assert.True(lBox.SaveAs(lZiel), lBox.GetType.Name)
            Assert.Equal(lBox.Text, File.ReadAllText(lZiel).TrimEnd(vbLf))
        Next
    End Sub

    <Fact>
    Public Sub SchliessenEntferntDenUngeaendertenReiter()
        Dim lMdi As MDIParent1 = Hauptfenster()
        Dim lMain As MainFormExt = oeffne(lMdi, "zu.txt", "x")
        lMain.Activate()
        Assert.Equal(1, lMain.mActiveMainTabControl.TabPages.Count)
        lMain.mActiveMainTabControl.closeTab()
        Assert.Equal(0, lMain.mActiveMainTabControl.TabPages.Count)
    End Sub

    <Fact>
    Public Sub EnglischGiltFuerMenueUndMeldungen()
        SaveSetting("RalviNia", "Editor", "English", "True")
        Try
            Dim lMdi As MDIParent1 = neuesHauptfenster()
            Assert.Equal("File", lMdi.MainMenuStrip.Items(0).Text)
            Assert.Equal("Invalid File: ", MDInvalidFile)
        Finally
            SaveSetting("RalviNia", "Editor", "English", "False")
            SetResourcesGe()
        End Try
        Assert.Equal("Datei", neuesHauptfenster().MainMenuStrip.Items(0).Text)
    End Sub

    <Fact>
    Public Sub ErsterStartSetztDenProbebeginn()
        Dim lMdi As MDIParent1 = Hauptfenster()
        lMdi.mSettings.Einstieg = Date.MinValue
        Assert.True(lMdi.readBlock())
        Assert.True(Math.Abs((Date.Now - lMdi.mSettings.Einstieg).TotalMinutes) < 1)
        Assert.True(lMdi.readBlock())
        Meldungen.Clear()
        lMdi.mSettings.Einstieg = Date.Now.AddDays(-365)
        Assert.False(lMdi.readBlock())
        Assert.Single(Meldungen)
        lMdi.mSettings.Einstieg = Date.Now
    End Sub

    Private Shared Function archiv(ByVal ParamArray aDateien() As String) As MainFormExt
        Dim lOrdner As String = Path.Combine(mDir, "A" & Guid.NewGuid.ToString("N").Substring(0, 6))
        For i As Integer = 0 To aDateien.Length - 1 Step 2
            Dim lPfad As String = Path.Combine(lOrdner, aDateien(i).Replace("\", "/"))
            Directory.CreateDirectory(Path.GetDirectoryName(lPfad))
            File.WriteAllText(lPfad, aDateien(i + 1).Replace("|", vbCrLf))
        Next
        Dim lMdi As MDIParent1 = Hauptfenster()
        For Each lChild As Form In lMdi.MdiChildren
            lChild.Close()
        Next
        Meldungen.Clear()
        File.Delete(exportDatei)
        lMdi.openFile(lOrdner)
        Return lMdi.MdiChildren.OfType(Of MainFormExt).Last
    End Function

    Private Shared ReadOnly exportDatei As String = Path.Combine(My.Computer.FileSystem.SpecialDirectories.MyDocuments, "RalviNiaExport.pdf")


    ''' <summary>
    ''' Word export of a Fanuc archive (ExportFanuc) and of a VKRC archive through its machine data page
    ''' (ExportIngoldstadt); the Word stand-in writes the document as text.
    ''' </summary>
    <Fact>
    Public Sub WordExportFanucUndVkrc()
        Dim lMain As MainFormExt = archiv("FOLGE1.LS", "/PROG  FOLGE1|/ATTR|COMMENT = ""Test"";|/MN|   1:  UFRAME_NUM=1 ;|/POS|/END",
            "VERSION.DG", "$VERSION:   V8.30P/35 7DC3", "ARGNAME.DT", "[MAIN1]|NAME=""Greifer""", "SYSTEM.VA", "", "SYMOTN.VA", "$SCR_GRP[1].$NUM_AXES = 6|$SCR.$NUM_GROUP = 1|$PARAM_GROUP[1].$LOWERLIMS|" & String.Join("|", Enumerable.Repeat(" [1] = -170", 9)) &
                "|$PARAM_GROUP[1].$UPPERLIMS|" & String.Join("|", Enumerable.Repeat(" [1] = 170", 9)) & "|$MRR_GRP[1].$ARMLOAD  ARRAY[3] OF REAL| [1] = 25.0|$PLST_GRP1 ARRAY[0]",
            "SYSMAST.VA", "  Field: $DMR_GRP[1].$MASTER_DONE  Access: RW: BOOLEAN = TRUE")
        Hauptfenster().mSettings.ExportTeile = 1 Or 4 Or 16 Or 32
        Call New ExportFanuc(lMain).Export()
        Assert.Contains("FOLGE1 <Test>" & vbLf & "Nr" & vbTab & "Zeile" & vbLf & "1" & vbTab & "UFRAME_NUM=1", File.ReadAllText(exportDatei).Replace(vbCr, ""))
        Dim v As String = "&PARAM TPVW_VERSION = 8.3"
        Dim lMoment As String = v & String.Concat(Enumerable.Range(1, 6).Select(Function(i) "|$TORQMON_DEF[" & i & "]=200"))
        lMain = archiv("KRC\R1\System\vw.src", v & "|DEF VW( )|END",
            "KRC\R1\VW_User\vw_user.src", v & "|DEF VW_USER(P1:IN,P2:IN,P3:IN,P4:IN,P5:IN,P6:IN,P7:IN,P8:IN,P9:IN)|END",
            "C\KRC\Roboter\Init\vw_user.ini", "TITEL=Greifer|[UNTERGRUPPE1]|NAME=Auf|[P1]|[P2]|[P3]|[P4]|[P5]|[P6]|[P7]",
            "KRC\R1\Folgen\Folge1.src", "&COMMENT Testfolge|" & v & "|DEF Folge1( )|;FOLD ;%{H}|;ENDFOLD|;FOLD ;%{H}|SWITCH VW_SPS|CASE 1|;FOLD SPS_TRIG1{H}|;ENDFOLD|ENDSWITCH|;ENDFOLD|END",
            "KRC\R1\Folgen\Folge1.dat", v & "|DEFDAT Folge1|INT VW_MAX_SPS = 1|ENDDAT", "KRC\R1\Folgen\cell.src", v & "|LOOP|Folge1()",
            "KRC\R1\MADA\$machine.dat", v, "KRC\R1\System\$config.dat", v & "|DEF_ZANGE[1]={TYP 1}|DEF_IBSZANGE[1]={SEGMENT 1}",
            "KRC\STEU\Mada\$custom.dat", lMoment, "KRC\Steu\MADA\$custom.dat", lMoment, "KRC\R1\MADA\$robcor.dat", v,
            "KRC\STEU\Mada\$machine.dat", v, "KRC\STEU\Mada\$option.dat", v, "am.ini", "")
        lMain.mActiveMainTabControl.AddMadaTab(lMain.mUnzippedPath)
        Call CType(lMain.mActiveMainTabControl.SelectedTab, MadaTabPage).Export()
        Dim lText As String = File.ReadAllText(exportDatei).Replace(vbCr, "")
        Assert.Contains("Folge1 <Testfolge>" & vbLf & "Nr" & vbTab & "Zeile" & vbTab & "Punkt" & vbLf & "1" & vbTab & "DEF Folge1( )", lText)
        Assert.Contains("A1" & vbTab & vbTab & vbTab & "200", lText)
    End Sub

    Private Shared Function menue(ByVal aName As String, Optional ByVal aItems As ToolStripItemCollection = Nothing) As ToolStripMenuItem
        For Each lItem As ToolStripMenuItem In If(aItems, Hauptfenster().MainMenuStrip.Items).OfType(Of ToolStripMenuItem)
            menue = If(lItem.Name = aName, lItem, menue(aName, lItem.DropDownItems))
            If menue IsNot Nothing Then Exit Function
        Next
    End Function

    ''' <summary>
    ''' Exit: the closing of the main window writes window layout and export data to the settings.
    ''' </summary>
    <Fact>
    Public Sub BeendenSchreibtDieEinstellungen()
        Dim lMdi As MDIParent1 = Hauptfenster()
        Dim lMain As MainFormExt = oeffne(lMdi, "ende.txt", "x")
        lMdi.mSettings.ExportErsteller = "Ersteller " & Date.Now.Ticks
        GetType(MDIParent1).GetMethod("MDIParent1_FormClosing", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(lMdi, {lMdi, New FormClosingEventArgs(CloseReason.UserClosing, False)})
        Assert.Equal(lMdi.mSettings.ExportErsteller, GetSetting("RalviNia", "Export", "ExportErsteller"))
        Assert.Contains(";" & lMain.getWindowSettings, GetSetting("RalviNia", "Editor", "MDIParentSetting"))
    End Sub

    ''' <summary>
    ''' Window menu close all and help menu (missing manual, About).
    ''' </summary>
    <Fact>
    Public Sub FensterUndHilfe()
        Dim lMdi As MDIParent1 = Hauptfenster()
        oeffne(lMdi, "eins.txt", "1")
        Dim lAbb As String = Path.Combine(mDir, "abb", "RAPID", "TASK1", "PROGMOD")
        Directory.CreateDirectory(lAbb)
        File.WriteAllText(Path.Combine(lAbb, "Main.mod"), "MODULE Main" & vbLf & "ENDMODULE")
        lMdi.openFile(Path.Combine(mDir, "abb"))
        menue("CloseAllToolStripMenuItem").PerformClick()
        Assert.Empty(lMdi.MdiChildren)
        Meldungen.Clear()
        menue("BedienungsanleitungToolStripMenuItem").PerformClick()
        Assert.Single(Meldungen)
        menue("AboutToolStripMenuItem").PerformClick()
        Dim lAbout As Form = Application.OpenForms.OfType(Of AboutBox1).Single
        lAbout.Close()
    End Sub

    ''' <summary>
    ''' Licence menu: without a licence both entries say so; the trial check is not passed by them.
    ''' </summary>
    <Fact>
    Public Sub LizenzMenue()
        Meldungen.Clear()
        menue("LizenzdatenToolStripMenuItem1").PerformClick()
        menue("LizenzPrüfenToolStripMenuItem").PerformClick()
        Assert.StartsWith(MDNoValidLicence & vbCrLf & "ID: ", Meldungen(0))
        Assert.Equal(If(Hauptfenster().readBlock(), MDValidLicense, MDNoValidLicence), Meldungen(1))
    End Sub

End Class
