Imports System.Text
Imports MDIIxrario
Imports Xunit

''' <summary>
''' One line of each dialect through PrinterClass's highlight functions: the first pass only measures,
''' the second fills exactly that length, the comment gets \cf5 and braces and backslashes are escaped.
''' </summary>
Public Class HighlightTests

    ''' <summary>
    ''' Runs a highlight function the way its callers use it. The first call gets an empty builder
    ''' and a length of 0, and it only returns the RTF length. The second call gets a builder sized
    ''' to that length, with two spare characters, and fills it. The assertions require no output
    ''' from the first pass and exactly the measured length from the second, so any text written
    ''' outside the measured count fails here.
    ''' </summary>
    Private Shared Function zweiDurchlaeufe(ByVal highlight As Func(Of String, StringBuilder, Integer, Integer), ByVal zeile As String) As String
        Dim leer As New StringBuilder
        Dim laenge As Integer = highlight(zeile, leer, 0)
        Assert.Equal(0, leer.Length)
        Dim sb As New StringBuilder(laenge + 2)
        Assert.Equal(laenge, highlight(zeile, sb, laenge))
        Assert.Equal(laenge, sb.Length)
        Return sb.ToString
    End Function

    <Fact>
    Public Sub KrlZeile()
        ' The comment part must end as "\{Greifer\}\\zu" followed by a final brace. Literal braces
        ' and backslashes are escaped in RTF, and the one unescaped brace at the end closes the
        ' group.
        Dim rtf As String = zweiDurchlaeufe(AddressOf PrinterClass.highlightText, "WAIT SEC 0.5 ; {Greifer}\zu")
        Assert.Contains("\cf4 WAIT SEC \cf3 0.5", rtf)
        Assert.EndsWith("\cf5 ; \{Greifer\}\\zu}", rtf)
    End Sub

    <Fact>
    Public Sub VkrcZeile()
        Dim rtf As String = zweiDurchlaeufe(AddressOf PrinterClass.highlightVkrc, "12: PTP P1 -- {Greifer}\zu --")
        Assert.Contains("\cf4 PTP ", rtf)
        Assert.EndsWith("\cf5 -- \{Greifer\}\\zu --}", rtf)
    End Sub

    <Fact>
    Public Sub AbbZeile()
        Dim rtf As String = zweiDurchlaeufe(AddressOf PrinterClass.highlightAbb, "IF reg1 > 0 THEN ! {Greifer}\zu")
        Assert.Contains("\cf4 THEN ", rtf)
        Assert.EndsWith("\cf5 ! \{Greifer\}\\zu}", rtf)
    End Sub

    <Fact>
    Public Sub FanucZeile()
        ' The leading blanks before the line number are not coloured, and the number 1 itself is
        ' expected in \cf3.
        Dim rtf As String = zweiDurchlaeufe(AddressOf PrinterClass.highlightFanuc, "   1:  ! {Greifer}\zu ;")
        Assert.Contains("\cf3 1", rtf)
        Assert.EndsWith("\cf5 ! \{Greifer\}\\zu ;}", rtf)
    End Sub

End Class
