Imports System.Text.RegularExpressions

''' <summary>
''' Orders strings as a reader would: digit runs compare by value, so "P2" comes before "P10", and
''' text compares without case. With RomanNumbers, upper-case Roman numerals standing as a word
''' ("Teil IV") compare by value as well. Strings that still compare equal fall back to ordinal
''' order, so the result is stable.
''' </summary>
Public Class NaturalComparer
    Implements IComparer

    Private Shared ReadOnly mRxRoman As New Regex("^M{0,3}(CM|CD|D?C{0,3})(XC|XL|L?X{0,3})(IX|IV|V?I{0,3})\z")
    Private Shared ReadOnly mRomanValues As Integer() = {1, 5, 10, 50, 100, 500, 1000}
    Private mRxSplit As Regex

    Public Sub New(ByVal aOptions As NaturalComparerOptions)
        mRxSplit = New Regex(If((aOptions And NaturalComparerOptions.RomanNumbers) <> 0, "(\d+|\b[IVXLCDM]+\b)", "(\d+)"))
    End Sub

    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
        If Not (TypeOf If(x, "") Is String AndAlso TypeOf If(y, "") Is String) Then
            Throw New NaturalComparerException("NaturalComparer vergleicht nur Strings")
        End If
        Dim sx As String = CStr(If(x, "")), sy As String = CStr(If(y, ""))
        ' Split with a capture group: odd indexes hold the numbers, even ones the text between.
        Dim a As String() = mRxSplit.Split(sx), b As String() = mRxSplit.Split(sy)
        For i As Integer = 0 To Math.Min(a.Length, b.Length) - 1
            Dim na As String = toDigits(a(i)), nb As String = toDigits(b(i))
            Dim r As Integer
            If i Mod 2 = 1 AndAlso na IsNot Nothing AndAlso nb IsNot Nothing Then
                r = If(na.Length <> nb.Length, na.Length.CompareTo(nb.Length), String.CompareOrdinal(na, nb))
            Else
                r = String.Compare(a(i), b(i), StringComparison.CurrentCultureIgnoreCase)
            End If
            If r <> 0 Then Return r
        Next
        If a.Length <> b.Length Then Return a.Length.CompareTo(b.Length)
        Return String.CompareOrdinal(sx, sy)
    End Function

    ''' <summary>
    ''' The value of a digit run or a valid Roman numeral as digits without leading zeros ("007"
    ''' and "VII" give "7"); Nothing for anything else.
    ''' </summary>
    Private Shared Function toDigits(ByVal aToken As String) As String
        If aToken = "" Then Return Nothing
        If Char.IsDigit(aToken(0)) Then Return aToken.TrimStart("0"c).PadLeft(1, "0"c)
        If Not mRxRoman.IsMatch(aToken) Then Return Nothing
        Dim n As Integer = 0
        For i As Integer = 0 To aToken.Length - 1
            Dim v As Integer = mRomanValues("IVXLCDM".IndexOf(aToken(i)))
            n += If(i + 1 < aToken.Length AndAlso mRomanValues("IVXLCDM".IndexOf(aToken(i + 1))) > v, -v, v)
        Next
        Return CStr(n)
    End Function
End Class
