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

    ''' <summary>
    ''' Finds a control by name anywhere below the form and returns the first match. A name that is
    ''' not found fails with an index exception.
    ''' </summary>
    Private Shared Function zeig(Of T As Control)(ByVal aForm As Form, ByVal aName As String) As T
        Return CType(aForm.Controls.Find(aName, True)(0), T)
    End Function

    ''' <summary>
    ''' Registers an answer for the named dialog that first applies the given changes, then presses
    ''' the dialog's OK button.
    ''' </summary>
    Private Shared Sub antworte(ByVal aDialog As String, ByVal aAktion As Action(Of Form))
        Antworten(aDialog) = Sub(f)
                                 aAktion(f)
                                 zeig(Of Button)(f, "OK_Button").PerformClick()
                             End Sub
    End Sub

    ''' <summary>
    ''' Maps six values in the order x, y, z, a, b, c.
    ''' </summary>
    Private Shared Function vect(ByVal v As Single()) As matrix.Vect3
        Return New matrix.Vect3 With {.x = v(0), .y = v(1), .z = v(2), .a = v(3), .b = v(4), .c = v(5)}
    End Function

    ''' <summary>
    ''' Parses the first six value pairs of a declaration, X to C, with the invariant culture, so a
    ''' dot is the decimal separator.
    ''' </summary>
    Private Shared Function werte(ByVal aLine As String) As Double()
        Return New CoordUnit(New SrcUnit(aLine)).getDatValuePairsOfSrcUnit().Cast(Of CoordValuePair).Take(6).Select(Function(p) Double.Parse(p.mValue, CultureInfo.InvariantCulture)).ToArray
    End Function

    <Fact>
    Public Sub BaseVerschiebungBehaeltPunktImRaum()
        Dim m As New matrix(New matrix.Vect3, New matrix.Vect3, False)
        ' Both frames of m are zero. The delta is the inverse of the new base applied to the zero
        ' pose, which is what a base change needs.
        Dim aDelta As matrix.Vect3 = m.recalcPos(m.GetInvPos(vect({100, 0, 0, 90, 0, 0})), New matrix.Vect3)
        Dim aUnit As New SrcUnit("DECL E6POS P1={X 200.0, Y 0.0, Z 0.0, A 0.0, B 0.0, C 0.0, S 6, T 27, E1 0.0, E2 0.0, E3 0.0, E4 0.0, E5 0.0, E6 0.0}")
        ' RecalcList rewrites the point's declaration line inside the unit.
        Call New matrix(aDelta, New matrix.Vect3, True).RecalcList(New ArrayList({aUnit}))
        Dim v As Double() = werte(aUnit.mStartLine)
        ' Worked example: the new base sits at X 100, turned by A 90. The point lies 100 mm beyond
        ' it along world X, which is -Y in the turned frame, so Y becomes -100 and A becomes 0 -
        ' 90 = -90.
        Dim soll As Double() = {0, -100, 0, -90, 0, 0}
        For i As Integer = 0 To 5
            Assert.InRange(v(i), soll(i) - 0.01, soll(i) + 0.01)
        Next
        ' Status, turn and external axes keep their text.
        Assert.Contains("S 6, T 27, E1 0.0", aUnit.mStartLine)
    End Sub

    <Fact>
    Public Sub ToolVerschiebungBehaeltFlanschbahn()
        Dim m As New matrix(New matrix.Vect3, New matrix.Vect3, False)
        ' The tool changes from Z 100 to Z 150. The 50 mm difference along the tool axis shows up
        ' here as X +25 and Y -25√3, a shift of length 50 for this orientation, while the
        ' orientation itself stays unchanged.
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
        ' Takes the mode combos and value boxes of the grid in layout order. As the assertion
        ' shows, indexes 0 to 5 are X to C and index 6 is S.
        Dim aModes As ComboBox() = aDlg.Controls.Find("TlpWerte", True)(0).Controls.OfType(Of ComboBox).ToArray
        Dim aValues As TextBox() = aDlg.Controls.Find("TlpWerte", True)(0).Controls.OfType(Of TextBox).ToArray
        ' Worked example: mode 2 adds "10,5" to X 100, giving 110.5, so a comma is read as the
        ' decimal point. Mode 3 turns Y 50 into -50. Mode 1 sets Z 400 to 12.5. Mode 2 on S adds
        ' 1, turning 6 into 7.
        aModes(0).SelectedIndex = 2 : aValues(0).Text = "10,5"
        aModes(1).SelectedIndex = 3
        aModes(2).SelectedIndex = 1 : aValues(2).Text = "12.5"
        aModes(6).SelectedIndex = 2 : aValues(6).Text = "1"
        ' The dialog is shown before OK is clicked, so its OK handler runs as it does in use.
        aDlg.Show()
        zeig(Of Button)(aDlg, "OK_Button").PerformClick()
        Try
            Dim aCoord As New CoordUnit(New SrcUnit("DECL E6POS P1={X 100.0, Y 50.0, Z 400.0, A 0.0, B 90.0, C 0.0, S 6, T 27, E1 0.0, E2 0.0, E3 0.0, E4 0.0, E5 0.0, E6 0.0}"))
            ' CalValues takes no arguments and applies the settings the dialog left in
            ' Globals.mCalValues. The Finally block resets them so that no later test inherits
            ' them.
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
        ' Reads the start line of point n's declaration afresh on every call, so each assertion
        ' sees the current state.
        Dim punkt = Function(n As Integer) lBox.mDatFile.getCoordSrcUnitOfPoint(n).mStartLine
        lList.Items(1).Selected = True
        ' Item 0 edits the selected point 1 through DatEditDlg, with new X 812.5.
        antworte("DatEditDlg", Sub(d) zeig(Of TextBox)(d, "TextBoxX").Text = "812.5")
        lMenu(0).PerformClick()
        Assert.Contains("X 812.5,", punkt(1))
        ' Item 2 copies the selected point 1. With point 0 selected instead, item 3 then replaces
        ' point 0 with the copy.
        lMenu(2).PerformClick()
        lList.Items(1).Selected = False
        lList.Items(0).Selected = True
        lMenu(3).PerformClick()
        Assert.Contains("X 812.5,", punkt(0))
        antworte("MirrorDlg", Sub(d)
                                   zeig(Of CheckBox)(d, "CbProgOhneHandAxOri").Checked = True
                                   zeig(Of RadioButton)(d, "Rbx").Checked = True
                               End Sub)
        ' Item 5 mirrors in X without hand axis orientation, so point 1 gets X -812.5.
        lMenu(5).PerformClick()
        Assert.Contains("X -812.5,", punkt(1))
    End Sub

    ''' <summary>
    ''' A VKRC archive (vw_user.ini, VW_USER, one Folge with a comment fold and P1, a MOVE8 PTP from 8 on) opened as MDIParent1.openFile opens it.
    ''' </summary>
    Friend Shared Function vkrcArchiv(Optional ByVal aVersion As String = "5.5", Optional ByVal aUserParas As Integer = 7) As MainFormExt
        ' Each call uses a unique folder. Every file written in the loop starts with the version
        ' parameter and ends with END.
        Dim lOrdner As String = Path.Combine(Path.GetTempPath, "pointtests" & Guid.NewGuid.ToString("N"))
        Dim v As String = "&PARAM TPVW_VERSION = " & aVersion & vbLf
        ' vw_user.src declares aUserParas + 2 IN parameters, for example 9 for the default of 7.
        ' vw_user.ini lists aUserParas parameters in each of its two subgroups.
        For Each lDatei As String() In {({"KRC/R1/System/vw.src", "DEF VW( )"}), ({"KRC/R1/VW_User/vw_user.src", "DEF VW_USER(" & String.Join(",", Enumerable.Range(1, aUserParas + 2).Select(Function(i) "P" & i & ":IN")) & ")"}),
                ({"KRC/R1/Folgen/Folge1.src", "DEF Folge1( )" & vbLf & ";FOLD ;%{H}" & vbLf & ";ENDFOLD" & vbLf & ";FOLD ;%{H}" & vbLf & "SWITCH VW_SPS" & vbLf & "CASE 1" & vbLf & ";FOLD SPS_TRIG1{H}" & vbLf & ";ENDFOLD" & vbLf & "ENDSWITCH" & vbLf & ";ENDFOLD" & vbLf &
                  ";FOLD -- Kleben Naht 3 -- ;%{PSE}%MKUKATPVW,%CVW_COM,%VCOMMENT,%P 1:Comment:, 2:Kleben Naht 3" & vbLf & ";ENDFOLD" & vbLf & If(aVersion.StartsWith("8"), EditTests.ptp(0).Replace(" Wzg=1", " RobWzg=1 Base=0").Replace("%CMOVE,", "%CMOVE8,").Replace("11: Wzg=, 12:1, 13: SPSTrig=, 14:0, 15:[1/100s], 16: , 17:0, 18:-1, 19:1", "11: RobWzg=, 12:1, 13: Base=, 14:0, 15: SPSTrig=, 16:0, 17:[1/100s], 18: , 19:0, 20:-1, 21:1"), EditTests.ptp(0))})}
            Directory.CreateDirectory(Path.GetDirectoryName(Path.Combine(lOrdner, lDatei(0))))
            File.WriteAllText(Path.Combine(lOrdner, lDatei(0)), v & lDatei(1) & vbLf & "END" & vbLf)
        Next
        Directory.CreateDirectory(Path.Combine(lOrdner, "C/KRC/Roboter/Init"))
        Dim lParas As String = String.Concat(Enumerable.Range(1, aUserParas).Select(Function(i) "[P" & i & "]" & vbLf))
        File.WriteAllText(Path.Combine(lOrdner, "C/KRC/Roboter/Init/vw_user.ini"), "TITEL=Greifer" & vbLf & "[UNTERGRUPPE1]" & vbLf & "NAME=Auf" & vbLf & lParas & "[UNTERGRUPPE2]" & vbLf & "NAME=Zu" & vbLf & lParas)
        File.WriteAllText(Path.Combine(lOrdner, "KRC/R1/Folgen/Folge1.dat"), v & "DEFDAT Folge1" & vbLf & "INT VW_MAX_SPS = 1" & vbLf & EditTests.dat(0) & "ENDDAT" & vbLf)
        ' Children are closed so that the last MainFormExt after openFile is this archive.
        For Each lChild As Form In Hauptfenster().MdiChildren
            lChild.Close()
        Next
        Hauptfenster().openFile(lOrdner)
        Return Hauptfenster().MdiChildren.OfType(Of MainFormExt).Last
    End Function

    <Fact>
    Public Sub ProzesspunkteInDieZwischenablage()
        Dim lMain As MainFormExt = vkrcArchiv()
        ' RbComment selects points by their comment; the text part "Kleben" matches the fold
        ' "Kleben Naht 3".
        antworte("PunktExportDlg", Sub(d)
                                        zeig(Of RadioButton)(d, "RbComment").Checked = True
                                        zeig(Of TextBox)(d, "TbTextPart").Text = "Kleben"
                                        zeig(Of TextBox)(d, "TbRobName").Text = "R7"
                                    End Sub)
        lMain.copyProcessPoints()
        ' Expects one tab-separated row: robot name, file, 1, the matched comment, seven empty
        ' fields, then 10, 0, 0 and a line end.
        Assert.Equal("R7" & vbTab & "Folge1.src" & vbTab & "1" & vbTab & "Kleben Naht 3" & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "10" & vbTab & "0" & vbTab & "0" & vbNewLine, Clipboard.GetText)
    End Sub

    <Fact>
    Public Sub VisualisierungSchreibtPunktdateiFuerDenViewer()
        Hauptfenster().Show()
        EditTests.oeffneFolge()
        ' With DirectXDlg on, the Visualisierung item is expected to leave folge1.dat in the temp
        ' folder, and the viewer reads that file next.
        Hauptfenster().mSettings.DirectXDlg = True
        CType(Hauptfenster().MainMenuStrip.Items("ToolsMenu"), ToolStripMenuItem).DropDownItems("VisualisierungToolStripMenuItem").PerformClick()
        Using lViewer As New RenderForm
            lViewer.startView(Path.Combine(Path.GetTempPath, "folge1.dat"))
            ' The two points of the Folge arrive as numbers 1 and 2, and the title names the .src.
            Assert.Equal({1, 2}, lViewer.mPointData.Select(Function(p) p.n).ToArray)
            Assert.Equal("Ixrario Visual [folge1.src]", lViewer.Text)
        End Using
    End Sub

    ''' <summary>
    ''' Mirror in y with hand axis orientation: Y, A and C change sign, S bit 4 and T bits 1 and 16 flip.
    ''' An empty point range for the hand axis option is refused and leaves the points; the
    ''' distance of the two mirrored points is what DistanceDlg shows.
    ''' </summary>
    <Fact>
    Public Sub PunktlisteSpiegelnInYUndAbstand()
        Dim lBox As FolgeTextBox = EditTests.oeffneFolge()
        Dim lList As DatListCtrl = CType(lBox.mDatListCtrl, DatListCtrl)
        Dim punkt = Function(n As Integer) lBox.mDatFile.getCoordSrcUnitOfPoint(n).mStartLine
        ' Sub items 5 and 7 are Y and A, as the later assertions show. Point 0 gets Y 25.5, and
        ' point 1 gets Y -7 and A 30.
        lList.Items(0).SubItems(5).Text = "25.5"
        lList.Items(1).SubItems(5).Text = "-7"
        lList.Items(1).SubItems(7).Text = "30"
        Meldungen.Clear()
        ' The first answer sets the hand axis option, empties the start of the point range and
        ' posts OK with BeginInvoke, so the click runs once the dialog is up. If the dialog is
        ' shown again after the refusal message, it is closed. An already checked box means the
        ' setup ran before, so the handler does nothing.
        Antworten("MirrorDlg") = Sub(d)
                                     If Meldungen.Contains("Ungültiger Punktbereich") Then d.Close() : Return
                                     If zeig(Of CheckBox)(d, "CbHandAxOri").Checked Then Return
                                     zeig(Of CheckBox)(d, "CbHandAxOri").Checked = True
                                     zeig(Of TextBox)(d, "TbVon").Text = ""
                                     d.BeginInvoke(Sub() zeig(Of Button)(d, "OK_Button").PerformClick())
                                 End Sub
        lList.ContextMenuStrip.Items(5).PerformClick()
        Assert.Contains("Ungültiger Punktbereich", Meldungen)
        ' Point 0 still has its original spacing, which shows that nothing was written back.
        Assert.Contains("X 10,Y 0,", punkt(0))
        antworte("MirrorDlg", Sub(d)
                                   zeig(Of CheckBox)(d, "CbProgMitHandAxOri").Checked = True
                                   zeig(Of RadioButton)(d, "Rby").Checked = True
                               End Sub)
        lList.ContextMenuStrip.Items(5).PerformClick()
        ' Y 25.5 becomes -25.5, Y -7 becomes 7 and A 30 becomes -30. Zero values print as -0.
        Assert.Contains("X 10, Y -25.5, Z 0, A -0, B 0, C -0, S 2, T 10,", punkt(0))
        Assert.Contains("X 11, Y 7, Z 0, A -30, B 0, C -0, S 2, T 10,", punkt(1))
        Dim lAbstand As String = ""
        antworte("DistanceDlg", Sub(d) lAbstand = zeig(Of TextBox)(d, "TbDiff").Text)
        lList.Items(0).Selected = True
        lList.Items(1).Selected = True
        lList.ContextMenuStrip.Items(6).PerformClick()
        ' Worked example: the points are (10, -25.5, 0) and (11, 7, 0), so dx is 1 and dy is 32.5.
        ' That gives √(1 + 1056.25) = √1057.25 ≈ 32.5154, shown as 32.515.
        Assert.Equal("32.515", lAbstand)
    End Sub

    <Fact>
    Public Sub EulerQuaternionHinUndZurueck()
        Dim q As New EulerQuaternion(110, -20, 30)
        Dim e As New EulerQuaternion(q.mQ)
        ' A round trip through the quaternion must give back roll, pitch and yaw to nine digits.
        Assert.Equal({110.0, -20.0, 30.0}, {e.roll, e.pitch, e.yaw}.Select(Function(w) Math.Round(w, 9)))
        Dim z = EulerQuaternion.EulerToQuaternion(90, 0, 0)
        ' A 90° angle about one axis gives the half-angle values sin 45° and cos 45° ≈ 0.7071 in Z
        ' and W, and zero elsewhere.
        Assert.Equal({0.0, 0.0, 0.7071, 0.7071}, {z.X, z.Y, z.Z, z.W}.Select(Function(w) Math.Round(w, 4)))
    End Sub

    ''' <summary>
    ''' On a VKRC archive, Tools > E1Kalibrierung opens CalDlg for the Folge's point list (all points,
    ''' X 10 plus 5), and Tools > Base/Tool Verschiebung moves the selected point into a base 100 mm further in X.
    ''' </summary>
    <Fact>
    Public Sub ArchivKalibrierenUndBaseVerschiebenAusDemMenue()
        Dim lMain As MainFormExt = vkrcArchiv()
        ' Opens the Folge so that the Tools items act on its point list.
        Assert.True(lMain.mActiveMainTabControl.addTab(Path.Combine(lMain.mUnzippedPath, "KRC/R1/Folgen/Folge1.src")))
        Dim lList As DatListCtrl = CType(lMain.getActiveDatListControl, DatListCtrl)
        Dim lTools As ToolStripMenuItem = CType(Hauptfenster().MainMenuStrip.Items("ToolsMenu"), ToolStripMenuItem)
        antworte("CalDlg", Sub(d)
                                Dim lWerte As Control = zeig(Of TableLayoutPanel)(d, "TlpWerte")
                                ' The first mode is 2 with value 5, which adds 5 to X: 10 becomes
                                ' 15.0.
                                lWerte.Controls.OfType(Of ComboBox).First.SelectedIndex = 2
                                lWerte.Controls.OfType(Of TextBox).First.Text = "5"
                                zeig(Of RadioButton)(d, "RbAll").Checked = True
                            End Sub)
        Try
            lTools.DropDownItems("E1KalibrierungToolStripMenuItem").PerformClick()
        Finally
            ' Resets the calibration settings the dialog stores, so they cannot reach other tests.
            Globals.mCalValues = New CalDlgRec
        End Try
        Assert.Equal("15.0", lList.Items(0).SubItems(4).Text)
        antworte("BaseToolDlgAbb", Sub(d)
                                        zeig(Of RadioButton)(d, "RbBase").Checked = True
                                        ' All old and new base values are zero except new X, which
                                        ' is 100.
                                        For Each lAchse As String In {"AltX", "AltY", "AltZ", "AltA", "AltB", "AltC", "NeuY", "NeuZ", "NeuA", "NeuB", "NeuC"}
                                            zeig(Of TextBox)(d, "Tb" & lAchse).Text = "0"
                                        Next
                                        zeig(Of TextBox)(d, "TbNeuX").Text = "100"
                                    End Sub)
        lList.Items(0).Selected = True
        lTools.DropDownItems("BaseToolVerschiebungToolStripMenuItem").PerformClick()
        ' Worked example: X 15 seen from a base moved 100 mm in X becomes 15 - 100 = -85.
        Assert.Equal("-85", lList.Items(0).SubItems(4).Text)
    End Sub

    ''' <summary>
    ''' A Fanuc point list: Daten ändern… (DatEditDlgF) writes the new X into the program's /POS
    ''' section, Kalibrieren (CalDlgF, all points, Z plus 10) shifts Z.
    ''' </summary>
    <Fact>
    Public Sub FanucPunktAendernUndKalibrieren()
        Dim lOrdner As String = Path.Combine(Path.GetTempPath, "pointtestsf" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(lOrdner)
        ' The archive consists of a VERSION.DG and one LS program whose single point sits at X 100
        ' and Z 500.
        File.WriteAllText(Path.Combine(lOrdner, "VERSION.DG"), "$VERSION:   V8.30P/35 7DC3")
        File.WriteAllText(Path.Combine(lOrdner, "FOLGE1.LS"), String.Join(vbCrLf, {"/PROG  FOLGE1", "/ATTR", "COMMENT = ""Test"";", "/MN", "   1:J P[1] 100% FINE    ;", "/POS", "P[1]{", "   GP1:",
            "	UF : 1, UT : 1,		CONFIG : 'N U T, 0, 0, 0',", "	X =   100.000  mm,	Y =     0.000  mm,	Z =   500.000  mm,", "	W =   180.000 deg,	P =     0.000 deg,	R =     0.000 deg", "};", "/END"}))
        For Each lChild As Form In Hauptfenster().MdiChildren
            lChild.Close()
        Next
        Hauptfenster().openFile(lOrdner)
        Dim lMain As MainFormExt = Hauptfenster().MdiChildren.OfType(Of MainFormExt).Last
        Assert.True(lMain.mActiveMainTabControl.addTab(Path.Combine(lOrdner, "FOLGE1.LS")))
        Dim lSeite As FolgeTabPageF = CType(lMain.mActiveMainTabControl.SelectedTab, FolgeTabPageF)
        Dim lList As DatListCtrlF = CType(lSeite.mDatListCtrl, DatListCtrlF)
        lList.Items(0).Selected = True
        ' tbXJ1 holds X; context menu item 0 opens the edit dialog.
        antworte("DatEditDlgF", Sub(d) zeig(Of TextBox)(d, "tbXJ1").Text = "150.5")
        lList.ContextMenuStrip.Items(0).PerformClick()
        antworte("CalDlgF", Sub(d)
                                 Dim lWerte As Control = zeig(Of TableLayoutPanel)(d, "TlpWerte")
                                 ' The third mode and value belong to Z and add 10. Context menu
                                 ' item 10 runs the calibration.
                                 lWerte.Controls.OfType(Of ComboBox).ElementAt(2).SelectedIndex = 2
                                 lWerte.Controls.OfType(Of TextBox).ElementAt(2).Text = "10"
                                 zeig(Of RadioButton)(d, "RbAll").Checked = True
                             End Sub)
        lList.ContextMenuStrip.Items(10).PerformClick()
        ' Sub items from index 4 on are X, Y and Z with their labels. The edited X keeps its
        ' entered form, 150.5, while Z is recalculated to 510.000.
        Assert.Equal({"X=150.5", "Y=0.000", "Z=510.000"}, lList.Items(0).SubItems.Cast(Of ListViewItem.ListViewSubItem).Skip(4).Take(3).Select(Function(x) x.Text))
    End Sub

End Class
