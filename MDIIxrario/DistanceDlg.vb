Public Class DistanceDlg
    Dim x1 As Double
    Dim y1 As Double
    Dim z1 As Double
    Dim x2 As Double
    Dim y2 As Double
    Dim z2 As Double
    Dim parseFailed As Boolean

    Public Sub New(ByVal aDistDat As DistDat)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        LbP1.Text = aDistDat.p1
        TbX1.Text = aDistDat.x1
        TbY1.Text = aDistDat.y1
        TbZ1.Text = aDistDat.z1
        LbP2.Text = aDistDat.p2
        TbX2.Text = aDistDat.x2
        TbY2.Text = aDistDat.y2
        TbZ2.Text = aDistDat.z2
        recalc()
    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Recalc_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtRecalc.Click
        recalc()
    End Sub


    ''' <summary>
    ''' If parseDouble throws, the message is shown and the failing field and those after it keep
    ''' their previous values (zero on first use), and recalc clears the result instead of using
    ''' them.
    ''' </summary>
    Private Sub parseValues()
        Me.parseFailed = False
        Try
            Me.x1 = parseDouble(TbX1.Text)
            Me.y1 = parseDouble(TbY1.Text)
            Me.z1 = parseDouble(TbZ1.Text)
            Me.x2 = parseDouble(TbX2.Text)
            Me.y2 = parseDouble(TbY2.Text)
            Me.z2 = parseDouble(TbZ2.Text)
        Catch ex As Exception
            Me.parseFailed = True
            MsgBox(ex.Message)
        End Try
    End Sub
    Private Sub recalc()
        Me.parseValues()
        If Me.parseFailed Then
            TbDiff.Text = ""
            Exit Sub
        End If
        Dim xDiff As Double = Me.x2 - Me.x1
        Dim yDiff As Double = Me.y2 - Me.y1
        Dim lenXY As Double = Math.Sqrt((xDiff ^ 2 + yDiff ^ 2))
        Dim zDiff As Double = Me.z2 - Me.z1
        ' Example: P1 (0,0,0) and P2 (3,4,12) give lenXY 5 and lenXYZ 13.
        Dim lenXYZ As Double = Math.Sqrt((lenXY ^ 2 + zDiff ^ 2))
        TbDiff.Text = FtoString(lenXYZ)
    End Sub

    Private Sub BtCopyClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtCopyClose.Click
        ' Copy takes only the selected text, so everything is selected first.
        TbDiff.SelectAll()
        TbDiff.Copy()
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub
End Class
