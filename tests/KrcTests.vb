Imports System.IO
Imports MDIIxrario
Imports Xunit

''' <summary>
''' The KRC insert commands (MDIParent1.insertKrcUnit) on a KRC program opened from its archive
''' folder as the project tree opens it: the new fold in the editor, its lines in the .dat.
''' </summary>
Public Class KrcTests

    ''' <summary>
    ''' The same weld data is used for all three weld declarations in the .dat. A20 inserts
    ''' therefore continue numbering from AS1, MW1_1 and ME1.
    ''' </summary>
    Private Const cWeld As String = "={PRG_NO 1,VELOCITY 0.600000024,START_TIME 0.0120000001,WEAVFIG_MECH 0,WEAVLEN_MECH 4.0,WEAVAMP_MECH 1.5,WEAVANG_MECH 0.0,END_TIME 0.0}"

    ''' <summary>
    ''' Each call builds a fresh archive folder with a GUID name. It contains a $config.dat and
    ''' Prog1 with one PTP fold, whose .dat declares XP1, FP1 and PPDAT1. The extension parameter
    ''' lets a test write ".SRC" instead.
    ''' </summary>
    Private Shared Function oeffneProgramm(Optional ByVal aEndung As String = ".src") As FolgeTextBoxKrc
        Dim lMdi As MDIParent1 = Hauptfenster()
        lMdi.Show()
        Dim lArchiv As String = Path.Combine(Path.GetTempPath, "krctests" & Guid.NewGuid.ToString("N"))
        Dim lProg As String = Path.Combine(lArchiv, "KRC/R1/Program")
        Directory.CreateDirectory(lProg)
        Directory.CreateDirectory(Path.Combine(lArchiv, "KRC/R1/System"))
        File.WriteAllLines(Path.Combine(lArchiv, "KRC/R1/System/$config.dat"), {"DEFDAT $CONFIG", "INT MAX_BASE=32", "TOOL_NAME[1,]=""Brenner""", "BASE_NAME[1,]=""UG10""", "ENDDAT"})
        File.WriteAllLines(Path.Combine(lProg, "Prog1" & aEndung), {"&ACCESS RVP", "&REL 1", "DEF Prog1( )", _
            ";FOLD PTP P1 CONT Vel=100 % PDAT1 Tool[1] Base[0];%{PE}%R 5.5.32,%MKUKATPBASIS,%CMOVE,%VPTP,%P 1:PTP, 2:P1, 3:C_PTP, 5:100, 7:PDAT1", _
            "$BWDSTART=FALSE", "PDAT_ACT=PPDAT1", "FDAT_ACT=FP1", "BAS(#PTP_PARAMS,100)", "PTP XP1 C_PTP", ";ENDFOLD", "END"})
        File.WriteAllLines(Path.Combine(lProg, "Prog1.dat"), {"&ACCESS RVP", "&REL 1", "DEFDAT  PROG1", _
            "DECL E6POS XP1={X 1000.0,Y 0.0,Z 1200.0,A 0.0,B 90.0,C 0.0,S 2,T 2,E1 0.0,E2 0.0,E3 0.0,E4 0.0,E5 0.0,E6 0.0}", _
            "DECL FDAT FP1={TOOL_NO 1,BASE_NO 0,IPO_FRAME #BASE,POINT2[] "" "",TQ_STATE FALSE}", _
            "DECL PDAT PPDAT1={VEL 100.0,ACC 100.0,APO_DIST 100.0}", _
            "DECL WELD_ST AS1" & cWeld, "DECL WELD_FI MW1_1" & cWeld, "DECL WELD_FI ME1" & cWeld, "ENDDAT"})
        ' Children are closed so that the last MainFormExt after openFile is this archive.
        For Each lChild As Form In lMdi.MdiChildren
            lChild.Close()
        Next
        lMdi.openFile(lArchiv)
        Dim lMain As MainFormExt = lMdi.MdiChildren.OfType(Of MainFormExt).Last
        ' The child node carries the path relative to the root node, and the root carries the
        ' archive folder. The child is selected before addTab so that the new tab shows Prog1.
        Dim lKnoten As New TreeNode("KRC\R1\Program\Prog1" & aEndung)
        lMain.mProjectTree.Nodes.Add(New TreeNode(lArchiv, {lKnoten}))
        lMain.mProjectTree.SelectedNode = lKnoten
        lMain.addTab(FileTypes.fileTypeElse)
        ' Lets pending window messages run, so the tab is fully set up before the active KRC text
        ' box is fetched.
        Application.DoEvents()
        Return lMdi.getActiveKrcTextBox
    End Function

    ''' <summary>
    ''' Inserts each kind through the main window in the given order. None of the inserts may raise
    ''' a message. ENDDAT must still be the last .dat line, so every new declaration goes in before
    ''' it.
    ''' </summary>
    Private Shared Function einfuegen(ByVal aBox As FolgeTextBoxKrc, ByVal ParamArray aArten() As MovUnitKrc.movTypes) As String
        Meldungen.Clear()
        For Each lArt As MovUnitKrc.movTypes In aArten
            Hauptfenster.insertKrcUnit(lArt)
        Next
        Assert.Empty(Meldungen)
        Assert.Equal("ENDDAT", aBox.mDatFileKrc.mLines.Last)
        Return String.Join(vbLf, aBox.mDatFileKrc.mLines)
    End Function

    <Fact>
    Public Sub BewegungenEinfuegen()
        Dim lBox As FolgeTextBoxKrc = oeffneProgramm()
        Dim lDat As String = einfuegen(lBox, MovUnitKrc.movTypes.Ptp, MovUnitKrc.movTypes.Lin, MovUnitKrc.movTypes.Circ, MovUnitKrc.movTypes.Spline, MovUnitKrc.movTypes.Wait, MovUnitKrc.movTypes.Waitfor)
        Assert.Equal({"WAIT FOR", "WAIT Tim", "SPLINE S", "CIRC P4 ", "LIN P3  ", "PTP P2 C", "PTP P1 C"}, lBox.Lines.Skip(1).Take(7).Select(Function(z) z.Substring(0, 8)))
        Assert.Contains("DECL E6POS XP2={X 1000.0,", lDat)
        ' The new FDAT is expected with BASE_NO 1 and #TCP, not with the values of FP1.
        Assert.Contains("DECL FDAT FP2={TOOL_NO 1,BASE_NO 1,IPO_FRAME #TCP,POINT2[] "" "",TQ_STATE FALSE}", lDat)
        Assert.Contains("DECL PDAT PPDAT5={VEL 100.0,", lDat)
        Assert.Contains("DECL LDAT LCPDAT2={VEL 1.0,", lDat)
        Assert.Contains("DECL E6POS XP5={", lDat)
        Assert.Contains("DECL FDAT FS1={", lDat)
        Assert.Contains("POINT2[] ""P5 ", lDat)
        ' A program whose extension is written in upper case reads its own .dat.
        Assert.Equal("DEFDAT  PROG1", oeffneProgramm(".SRC").mDatFileKrc.mLines(2))
    End Sub

    <Fact>
    Public Sub A20Einfuegen()
        Dim lBox As FolgeTextBoxKrc = oeffneProgramm()
        Dim lArten() As MovUnitKrc.movTypes = {MovUnitKrc.movTypes.PtpA20, MovUnitKrc.movTypes.LinA20Sw, MovUnitKrc.movTypes.LinA20Off}
        Dim lDat As String = einfuegen(lBox, lArten.Concat(lArten).ToArray)
        Assert.Contains("ARC_ON", lBox.Lines(6))
        Assert.Contains("ARC ", lBox.Lines(5))
        Assert.Contains("ARC_OFF", lBox.Lines(4))
        ' The two rounds number their weld data 2 and 3, following the existing AS1, MW1_1 and
        ' ME1.
        For Each lName As String In {"WELD_ST AS2=", "WELD_ST AS3=", "WELD_FI MW1_2=", "WELD_FI MW1_3=", "WELD_FI ME2=", "WELD_FI ME3="}
            Assert.Contains(lName, lDat)
        Next
    End Sub

    ''' <summary>
    ''' LIN and CIRC with ARC_ON: velocity and PDAT stay separate fields, the A20 call takes the bare program number.
    ''' </summary>
    <Fact>
    Public Sub A20LichtbogenEin()
        Dim lBox As FolgeTextBoxKrc = oeffneProgramm()
        einfuegen(lBox, MovUnitKrc.movTypes.LinA20, MovUnitKrc.movTypes.CircA20)
        ' Joins the start lines of each top-level unit and of its child units into one text for
        ' the pattern checks.
        Dim lZeilen As String = String.Join(vbLf, lBox.mFolgeUnit.mSrcUnit.mSrcUnits.Cast(Of SrcUnitKrc).Select(Function(u) u.mStartLine & vbLf & String.Join(vbLf, u.mSrcUnits.Cast(Of SrcUnitKrc).Select(Function(z) z.mStartLine))))
        ' For LIN, velocity is field 5 and CPDAT field 7. For CIRC both shift by one, to 6 and 8.
        Assert.Matches(", 5:[0-9.]+, 7:CPDAT", lZeilen)
        Assert.Matches(", 6:[0-9.]+, 8:CPDAT", lZeilen)
        ' Exactly one ARC_ON call per insert is expected, each ending in a bare number.
        Assert.Equal(2, Text.RegularExpressions.Regex.Matches(lZeilen, "A20\(ARC_ON,A\w+,MDEFAULT,\d+\)").Count)
    End Sub

    <Fact>
    Public Sub LinDialogSchreibtLdat()
        Dim lBox As FolgeTextBoxKrc = oeffneProgramm()
        einfuegen(lBox, MovUnitKrc.movTypes.Lin)
        ' The dialog answer sets the acceleration to 50 and confirms.
        Antworten("KrcLinDlg") = Sub(f As Form)
                                     f.Controls.Find("TbAcc", True)(0).Text = "50"
                                     CType(f.Controls.Find("OK_Button", True)(0), Button).PerformClick()
                                 End Sub
        lBox.SelectionStart = lBox.GetFirstCharIndexFromLine(1)
        lBox.OnLineChanged()
        CType(Hauptfenster().MainMenuStrip.Items("EditMenu"), ToolStripMenuItem).DropDownItems("ÄndernToolStripMenuItem").PerformClick()
        Antworten.Remove("KrcLinDlg")
        Assert.Contains("KrcLinDlg", Meldungen)
        ' The LIN's LDAT, LCPDAT2, must carry the new acceleration.
        Assert.Contains("DECL LDAT LCPDAT2={VEL 1.0,ACC 50.0,", String.Join(vbLf, lBox.mDatFileKrc.mLines))
    End Sub

    ''' <summary>
    ''' The point list writes its values back into the point's line of the .dat, in the form it reads
    ''' again. A type that holds AXIS and POS is read by its values, without the rest of its name.
    ''' </summary>
    <Fact>
    Public Sub PunktlisteSchreibtInDieDat()
        Dim lBox As FolgeTextBoxKrc = oeffneProgramm()
        Dim lListe As DatListCtrlKrc = CType(lBox.mDatListCtrl, DatListCtrlKrc)
        ' Edits X of the first list row. updateAll writes the value back into XP1's declaration
        ' and keeps all other fields as they were.
        lListe.Items(0).SubItems(DatListCtrlKrc.SpaltNo.x).Text = "1500.0"
        lListe.updateAll()
        Assert.Contains("DECL E6POS XP1={X 1500.0,Y 0.0,Z 1200.0,A 0.0,B 90.0,C 0.0,S 2,T 2,E1 0.0,E2 0.0,E3 0.0,E4 0.0,E5 0.0,E6 0.0}", lBox.mDatFileKrc.mLines)
        Dim lAchsen As AxPos = New CoordUnitKrc("DECL VW_MAXISPOS_TYP P0_APOS={A1 50,A2 0,A3 0,A4 0,A5 0,A6 1}").getAxPosOfSrcUnit()
        Assert.Equal({"AXIS", "P0_APOS", "50"}, {lAchsen.type, lAchsen.name, lAchsen.xa1})
    End Sub

    ''' <summary>
    ''' The KRC text editor indents its blocks; a name that starts with a keyword opens none.
    ''' </summary>
    <Fact>
    Public Sub KrlBloeckeEinruecken()
        Dim lMain As MainFormExt = oeffneProgramm().mMainForm
        ' Opens the .dat itself in a plain KRC tab.
        Assert.True(lMain.mActiveMainTabControl.addTab(Path.Combine(lMain.mUnzippedPath, "KRC/R1/Program/Prog1.dat")))
        Dim lBox As KrcTextBox = CType(CType(lMain.mActiveMainTabControl.SelectedTab, KrcTabPage).mTextBox, KrcTextBox)
        ' repeatZahl and caseWert begin with the words REPEAT and CASE. Only the IF may open a
        ' block, so repeatZahl gets exactly one level of four spaces.
        lBox.Lines = {"DEF Prog1( )", "IF a THEN", "repeatZahl=1", "caseWert=2", "ENDIF", "END"}
        lBox.Commit()
        ' If parsing fails, the error class's text is shown as the assertion message.
        Assert.True(lBox.mErrClass Is Nothing, If(lBox.mErrClass Is Nothing, "", lBox.mErrClass.GetErrText))
        Assert.Equal("    repeatZahl=1", lBox.Lines(2))
    End Sub

    ''' <summary>
    ''' Speichern unter writes the program and its .dat under the new name, DEF and DEFDAT renamed.
    ''' </summary>
    <Fact>
    Public Sub SpeichernUnter()
        Dim lBox As FolgeTextBoxKrc = oeffneProgramm()
        Dim lAlt As String = Path.Combine(lBox.mMainForm.mUnzippedPath, "KRC/R1/Program/Prog1")
        ' Save as receives only the new .src path; the .dat must follow under the same name.
        Assert.True(lBox.SaveAs(lAlt.Replace("Prog1", "Prog2.src")))
        Assert.Equal(File.ReadAllLines(lAlt & ".src").Select(Function(z) z.Replace("DEF Prog1", "DEF Prog2")), File.ReadAllLines(lAlt.Replace("Prog1", "Prog2.src")))
        ' DEFDAT keeps its two spaces but takes the new name's casing, Prog2, where the old line
        ' had PROG1.
        Assert.Equal(File.ReadAllLines(lAlt & ".dat").Select(Function(z) z.Replace("DEFDAT  PROG1", "DEFDAT  Prog2")), File.ReadAllLines(lAlt.Replace("Prog1", "Prog2.dat")))
    End Sub
End Class
