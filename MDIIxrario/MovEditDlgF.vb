Imports System.Text.RegularExpressions

''' <summary>
''' Splits a Fanuc J or L line such as "  12:L P[3:Home] 2000mm/sec CNT100 ACC50 ;" into line
''' number, type, point ("[3:Home]", or "R[2]" for a position register), speed, FINE/CNT and the
''' remaining options. The caller joins the fields to the new line after OK.
''' </summary>
Public Class MovEditDlgF

    Public Sub New(ByVal aLine As String)
        InitializeComponent()
        Dim lMatch As Match = Regex.Match(aLine, "^\s*(\d*)\s*:\s*(\S+)\s+P([^\]]*\])\s*(\S+)\s+(\S+)(.*?)\s*;\s*$")
        If lMatch.Success Then
            LbNo.Text = lMatch.Groups(1).Value & ":"
            CoMovType.Text = lMatch.Groups(2).Value
            CoPoint.Text = lMatch.Groups(3).Value
            CoSpeed.Text = lMatch.Groups(4).Value
            CoFineCnt.Text = lMatch.Groups(5).Value
            TbOptions.Text = lMatch.Groups(6).Value
        End If
    End Sub

    ''' <summary>
    ''' The caller appends the options directly to FINE/CNT, so they get their leading space here.
    ''' </summary>
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        If TbOptions.Text.Trim <> "" And Not TbOptions.Text.StartsWith(" ") Then
            TbOptions.Text = " " & TbOptions.Text
        End If
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

End Class
