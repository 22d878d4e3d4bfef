Imports System.Text.RegularExpressions

''' <summary>
''' Shows the texts of two editors side by side. Lines outside the longest common sequence of lines
''' are marked red; leading line numbers are left out of the comparison, so one inserted line
''' marks only itself.
''' </summary>
Public Class CompareDlg

    Public Sub New(ByVal aFirst As BaseTextBox, ByVal aSecond As BaseTextBox)
        InitializeComponent()
        LbFirst.Text = aFirst.mFilename
        LbSecond.Text = aSecond.mFilename
        RtbFirst.Text = aFirst.Text
        RtbSecond.Text = aSecond.Text
        Dim a() As String = RtbFirst.Lines
        Dim b() As String = RtbSecond.Lines
        Dim lKeysA() As String = Array.ConvertAll(a, AddressOf lineKey)
        Dim lKeysB() As String = Array.ConvertAll(b, AddressOf lineKey)
        ' The table has one extra row and column whose entries stay 0, so lLcs(i + 1, j) and
        ' lLcs(i, j + 1) never run past the end; lLcs(i, j) is the length of the longest common
        ' sequence of the suffixes from line i and line j.
        Dim lLcs(a.Length, b.Length) As Integer
        For i As Integer = a.Length - 1 To 0 Step -1
            For j As Integer = b.Length - 1 To 0 Step -1
                If lKeysA(i) = lKeysB(j) Then
                    lLcs(i, j) = lLcs(i + 1, j + 1) + 1
                Else
                    lLcs(i, j) = Math.Max(lLcs(i + 1, j), lLcs(i, j + 1))
                End If
            Next
        Next
        Dim ia As Integer = 0, ib As Integer = 0
        ' Equal keys move both sides on; otherwise the side whose skipped line keeps the longer
        ' common sequence is marked, and a tie marks the first editor's line.
        While ia < a.Length Or ib < b.Length
            If ia < a.Length AndAlso ib < b.Length AndAlso lKeysA(ia) = lKeysB(ib) Then
                ia += 1
                ib += 1
            ElseIf ib >= b.Length OrElse (ia < a.Length AndAlso lLcs(ia + 1, ib) >= lLcs(ia, ib + 1)) Then
                markLine(RtbFirst, ia, a(ia))
                ia += 1
            Else
                markLine(RtbSecond, ib, b(ib))
                ib += 1
            End If
        End While
        ' Removes the last red selection so neither box opens with text highlighted.
        RtbFirst.Select(0, 0)
        RtbSecond.Select(0, 0)
    End Sub

    Private Shared Function lineKey(ByVal aLine As String) As String
        ' "  12: LIN P1 " gives "LIN P1", so renumbered lines still compare equal.
        Return Regex.Replace(aLine, "^\s*\d+\s*:?", "").Trim
    End Function

    Private Shared Sub markLine(ByVal aBox As RichTextBox, ByVal aLine As Integer, ByVal aText As String)
        aBox.Select(aBox.GetFirstCharIndexFromLine(aLine), aText.Length)
        aBox.SelectionColor = Color.Red
    End Sub

End Class
