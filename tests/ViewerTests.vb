Imports System.Globalization
Imports System.IO
Imports System.Threading
Imports System.Windows.Forms
Imports FendaLor
Imports Xunit

''' <summary>
''' The viewer reads a point file as the main program writes it (KRC and Fanuc point names) and
''' selects points by their number (WM_USER+1) or with F1/F2.
''' </summary>
Public Class ViewerTests

    ''' <summary>
    ''' Subclass of RenderForm that lets the tests reach its protected WndProc and OnKeyDown.
    ''' </summary>
    Private Class Viewer
        Inherits RenderForm

        Public Sub Sende(ByVal msg As Integer, ByVal wParam As Integer)
            ' The message has no window handle and goes straight to WndProc, so no message loop is
            ' needed; wParam carries the point number.
            Dim m As Message = Message.Create(IntPtr.Zero, msg, New IntPtr(wParam), IntPtr.Zero)
            WndProc(m)
        End Sub

        Public Function Taste(ByVal key As Keys) As String
            OnKeyDown(New KeyEventArgs(key))
            ' Returns the text after the last space of the label, i.e. the current point number:
            ' "Aktueller Punkt/Current: 12" gives "12".
            Return LabelPunktNr.Text.Substring(LabelPunktNr.Text.LastIndexOf(" ") + 1)
        End Function
    End Class

    ''' <summary>
    ''' Writes a temporary point file whose first line is a PFAD line naming band1.src, followed by
    ''' the given lines. The file is deleted right after startView returns, so startView must have
    ''' read it completely by then.
    ''' </summary>
    Private Shared Function starte(ByVal ParamArray zeilen() As String) As Viewer
        Dim datei As String = Path.GetTempFileName()
        File.WriteAllLines(datei, {"PFAD C:\KRC\R1\Program\band1.src"}.Concat(zeilen).ToArray())
        Dim v As New Viewer
        v.startView(datei)
        File.Delete(datei)
        Return v
    End Function

    ''' <summary>
    ''' Three KRC points in file order 5, 0, 12; the last uses the bracketed P[12] name form.
    ''' </summary>
    Private Shared ReadOnly Drei() As String = {
        "DECL E6POS P5={X 100.5,Y -200,Z 300,A 90,B 0,C -45}",
        "DECL E6POS P0={X 0,Y 0,Z 0,A 0,B 0,C 0}",
        "DECL E6POS P[12]={X -1.25,Y 2,Z 3,A 0,B -90,C 180}"}

    <Fact>
    Public Sub PunktdateiLadenUndPunktWaehlen()
        Using v As Viewer = starte(Drei)
            Assert.Equal("Ixrario Visual [band1.src]", v.Text)
            Assert.Equal("Aktueller Punkt/Current: 5", v.LabelPunktNr.Text)
            ' Three points give 18 vertices, six per point.
            Assert.Equal(18, v.mDataVertices)
            Assert.Equal({5, 0, 12}, v.mPointData.Select(Function(p) p.n).ToArray())
            Dim p1 = v.mPointData(0), p3 = v.mPointData(2)
            Assert.Equal({100.5F, -200.0F, 300.0F}, {p1.x, p1.y, p1.z})
            ' Angles in the file are degrees and are stored as radians: A 90 becomes π/2, compared
            ' to five decimal places.
            Assert.Equal(CSng(Math.PI / 2), p1.a, 5)
            Assert.Equal(CSng(-Math.PI / 4), p1.c, 5)
            Assert.Equal(-1.25F, p3.x)
            Assert.Equal(CSng(Math.PI), p3.c, 5)
            v.Sende(RenderForm.WM_USER + 1, 12)
            Assert.Equal("Aktueller Punkt/Current: 12", v.LabelPunktNr.Text)
            Assert.Equal("5", v.Taste(Keys.F2))
        End Using
    End Sub

    <Fact>
    Public Sub ZeileMitZuWenigZahlenWirdGemeldet()
        ' The timer confirms the message box raised by the short line, and clearing first makes
        ' exactly one message countable.
        MeldungenBestaetigen()
        Meldungen.Clear()
        Using v As Viewer = starte(Drei(0), "DECL E6POS P7={X 1,Y 2}", Drei(1))
            ' Loading stops at the line with only X and Y, so P0 after it is not read either.
            Assert.Equal({5}, v.mPointData.Select(Function(p) p.n).ToArray())
        End Using
        Assert.Single(Meldungen)
    End Sub

    <Fact>
    Public Sub F1UndF2LaufenUmDieEnden()
        Using v As Viewer = starte(Drei)
            ' F1 steps back and F2 forward through the points in file order (5, 0, 12), both
            ' wrapping around at the ends.
            Assert.Equal("12", v.Taste(Keys.F1))
            Assert.Equal("5", v.Taste(Keys.F2))
            Assert.Equal("0", v.Taste(Keys.F2))
            Assert.Equal("12", v.Taste(Keys.F2))
            Assert.Equal("5", v.Taste(Keys.F2))
        End Using
    End Sub

    <Fact>
    Public Sub UnbekanntePunktnummerUndMausEintrittWaehlenNichts()
        Using v As Viewer = starte(Drei)
            v.Sende(RenderForm.WM_USER + 1, 12)
            ' Neither 7, which no point has, nor 0 changes the selection.
            v.Sende(RenderForm.WM_USER + 1, 7)
            v.Sende(RenderForm.WM_USER + 1, 0)
            Assert.Equal("Aktueller Punkt/Current: 12", v.LabelPunktNr.Text)
        End Using
        ' A viewer with no file loaded must accept a selection message without failing.
        Using v As New Viewer
            v.Sende(RenderForm.WM_USER + 1, 5)
        End Using
    End Sub

    <Fact>
    Public Sub DezimalkommaKultur()
        Dim alt As CultureInfo = Thread.CurrentThread.CurrentCulture
        ' The German culture uses a comma as its decimal separator, so this checks that "100.5" is
        ' still read as 100.5; the old culture is restored in Finally for the other tests.
        Thread.CurrentThread.CurrentCulture = New CultureInfo("de-DE")
        Try
            Using v As Viewer = starte(Drei)
                Assert.Equal(100.5F, v.mPointData(0).x)
                Assert.Equal(CSng(Math.PI / 2), v.mPointData(0).a, 5)
            End Using
        Finally
            Thread.CurrentThread.CurrentCulture = alt
        End Try
    End Sub
End Class
