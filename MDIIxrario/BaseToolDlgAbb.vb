Imports System.Globalization

''' <summary>
''' Tool/Base Korrektur: old and new frame (X, Y, Z and A, B, C about Z, Y, X) of a tool or base give
''' the change for the selected points. A tool change keeps the flange path, a base change keeps the
''' points in place. The number selects the points of that tool or base ("-1" all) and, with an
''' archive, fills both frames from the archive's tool and base data. ABB points are recalculated
''' here, since their list only shows the dialog; the other lists recalculate after OK.
''' </summary>
Public Class BaseToolDlgAbb

    Private mMainForm As MainFormExt
    Private mArchivFrames As New Dictionary(Of String, String())
    Private mCalc As New matrix(New matrix.Vect3, New matrix.Vect3, False)
    Private mDelta As matrix.Vect3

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
            Dim aOld As matrix.Vect3 = toVect({TbAltX.Text, TbAltY.Text, TbAltZ.Text, TbAltA.Text, TbAltB.Text, TbAltC.Text})
            Dim aNew As matrix.Vect3 = toVect({TbNeuX.Text, TbNeuY.Text, TbNeuZ.Text, TbNeuA.Text, TbNeuB.Text, TbNeuC.Text})
            mDelta = If(RbTool.Checked, mCalc.recalcPos(mCalc.GetInvPos(aOld), aNew), mCalc.recalcPos(mCalc.GetInvPos(aNew), aOld))
            Dim aTabPage As AbbTabPage = TryCast(mMainForm.mActiveMainTabControl?.SelectedTab, AbbTabPage)
            If aTabPage IsNot Nothing Then recalcAbb(aTabPage.mDatListCtrl)
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Public Function getToolNr() As String
        Return If(RbTool.Checked, TbNr.Text.Trim, "-1")
    End Function

    Public Function getBaseNr() As String
        Return If(RbBase.Checked, TbNr.Text.Trim, "-1")
    End Function

    ''' <summary>
    ''' The change for matrix.RecalcList, which puts it before the point for a base; valid after OK.
    ''' </summary>
    Public Function getMatrix() As matrix
        Return New matrix(mDelta, New matrix.Vect3, RbBase.Checked)
    End Function

    ''' <summary>
    ''' The point (X, Y, Z, A, B, C) with the new tool or in the new base; valid after OK.
    ''' </summary>
    Public Function recalc(ByVal aPos As String()) As String()
        Dim p As matrix.Vect3 = toVect(aPos)
        p = If(RbTool.Checked, mCalc.recalcPos(p, mDelta), mCalc.recalcPos(mDelta, p))
        Return {fmt(p.x), fmt(p.y), fmt(p.z), fmt(p.a), fmt(p.b), fmt(p.c)}
    End Function

    Private Sub recalcAbb(ByVal aList As DatListCtrlAbb)
        For Each aPos As AbbPos In aList.getSelectedPos()
            Dim f As AbbFrame = aPos.frame
            Dim aEuler As New EulerQuaternion(New Windows.Media.Media3D.Quaternion With {.W = toDouble(f.q1w), .X = toDouble(f.q2), .Y = toDouble(f.q3), .Z = toDouble(f.q4)})
            Dim p As String() = recalc({f.x, f.y, f.z, fmt(aEuler.yaw, 6), fmt(aEuler.pitch, 6), fmt(aEuler.roll, 6)})
            Dim q As Windows.Media.Media3D.Quaternion = EulerQuaternion.EulerToQuaternion(toDouble(p(3)), toDouble(p(4)), toDouble(p(5)))
            f.x = p(0) : f.y = p(1) : f.z = p(2)
            f.q1w = fmt(q.W, 6) : f.q2 = fmt(q.X, 6) : f.q3 = fmt(q.Y, 6) : f.q4 = fmt(q.Z, 6)
            aList.setRowdat(aPos)
        Next
        aList.updateAll()
    End Sub

    Private Shared Function toDouble(ByVal aText As String) As Double
        Return Double.Parse(aText.Trim.Replace(",", "."), CultureInfo.InvariantCulture)
    End Function

    Private Shared Function toVect(ByVal v As String()) As matrix.Vect3
        Return New matrix.Vect3 With {.x = CSng(toDouble(v(0))), .y = CSng(toDouble(v(1))), .z = CSng(toDouble(v(2))), .a = CSng(toDouble(v(3))), .b = CSng(toDouble(v(4))), .c = CSng(toDouble(v(5)))}
    End Function

    Private Shared Function fmt(ByVal d As Double, Optional ByVal digits As Integer = 3) As String
        Return Math.Round(d, digits).ToString(CultureInfo.InvariantCulture)
    End Function

End Class
