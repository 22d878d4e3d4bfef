' Reads a user INI text file into a tree: UserHauptGruppe main groups hold subgroups, subgroups
' hold UserIniFilePara parameter sections, and each section holds UserParaValuePair options. The
' UserIniFile constructor parses at once through Init. Init walks the lines keeping a current main
' group, subgroup and parameter, and every recognised line updates or attaches to whichever of
' these is current, so the order of sections in the file decides which object owns what. After
' parsing, lookups find groups by title or position, getHauptUgrIndex turns a title pair into a
' position code, and the getDefault functions build template lines from the first main group,
' using a ten-parameter form when mParaCount is 10.
Imports System.IO

Public Class UserHauptGruppe
    Public mTitel As String
    Public mUnterGruppen As New ArrayList
    Public Sub New(ByVal aTitel As String)
        mTitel = aTitel
    End Sub
    ''' <summary>
    ''' Returns the first subgroup whose mName equals aName exactly, so the comparison is
    ''' case-sensitive; Nothing if none matches.
    ''' </summary>
    Public Function getUnterGruppe(ByVal aName As String) As UserUnterGruppe
        For Each aUnterGruppe As UserUnterGruppe In mUnterGruppen
            If aUnterGruppe.mName = aName Then Return aUnterGruppe
        Next
        Return Nothing
    End Function
    Public Function getUnterGruppe(ByVal pos As Integer) As UserUnterGruppe
        ' A position past the end yields Nothing, but a negative position reaches ArrayList.Item
        ' and raises ArgumentOutOfRangeException.
        If pos > mUnterGruppen.Count - 1 Then
            Return Nothing
        Else
            Return CType(mUnterGruppen.Item(pos), UserUnterGruppe)
        End If
    End Function
End Class

