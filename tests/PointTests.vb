Imports System.Globalization
Imports System.IO
Imports FendaLor
Imports MDIIxrario
Imports Xunit

''' <summary>
''' Point list work: Tool/Base correction as BaseToolDlgAbb builds it with matrix,
''' calibration through CalDlg and CoordUnit.CalValues; the point list's own menu on an opened Folge,
''' process points to the clipboard and the point file for the viewer, which the editor steers.
''' </summary>
<Collection("Points")>
Public Class PointTests

    Private Shared Function zeig(Of T As Control)(ByVal aForm As Form, ByVal aName As String) As T
        Return CType(aForm.Controls.Find(aName, True)(0), T)
    End Function

    Private Shared Sub antworte(ByVal aDialog As String, ByVal aAktion As Action(Of Form))
        Antworten(aDialog) = Sub(f)
                                 aAktion(f)
                                 zeig(Of Button)(f, "OK_Button").PerformClick()
                             End Sub
    End Sub

    Private Shared Function vect(ByVal v As Single()) As matrix.Vect3
        Return New matrix.Vect3 With {.x = v(0), .y = v(1), .z = v(2), .a = v(3), .b = v(4), .c = v(5)}
    End Function

    Private Shared Function werte(ByVal aLine As String) As Double()
        Return New CoordUnit(New SrcUnit(aLine)).getDatValuePairsOfSrcUnit().Cast(Of CoordValuePair).Take(6).Select(Function(p) Double.Parse(p.mValue, CultureInfo.InvariantCulture)).ToArray
    End Function

    <Fact>
    Public Sub BaseVerschiebungBehaeltPunktImRaum()
        Dim m As New matrix(New matrix.Vect3, New matrix.Vect3, False)
        Dim aDelta As matrix.Vect3 = m.recalcPos(m.GetInvPos(vect({100, 0, 0, 90, 0, 0})), New matrix.Vect3)
        Dim aUnit As New SrcUnit("DECL E6POS P1={X 200.0, Y 0.0, Z 0.0, A 0.0, B 0.0, C 0.0, S 6, T 27, E1 0.0, E2 0.0, E3 0.0, E4 0.0, E5 0.0, E6 0.0}")
        Call New matrix(aDelta, New matrix.Vect3, True).RecalcList(New ArrayList({aUnit}))
        Dim v As Double() = werte(aUnit.mStartLine)
        Dim soll As Double() = {0, -100, 0, -90, 0, 0}
        For i As Integer = 0 To 5
            Assert.InRange(v(i), soll(i) - 0.01, soll(i) + 0.01)
        Next
        Assert.Contains("S 6, T 27, E1 0.0", aUnit.mStartLine)
    End Sub

    <Fact>
    Public Sub ToolVerschiebungBehaeltFlanschbahn()
        Dim m As New matrix(New matrix.Vect3, New matrix.Vect3, False)
        Dim aDelta As matrix.Vect3 = m.recalcPos(m.GetInvPos(vect({0, 0, 100, 0, 0, 0})), vect({0, 0, 150, 0, 0, 0}))
        Dim p As matrix.Vect3 = m.recalcPos(vect({500, 0, 0, 30, 20, 90}), aDelta)
        Dim v As Single() = {p.x, p.y, p.z, p.a, p.b, p.c}
        Dim soll As Double() = {525, -25 * Math.Sqrt(3), 0, 30, 20, 90}
        For i As Integer = 0 To 5
            Assert.InRange(v(i), soll(i) - 0.01, soll(i) + 0.01)
        Next
    End Sub

    <Fact>
    Public Sub KalibrierungSetztAddiertUndKehrtVorzeichen()
        Dim aDlg As New CalDlg
        Dim aModes As ComboBox() = aDlg.Controls.Find("TlpWerte", True)(0).Controls.OfType(Of ComboBox).ToArray
        Dim aValues As TextBox() = aDlg.Controls.Find("TlpWerte", True)(0).Controls.OfType(Of TextBox).ToArray
        aModes(0).SelectedIndex = 2 : aValues(0).Text = "10,5"
        aModes(1).SelectedIndex = 3
        aModes(2).SelectedIndex = 1 : aValues(2).Text = "12.5"
        aModes(6).SelectedIndex = 2 : aValues(6).Text = "1"
        aDlg.Show()
        zeig(Of Button)(aDlg, "OK_Button").PerformClick()
        Try
            Dim aCoord As New CoordUnit(New SrcUnit("DECL E6POS P1={X 100.0, Y 50.0, Z 400.0, A 0.0, B 90.0, C 0.0, S 6, T 27, E1 0.0, E2 0.0, E3 0.0, E4 0.0, E5 0.0, E6 0.0}"))
            aCoord.CalValues()
            Assert.Equal("DECL E6POS P1={X 110.5, Y -50.0, Z 12.5, A 0.0, B 90.0, C 0.0, S 7, T 27, E1 0.0, E2 0.0, E3 0.0, E4 0.0, E5 0.0, E6 0.0}", aCoord.mSrcUnit.mStartLine)
        Finally
            Globals.mCalValues = New CalDlgRec
        End Try
    End Sub

    <Fact>
    Public Sub PunktlisteAendernKopierenErsetzenSpiegeln()
        Dim lBox As FolgeTextBox = EditTests.oeffneFolge()
        Dim lList As DatListCtrl = CType(lBox.mDatListCtrl, DatListCtrl)
        Dim lMenu As ToolStripItemCollection = lList.ContextMenuStrip.Items
        Dim punkt = Function(n As Integer) lBox.mDatFile.getCoordSrcUnitOfPoint(n).mStartLine
        lList.Items(1).Selected = True
        antworte("DatEditDlg", Sub(d) zeig(Of TextBox)(d, "TextBoxX").Text = "812.5")
        lMenu(0).PerformClick()
        Assert.Contains("X 812.5,", punkt(1))
        lMenu(2).PerformClick()
        lList.Items(1).Selected = False
        lList.Items(0).Selected = True
        lMenu(3).PerformClick()
        Assert.Contains("X 812.5,", punkt(0))
        antworte("MirrorDlg", Sub(d)
                                   zeig(Of CheckBox)(d, "CbProgOhneHandAxOri").Checked = True
                                   zeig(Of RadioButton)(d, "Rbx").Checked = True
                               End Sub)
        lMenu(5).PerformClick()
        Assert.Contains("X -812.5,", punkt(1))
    End Sub

    <Fact>
    Public Sub ProzesspunkteInDieZwischenablage()
        Dim lOrdner As String = Path.Combine(Path.GetTempPath, "pointtests" & Guid.NewGuid.ToString("N"))
        Dim v As String = "&PARAM TPVW_VERSION = 5.5" & vbLf
        For Each lDatei As String() In {({"KRC/R1/System/vw.src", "DEF VW( )"}), ({"KRC/R1/VW_User/vw_user.src", "DEF VW_USER(P1:IN,P2:IN,P3:IN,P4:IN,P5:IN,P6:IN,P7:IN,P8:IN,P9:IN)"}),
                ({"KRC/R1/Folgen/Folge1.src", "DEF Folge1( )" & vbLf & ";FOLD ;%{H}" & vbLf & "SWITCH VW_SPS" & vbLf & "CASE 1" & vbLf & ";FOLD SPS_TRIG1{H}" & vbLf & ";ENDFOLD" & vbLf & "ENDSWITCH" & vbLf & ";ENDFOLD" & vbLf &
                  ";FOLD -- Kleben Naht 3 -- ;%{PSE}%MKUKATPVW,%CVW_COM,%VCOMMENT,%P 1:Comment:, 2:Kleben Naht 3" & vbLf & ";ENDFOLD" & vbLf & EditTests.ptp(1)})}
            Directory.CreateDirectory(Path.GetDirectoryName(Path.Combine(lOrdner, lDatei(0))))
            File.WriteAllText(Path.Combine(lOrdner, lDatei(0)), v & lDatei(1) & vbLf & "END" & vbLf)
        Next
        Directory.CreateDirectory(Path.Combine(lOrdner, "C/KRC/Roboter/Init"))
        File.WriteAllText(Path.Combine(lOrdner, "C/KRC/Roboter/Init/vw_user.ini"), "TITEL=Greifer" & vbLf & "[UNTERGRUPPE1]" & vbLf & "NAME=Auf" & vbLf & "[P1]" & vbLf & "[P2]" & vbLf & "[P3]" & vbLf & "[P4]" & vbLf & "[P5]" & vbLf & "[P6]" & vbLf & "[P7]" & vbLf)
        File.WriteAllText(Path.Combine(lOrdner, "KRC/R1/Folgen/Folge1.dat"), v & "DEFDAT Folge1" & vbLf & "INT VW_MAX_SPS = 1" & vbLf & EditTests.dat(1) & "ENDDAT" & vbLf)
        For Each lChild As Form In Hauptfenster().MdiChildren
            lChild.Close()
        Next
        Hauptfenster().openFile(lOrdner)
        antworte("PunktExportDlg", Sub(d)
                                        zeig(Of RadioButton)(d, "RbComment").Checked = True
                                        zeig(Of TextBox)(d, "TbTextPart").Text = "Kleben"
                                        zeig(Of TextBox)(d, "TbRobName").Text = "R7"
                                    End Sub)
        Hauptfenster().MdiChildren.OfType(Of MainFormExt).Last.copyProcessPoints()
        Assert.Equal("R7" & vbTab & "Folge1.src" & vbTab & "1" & vbTab & "Kleben Naht 3" & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "11" & vbTab & "0" & vbTab & "0" & vbNewLine, Clipboard.GetText)
    End Sub

    <Fact>
    Public Sub VisualisierungSchreibtPunktdateiFuerDenViewer()
        Hauptfenster().Show()
        EditTests.oeffneFolge()
        Hauptfenster().mSettings.DirectXDlg = True
        CType(Hauptfenster().MainMenuStrip.Items("ToolsMenu"), ToolStripMenuItem).DropDownItems("VisualisierungToolStripMenuItem").PerformClick()
        Using lViewer As New RenderForm
            lViewer.startView(Path.Combine(Path.GetTempPath, "folge1.dat"))
            Assert.Equal({1, 2}, lViewer.mPointData.Select(Function(p) p.n).ToArray)
            Assert.Equal("Ixrario Visual [folge1.src]", lViewer.Text)
        End Using
    End Sub

End Class
