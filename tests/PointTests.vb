Imports System.Globalization
Imports MDIIxrario
Imports Xunit

''' <summary>
''' Point list work: Tool/Base correction as BaseToolDlgAbb builds it with matrix,
''' calibration through CalDlg and CoordUnit.CalValues.
''' </summary>
<Collection("Points")>
Public Class PointTests

    Private Shared Function zeig(Of T As Control)(ByVal aForm As Form, ByVal aName As String) As T
        Return CType(aForm.Controls.Find(aName, True)(0), T)
    End Function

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

End Class