Public Class UserIniFile
    Public mUserIniFilenameLong As String
    Public mHauptGruppen As New ArrayList
    Public mProgName As String
    ''' <summary>
    ''' Counts "[P" sections since the latest [UNTERGRUPPE header, so after Init it describes the
    ''' last subgroup parsed; the getDefault functions switch to the ten-parameter form when it is
    ''' 10.
    ''' </summary>
    Public mParaCount As Integer = 0
    Public Sub New(ByVal aUserIniFilenameLong As String)
        mUserIniFilenameLong = aUserIniFilenameLong
        ' Parsing runs inside the constructor, so a missing file, a malformed NAME or UNIT line,
        ' or a file without any main group makes New itself throw.
        Init()
    End Sub

    Public Sub Init()
        Dim fs As New FileStream(mUserIniFilenameLong, FileMode.Open, FileAccess.Read)
        Dim sr As New StreamReader(fs)
        Try
        ' Clearing first lets Init be called again to rebuild the tree instead of appending
        ' duplicates.
        mHauptGruppen.Clear()

        Dim j As Integer, i As Integer = 0
        Dim aLine As String

        ' Placeholder objects let lines that come before any header be stored without a Nothing
        ' check; such values land in objects that mHauptGruppen does not list unless a later step
        ' attaches them.
        Dim aHauptGruppe As New UserHauptGruppe("")
        Dim aUnterGruppe As New UserUnterGruppe("")
        Dim aUserPara As New UserIniFilePara("")

        While sr.Peek() <> -1
            aLine = sr.ReadLine.Trim
            ' Lines starting with ";" are comments; they are tested after trimming, so indented
            ' comments are skipped too.
            If aLine.Trim.StartsWith(";") Then Continue While

            ' Prefix tests run in this order, so a line beginning with TITEL, VISIBLE, ENUM, NAME
            ' or UNIT is never stored as an option. For example, "Titel = Greifer" opens a main
            ' group titled "Greifer", since the loop copies everything after the first "=" and the
            ' result is trimmed.
            If aLine.ToUpper.StartsWith("TITEL") Then
                i = aLine.IndexOf("=")
                If i > 0 Then
                    i = i + 1
                    Dim tmp As String = ""
                    For j = i To aLine.Length - 1
                        tmp = tmp + aLine(j)
                    Next
                    aHauptGruppe = New UserHauptGruppe(tmp.Trim)
                    mHauptGruppen.Add(aHauptGruppe)
                End If

            ElseIf aLine.ToUpper.StartsWith("[UNTERGRUPPE") Then
                mParaCount = 0
                ' The subgroup name is read from the next non-blank line, not from the header
                ' itself; that line is consumed here, so the main loop never parses it. If() turns
                ' the Nothing returned at end of stream into "".
                Do
                    aLine = If(sr.ReadLine, "").Trim
                Loop While aLine = "" AndAlso sr.Peek() <> -1
                i = aLine.IndexOf("=")
                ' Without a key before "=", no subgroup is created and the following [P sections
                ' still go to the previous subgroup.
                If i > 0 Then
                    i = i + 1
                    Dim tmp As String = ""
                    For j = i To aLine.Length - 1
                        tmp = tmp + aLine(j)
                    Next
                    aUnterGruppe = New UserUnterGruppe(tmp.Trim)
                    ' If no TITEL line has been seen yet, the subgroup joins the placeholder main
                    ' group.
                    aHauptGruppe.mUnterGruppen.Add(aUnterGruppe)
                End If

            ElseIf aLine.ToUpper.StartsWith("[P") Then
                'Now waiting for Name, Unit, Values ...
                mParaCount += 1
                ' The whole trimmed header, for example "[P3]", becomes the parameter's key;
                ' UserSpsUnit83 looks sections up by exactly that text.
                aUserPara = New UserIniFilePara(aLine.Trim)
                aUnterGruppe.mUserIniFileParas.Add(aUserPara)

            ElseIf aLine.ToUpper.StartsWith("VISIBLE") Then
                ' True whenever "TRUE" appears anywhere in the line, in any case; every other
                ' value gives False.
                aUserPara.mVisible = aLine.ToUpper.Contains("TRUE")

            ElseIf aLine.ToUpper.StartsWith("ENUM") Then
                aUserPara.mEnum = aLine.ToUpper.Contains("TRUE")

            ElseIf aLine.ToUpper.StartsWith("NAME") Then
                'Get Name from UserPara
                i = aLine.IndexOf("=")
                If i = -1 Then
                    Throw New Exception(MyLocals.UIParaErr + vbNewLine + aLine)
                Else
                    ' Attaching the current subgroup to a main group that has none keeps
                    ' parameters reachable even when the file has no [UNTERGRUPPE header.
                    If aHauptGruppe.mUnterGruppen.Count = 0 Then
                        aHauptGruppe.mUnterGruppen.Add(aUnterGruppe)
                    End If
                    aUserPara.mName = aLine.Substring(i + 1).Trim
                End If

            ElseIf aLine.ToUpper.StartsWith("UNIT") Then
                'Get Unit from UserPara
                i = aLine.IndexOf("=")
                If i = -1 Then
                    Throw New Exception(MyLocals.UIParaUnitErr + vbNewLine + aLine)
                Else
                    aUserPara.mUnit = aLine.Substring(i + 1).Trim
                End If

            ElseIf aLine.ToUpper.Trim = "[VW_USER]" Then
                ' A [VW_USER] header opens a main group with that fixed title and attaches
                ' whatever subgroup object is current, so one instance can belong to two main
                ' groups.
                aHauptGruppe = New UserHauptGruppe("VW_USER")
                mHauptGruppen.Add(aHauptGruppe)
                aHauptGruppe.mUnterGruppen.Add(aUnterGruppe)

            Else

                i = aLine.IndexOf("=")
                ' Any other "key=value" line with a non-empty key becomes an option of the current
                ' parameter; lines without "=" are ignored.
                If i > 0 Then
                    Dim aPrm As String
                    aPrm = aLine.Substring(0, i).Trim
                    ' Only the words EIN and AUS are normalised to upper case, in both key and
                    ' value; all other text keeps its case.
                    If aPrm.ToUpper = "EIN" Or aPrm.ToUpper = "AUS" Then
                        aPrm = aPrm.ToUpper
                    End If
                    Dim aVal As String
                    ' The value is not trimmed, unlike the key.
                    aVal = aLine.Substring(i + 1)
                    If aVal.ToUpper = "EIN" Or aVal.ToUpper = "AUS" Then
                        aVal = aVal.ToUpper
                    End If
                    ' The arguments are swapped relative to the constructor's names: mName
                    ' receives the text right of "=" and mValue the key. For "1 = offen", mName is
                    ' " offen" and mValue is "1".
                    Dim aPair As New UserParaValuePair(aVal,
                                aPrm)
                    aUserPara.mOptions.Add(aPair)
                End If
            End If
        End While
        Finally
            ' Reader and stream are closed even when a malformed line throws.
            sr.Close()
            fs.Close()
        End Try

        ' A file with neither a TITEL line nor a [VW_USER] header is rejected after the file is
        ' closed.
        If mHauptGruppen.Count = 0 Then Throw New System.Exception(MyLocals.UIInvalid)

    End Sub

    Public Function getHauptGruppe(ByVal aTitel As String) As UserHauptGruppe
        For Each tmpHauptGruppe As UserHauptGruppe In mHauptGruppen
            If tmpHauptGruppe.mTitel = aTitel Then Return tmpHauptGruppe
        Next
        Return Nothing
    End Function

    Public Function getHauptGruppe(ByVal pos As Integer) As UserHauptGruppe
        If pos > mHauptGruppen.Count - 1 Then
            Return Nothing
        Else
            Return CType(mHauptGruppen.Item(pos), UserHauptGruppe)
        End If
    End Function

    ''' <summary>
    ''' Builds a code from 1-based positions, padding the subgroup number to two digits: main 3 with
    ''' subgroup 5 gives "305", and main 2 with subgroup 12 gives "212". An unknown main title
    ''' returns the MyLocals.UIHauptgr text instead of a code. An unknown subgroup leaves j at the
    ''' subgroup count, which is the same result as a match on the last subgroup; with no subgroups
    ''' j stays 0, giving for example "100".
    ''' </summary>
    Public Function getHauptUgrIndex(ByVal aHauptgruppe As String, ByVal aUntergruppe As String) As String
        Dim i, j As Integer
        i = 0 : j = 0
        Dim foundHauptGruppe As UserHauptGruppe
        foundHauptGruppe = Nothing
        For Each tempHauptGruppe As UserHauptGruppe In mHauptGruppen
            ' The counter is raised before the comparison, so the first group counts as 1.
            i += 1
            If tempHauptGruppe.mTitel = aHauptgruppe Then
                foundHauptGruppe = tempHauptGruppe
                Exit For
            End If
        Next
        If foundHauptGruppe Is Nothing Then
            Return MyLocals.UIHauptgr
        End If

        For Each tempUnterGruppe As UserUnterGruppe In foundHauptGruppe.mUnterGruppen
            j += 1
            If tempUnterGruppe.mName = aUntergruppe Then
                Exit For
            End If
        Next

        '*** Neue Routine:
        Dim Spalte01 As String = CStr(i)
        Dim Spalte02 As String = CStr(j)
        If Spalte02.Length = 1 Then Spalte01 = Spalte01 & "0"
        Spalte01 = Spalte01 & Spalte02

        Return Spalte01

    End Function

    ''' <summary>
    ''' Builds the default ten-parameter user line from the first main group's title, with fixed
    ''' parameter values; it returns "" when no main group exists.
    ''' </summary>
    Public Function getDefaultUser10() As String
        Dim aDefaultUser As String = ""
        If mHauptGruppen.Count > 0 Then
            Dim aTitel As String = CType(mHauptGruppen.Item(0), UserHauptGruppe).mTitel
            aDefaultUser = "1: " & aTitel & ".NZ CN=101 P1=1 P2=1 P3=1 P4=1 P5=1 P6=1 P7=1 P8=1 P9=1 P10=EIN"
        End If
        Return aDefaultUser
    End Function

    Public Function getDefaultUser() As String
        ' Chooses the ten-parameter template when the last subgroup parsed had ten [P sections.
        If mParaCount = 10 Then Return getDefaultUser10()
        Dim aDefaultUser As String = ""
        If mHauptGruppen.Count > 0 Then
            Dim aTitel As String = CType(mHauptGruppen.Item(0), UserHauptGruppe).mTitel
            aDefaultUser = "1: " & aTitel & ".UGR1 P1= 1 P2= 1 P3= 1 P4= 1 P5= 1 P6= 1 P7=EIN P8=101"
        End If
        Return aDefaultUser
    End Function

    ''' <summary>
    ''' Builds the ten-parameter FOLD template from the first main group and its first subgroup. If
    ''' that group has no subgroups, only "   ;FOLD " and the title are returned.
    ''' </summary>
    Public Function getDefaultUserRS10() As String
        Dim aDefaultUser As String = "   ;FOLD "
        If mHauptGruppen.Count > 0 Then
            Dim aHauptGruppe As UserHauptGruppe = CType(mHauptGruppen.Item(0), UserHauptGruppe)
            aDefaultUser += aHauptGruppe.mTitel
            If aHauptGruppe.mUnterGruppen.Count > 0 Then
                Dim aUnterGruppe As UserUnterGruppe = aHauptGruppe.mUnterGruppen.Item(0)
                aDefaultUser += (" " & aUnterGruppe.mName & " ")
                aDefaultUser += "DummyText ;%{E}%MKUKATPVW %CVW_SPS %VUSER %P 2:"
                aDefaultUser += (aHauptGruppe.mTitel & "." & aUnterGruppe.mName & " CN=101 P1=1 P2=1 P3=1 P4=1 P5=1 P6=1 P7=1 P8=1 P9=1 P10=EIN, 3: USER")
            End If
        End If
        Return aDefaultUser
    End Function

    Public Function getDefaultMakroUserRS() As String
        ' Uses the same ten-parameter switch as getDefaultUser, but produces the FOLD form.
        If mParaCount = 10 Then Return getDefaultUserRS10()
        Dim aDefaultUser As String = "   ;FOLD "
        If mHauptGruppen.Count > 0 Then
            Dim aHauptGruppe As UserHauptGruppe = CType(mHauptGruppen.Item(0), UserHauptGruppe)
            aDefaultUser += aHauptGruppe.mTitel
            If aHauptGruppe.mUnterGruppen.Count > 0 Then
                Dim aUnterGruppe As UserUnterGruppe = aHauptGruppe.mUnterGruppen.Item(0)
                aDefaultUser += (" " & aUnterGruppe.mName & " ")
                aDefaultUser += "DummyText ;%{E}%MKUKATPVW %CVW_SPS %VUSER %P 2:"
                aDefaultUser += (aHauptGruppe.mTitel & "." & aUnterGruppe.mName & " P1= 10 P2= 1 P3= 1 P4= 1 P5= 1 P6= 1 P7=EIN P8=101, 3: USER")
            End If
        End If
        Return aDefaultUser
    End Function

End Class

''' <summary>
''' One [Pn] section: mParaName keeps the header text, mName and mUnit come from its NAME and UNIT
''' lines, and mOptions collects its key=value lines in file order.
''' </summary>
Public Class UserIniFilePara
    Public mParaName As String
    Public mName As String
    Public mUnit As String
    Public mVisible As Boolean = False
    Public mEnum As Boolean = False
    Public mOptions As New ArrayList
    Public Sub New(ByVal aParaName As String)
        mParaName = aParaName
    End Sub
End Class

''' <summary>
''' Init passes the right-hand text as aName and the key as aValue, so mName holds display text.
''' </summary>
Public Class UserParaValuePair
    Public mName As String
    Public mValue As String
    Public Sub New(ByVal aName As String, ByVal aValue As String)
        mName = aName
        mValue = aValue
    End Sub
End Class
