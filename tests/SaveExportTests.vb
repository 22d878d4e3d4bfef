Imports System.IO
Imports System.Reflection
Imports MDIIxrario
Imports Xunit

''' <summary>
''' Save as, closing a tab, the English texts and the trial start through the main window as the
''' program builds it.
''' </summary>
Public Class SaveExportTests

    ''' <summary>
    ''' Every helper in this class writes its input files below this folder in the system temp path.
    ''' The name is fixed, so repeated runs reuse and overwrite the same files.
    ''' </summary>
    Private Shared ReadOnly mDir As String = Path.Combine(Path.GetTempPath(), "h3save_tests")

    ''' <summary>
    ''' A second main window, made as on start: the texts come from the settings.
    ''' </summary>
    Private Shared Function neuesHauptfenster() As MDIParent1
        ' The shared main window is fetched before the new one is built and is written back into
        ' Globals.mMDIParent afterwards. Later calls to Hauptfenster therefore keep reaching the
        ' same window, whatever the constructor put there.
        Dim lHaupt As MDIParent1 = Hauptfenster()
        neuesHauptfenster = New MDIParent1
        Globals.mMDIParent = lHaupt
    End Function

    ''' <summary>
    ''' Writes aText to aName in mDir, closes every open child and then opens the file. Because the
    ''' earlier children are closed first, MdiChildren(0) is taken as the window for this file.
    ''' </summary>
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
        ' One plain text name and one .dat name, so SaveAs runs on each editor type this produces.
        ' The editor's type name is passed as the failure message so a failing case shows which
        ' editor it was.
        For Each lName As String In {"notiz.txt", "werte.dat"}
            Dim lBox As BaseTextBox = oeffne(lMdi, lName, "Zeile 1" & vbLf & "Zeile 2").getActiveBaseTabPage().mTextBox
            Dim lZiel As String = Path.Combine(mDir, "kopie_" & lName)
            Assert.True(lBox.SaveAs(lZiel), lBox.GetType.Name)
            ' The saved file may end with a line feed that the editor text does not have. For
            ' example, "Zeile 1\nZeile 2\n" is trimmed to "Zeile 1\nZeile 2" before comparing.
            Assert.Equal(lBox.Text, File.ReadAllText(lZiel).TrimEnd(vbLf))
        Next
    End Sub

    <Fact>
    Public Sub SchliessenEntferntDenUngeaendertenReiter()
        Dim lMdi As MDIParent1 = Hauptfenster()
        Dim lMain As MainFormExt = oeffne(lMdi, "zu.txt", "x")
        lMain.Activate()
        ' The freshly opened file must be the only tab. This makes the count of 0 after Schliessen
        ' mean that this very tab was removed.
        Assert.Equal(1, lMain.mActiveMainTabControl.TabPages.Count)
        ' The caret stands in the editor, as when the user closes the tab he works in.
        lMain.getActiveBaseTabPage().mTextBox.Focus()
        lMdi.Schliessen()
        Assert.Equal(0, lMain.mActiveMainTabControl.TabPages.Count)
        ' No selected tab may remain after the last one is gone.
        Assert.Null(lMain.mActiveMainTabControl.SelectedTab)
    End Sub

    <Fact>
    Public Sub EnglischGiltFuerMenueUndMeldungen()
        ' Interaction.SaveSetting stores the language flag under the application and section
        ' names. The flag is read only when a main window is constructed, so a new window is made
        ' to see it.
        SaveSetting("RalviNia", "Editor", "English", "True")
        Try
            Dim lMdi As MDIParent1 = neuesHauptfenster()
            Assert.Equal("File", lMdi.MainMenuStrip.Items(0).Text)
            ' The shared message texts switch language together with the menu.
            Assert.Equal("Invalid File: ", MDInvalidFile)
        Finally
            SaveSetting("RalviNia", "Editor", "English", "False")
            SetResourcesGe()
        End Try
        ' A window built after the reset must show German again. This proves the switch is undone,
        ' not just skipped.
        Assert.Equal("Datei", neuesHauptfenster().MainMenuStrip.Items(0).Text)
    End Sub

    <Fact>
    Public Sub ErsterStartSetztDenProbebeginn()
        Dim lMdi As MDIParent1 = Hauptfenster()
        ' Date.MinValue marks a trial that has never started. The first readBlock must accept it
        ' and store the current time as the start.
        lMdi.mSettings.Einstieg = Date.MinValue
        Assert.True(lMdi.readBlock())
        Assert.True(Math.Abs((Date.Now - lMdi.mSettings.Einstieg).TotalMinutes) < 1)
        ' A second call right after the start must still pass.
        Assert.True(lMdi.readBlock())
        Meldungen.Clear()
        ' A start 365 days back must be refused with exactly one message.
        lMdi.mSettings.Einstieg = Date.Now.AddDays(-365)
        Assert.False(lMdi.readBlock())
        Assert.Single(Meldungen)
        ' Leaves the shared settings with a fresh trial start, so later tests that call readBlock
        ' are not refused.
        lMdi.mSettings.Einstieg = Date.Now
    End Sub

    ''' <summary>
    ''' Arguments come in pairs of relative path and content, so their count must be even; an odd
    ''' count indexes past the end. Each call gets a new folder with six hex characters of a GUID.
    ''' For example, ("KRC\R1\a.src", "DEF A( )|END") writes &lt;folder&gt;/KRC/R1/a.src holding
    ''' "DEF A( )", CRLF, "END".
    ''' </summary>
    Private Shared Function archiv(ByVal ParamArray aDateien() As String) As MainFormExt
        Dim lOrdner As String = Path.Combine(mDir, "A" & Guid.NewGuid.ToString("N").Substring(0, 6))
        For i As Integer = 0 To aDateien.Length - 1 Step 2
            ' Backslashes become slashes so the nested path also forms on a Unix file system.
            Dim lPfad As String = Path.Combine(lOrdner, aDateien(i).Replace("\", "/"))
            Directory.CreateDirectory(Path.GetDirectoryName(lPfad))
            File.WriteAllText(lPfad, aDateien(i + 1).Replace("|", vbCrLf))
        Next
        Dim lMdi As MDIParent1 = Hauptfenster()
        For Each lChild As Form In lMdi.MdiChildren
            lChild.Close()
        Next
        ' Old messages and an old export file are removed before opening. The asserts then only
        ' see what this archive and its export produce.
        Meldungen.Clear()
        File.Delete(exportDatei)
        lMdi.openFile(lOrdner)
        ' The newly opened folder is the last MainFormExt among the children.
        Return lMdi.MdiChildren.OfType(Of MainFormExt).Last
    End Function

    ''' <summary>
    ''' All export tests read this one file in the documents folder. Like mDir, it is initialised
    ''' before any test method runs.
    ''' </summary>
    Private Shared ReadOnly exportDatei As String = Path.Combine(My.Computer.FileSystem.SpecialDirectories.MyDocuments, "RalviNiaExport.pdf")


    ''' <summary>
    ''' Word export of a Fanuc archive (ExportFanuc) and of a VKRC archive through its machine data page
    ''' (ExportIngoldstadt); the Word stand-in writes the document as text. The Fanuc Makros follow
    ''' their own tick box (bit 8), with the Ups unticked. With Folgen unticked in
    ''' ExportDlg, File > WordExport (MainFormExt.Export) leaves the Folgen out.
    ''' </summary>
    <Fact>
    Public Sub WordExportFanucUndVkrc()
        ' The FOLGE1 program holds one numbered line in its /MN block, while MAKRO1 holds none.
        ' The .VA files give the axis count, nine lower and nine upper limits, an arm load and the
        ' mastering flag.
        Dim lMain As MainFormExt = archiv("FOLGE1.LS", "/PROG  FOLGE1|/ATTR|COMMENT = ""Test"";|/MN|   1:  UFRAME_NUM=1 ;|/POS|/END", "MAKRO1.LS", "/PROG  MAKRO1|/ATTR|COMMENT = ""Auf"";|/MN|/POS|/END",
            "VERSION.DG", "$VERSION:   V8.30P/35 7DC3", "ARGNAME.DT", "[MAIN1]|NAME=""Greifer""", "SYSTEM.VA", "", "SYMOTN.VA", "$SCR_GRP[1].$NUM_AXES = 6|$SCR.$NUM_GROUP = 1|$PARAM_GROUP[1].$LOWERLIMS|" & String.Join("|", Enumerable.Repeat(" [1] = -170", 9)) &
                "|$PARAM_GROUP[1].$UPPERLIMS|" & String.Join("|", Enumerable.Repeat(" [1] = 170", 9)) & "|$MRR_GRP[1].$ARMLOAD  ARRAY[3] OF REAL| [1] = 25.0|$PLST_GRP1 ARRAY[0]",
            "SYSMAST.VA", "  Field: $DMR_GRP[1].$MASTER_DONE  Access: RW: BOOLEAN = TRUE")
        ' 1 Or 4 Or 8 Or 16 Or 32 is 61 (binary 111101). The bit with value 2 is the only one of
        ' the low six left unset.
        Hauptfenster().mSettings.ExportTeile = 1 Or 4 Or 8 Or 16 Or 32
        ' Call is needed in Visual Basic to invoke a method directly on a New expression.
        Call New ExportFanuc(lMain).Export()
        ' The Folge header joins the program name and its comment in angle brackets. The line
        ' number and the line text go in separate tab columns. Carriage returns are stripped so
        ' the check does not depend on the line ending the export writes.
        Assert.Contains("FOLGE1 <Test>" & vbLf & "Nr" & vbTab & "Zeile" & vbLf & "1" & vbTab & "UFRAME_NUM=1", File.ReadAllText(exportDatei).Replace(vbCr, ""))
        Assert.Contains("Makros" & vbLf & "MAKRO1 <Auf>", File.ReadAllText(exportDatei).Replace(vbCr, ""))
        Dim v As String = "&PARAM TPVW_VERSION = 8.3"
        ' Builds the version line followed by six torque lines. For example, it yields "&PARAM
        ' TPVW_VERSION = 8.3|$TORQMON_DEF[1]=200|…|$TORQMON_DEF[6]=200", and archiv turns each "|"
        ' into CRLF.
        Dim lMoment As String = v & String.Concat(Enumerable.Range(1, 6).Select(Function(i) "|$TORQMON_DEF[" & i & "]=200"))
        lMain = archiv("KRC\R1\System\vw.src", v & "|DEF VW( )|END",
            "KRC\R1\VW_User\vw_user.src", v & "|DEF VW_USER(P1:IN,P2:IN,P3:IN,P4:IN,P5:IN,P6:IN,P7:IN,P8:IN,P9:IN)|END",
            "C\KRC\Roboter\Init\vw_user.ini", "TITEL=Greifer|[UNTERGRUPPE1]|NAME=Auf|[P1]|[P2]|[P3]|[P4]|[P5]|[P6]|[P7]",
            "KRC\R1\Folgen\Folge1.src", "&COMMENT Testfolge|" & v & "|DEF Folge1( )|;FOLD ;%{H}|;ENDFOLD|;FOLD ;%{H}|SWITCH VW_SPS|CASE 1|;FOLD SPS_TRIG1{H}|;ENDFOLD|ENDSWITCH|;ENDFOLD|END",
            "KRC\R1\Folgen\Folge1.dat", v & "|DEFDAT Folge1|INT VW_MAX_SPS = 1|ENDDAT", "KRC\R1\Folgen\cell.src", v & "|LOOP|Folge1()",
            "KRC\R1\MADA\$machine.dat", v, "KRC\R1\System\$config.dat", v & "|DEF_ZANGE[1]={TYP 1}|DEF_IBSZANGE[1]={SEGMENT 1}",
            "KRC\Steu\MADA\$custom.dat", lMoment, "KRC\R1\MADA\$robcor.dat", v,
            "KRC\Steu\MADA\$machine.dat", v, "KRC\Steu\MADA\$option.dat", v, "am.ini", "")
        ' The machine data page is added from the unpacked folder and left as the selected tab,
        ' which the next line relies on.
        lMain.mActiveMainTabControl.AddMadaTab(lMain.mUnzippedPath)
        Call CType(lMain.mActiveMainTabControl.SelectedTab, MadaTabPage).Export()
        Dim lText As String = File.ReadAllText(exportDatei).Replace(vbCr, "")
        ' For VKRC the Folge table has a third column, Punkt, which the Fanuc table above lacks.
        Assert.Contains("Folge1 <Testfolge>" & vbLf & "Nr" & vbTab & "Zeile" & vbTab & "Punkt" & vbLf & "1" & vbTab & "DEF Folge1( )", lText)
        ' The torque value 200 from $custom.dat shows up in the fourth column of the row for axis
        ' 1.
        Assert.Contains("A1" & vbTab & vbTab & vbTab & "200", lText)
        ' The handler registered under the dialog's type name receives the form. It unticks the
        ' Folgen box and confirms with the accept button, so the export runs without user input.
        Antworten("ExportDlg") = Sub(f)
                                     f.Controls.OfType(Of CheckBox).Single(Function(c) c.Text = "Folgen").Checked = False
                                     f.AcceptButton.PerformClick()
                                 End Sub
        ' The previous export is deleted so the text read below can only come from this export.
        File.Delete(exportDatei)
        Assert.True(lMain.Export())
        ' The handler is removed so no later test finds ExportDlg answered this way.
        Antworten.Remove("ExportDlg")
        lText = File.ReadAllText(exportDatei).Replace(vbCr, "")
        Assert.Contains("A1" & vbTab & vbTab & vbTab & "200", lText)
        ' With Folgen unticked, the machine data stays in the document and every mention of Folge1
        ' is gone.
        Assert.DoesNotContain("Folge1", lText)
    End Sub

    ''' <summary>
    ''' Searches depth first by Name: first each item at one level, then its drop-down items. It
    ''' starts at the main menu strip when no collection is given. If nothing matches, the function
    ''' variable keeps its default of Nothing. Inside the loop, menue with arguments is a recursive
    ''' call, while menue without arguments is the result variable.
    ''' </summary>
    Private Shared Function menue(ByVal aName As String, Optional ByVal aItems As ToolStripItemCollection = Nothing) As ToolStripMenuItem
        For Each lItem As ToolStripMenuItem In If(aItems, Hauptfenster().MainMenuStrip.Items).OfType(Of ToolStripMenuItem)
            menue = If(lItem.Name = aName, lItem, menue(aName, lItem.DropDownItems))
            If menue IsNot Nothing Then Exit Function
        Next
    End Function

    Private Shared Sub beenden(ByVal aMdi As MDIParent1)
        ' Calls the private FormClosing handler through reflection with UserClosing and Cancel set
        ' to False. This runs the save-on-exit code without closing the shared main window.
        GetType(MDIParent1).GetMethod("MDIParent1_FormClosing", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(aMdi, {aMdi, New FormClosingEventArgs(CloseReason.UserClosing, False)})
    End Sub

    ''' <summary>
    ''' Exit: the closing of the main window writes window layout and export data to the settings.
    ''' </summary>
    <Fact>
    Public Sub BeendenSchreibtDieEinstellungen()
        Dim lMdi As MDIParent1 = Hauptfenster()
        Dim lMain As MainFormExt = oeffne(lMdi, "ende.txt", "x")
        ' The ticks make the value unique per run, so a value stored by an earlier run cannot
        ' satisfy the assert.
        lMdi.mSettings.ExportErsteller = "Ersteller " & Date.Now.Ticks
        beenden(lMdi)
        Assert.Equal(lMdi.mSettings.ExportErsteller, GetSetting("RalviNia", "Export", "ExportErsteller"))
        ' The stored window layout holds the open child's settings after a semicolon.
        Assert.Contains(";" & lMain.getWindowSettings, GetSetting("RalviNia", "Editor", "MDIParentSetting"))
    End Sub

    ''' <summary>
    ''' Window menu close all and help menu (missing manual, About).
    ''' </summary>
    <Fact>
    Public Sub FensterUndHilfe()
        Dim lMdi As MDIParent1 = Hauptfenster()
        oeffne(lMdi, "eins.txt", "1")
        ' A RAPID/TASK1/PROGMOD folder with one module, opened as a second window beside the text
        ' file.
        Dim lAbb As String = Path.Combine(mDir, "abb", "RAPID", "TASK1", "PROGMOD")
        Directory.CreateDirectory(lAbb)
        File.WriteAllText(Path.Combine(lAbb, "Main.mod"), "MODULE Main" & vbLf & "ENDMODULE")
        lMdi.openFile(Path.Combine(mDir, "abb"))
        menue("CloseAllToolStripMenuItem").PerformClick()
        Assert.Empty(lMdi.MdiChildren)
        Meldungen.Clear()
        ' The manual is not there, so exactly one message is expected.
        menue("BedienungsanleitungToolStripMenuItem").PerformClick()
        Assert.Single(Meldungen)
        menue("AboutToolStripMenuItem").PerformClick()
        ' Exactly one About box must be open. It is closed so it does not stay open for later
        ' tests.
        Dim lAbout As Form = Application.OpenForms.OfType(Of AboutBox1).Single
        lAbout.Close()
    End Sub

    ''' <summary>
    ''' Licence menu: without a licence both entries say so; the trial check is not passed by them.
    ''' </summary>
    <Fact>
    Public Sub LizenzMenue()
        Meldungen.Clear()
        ' The menu item names are used exactly as the designer gave them, trailing 1 included.
        menue("LizenzdatenToolStripMenuItem1").PerformClick()
        menue("LizenzPrüfenToolStripMenuItem").PerformClick()
        Assert.StartsWith(MDNoValidLicence & vbCrLf & "ID: ", Meldungen(0))
        ' The second message depends on what readBlock reports for the shared window at this
        ' moment.
        Assert.Equal(If(Hauptfenster().readBlock(), MDValidLicense, MDNoValidLicence), Meldungen(1))
    End Sub

    ''' <summary>
    ''' Print preview of the active editor counts 150 lines as 3 pages in its title; print goes through
    ''' PrintDialog to the default printer (cups-pdf, see .ci/run), which writes the pages as a PDF
    ''' into the PDF folder of the printing user.
    ''' </summary>
    <Fact>
    Public Sub DruckUndVorschau()
        Dim lMdi As MDIParent1 = Hauptfenster()
        ' The file holds the numbers 1 to 150, one per line.
        oeffne(lMdi, "druck.txt", String.Join(vbLf, Enumerable.Range(1, 150))).Activate()
        Dim lTitel As String = ""
        ' The handler records the preview title each time it runs. It closes the preview only once
        ' the form's type name appears in Meldungen more than twice.
        Antworten("PrintPreviewDialog") = Sub(f)
                                              lTitel = f.Text
                                              If Meldungen.Where(Function(m) m = f.GetType.Name).Count > 2 Then f.Close()
                                          End Sub
        menue("PrintPreviewToolStripMenuItem").PerformClick()
        Assert.Equal(String.Format(MDPrviewPages, 3), lTitel)
        ' Finds the home folder in /etc/passwd, whose colon-separated fields are name, password,
        ' uid, gid, comment, home and shell. Index 5 is therefore the home directory of the
        ' current user.
        Dim lHome As String = File.ReadAllLines("/etc/passwd").Select(Function(l) l.Split(":"c)).First(Function(f) f(0) = Environment.UserName)(5)
        Dim lPdfDir As String = Path.Combine(lHome, "PDF")
        ' One second of slack allows for coarse file timestamps, so a PDF written at the same
        ' moment still counts.
        Dim lVorher As Date = Date.Now.AddSeconds(-1)
        Meldungen.Clear()
        menue("PrintToolStripMenuItem").PerformClick()
        ' Printing must show only the print dialog and raise no other message.
        Assert.Equal({"DialogForm"}, Meldungen)
        Dim lPdf As FileInfo = Nothing
        ' Polls up to 120 times at 500 ms, which is at most 60 seconds, for a PDF written after
        ' the print started.
        For i As Integer = 1 To 120
            lPdf = If(Directory.Exists(lPdfDir), New DirectoryInfo(lPdfDir).GetFiles("*.pdf").FirstOrDefault(Function(f) f.LastWriteTime >= lVorher), Nothing)
            If lPdf IsNot Nothing Then Exit For
            Threading.Thread.Sleep(500)
        Next
        Assert.NotNull(lPdf)
        ' Gives the printer time to finish writing the file before it is read.
        Threading.Thread.Sleep(1000)
        ' With "-" as the output name, pdftotext writes the text to standard output, which is
        ' redirected here.
        Dim lText As Process = Process.Start(New ProcessStartInfo("pdftotext", """" & lPdf.FullName & """ -") With {.UseShellExecute = False, .RedirectStandardOutput = True})
        ' Splitting on line feeds and form feeds with empty entries removed leaves only text
        ' lines, across page breaks too.
        Dim lLines As String() = lText.StandardOutput.ReadToEnd().Split({vbLf, vbFormFeed}, StringSplitOptions.RemoveEmptyEntries)
        Assert.Contains("druck.txt", lLines(0))
        ' The first line carries the file name and the next ten are 1 to 10. This shows that the
        ' printed body starts with the file's first lines.
        Assert.Equal(Enumerable.Range(1, 10).Select(Function(i) CStr(i)), lLines.Skip(1).Take(10))
    End Sub

    ''' <summary>
    ''' Project tree: extern öffnen starts the file of the node (here an executable script, as Mono
    ''' has no file associations); löschen deletes a closed file and its node, an open one stays.
    ''' </summary>
    <Fact>
    Public Sub BaumExternOeffnenUndLoeschen()
        Dim lMain As MainFormExt = archiv("KRC\R1\Program\Prog1.src", "DEF Prog1( )|END", "KRC\R1\Program\Prog1.dat", "DEFDAT Prog1|ENDDAT", "KRC\R1\Program\start.sh", "")
        Dim lOrdner As String = Path.Combine(lMain.mUnzippedPath, "KRC/R1/Program")
        ' The script is rewritten so that running it leaves a file named gestartet beside it. That
        ' file proves the external start happened.
        File.WriteAllText(Path.Combine(lOrdner, "start.sh"), "#!/bin/sh" & vbLf & "touch " & Path.Combine(lOrdner, "gestartet") & vbLf)
        ' The script must be executable to be started directly.
        Process.Start("chmod", "+x " & Path.Combine(lOrdner, "start.sh")).WaitForExit()
        Dim lBaum As ProjectTree = lMain.mProjectTree
        ' Walks four levels of first child nodes down to the folder holding the archive's files.
        ' It returns the first node whose text starts with t, or Nothing when none does.
        Dim lKnoten As Func(Of String, TreeNode) = Function(t) lBaum.Nodes(0).Nodes(0).Nodes(0).Nodes(0).Nodes.Cast(Of TreeNode).FirstOrDefault(Function(k) k.Text.StartsWith(t))
        lBaum.SelectedNode = lKnoten("start.sh")
        lBaum.tsExtOeffnen.PerformClick()
        ' The started process runs on its own, so the test waits before it checks for its output
        ' file.
        Threading.Thread.Sleep(500)
        Assert.True(File.Exists(Path.Combine(lOrdner, "gestartet")))
        Meldungen.Clear()
        lBaum.SelectedNode = lKnoten("Prog1.dat")
        lBaum.tsLoeschen.PerformClick()
        Assert.False(File.Exists(Path.Combine(lOrdner, "Prog1.dat")))
        ' The deleted file's node must be gone from the tree as well.
        Assert.Null(lKnoten("Prog1.dat"))
        lBaum.SelectedNode = lKnoten("Prog1.src")
        ' With a tab added before the click, deleting Prog1.src is refused: the file remains and
        ' the last message asks for files to be closed first.
        lMain.addTab(FileTypes.fileTypeElse)
        lBaum.tsLoeschen.PerformClick()
        Assert.True(File.Exists(Path.Combine(lOrdner, "Prog1.src")))
        Assert.Equal("Dateien vor dem Löschen schließen", Meldungen.Last)
    End Sub

    ''' <summary>
    ''' AutoTest on a folder with two Folgen: each is opened and translated in a working copy and
    ''' compared with the original; folge2 without its .dat is logged as a translation error.
    ''' </summary>
    <Fact>
    Public Sub AutomatischerTest()
        Dim lMdi As MDIParent1 = Hauptfenster()
        Dim lOrdner As String = Path.Combine(mDir, "autotest_archiv")
        Dim lFolge As String = EditTests.oeffneFolge().mFilename
        ' Copies the whole folder of the Folge from EditTests into KRC/R1/Folgen of a new archive
        ' folder.
        My.Computer.FileSystem.CopyDirectory(Path.GetDirectoryName(lFolge), Path.Combine(lOrdner, "KRC/R1/Folgen"), True)
        ' folge2.src is a copy of the same source with no matching .dat, which the log must report
        ' as a translation error.
        File.Copy(lFolge, Path.Combine(lOrdner, "KRC/R1/Folgen/folge2.src"), True)
        ' The log paths below show AutoTest working on this folder.
        lMdi.mSettings.LastOpenZipFolder = lOrdner
        Meldungen.Clear()
        menue("AutoTestToolStripMenuItem").PerformClick()
        Dim lLog As String = File.ReadAllText(Path.Combine(My.Computer.FileSystem.SpecialDirectories.MyDocuments, "Protokol/protokol.txt"))
        Assert.Contains("AutoTestIst/autotest_archiv/KRC/R1/Folgen/folge2.src : Übersetzungsfehler", lLog)
        ' 26 and 7 are the line counts of the copied folge1.src and folge1.dat. The log states
        ' that working copy and original match in length.
        Assert.Contains("folge1.src als TestArchivBearbeitet-Datei haben die gleiche Anzahl an Zeilen (26).", lLog)
        Assert.Contains("folge1.dat als TestArchivBearbeitet-Datei haben die gleiche Anzahl an Zeilen (7).", lLog)
        ' No log line beginning with "Original " may appear.
        Assert.DoesNotContain("Original ", lLog)
    End Sub

    ''' <summary>
    ''' Einstellungen: SettingsDlg shows mSettings and OK writes them back; English takes effect on the
    ''' menus and messages after exit and restart, not at once.
    ''' </summary>
    <Fact>
    Public Sub EinstellungenSpracheNachNeustart()
        Dim lMdi As MDIParent1 = Hauptfenster()
        ' lAlt refers to the same settings object the window uses, so the dialog's changes can be
        ' read through it.
        Dim lAlt As MySettings = lMdi.mSettings
        Dim lGezeigt As String = ""
        Antworten("SettingsDlg") = Sub(f)
                                       Dim lMerken As CheckBox = f.Controls.Find("CbFensterMerken", True)(0)
                                       ' The documentation path is the second TextBox in the
                                       ' TlpPfade panel.
                                       Dim lDoku As TextBox = f.Controls.Find("TlpPfade", True)(0).Controls.OfType(Of TextBox)()(1)
                                       ' Concatenating Booleans yields "True" or "False". For
                                       ' example, Deutsch ticked, remembering off and the path
                                       ' doku.pdf give "TrueFalsedoku.pdf".
                                       lGezeigt = CType(f.Controls.Find("RbDeutsch", True)(0), RadioButton).Checked & lMerken.Checked & lDoku.Text
                                       CType(f.Controls.Find("RbEnglish", True)(0), RadioButton).Checked = True
                                       lMerken.Checked = Not lMerken.Checked
                                       lDoku.Text = "vorlage.dot"
                                       f.AcceptButton.PerformClick()
                                   End Sub
        Dim lMerkenAlt As Boolean = lAlt.FensterMerken, lDokuAlt As String = lAlt.DokuPath, lMenue As String = lMdi.MainMenuStrip.Items(0).Text
        ' With English switched off before opening, RbDeutsch must show as checked, hence the
        ' leading "True" expected below.
        lAlt.English = False
        menue("EinstellungenToolStripMenuItem").PerformClick()
        Try
            Assert.Equal("True" & lMerkenAlt & lDokuAlt, lGezeigt)
            Assert.True(lAlt.English AndAlso lAlt.FensterMerken <> lMerkenAlt AndAlso lAlt.DokuPath = "vorlage.dot")
            ' The menu keeps its language right after OK; the change only takes effect after exit.
            Assert.Equal(lMenue, lMdi.MainMenuStrip.Items(0).Text)
            ' The closing handler saves the settings, so a window built afterwards reads English.
            beenden(lMdi)
            Assert.Equal("File", neuesHauptfenster().MainMenuStrip.Items(0).Text)
            Assert.Equal("Invalid File: ", MDInvalidFile)
        Finally
            lAlt.English = False
            lAlt.FensterMerken = lMerkenAlt
            lAlt.DokuPath = lDokuAlt
            lAlt.saveall()
            SetResourcesGe()
        End Try
    End Sub

End Class
