''' <summary>
''' Two plain value records. AbbFrame reads seven numbers in a row from a line of text into strings.
''' AxPos carries one point's name, type and coordinate columns as addCoordinateRow shows them.
''' </summary>
Public Class AbbFrame
    Public x As String = ""
    Public y As String = ""
    Public z As String = ""
    Public q1w As String = ""
    Public q2 As String = ""
    Public q3 As String = ""
    Public q4 As String = ""

    ''' <summary>
    ''' Alternates two scans per field: it skips characters outside lNumChars, then collects
    ''' characters inside it. i is ByRef and ends just after the last character of q4, so the caller
    ''' can go on from there. Example: "[10,20.5,-3,1,0,0,0]" from i = 0 gives x "10", y "20.5", z
    ''' "-3", q1w "1", q2 to q4 "0", and i ends at 19. If the line ends early, the remaining fields
    ''' stay "" and i equals aLine.Length.
    ''' </summary>
    Public Shared Function getAbbFrame(ByVal aLine As String, ByRef i As Integer) As AbbFrame
        ' Includes e and E so exponents such as 1.5e-3 are read whole; a letter e or E anywhere
        ' else also counts as part of a number.
        Dim lNumChars As String = ".-+eE1234567890"
        Dim lFrame As New AbbFrame

        For i = i To aLine.Length - 1
            If lNumChars.Contains(aLine(i)) Then Exit For
        Next
        With lFrame
            For i = i To aLine.Length - 1
                If Not lNumChars.Contains(aLine(i)) Then Exit For
                .x &= aLine(i)
            Next
            For i = i To aLine.Length - 1
                If lNumChars.Contains(aLine(i)) Then Exit For
            Next
            For i = i To aLine.Length - 1
                If Not lNumChars.Contains(aLine(i)) Then Exit For
                .y &= aLine(i)
            Next
            For i = i To aLine.Length - 1
                If lNumChars.Contains(aLine(i)) Then Exit For
            Next
            For i = i To aLine.Length - 1
                If Not lNumChars.Contains(aLine(i)) Then Exit For
                .z &= aLine(i)
            Next
            For i = i To aLine.Length - 1
                If lNumChars.Contains(aLine(i)) Then Exit For
            Next
            For i = i To aLine.Length - 1
                If Not lNumChars.Contains(aLine(i)) Then Exit For
                .q1w &= aLine(i)
            Next
            For i = i To aLine.Length - 1
                If lNumChars.Contains(aLine(i)) Then Exit For
            Next
            For i = i To aLine.Length - 1
                If Not lNumChars.Contains(aLine(i)) Then Exit For
                .q2 &= aLine(i)
            Next
            For i = i To aLine.Length - 1
                If lNumChars.Contains(aLine(i)) Then Exit For
            Next
            For i = i To aLine.Length - 1
                If Not lNumChars.Contains(aLine(i)) Then Exit For
                .q3 &= aLine(i)
            Next
            For i = i To aLine.Length - 1
                If lNumChars.Contains(aLine(i)) Then Exit For
            Next
            For i = i To aLine.Length - 1
                If Not lNumChars.Contains(aLine(i)) Then Exit For
                .q4 &= aLine(i)
            Next
        End With
        Return lFrame
    End Function
End Class

''' <summary>
''' One row of the coordinate list. Each of xa1 to ca6 holds either a Cartesian value or an axis
''' angle, as the column titles X/A1 to C/A6 indicate.
''' </summary>
Public Class AxPos
    Public index As Integer
    Public type As String
    Public name As String

    Public xa1 As String
    Public ya2 As String
    Public za3 As String
    Public aa4 As String
    Public ba5 As String
    Public ca6 As String

    Public s As String
    Public t As String
    Public e1 As String
    Public e2 As String
    Public e3 As String
    Public e4 As String
    Public e5 As String
    Public e6 As String

    Public filename As String
End Class
