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
    ''' A Folge with Folgenstart and two PTP, opened in a fresh "Dateien ohne Archiv" window.
    ''' </summary>
    Friend Shared Function oeffneFolge() As FolgeTextBox
        Dim mMdi As MDIParent1 = Hauptfenster()
        Dim lOrdner As String = Path.Combine(Path.GetTempPath, "edittests" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(lOrdner)
        Dim lDatei As String = Path.Combine(lOrdner, "folge1.src")
        File.WriteAllText(lDatei, "&PARAM TPVW_VERSION = 5.5" & vbLf & "DEF FOLGE1()" & vbLf & ";FOLD ;%{H}" & vbLf & ";ENDFOLD" & vbLf & _
            ";FOLD ;%{H}" & vbLf & "SWITCH VW_SPS" & vbLf & "CASE 1" & vbLf & ";FOLD SPS_TRIG1{H}" & vbLf & ";ENDFOLD" & vbLf & "ENDSWITCH" & vbLf & ";ENDFOLD" & vbLf & _
            ";FOLD Warte auf Folgenstart ;%{SE}%MKUKATPVW,%C,%V" & vbLf & ";ENDFOLD" & vbLf & ptp(0) & ptp(1) & "END" & vbLf)
        File.WriteAllText(Path.ChangeExtension(lDatei, ".dat"), "DEFDAT FOLGE1" & vbLf & "INT VW_MAX_SPS = 1" & vbLf & dat(0) & dat(1) & "ENDDAT" & vbLf)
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

End Class
