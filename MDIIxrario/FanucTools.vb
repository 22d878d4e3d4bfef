Imports System.IO
Imports System.Text.RegularExpressions

''' <summary>
''' Tool and user frames of motion group 1, read from SYSFRAME.VA of an unpacked Fanuc backup:
''' $MNUTOOL and $MNUFRAME hold the positions ("[1,n] =" then X/Y/Z and W/P/R lines), the string
''' arrays beside them (e.g. a $MNUTOOL... comment array) the names. A missing file leaves both
''' lists empty.
''' </summary>
Public Class FanucTools
    ''' <summary>
    ''' The field names must stay the lower-case letters x, y, z, w, p and r, because the
    ''' constructor sets them late-bound by the letter it reads; values are kept as the text found
    ''' in the file.
    ''' </summary>
    Public Class FrameData
        Public name As String = ""
        Public x As String = ""
        Public y As String = ""
        Public z As String = ""
        Public w As String = ""
        Public p As String = ""
        Public r As String = ""
    End Class

    ''' <summary>
    ''' Entries are appended in file order, and the name for index n is later put on element n-1.
    ''' </summary>
    Public mTools As New List(Of FrameData)
    Public mFrames As New List(Of FrameData)

    Public Sub New(ByVal folder As String)
        Dim aFile As String = Path.Combine(folder, "SYSFRAME.VA")
        If Not File.Exists(aFile) Then Exit Sub
        Dim rxHeader As New Regex("^\[\*\w+\*\](\$\w+)")
        Dim rxEntry As New Regex("^\s*\[(?:(\d+),)?(\d+)\]\s*=\s*(?:'([^']*)')?")
        Dim rxValue As New Regex("\b([XYZWPR]):\s*(-?[\d.]+)")
        Dim aNames As New Dictionary(Of List(Of FrameData), Dictionary(Of Integer, String))
        aNames(mTools) = New Dictionary(Of Integer, String)
        aNames(mFrames) = New Dictionary(Of Integer, String)
        Dim aList As List(Of FrameData) = Nothing
        Dim isNames As Boolean = False
        Dim aCurrent As FrameData = Nothing
        For Each aLine As String In File.ReadAllLines(aFile, System.Text.Encoding.Default)
            Dim m As Match = rxHeader.Match(aLine)
            If m.Success Then
                Dim aVar As String = m.Groups(1).Value.ToUpper
                ' Any variable starting with $MNUTOOL or $MNUFRAME selects that list; other
                ' variables set Nothing, so their lines are skipped until the next header.
                aList = If(aVar.StartsWith("$MNUTOOL"), mTools, If(aVar.StartsWith("$MNUFRAME"), mFrames, Nothing))
                ' Only the exact names hold positions; a longer name with the same prefix counts
                ' as a name array and is kept only if its header line says STRING.
                isNames = aVar <> "$MNUTOOL" AndAlso aVar <> "$MNUFRAME"
                If isNames AndAlso Not aLine.ToUpper.Contains("STRING") Then aList = Nothing
                aCurrent = Nothing
                Continue For
            End If
            If aList Is Nothing Then Continue For
            m = rxEntry.Match(aLine)
            If m.Success Then
                aCurrent = Nothing
                ' An entry of another group leaves aCurrent at Nothing, so its X/Y/Z lines are
                ' dropped as well.
                If m.Groups(1).Success AndAlso m.Groups(1).Value <> "1" Then Continue For
                Dim n As Integer = Integer.Parse(m.Groups(2).Value)
                ' A quoted text in either kind of array becomes name n; a later one for the same n
                ' replaces it.
                If m.Groups(3).Success Then aNames(aList)(n) = m.Groups(3).Value.Trim
                If Not isNames Then
                    aCurrent = New FrameData
                    aList.Add(aCurrent)
                End If
            ElseIf aCurrent IsNot Nothing Then
                ' One line may set several fields: "X: 10.5 Y: -2.0 Z: 300.0" sets x, y and z.
                For Each v As Match In rxValue.Matches(aLine)
                    CallByName(aCurrent, v.Groups(1).Value.ToLower, CallType.Let, v.Groups(2).Value)
                Next
            End If
        Next
        ' Names are applied after the whole file is read, so name arrays may come before or after
        ' the positions; indices outside 1 to Count and empty names are ignored.
        For Each aPair In aNames
            For Each aName In aPair.Value
                If aName.Key >= 1 AndAlso aName.Key <= aPair.Key.Count AndAlso aName.Value <> "" Then aPair.Key(aName.Key - 1).name = aName.Value
            Next
        Next
    End Sub
End Class
