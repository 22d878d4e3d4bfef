Imports System.Globalization

''' <summary>
''' Tool/Base Korrektur: old and new frame (X, Y, Z and A, B, C about Z, Y, X) of a tool or base give
''' the change for the selected points. A tool change keeps the flange path, a base change keeps the
''' points in place. The number selects the points of that tool or base ("-1" all) and, with an
''' archive, fills both frames from the archive's tool and base data. ABB points are recalculated
''' here, since their list only shows the dialog; the other lists recalculate after OK. Frames
''' are 4x4 matrices with the rotation Rz(A)·Ry(B)·Rx(C).
''' </summary>
Public Class BaseToolDlgAbb

    Private mMainForm As MainFormExt
    Private mArchivFrames As New Dictionary(Of String, String())
    Private mDelta As Double(,)

    Public Sub New(ByVal aMainForm As MainFormExt)
        InitializeComponent()
        mMainForm = aMainForm
        If aMainForm.Text = MyLocals.StrKeinArchiv Then Exit Sub
        Dim aList As Control = aMainForm.getActiveDatListControl()
        If TypeOf aList Is DatListCtrlF Then
            Dim aFanuc As New FanucTools(aMainForm.mUnzippedPath)
            For Each aKind In {"T", "B"}
                Dim aFrames As List(Of FanucTools.FrameData) = If(aKind = "T", aFanuc.mTools, aFanuc.mFrames)
                For i As Integer = 0 To aFrames.Count - 1
                    With aFrames(i)
                        mArchivFrames(aKind & (i + 1)) = {.x, .y, .z, .r, .p, .w}
                    End With
                Next
            Next
        ElseIf TypeOf aList Is DatListCtrl Then
            For Each aTool In New MadaToolPropertyClass(aMainForm.mUnzippedPath).mToolDatas
                With aTool
                    mArchivFrames("T" & .mToolNo) = {.mTCPX, .mTCPY, .mTCPZ, .mTCPA, .mTCPB, .mTCPC}
                End With
            Next
            For Each aBase In New MadaBasePropertyClass(aMainForm.mUnzippedPath).mBaseDatas
                With aBase
                    mArchivFrames("B" & .mBaseNo) = {.mBaseDataX, .mBaseDataY, .mBaseDataZ, .mBaseDataA, .mBaseDataB, .mBaseDataC}
                End With
            Next
        End If
    End Sub

    Private Sub TbNr_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles TbNr.TextChanged, RbTool.CheckedChanged
        Dim aFrame As String() = Nothing
        If Not mArchivFrames.TryGetValue(If(RbTool.Checked, "T", "B") & TbNr.Text.Trim, aFrame) Then Exit Sub
        Dim aBoxes As TextBox() = {TbAltX, TbAltY, TbAltZ, TbAltA, TbAltB, TbAltC, TbNeuX, TbNeuY, TbNeuZ, TbNeuA, TbNeuB, TbNeuC}
        For i As Integer = 0 To 11
            aBoxes(i).Text = aFrame(i Mod 6)
        Next
    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Try
            Dim aOld As Double(,) = toMatrix(toDoubles({TbAltX.Text, TbAltY.Text, TbAltZ.Text, TbAltA.Text, TbAltB.Text, TbAltC.Text}))
            Dim aNew As Double(,) = toMatrix(toDoubles({TbNeuX.Text, TbNeuY.Text, TbNeuZ.Text, TbNeuA.Text, TbNeuB.Text, TbNeuC.Text}))
            mDelta = If(RbTool.Checked, multiply(invert(aOld), aNew), multiply(invert(aNew), aOld))
            Dim aTabPage As AbbTabPage = TryCast(mMainForm.mActiveMainTabControl?.SelectedTab, AbbTabPage)
            If aTabPage IsNot Nothing Then recalcAbb(aTabPage.mDatListCtrl)
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Whether a point with this tool and base number is to be recalculated.
    ''' </summary>
    Public Function fits(ByVal aTool As String, ByVal aBase As String) As Boolean
        Dim aNr As String = TbNr.Text.Trim
        Return aNr = "-1" OrElse aNr = If(RbTool.Checked, aTool, aBase)
    End Function

    Public Function getToolNr() As String
        Return If(RbTool.Checked, TbNr.Text.Trim, "-1")
    End Function

    Public Function getBaseNr() As String
        Return If(RbBase.Checked, TbNr.Text.Trim, "-1")
    End Function

    ''' <summary>
    ''' The point (X, Y, Z, A, B, C) with the new tool or in the new base; valid after OK.
    ''' </summary>
    Public Function recalc(ByVal aPos As Double()) As Double()
        Dim aPosM As Double(,) = toMatrix(aPos)
        Return toPos(If(RbTool.Checked, multiply(aPosM, mDelta), multiply(mDelta, aPosM)))
    End Function

    Public Function recalc(ByVal aPos As String()) As String()
        Return recalc(toDoubles(aPos)).Select(Function(d) fmt(d)).ToArray
    End Function

    Private Shared Function toMatrix(ByVal v As Double()) As Double(,)
        Dim ca As Double = Math.Cos(v(3) * Math.PI / 180), sa As Double = Math.Sin(v(3) * Math.PI / 180)
        Dim cb As Double = Math.Cos(v(4) * Math.PI / 180), sb As Double = Math.Sin(v(4) * Math.PI / 180)
        Dim cc As Double = Math.Cos(v(5) * Math.PI / 180), sc As Double = Math.Sin(v(5) * Math.PI / 180)
        Return {{ca * cb, ca * sb * sc - sa * cc, ca * sb * cc + sa * sc, v(0)},
                {sa * cb, sa * sb * sc + ca * cc, sa * sb * cc - ca * sc, v(1)},
                {-sb, cb * sc, cb * cc, v(2)},
                {0, 0, 0, 1}}
    End Function

    Private Shared Function toPos(ByVal m As Double(,)) As Double()
        Return {m(0, 3), m(1, 3), m(2, 3), Math.Atan2(m(1, 0), m(0, 0)) * 180 / Math.PI,
                Math.Atan2(-m(2, 0), Math.Sqrt(m(2, 1) ^ 2 + m(2, 2) ^ 2)) * 180 / Math.PI, Math.Atan2(m(2, 1), m(2, 2)) * 180 / Math.PI}
    End Function

    Private Shared Function multiply(ByVal m1 As Double(,), ByVal m2 As Double(,)) As Double(,)
        Dim m(3, 3) As Double
        For i As Integer = 0 To 3
            For j As Integer = 0 To 3
                For k As Integer = 0 To 3
                    m(i, j) += m1(i, k) * m2(k, j)
                Next
            Next
        Next
        Return m
    End Function

    Private Shared Function invert(ByVal m As Double(,)) As Double(,)
        Dim r(3, 3) As Double
        For i As Integer = 0 To 2
            For j As Integer = 0 To 2
                r(i, j) = m(j, i)
                r(i, 3) -= m(j, i) * m(j, 3)
            Next
        Next
        r(3, 3) = 1
        Return r
    End Function

    Private Sub recalcAbb(ByVal aList As DatListCtrlAbb)
        For Each aPos As AbbPos In aList.getSelectedPos()
            Dim f As AbbFrame = aPos.frame
            Dim aEuler As New EulerQuaternion(New Windows.Media.Media3D.Quaternion With {.W = toDouble(f.q1w), .X = toDouble(f.q2), .Y = toDouble(f.q3), .Z = toDouble(f.q4)})
            Dim p As Double() = recalc({toDouble(f.x), toDouble(f.y), toDouble(f.z), aEuler.yaw, aEuler.pitch, aEuler.roll})
            Dim q As Windows.Media.Media3D.Quaternion = EulerQuaternion.EulerToQuaternion(p(3), p(4), p(5))
            f.x = fmt(p(0)) : f.y = fmt(p(1)) : f.z = fmt(p(2))
            f.q1w = fmt(q.W, 6) : f.q2 = fmt(q.X, 6) : f.q3 = fmt(q.Y, 6) : f.q4 = fmt(q.Z, 6)
            aList.setRowdat(aPos)
        Next
        aList.updateAll()
    End Sub

    Private Shared Function toDouble(ByVal aText As String) As Double
        Return Double.Parse(aText.Trim.Replace(",", "."), CultureInfo.InvariantCulture)
    End Function

    Private Shared Function toDoubles(ByVal aTexts As String()) As Double()
        Return aTexts.Select(AddressOf toDouble).ToArray
    End Function

    Private Shared Function fmt(ByVal d As Double, Optional ByVal digits As Integer = 3) As String
        Return Math.Round(d, digits).ToString(CultureInfo.InvariantCulture)
    End Function

End Class
