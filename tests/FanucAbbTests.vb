Imports System.IO
Imports System.Reflection
Imports MDIIxrario
Imports Xunit

''' <summary>
''' Fanuc and ABB archives as MDIParent1 opens them: the MainFormExt of a folder, the editor tab of a
''' program, the Fanuc instruction menus, the Fanuc machine data and the macro translations.
''' </summary>
<Collection("MDIParent1")>
Public Class FanucAbbTests

    ''' <summary>
    ''' Builds a fresh temp folder from path/content pairs: even entries are relative paths and odd
    ''' entries their text. The Guid makes each call's folder distinct, so tests don't see each
    ''' other's files.
    ''' </summary>
    Private Shared Function archiv(ByVal ParamArray dateien() As String) As String
        Dim ordner As String = Path.Combine(Path.GetTempPath(), "fanuc" & Guid.NewGuid.ToString("N"))
        For i As Integer = 0 To dateien.Length - 1 Step 2
            ' Each file's own directory is created first, so nested paths such as
            ' RAPID/TASK1/PROGMOD/Main.mod can be written.
            Directory.CreateDirectory(Path.GetDirectoryName(Path.Combine(ordner, dateien(i))))
            ' "|" stands for a line break, so a whole file can be given as one string; it is
            ' written as CRLF.
            File.WriteAllText(Path.Combine(ordner, dateien(i)), dateien(i + 1).Replace("|", vbCrLf))
        Next
        Return ordner
    End Function

    ''' <summary>
    ''' Opens the folder as an archive window with the main window's font. The three remaining
    ''' arguments are passed empty.
    ''' </summary>
    Private Shared Function oeffne(ByVal ordner As String) As MainFormExt
        Return New MainFormExt(Hauptfenster().mSettings.mFont, ordner, "", "", "")
    End Function

    ''' <summary>
    ''' The base Fanuc archive shared by the Fanuc tests: a version file, an argument-name file and
    ''' the program FOLGE1, with two /MN lines and the one position P[1]. Tests that need more files
    ''' append further path/content pairs with Concat.
    ''' </summary>
    Friend Shared ReadOnly FanucGrund() As String = {
        "VERSION.DG", "$VERSION:   V8.30P/35 7DC3",
        "ARGNAME.DT", "[MAIN1]|NAME=""Greifer""|SUB1=""Zu""",
        "FOLGE1.LS", "/PROG  FOLGE1|/ATTR|COMMENT = ""Test"";|/MN|   1:  UFRAME_NUM=1 ;|   2:J P[1] 100% FINE    ;|/POS|P[1]{|   GP1:|	UF : 1, UT : 1,		CONFIG : 'N U T, 0, 0, 0',|	X =   100.000  mm,	Y =     0.000  mm,	Z =   500.000  mm,|	W =   180.000 deg,	P =     0.000 deg,	R =     0.000 deg|};|/END"}

    <Fact>
    Public Sub FanucMada()
        ' Adds the system variable files to the base archive. The lower and upper limit arrays
        ' each repeat one entry nine times.
        Dim a As String = archiv(FanucGrund.Concat({
            "SYSTEM.VA", "[*SYSTEM*]$ROBOT_NAME  Storage: CMOS  Access: RW  : STRING[37] = 'R1'",
            "SYMOTN.VA", "  Field: $SCR_GRP[1].$ROBOT_ID  Access: RW: STRING[9] = 'R2000iB'|  Field: $SCR_GRP[1].$NUM_AXES  Access: RO: BYTE = 6|  Field: $SCR.$NUM_GROUP  Access: RO: BYTE = 1|  Field: $PARAM_GROUP[1].$LOWERLIMS|" & String.Join("|", Enumerable.Repeat("    [1] = -1.700000e+02", 9)) & "|  Field: $PARAM_GROUP[1].$UPPERLIMS|" & String.Join("|", Enumerable.Repeat("    [1] = 1.700000e+02", 9)),
            "SYSMAST.VA", "  Field: $DMR_GRP[1].$MASTER_DONE  Access: RW: BOOLEAN = TRUE",
            "SYSFRAME.VA", "[*SYSTEM*]$MNUTOOLCMT : ARRAY[10] OF STRING[17]|  [1] = 'Greifer'|[*SYSTEM*]$MNUTOOL  Storage: CMOS : ARRAY[1,10] OF POSITION|  [1,1] = |  X:    10.000   Y:    20.000   Z:   200.000|  W:     0.000   P:    90.000   R:     0.000|[*SYSTEM*]$MNUFRAME  Storage: CMOS : ARRAY[1,9] OF POSITION|  [1,1] = |  X:  1000.000   Y:     0.000   Z:     0.000"}).ToArray)
        ' Builds both machine-data pages from the folder and joins all their texts, so the asserts
        ' need not know which control shows which value.
        Dim texte As String = alleTexte(New MadaMasterCountF(a)) & alleTexte(New MadaToolPageF(a))
        Assert.Contains("MASTER_DONE is TRUE", texte)
        ' The -1.700000e+02 from SYMOTN.VA is expected back with two decimals.
        Assert.Contains("[1] -170.00", texte)
        Assert.Contains("1: Greifer", texte)
        Assert.Contains("200.000", texte)
    End Sub

    ''' <summary>
    ''' Collects depth-first the Text of a control and of all its children, one per line, and also
    ''' every item of list and combo boxes.
    ''' </summary>
    Private Shared Function alleTexte(ByVal c As Control) As String
        Dim s As String = c.Text & vbLf
        If TypeOf c Is ListBox Then s &= String.Join(vbLf, CType(c, ListBox).Items.Cast(Of Object)) & vbLf
        If TypeOf c Is ComboBox Then s &= String.Join(vbLf, CType(c, ComboBox).Items.Cast(Of Object)) & vbLf
        For Each k As Control In c.Controls
            s &= alleTexte(k)
        Next
        Return s
    End Function

    <Fact>
    Public Sub FanucProgrammOeffnenUndBefehlEinfuegen()
        Dim m As MainFormExt = oeffne(archiv(FanucGrund))
        Assert.True(m.mActiveMainTabControl.addTab(Path.Combine(m.mUnzippedPath, "FOLGE1.LS")))
        Dim seite As FolgeTabPageF = CType(m.mActiveMainTabControl.SelectedTab, FolgeTabPageF)
        Dim tb As FolgeTextBoxF = CType(seite.mTextBox, FolgeTextBoxF)
        Assert.Contains("2:J P[1] 100% FINE", tb.Text)
        ' The \cf control word in the RTF shows that the text was given colours when it was
        ' loaded.
        Assert.Contains("\cf", tb.Rtf)
        Assert.Equal("P[1]", seite.mDatListCtrl.Items(0).Text)
        tb.SelectionStart = tb.GetFirstCharIndexFromLine(1)
        tb.insertFanucRow(ProgUnit.WaitSps(1))
        Assert.Equal("3:  WAIT DI[1]=ON ;", tb.Lines(2).Trim)
        ' Adding the same program again with a lowercase name must select the existing page
        ' instead of opening a second one.
        Assert.True(m.mActiveMainTabControl.addTab(Path.Combine(m.mUnzippedPath, "folge1.ls")))
        Assert.Same(seite, m.mActiveMainTabControl.SelectedTab)
    End Sub

    ''' <summary>
    ''' Project tree: umbenennen gives a Fanuc program its new number and comment; the subtype after
    ''' the name in /PROG stays.
    ''' </summary>
    <Fact>
    Public Sub FanucUmbenennen()
        Dim m As MainFormExt = oeffne(archiv(FanucGrund.Concat({"UP12.LS", "/PROG  UP12  Macro|/ATTR|COMMENT = ""Alt"";|FILE_NAME = UP12;|/MN|/POS|/END"}).ToArray))
        ' A return value below 2 is taken as success. The path is joined with a backslash, as the
        ' tree receives it.
        Assert.True(m.mProjectTree.rename2(m.mUnzippedPath & "\UP12.LS", "34", "Neu") < 2)
        Dim zeilen() As String = File.ReadAllLines(Path.Combine(m.mUnzippedPath, "up34.ls"))
        Assert.Contains("/PROG  UP34  Macro", zeilen)
        ' The COMMENT line is expected with two tabs before "=", unlike the single spaces in the
        ' source, so the rename must have rewritten that line.
        Assert.Contains("COMMENT" & vbTab & vbTab & "= ""Neu"";", zeilen)
    End Sub

    <Fact>
    Public Sub FanucIfMitZweiBedingungen()
        ' The archive holds only this program, without the FanucGrund files, so the IF with AND is
        ' parsed on its own.
        Dim m As MainFormExt = oeffne(archiv("FOLGE2.LS", "/PROG  FOLGE2|/ATTR|COMMENT = ""Test"";|/MN|   1:  IF R[1]=1 AND R[2]=2 THEN ;|   2:  ENDIF ;|/POS|/END"))
        Assert.True(m.mActiveMainTabControl.addTab(Path.Combine(m.mUnzippedPath, "FOLGE2.LS")))
        Dim tb As FolgeTextBoxF = CType(CType(m.mActiveMainTabControl.SelectedTab, FolgeTabPageF).mTextBox, FolgeTextBoxF)
        ' If the check fails, the assert message carries the parser's error text.
        Assert.True(tb.updateAll(), If(tb.mErrClass Is Nothing, "", tb.mErrClass.GetErrText))
    End Sub

    ''' <summary>
    ''' Commit indents an ABB module; a comment after THEN or DO, or blanks after a continued
    ''' condition, still open the block, and a name that starts with a keyword opens none.
    ''' </summary>
    <Fact>
    Public Sub AbbBloeckeMitKommentarEinruecken()
        ' The module covers each case in the summary: a comment after THEN, a condition continued
        ' with trailing blanks, a comment after DO, and the names testWert and repeatZahl, which
        ' begin with keywords.
        Dim m As MainFormExt = oeffne(archiv("RAPID/TASK1/PROGMOD/Main.mod", "MODULE Main|PROC main()|IF a=1 THEN ! Kommentar|b:=1;|ENDIF|IF a=1 AND |b=2 THEN  |b:=1;|ENDIF|WHILE a=1 DO ! Kommentar|b:=1;|ENDWHILE|testWert:=1;|repeatZahl:=b;|x:=myFunc (1);|ENDPROC|ENDMODULE"))
        Assert.True(m.mActiveMainTabControl.addTab(Path.Combine(m.mUnzippedPath, "RAPID/TASK1/PROGMOD/Main.mod")))
        Dim tb As AbbTextBox = CType(CType(m.mActiveMainTabControl.SelectedTab, AbbTabPage).mTextBox, AbbTextBox)
        tb.Commit()
        Assert.True(tb.mErrClass Is Nothing, If(tb.mErrClass Is Nothing, "", tb.mErrClass.GetErrText))
        ' Lines(3) is the body of the first IF. After Commit it must be indented below both PROC
        ' and IF.
        Assert.Equal("      b:=1;", tb.Lines(3))
    End Sub

    <Fact>
    Public Sub AbbDefinitionUndNeuerBefehl()
        Dim m As MainFormExt = oeffne(archiv("RAPID/TASK1/PROGMOD/Main.mod", "MODULE Main|  PROC main()|    rGreifen;|  ENDPROC|ENDMODULE",
                                             "RAPID/TASK1/PROGMOD/Greifer.mod", "MODULE Greifer|  CONST robtarget pAuf:=[[1,2,3],[1,0,0,0],[0,0,0,0],[9E9,9E9,9E9,9E9,9E9,9E9]];|  PROC rGreifen()|    MoveJ pAuf,v100,fine,tool0;|  ENDPROC|ENDMODULE"))
        ' The RAPID folder layout alone makes the archive be detected as ABB.
        Assert.Equal(ArchivTypes.Abb, m.mArchivType)
        Assert.True(m.mActiveMainTabControl.addTab(Path.Combine(m.mUnzippedPath, "RAPID/TASK1/PROGMOD/Main.mod")))
        Dim tb As AbbTextBox = CType(CType(m.mActiveMainTabControl.SelectedTab, AbbTabPage).mTextBox, AbbTextBox)
        ' Places the caret inside the call name rGreifen, not at its start.
        tb.SelectionStart = tb.Text.IndexOf("rGreifen") + 2
        ' goToDef is private and is called by reflection. It must switch the selected tab to
        ' Greifer.mod and select the PROC definition there.
        GetType(AbbTextBox).GetMethod("goToDef", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(tb, Nothing)
        Dim ziel As AbbTabPage = CType(m.mActiveMainTabControl.SelectedTab, AbbTabPage)
        Assert.EndsWith("Greifer.mod", ziel.mFileName)
        Assert.StartsWith("PROC rGreifen", ziel.mTextBox.SelectedText)
        tb = CType(ziel.mTextBox, AbbTextBox)
        tb.Select(tb.Text.IndexOf("ENDPROC"), 0)
        ' addNewCommand opens a CommandSelector inside the text box. Its Enter key handler is then
        ' invoked directly with a sender and KeyEventArgs, as no real key is pressed.
        GetType(AbbTextBox).GetMethod("addNewCommand", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(tb, Nothing)
        Dim auswahl As CommandSelector = tb.Controls.OfType(Of CommandSelector).Single
        auswahl.SelectedItem = "MoveL"
        GetType(CommandSelector).GetMethod("CommandSelector_KeyDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(auswahl, {auswahl, New KeyEventArgs(Keys.Enter)})
        ' The command is inserted at the caret right before ENDPROC, with nothing in between.
        Assert.Contains("MoveLENDPROC", tb.Text)
    End Sub

End Class
