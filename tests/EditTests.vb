Imports System.IO
Imports System.Reflection
Imports MDIIxrario
Imports Xunit

''' <summary>
''' The Bearbeiten and Befehle jobs on a VKRC 5 Folge opened as MDIParent1.openFile opens it:
''' translate, undo/redo, insert of moves and SPS rows. Copying moves shows CopyDlg, so it is not here.
''' </summary>
Public Class EditTests

    Private Const mPara As String = " VB=100% VE=0% ACC=100% Wzg=1 SPSTrig=0[1/100s] ;%{P}%MKUKATPVW,%CMOVE,%VPTP,%P 1:1, 2: VB=, 3:100, 4:%, 5: VE=, 6:0, 7:%, 8: ACC=, 9:100, 10:%, 11: Wzg=, 12:1, 13: SPSTrig=, 14:0, 15:[1/100s], 16: , 17:"

    Friend Shared Function ptp(ByVal aPunkt As Integer) As String
        Return ";FOLD PTP" & mPara & aPunkt & ", 18:-1, 19:1" & vbLf & ";FOLD 1: ;%{SE}%MKUKATPVW" & vbLf & ";ENDFOLD" & vbLf & ";FOLD {H}" & vbLf & ";ENDFOLD" & vbLf & ";ENDFOLD" & vbLf
    End Function

    Friend Shared Function dat(ByVal aPunkt As Integer) As String
        Return "DECL VW_MPARA_TYP P" & aPunkt & "_D={TOOL_NO 1,BASE_NO 0,VB 100,VE 0,ACC 100,TRG_TIME 0,MOVE_TYPE #PTP_MOTION}" & vbLf & _
            "DECL E6POS P" & aPunkt & "={X 1" & aPunkt & ",Y 0,Z 0,A 0,B 0,C 0,S 6,T 27,E1 0,E2 0,E3 0,E4 0,E5 0,E6 0}" & vbLf
    End Function

    ''' <summary>
    ''' A Folge with Folgenstart, aPunkte PTP and aZusatz, opened in a fresh "Dateien ohne Archiv" window.
    ''' </summary>
    Friend Shared Function oeffneFolge(Optional ByVal aZusatz As String = "", Optional ByVal aPunkte As Integer = 2) As FolgeTextBox
        Dim mMdi As MDIParent1 = Hauptfenster()
        Dim lOrdner As String = Path.Combine(Path.GetTempPath, "edittests" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(lOrdner)
        Dim lDatei As String = Path.Combine(lOrdner, "folge1.src")
        File.WriteAllText(lDatei, "&PARAM TPVW_VERSION = 5.5" & vbLf & "DEF FOLGE1()" & vbLf & ";FOLD ;%{H}" & vbLf & ";ENDFOLD" & vbLf & _
            ";FOLD ;%{H}" & vbLf & "SWITCH VW_SPS" & vbLf & "CASE 1" & vbLf & ";FOLD SPS_TRIG1{H}" & vbLf & ";ENDFOLD" & vbLf & "ENDSWITCH" & vbLf & ";ENDFOLD" & vbLf & _
            ";FOLD Warte auf Folgenstart ;%{SE}%MKUKATPVW,%C,%V" & vbLf & ";ENDFOLD" & vbLf & String.Concat(Enumerable.Range(0, aPunkte).Select(AddressOf ptp)) & aZusatz & "END" & vbLf)
        File.WriteAllText(Path.ChangeExtension(lDatei, ".dat"), "DEFDAT FOLGE1" & vbLf & "INT VW_MAX_SPS = 1" & vbLf & String.Concat(Enumerable.Range(0, aPunkte).Select(AddressOf dat)) & "ENDDAT" & vbLf)
        For Each lChild As Form In mMdi.MdiChildren
            lChild.Close()
        Next
        mMdi.openFile(lDatei)
        Application.DoEvents()
        Return CType(finde(mMdi.MdiChildren(0)), FolgeTextBox)
    End Function

    Private Shared Function finde(ByVal aControl As Control) As EditorBase
        If TypeOf aControl Is EditorBase Then Return aControl
        For Each lChild As Control In aControl.Controls
            finde = finde(lChild)
            If finde IsNot Nothing Then Return finde
        Next
        Return Nothing
    End Function

    Private Shared Sub zeile(ByVal aBox As FolgeTextBox, ByVal aText As String)
        Dim lLines() As String = aBox.Lines
        lLines(1) = aText
        aBox.Lines = lLines
    End Sub

    Private Shared Function bewegungen(ByVal aBox As FolgeTextBox) As Integer
        Return aBox.mFolgeUnit.getMovSrcUnitCount
    End Function

    <Fact>
    Public Sub UebersetzenUndRueckgaengig()
        Dim lBox As FolgeTextBox = oeffneFolge()
        Assert.StartsWith("1 PTP VB=100%", lBox.Lines(1))
        zeile(lBox, lBox.Lines(1).Replace("VB=100%", "VB=50%"))
        lBox.Commit(True)
        Assert.Null(lBox.mErrClass)
        Assert.Contains("VB=50%", lBox.mFolgeUnit.getBewegungAt(0).mStartLine)
        lBox.LimitedUndo()
        Assert.Contains("VB=100%", lBox.mFolgeUnit.getBewegungAt(0).mStartLine)
        lBox.LimitedRedo()
        Assert.Contains("VB=50%", lBox.mFolgeUnit.getBewegungAt(0).mStartLine)
        zeile(lBox, "1 PTP VB=abc%")
        Assert.False(lBox.CommitTest)
    End Sub

    Private Shared Sub zeile(ByVal aBox As FolgeTextBox, ByVal aZeile As Integer)
        aBox.SelectionStart = aBox.GetFirstCharIndexFromLine(aZeile)
        aBox.OnLineChanged()
    End Sub

    <Fact>
    Public Sub BefehleEinfuegen()
        Dim lBox As FolgeTextBox = oeffneFolge()
        zeile(lBox, 1)
        Assert.True(lBox.insertNewMov(MovUnit.movTypes.Lin))
        Assert.Equal(4, bewegungen(lBox))
        Assert.Equal(3, lBox.mDatFile.getDatCoordList.Count)
        zeile(lBox, 1)
        Assert.True(CType(lBox, EditorBase).insertSpsRow(SpsUnit.SpsTypes.makroType))
        Assert.Null(lBox.mErrClass)
        Assert.Contains("SPSMAKRO1", lBox.Lines(2))
    End Sub

    ''' <summary>
    ''' Each block of the shipped SPS library (menu SPS-Bausteine) inserts all its rows under the PTP.
    ''' </summary>
    <Fact>
    Public Sub SpsBausteineEinfuegen()
        Dim lBox As FolgeTextBox = oeffneFolge()
        Dim lSpsZeilen = Function() lBox.Lines.Count(Function(z) z.StartsWith(" ") AndAlso z.Trim.Length > 2)
        Assert.NotEmpty(Hauptfenster().mSpsBausteine)
        For Each lBaustein As SrcUnit In Hauptfenster().mSpsBausteine
            Dim lZeilen As Integer = lSpsZeilen()
            zeile(lBox, 2)
            lBox.mMainForm.insertSpsBaust(lBaustein.mStartLine)
            Assert.Equal(lZeilen + lBaustein.mSrcUnits.Count, lSpsZeilen())
        Next
        Assert.Null(lBox.mErrClass)
    End Sub

    Private Shared Sub markiere(ByVal aBox As FolgeTextBox, ByVal aZeile As Integer, ByVal aLaenge As Integer)
        aBox.SelectionStart = aBox.GetFirstCharIndexFromLine(aZeile)
        aBox.SelectionLength = aLaenge
        aBox.OnLineChanged()
    End Sub

    ''' <summary>
    ''' A copied PTP is pasted with its point after the caret's row (after CopyDlg and PasteMovOrTextDlg
    ''' answer with their default button); cut and delete take a move with its point away again.
    ''' </summary>
    <Fact>
    Public Sub KopierenEinfuegenAusschneidenLoeschen()
        Dim lBox As FolgeTextBox = oeffneFolge()
        markiere(lBox, 1, lBox.Lines(1).Length)
        Assert.True(lBox.copyUnits())
        Assert.Contains("CopyDlg", Meldungen)
        markiere(lBox, 2, 0)
        lBox.pasteUnits()
        Assert.Equal(4, bewegungen(lBox))
        Assert.StartsWith("3 PTP", lBox.Lines(5))
        Assert.Contains("X 10,", lBox.mDatFile.getCoordSrcUnitOfPoint(1).mStartLine)
        Assert.Contains("X 11,", lBox.mDatFile.getCoordSrcUnitOfPoint(2).mStartLine)
        markiere(lBox, 3, lBox.Lines(3).Length + 1)
        Assert.True(lBox.cutUnits())
        Assert.Equal(3, bewegungen(lBox))
        Assert.Equal(2, lBox.mDatFile.getDatCoordList.Count)
        Assert.Equal(1, Hauptfenster.mCopyMovs.Count)
        markiere(lBox, 1, lBox.Lines(1).Length + 1)
        Assert.True(lBox.deleteUnits())
        Assert.Equal(2, bewegungen(lBox))
        Assert.Equal(1, lBox.mDatFile.getDatCoordList.Count)
    End Sub

    ''' <summary>
    ''' Ändern… (double-click) on a PTP row opens MovEditDlg: the move becomes a LIN with VB=50 in
    ''' its row and its point's parameters. On an expert fold it opens ExpertFoldDlg, which renames
    ''' the fold and replaces its code; on a macro call it opens the macro of the archive.
    ''' </summary>
    <Fact>
    Public Sub ZeileAendern()
        Dim lBox As FolgeTextBox = oeffneFolge(";FOLD Greifer ;%{PSE}%MKUKATPVW,%CUSER,%VEXPERT" & vbLf & "$OUT[1]=TRUE" & vbLf & ";ENDFOLD" & vbLf)
        Antworten("MovEditDlg") = Sub(f)
                                      f.Controls.OfType(Of ComboBox).First.SelectedIndex = 1
                                      f.Controls.OfType(Of TextBox).First.Text = "50"
                                      f.AcceptButton.PerformClick()
                                  End Sub
        markiere(lBox, 1, 0)
        Assert.True(lBox.handleDoubleClick())
        Assert.StartsWith("1 LIN VB=50[mm/s]", lBox.Lines(1))
        Assert.Contains("VB 50,", lBox.mDatFile.getParaSrcUnitOfPoint(0).mStartLine)
        Assert.Contains("#PATH_MOTION", lBox.mDatFile.getParaSrcUnitOfPoint(0).mStartLine)

        Antworten("ExpertFoldDlg") = Sub(f)
                                         f.Controls.Find("TbExpertName", True)(0).Text = "Zange"
                                         CType(f.Controls.Find("TbExpertCode", True)(0), TextBox).Lines = {"$OUT[2]=TRUE", "", "WAIT SEC 1"}
                                         CType(f.Controls.Find("OK_Button", True)(0), Button).PerformClick()
                                     End Sub
        markiere(lBox, 5, 0)
        Assert.True(lBox.handleDoubleClick())
        Dim lExpert As SrcUnit = lBox.mFolgeUnit.getMovSrcUnitAt(3)
        Assert.StartsWith(";FOLD Zange ", lExpert.mStartLine)
        Assert.Equal({"   $OUT[2]=TRUE", "   WAIT SEC 1"}, lExpert.mSrcUnits.Cast(Of SrcUnit).Select(Function(u) u.mStartLine))

        Dim lArchiv As String = Path.GetDirectoryName(lBox.mFilename)
        Directory.CreateDirectory(Path.Combine(lArchiv, "KRC/R1/Makros"))
        File.WriteAllText(Path.Combine(lArchiv, "KRC/R1/Makros/MAKRO1.src"), "&PARAM TPVW_VERSION = 5.5" & vbLf & "DEF MAKRO1()" & vbLf & "END" & vbLf)
        lBox.mMainForm.mUnzippedPath = lArchiv
        markiere(lBox, 1, 0)
        Assert.True(CType(lBox, EditorBase).insertSpsRow(SpsUnit.SpsTypes.makroType))
        markiere(lBox, 2, 0)
        Assert.True(lBox.handleDoubleClick())
        Assert.IsType(Of MakroTabPage)(lBox.mMainForm.mActiveMainTabControl.SelectedTab)
    End Sub

    ''' <summary>
    ''' Bewegung umdrehen with UmdrehDlg (offered 1-3, from 2): moves 2 and 3 swap their positions;
    ''' von after bis is refused and leaves the moves.
    ''' </summary>
    <Fact>
    Public Sub BewegungenUmdrehen()
        Dim lBox As FolgeTextBox = oeffneFolge("", 3)
        Dim lVorschlag As String = ""
        Antworten("UmdrehDlg") = Sub(f)
                                     lVorschlag = f.Controls.Find("TbVon", True)(0).Text & "-" & f.Controls.Find("TbBis", True)(0).Text
                                     f.Controls.Find("TbVon", True)(0).Text = "2"
                                     f.AcceptButton.PerformClick()
                                 End Sub
        markiere(lBox, 0, 0)
        lBox.BewegungUmdrehen()
        Assert.Equal("1-3", lVorschlag)
        Assert.Equal({"X 10", "X 12", "X 11"}, {0, 1, 2}.Select(Function(p) lBox.mDatFile.getCoordSrcUnitOfPoint(p).mStartLine.Split("{,".ToCharArray)(1)))
        Assert.StartsWith("3 PTP", lBox.Lines(5))
        Meldungen.Clear()
        Antworten("UmdrehDlg") = Sub(f)
                                     f.Controls.Find("TbVon", True)(0).Text = "3"
                                     f.Controls.Find("TbBis", True)(0).Text = "2"
                                     f.AcceptButton.PerformClick()
                                 End Sub
        lBox.BewegungUmdrehen()
        Assert.Contains("von-bis nichts zu drehen", Meldungen)
        Assert.Equal({"X 10", "X 12", "X 11"}, {0, 1, 2}.Select(Function(p) lBox.mDatFile.getCoordSrcUnitOfPoint(p).mStartLine.Split("{,".ToCharArray)(1)))
        ' With two units after the reversed moves, the moves are written once.
        lBox = oeffneFolge(";FOLD ;%{H}" & vbLf & ";ENDFOLD" & vbLf & ";FOLD ;%{H}" & vbLf & ";ENDFOLD" & vbLf, 3)
        Antworten("UmdrehDlg") = Sub(f) f.AcceptButton.PerformClick()
        markiere(lBox, 0, 0)
        Dim lAnzahl As Integer = bewegungen(lBox)
        lBox.BewegungUmdrehen()
        Assert.Equal(lAnzahl, bewegungen(lBox))
    End Sub

    ''' <summary>
    ''' Ändern… on a USER row inserted under the PTP of a VKRC 8.1 and a VKRC 5 archive opens
    ''' vw_user_spsDialog with the row's subgroup and P1; the new P1 goes into the row, its fold and the VW_USER call.
    ''' </summary>
    <Fact>
    Public Sub UserZeileAendern()
        Dim lGezeigt As String = ""
        Antworten("vw_user_spsDialog") = Sub(f)
                                             lGezeigt = f.Controls.Find("coUnterGruppe", True)(0).Text & " " & f.Controls.Find("coP1", True)(0).Text
                                             f.Controls.Find("coP1", True)(0).Text = "5"
                                             CType(f.Controls.Find("OK_Button", True)(0), Button).PerformClick()
                                         End Sub
        For Each v As String In {"8.1", "5.5"}
            Dim lMain As MainFormExt = PointTests.vkrcArchiv(v)
            Assert.True(lMain.mActiveMainTabControl.addTab(Path.Combine(lMain.mUnzippedPath, "KRC/R1/Folgen/Folge1.src")))
            Dim lBox As FolgeTextBox = CType(finde(lMain.mActiveMainTabControl.SelectedTab), FolgeTextBox)
            markiere(lBox, 1, 0)
            Assert.True(CType(lBox, EditorBase).insertSpsRow(SpsUnit.SpsTypes.userType))
            markiere(lBox, 2, 0)
            Assert.True(lBox.handleDoubleClick())
            Assert.Equal("Auf 1", lGezeigt)
            Assert.Contains("Greifer.Auf P1= 5 P2= 1", lBox.Lines(2))
            Dim lMov As SrcUnit = lBox.mFolgeUnit.getMovSrcUnitAt(1)
            Assert.Contains("Greifer.Auf P1= 5 P2= 1", lMov.mSrcUnits(0).mStartLine)
            Assert.Contains("VW_USER(#USR_ADV,101,5,1,", String.Join("|", lMov.mSrcUnits(1).mSrcUnits.Cast(Of SrcUnit).Select(Function(u) u.mStartLine)))
            Assert.Null(lBox.mErrClass)
        Next
        Antworten.Remove("vw_user_spsDialog")
    End Sub

    ''' <summary>
    ''' With a 10-parameter vw_user.ini (VKRC 8.3) the inserted USER row takes the ini's subgroup name;
    ''' Ändern… opens vw_user_spsDialog83 on it and the chosen subgroup goes into the row, its fold and the VW_USER call.
    ''' </summary>
    <Fact>
    Public Sub UserZeileAendern10()
        Dim lGezeigt As String = ""
        Antworten("vw_user_spsDialog83") = Sub(f)
                                               Dim lUnterGruppe As ComboBox = f.Controls.OfType(Of ComboBox)()(1)
                                               lGezeigt = lUnterGruppe.Text
                                               lUnterGruppe.SelectedIndex = 1
                                               f.Controls.OfType(Of Button).First(Function(b) b.Text = "OK").PerformClick()
                                           End Sub
        Dim lMain As MainFormExt = PointTests.vkrcArchiv("8.3", 10)
        Assert.True(lMain.mActiveMainTabControl.addTab(Path.Combine(lMain.mUnzippedPath, "KRC/R1/Folgen/Folge1.src")))
        Dim lBox As FolgeTextBox = CType(finde(lMain.mActiveMainTabControl.SelectedTab), FolgeTextBox)
        markiere(lBox, 1, 0)
        Assert.True(CType(lBox, EditorBase).insertSpsRow(SpsUnit.SpsTypes.userType))
        Assert.Contains("Greifer.Auf CN=101 P1=1", lBox.Lines(2))
        markiere(lBox, 2, 0)
        Assert.True(lBox.handleDoubleClick())
        Antworten.Remove("vw_user_spsDialog83")
        Assert.Equal("Auf", lGezeigt)
        Assert.Contains("Greifer.Zu CN=102 P1=0", lBox.Lines(2))
        Dim lMov As SrcUnit = lBox.mFolgeUnit.getMovSrcUnitAt(1)
        Assert.Contains("%P 2:Greifer.Zu CN=102 P1=0", lMov.mSrcUnits(0).mStartLine)
        Assert.Contains("VW_USER(#USR_ADV,102,0,0,0,0,0,0,0,0,0,TRUE)", String.Join("|", lMov.mSrcUnits(1).mSrcUnits.Cast(Of SrcUnit).Select(Function(u) u.mStartLine)))
        Assert.Null(lBox.mErrClass)
    End Sub

    ''' <summary>
    ''' Speichern unter writes the Folge and its .dat under the new name, in its case, with DEF and
    ''' DEFDAT renamed.
    ''' </summary>
    <Fact>
    Public Sub SpeichernUnterMitDat()
        Dim lBox As FolgeTextBox = oeffneFolge()
        Dim lZiel As String = Path.Combine(Path.GetDirectoryName(lBox.mFilename), "Folgen", "Folge12.src")
        Directory.CreateDirectory(Path.GetDirectoryName(lZiel))
        Assert.True(lBox.SaveAs(lZiel))
        Assert.Contains("DEF Folge12()", File.ReadAllLines(lZiel))
        Assert.Equal("DEFDAT Folge12", File.ReadAllLines(Path.ChangeExtension(lZiel, ".dat"))(0))
    End Sub

    ''' <summary>
    ''' A .dat whose point lacks its parameter line is rebuilt on open without an error, and the
    ''' point list shows every point.
    ''' </summary>
    <Fact>
    Public Sub DatOhneParameterzeileWirdBereinigt()
        Dim lBox As FolgeTextBox = oeffneFolge()
        Dim lDat As String = Path.ChangeExtension(lBox.mFilename, ".dat")
        File.WriteAllLines(lDat, File.ReadAllLines(lDat).Where(Function(l) Not l.StartsWith("DECL VW_MPARA_TYP P1_")))
        Hauptfenster().MdiChildren(0).Close()
        Meldungen.Clear()
        Hauptfenster().openFile(lBox.mFilename)
        Application.DoEvents()
        Assert.Empty(Meldungen)
        lBox = CType(finde(Hauptfenster().MdiChildren(0)), FolgeTextBox)
        Assert.Equal(2, CType(lBox.mDatListCtrl, DatListCtrl).Items.Count)
    End Sub

End Class
