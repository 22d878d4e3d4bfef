''' <summary>
''' Holds a text data file as a list of lines and reads and rewrites single declaration lines in it:
''' LDAT, PDAT, FDAT, WELD_FI/WELD_ST, coordinate lines and the LAST_BASIS, LAST_A20 and LAST_TQM
''' suggestion lines. Each declaration kind follows the same path: a get…Unit method finds the line
''' by name with a regex over mLines, a get…Params parser walks that line character by character
''' into a string-only structure, and a set… method rebuilds the line from the structure and puts it
''' back where the original stood. handleNewMovs builds on this: it reads the suggestion lines into
''' tSuggLast, increments the names, clones default or existing lines under the new names, inserts
''' them before the last line, and writes the incremented suggestions back. All edits stay in memory
''' until save or SaveAsDatFile writes mLines out; the constructor loads the file at once.
''' </summary>
Public Class DatFileKrc
    ''' <summary>
    ''' Path that LoadDatFile reads and save overwrites; in the shown code it is set only by the
    ''' constructor, and SaveAsDatFile does not change it.
    ''' </summary>
    Public mdatFilenameLong As String
    ''' <summary>
    ''' One entry per file line, without line terminators. Every lookup, replacement and insert
    ''' works on this list, and inserts always go before its last entry, so that entry stays at the
    ''' end.
    ''' </summary>
    Public mLines As New List(Of String)
    ''' <summary>
    ''' Fields of one FDAT line as text. point1 is the name after "FDAT F", point2 the text between
    ''' the POINT2[] quotes, and tqState is upper-cased by the parser to "TRUE" or "FALSE".
    ''' </summary>
    Public Structure tFdat
        Public point1 As String
        Public toolNo As String
        Public BaseNo As String
        Public ipFrame As String
        Public point2 As String
        Public tqState As String
    End Structure
    ''' <summary>
    ''' Fields of one LDAT line as text. Numbers keep their written form, such as "2.0", so
    ''' setLdatParams can add ".0" to integers and write them back unchanged otherwise.
    ''' </summary>
    Public Structure tLdat
        Public point As String
        Public vel As String
        Public acc As String
        Public apoDist As String
        Public apoFac As String
        Public oriTyp As String
        Public circTyp As String
        Public jercFac As String
    End Structure
    ''' <summary>
    ''' Fields of one WELD_FI or WELD_ST line. type is the text after "WELD_", for example "FI" or
    ''' "ST"; name excludes the leading M or A letter; start is filled and written only when type is
    ''' "ST".
    ''' </summary>
    Public Structure tWeldDat
        Public type As String
        Public name As String 'C1_1
        Public prog As String
        Public vel As String
        Public start As String
        Public weavefig As String
        Public weavelen As String
        Public weaveamp As String
        Public weaveang As String
        Public endtime As String
    End Structure
    ''' <summary>
    ''' Fields of one PDAT line. apoMode is empty when the line has no APO_MODE entry, and
    ''' setPdatParams then leaves that entry out.
    ''' </summary>
    Public Structure tPdat
        Public point As String
        Public vel As String
        Public acc As String
        Public apoDist As String
        Public apoMode As String
    End Structure
    ''' <summary>
    ''' Combined view of the two suggestion lines: point1 through splName come from LAST_BASIS,
    ''' weldMode through prog from LAST_A20. Values are stored without the quote padding that the
    ''' lines carry on disk.
    ''' </summary>
    Public Structure tSuggLast
        Public point1 As String
        Public point2 As String
        Public cpPara As String
        Public ptpPara As String
        Public cont As String
        Public cpVel As String
        Public ptpVel As String
        Public syncPara As String
        Public splName As String
        Public weldMode As String
        Public weldSet As String
        Public startSet As String
        Public endSet As String
        Public comment As String
        Public prog As String
    End Structure
    Private mConfigDat As SrcUnit
    ''' <summary>
    ''' Loading happens inside the constructor, so an unreadable file yields an object whose mLines
    ''' is empty, without an exception reaching the caller.
    ''' </summary>
    Public Sub New(ByVal adatFilenameLong As String)
        mdatFilenameLong = adatFilenameLong
        LoadDatFile()
    End Sub
    ''' <summary>
    ''' Reads the file line by line until Peek reports -1 at end of stream. Any exception is caught
    ''' and dropped: if the file cannot be opened, mLines keeps its previous content; if reading
    ''' fails later, it holds the lines read so far.
    ''' </summary>
    Public Sub LoadDatFile()
        Try
            Dim aStream As New System.IO.FileStream(mdatFilenameLong, System.IO.FileMode.Open, System.IO.FileAccess.Read)
            Dim sr As New System.IO.StreamReader(aStream)
            ' Cleared only after the stream has opened, so a failed open does not wipe lines
            ' already loaded.
            mLines.Clear()
            Do While sr.Peek <> -1
                mLines.Add(sr.ReadLine)
            Loop
            sr.Close()
            aStream.Close()
        Catch ex As System.Exception
            'nix
            'ist egal
        End Try
    End Sub
    ''' <summary>
    ''' Returns a new list of new string instances built from the characters of each line. Changes
    ''' to the returned list, such as adding or replacing entries, do not affect mLines.
    ''' </summary>
    Public Function copyLines() As List(Of String)
        Dim aList As New List(Of String)
        Dim zeileCopy As String
        For Each aZeile As String In mLines
            zeileCopy = New String(CType(aZeile, Char()))
            aList.Add(zeileCopy)
        Next
        Return aList
    End Function
    ''' <summary>
    ''' Both pattern and line are lower-cased, so the match ignores case. The trailing \b stops a
    ''' prefix from matching: "CPDAT1" matches "DECL LDAT LCPDAT1={..." but not "DECL LDAT
    ''' LCPDAT12={...". The first matching line is returned, and a missing name raises an exception
    ''' instead of returning Nothing.
    ''' </summary>
    Public Function getLdatUnit(ByVal aPoint As String) As String
        Dim aRegEx As New System.Text.RegularExpressions.Regex("ldat l" & aPoint.ToLower & "\b")
        For Each aLine As String In mLines
            If aRegEx.IsMatch(aLine.ToLower) Then
                Return aLine
            End If
        Next
        Throw New Exception("Not existing row: LDAT L" & aPoint)
    End Function
    ''' <summary>
    ''' Same search as getLdatUnit for "pdat p" lines: case-insensitive, whole name, first match
    ''' wins, exception when none matches.
    ''' </summary>
    Public Function getPdatUnit(ByVal aPoint As String) As String
        Dim aRegEx As New System.Text.RegularExpressions.Regex("pdat p" & aPoint.ToLower & "\b")
        For Each aLine As String In mLines
            If aRegEx.IsMatch(aLine.ToLower) Then
                Return aLine
            End If
        Next
        Throw New Exception("Not existing row: PDAT P" & aPoint)
    End Function
    ''' <summary>
    ''' Same search for "fdat f" lines. For point "P3" it finds "DECL FDAT FP3={..." and ignores
    ''' "DECL FDAT FP33={...".
    ''' </summary>
    Public Function getFdatUnit(ByVal aPoint As String) As String
        Dim aRegEx As New System.Text.RegularExpressions.Regex("fdat f" & aPoint.ToLower & "\b")
        For Each aLine As String In mLines
            If aRegEx.IsMatch(aLine.ToLower) Then
                Return aLine
            End If
        Next
        Throw New Exception("Not existing row: FDAT F" & aPoint)
    End Function
    ''' <summary>
    ''' Same search for "weld_fi m" lines. aName excludes the M, so "W1_1" finds "DECL WELD_FI
    ''' MW1_1={...".
    ''' </summary>
    Public Function getWeldFiUnit(ByVal aName As String) As String
        Dim aRegEx As New System.Text.RegularExpressions.Regex("weld_fi m" & aName.ToLower & "\b")
        For Each aLine As String In mLines
            If aRegEx.IsMatch(aLine.ToLower) Then
                Return aLine
            End If
        Next
        Throw New Exception("Not existing row: WELD_FI M" & aName)
    End Function
    ''' <summary>
    ''' Delegates to getWeldFiUnit. A name with no matching line raises that method's exception to
    ''' the caller.
    ''' </summary>
    Public Function getLastWeldFiUnit(ByVal aName As String) As String
        getLastWeldFiUnit = getWeldFiUnit(aName)
        If getLastWeldFiUnit Is Nothing Then
            getLastWeldFiUnit = getDefaultWeldFi()
        End If
    End Function
    ''' <summary>
    ''' Same rules as getWeldFiUnit, for "WELD_ST A" lines.
    ''' </summary>
    Public Function getWeldStUnit(ByVal aName As String) As String
        Dim aRegEx As New System.Text.RegularExpressions.Regex("weld_st a" & aName.ToLower & "\b")
        For Each aLine As String In mLines
            If aRegEx.IsMatch(aLine.ToLower) Then
                Return aLine
            End If
        Next
        Throw New Exception("Not existing row: WELD_ST A" & aName)
    End Function
    ''' <summary>
    ''' Delegates to getWeldStUnit in the same way. A missing start set surfaces as the "Not
    ''' existing row" exception.
    ''' </summary>
    Public Function getLastWeldStUnit(ByVal aName As String) As String
        getLastWeldStUnit = getWeldStUnit(aName)
        If getLastWeldStUnit Is Nothing Then
            getLastWeldStUnit = getDefaultWeldSt()
        End If
    End Function
    ''' <summary>
    ''' Finds the line by name, wraps it in a SrcUnit, and hands it to the parser below, which reads
    ''' only the unit's mStartLine.
    ''' </summary>
    Public Function getLdatParams(ByVal aLdatName As String) As tLdat
        Dim aLdatUnit As New SrcUnit(getLdatUnit(aLdatName))
        Return getLdatParams(aLdatUnit)
    End Function
    ''' <summary>
    ''' Walks the line in one pass with a single cursor pos. Each step either collects characters up
    ''' to a stop character or checks a keyword. The fields must appear in the order VEL, ACC,
    ''' APO_DIST, APO_FAC, ORI_TYP, CIRC_TYP, JERK_FAC. Only the first three keywords are checked;
    ''' the names of the last four are read and skipped unchecked. Trace on "DECL LDAT LCPDAT23={VEL
    ''' 2.0,ACC 100.0,APO_DIST 200.0,APO_FAC 50.0,ORI_TYP #CONSTANT,CIRC_TYP #BASE,JERK_FAC 50.0}":
    ''' point "CPDAT23", vel "2.0", acc "100.0", apoDist "200.0", apoFac "50.0", oriTyp "#CONSTANT",
    ''' circTyp "#BASE", jercFac "50.0".
    ''' </summary>
    Public Function getLdatParams(ByVal aLdatUnit As SrcUnit) As tLdat
        Dim digits As String = ".0123456789"
        Dim ausgabe As tLdat = Nothing
        ' This IndexOf is case-sensitive, unlike getLdatUnit. A line written as "decl ldat l…" is
        ' found by name but not parsed, and every field of the result stays Nothing.
        Dim aKeyWordPosition As Integer = aLdatUnit.mStartLine.IndexOf("LDAT L")
        ' The test is > 0, not >= 0, so the keyword must follow something such as "DECL "; a line
        ' starting with "LDAT L" also returns the empty structure.
        If aKeyWordPosition > 0 Then
            ' Skips the six characters of "LDAT L", so the point name starts right after the L:
            ' index 5 + 6 = 11 in the trace line, the first "C" of "CPDAT23".
            Dim pos As Integer = aKeyWordPosition + 6
            Dim char1, c1 As String
            char1 = "" : c1 = ""
            For pos = pos To aLdatUnit.mStartLine.Length - 1
                c1 = aLdatUnit.mStartLine(pos)
                If c1 = "=" Then
                    Exit For
                End If
                char1 &= c1
            Next
            ausgabe.point = char1
            'search for vel
            char1 = "" : c1 = ""
            For pos = pos To aLdatUnit.mStartLine.Length - 1
                c1 = aLdatUnit.mStartLine(pos)
                If c1 = "{" Then
                    Exit For
                End If
            Next
            ' Steps past the "{" so the keyword read starts at its first letter.
            pos += 1
            For pos = pos To aLdatUnit.mStartLine.Length - 1
                c1 = aLdatUnit.mStartLine(pos)
                If c1 = " " Then
                    Exit For
                End If
                char1 &= c1
            Next
            ' Checked with ToUpper, so "vel" is accepted too. Any other word means the fields are
            ' in a different order or spelled differently, and parsing stops with an exception.
            If char1.ToUpper <> "VEL" Then
                Throw New Exception("'VEL' erwartet in LDAT-Zeile")
            End If
            'search value
            char1 = "" : c1 = ""
            ' Skips the single space after the keyword. Two spaces would make the digit loop stop
            ' at once and give an empty value.
            pos += 1
            For pos = pos To aLdatUnit.mStartLine.Length - 1
                c1 = aLdatUnit.mStartLine(pos)
                If Not digits.Contains(c1) Then
                    Exit For
                End If
                char1 &= c1
            Next
            ausgabe.vel = char1
            'search acc
            char1 = "" : c1 = ""
            ' Steps over the character that ended the digit loop, expected to be the comma
            ' directly after the value. A space before the comma would become part of the next
            ' keyword and fail the "ACC" check.
            pos += 1
            For pos = pos To aLdatUnit.mStartLine.Length - 1
                c1 = aLdatUnit.mStartLine(pos)
                If c1 = " " Then
                    Exit For
                End If
                char1 &= c1
            Next
            If char1.ToUpper <> "ACC" Then
                Throw New Exception("'ACC' erwartet in LDAT-Zeile")
            End If
            'search value
            pos += 1
            char1 = "" : c1 = ""
            For pos = pos To aLdatUnit.mStartLine.Length - 1
                c1 = aLdatUnit.mStartLine(pos)
                If Not digits.Contains(c1) Then
                    Exit For
                End If
                char1 &= c1
            Next
            ausgabe.acc = char1
            'search apo_dist
            char1 = "" : c1 = ""
            pos += 1
            For pos = pos To aLdatUnit.mStartLine.Length - 1
                c1 = aLdatUnit.mStartLine(pos)
                If c1 = " " Then
                    Exit For
                End If
                char1 &= c1
            Next
            If char1.ToUpper <> "APO_DIST" Then
                Throw New Exception("'APO_DIST' erwartet in LDAT-Zeile")
            End If
            'search value
            char1 = "" : c1 = ""
            pos += 1
            For pos = pos To aLdatUnit.mStartLine.Length - 1
                c1 = aLdatUnit.mStartLine(pos)
                ' APO_DIST is read up to the comma, not by digits, so any text before the comma is
                ' kept as the value.
                If c1 = "," Then
                    Exit For
                End If
                char1 &= c1
            Next
            ausgabe.apoDist = char1
            'search apo_fac
            char1 = "" : c1 = ""
            pos += 1
            ' Reads the APO_FAC keyword only to move past it; its spelling is not checked.
            For pos = pos To aLdatUnit.mStartLine.Length - 1
                c1 = aLdatUnit.mStartLine(pos)
                If c1 = " " Then
                    Exit For
                End If
                char1 &= c1
            Next
            char1 = "" : c1 = ""
            pos += 1
            For pos = pos To aLdatUnit.mStartLine.Length - 1
                c1 = aLdatUnit.mStartLine(pos)
                If Not digits.Contains(c1) Then
                    Exit For
                End If
                char1 &= c1
            Next
            ausgabe.apoFac = char1
            'search ori_typ
            char1 = "" : c1 = ""
            pos += 1
            For pos = pos To aLdatUnit.mStartLine.Length - 1
                c1 = aLdatUnit.mStartLine(pos)
                If c1 = " " Then
                    Exit For
                End If
                char1 &= c1
            Next
            char1 = "" : c1 = ""
            pos += 1
            ' ORI_TYP is read up to the comma, so symbolic values such as "#CONSTANT" keep their
            ' "#".
            For pos = pos To aLdatUnit.mStartLine.Length - 1
                c1 = aLdatUnit.mStartLine(pos)
                If c1 = "," Then
                    Exit For
                End If
                char1 &= c1
            Next
            ausgabe.oriTyp = char1
            'search circ_typ
            char1 = "" : c1 = ""
            pos += 1
            For pos = pos To aLdatUnit.mStartLine.Length - 1
                c1 = aLdatUnit.mStartLine(pos)
                If c1 = " " Then
                    Exit For
                End If
                char1 &= c1
            Next
            char1 = "" : c1 = ""
            pos += 1
            For pos = pos To aLdatUnit.mStartLine.Length - 1
                c1 = aLdatUnit.mStartLine(pos)
                If c1 = "," Then
                    Exit For
                End If
                char1 &= c1
            Next
            ausgabe.circTyp = char1
            'search jerc_fac
            char1 = "" : c1 = ""
            pos += 1
            For pos = pos To aLdatUnit.mStartLine.Length - 1
                c1 = aLdatUnit.mStartLine(pos)
                If c1 = " " Then
                    Exit For
                End If
                char1 &= c1
            Next
            char1 = "" : c1 = ""
            pos += 1
            ' The last value stops at the first non-digit, which is the closing "}" in the trace,
            ' so jercFac is "50.0".
            For pos = pos To aLdatUnit.mStartLine.Length - 1
                c1 = aLdatUnit.mStartLine(pos)
                If Not digits.Contains(c1) Then
                    Exit For
                End If
                char1 &= c1
            Next
            ausgabe.jercFac = char1
        End If
        Return ausgabe
    End Function
    ''' <summary>
    ''' Moves i past leading spaces, then collects digits and dots, and leaves i, passed ByRef, on
    ''' the first character after the number. For "…VELOCITY 0.600000024,WEAV…" with i just after
    ''' "VELOCITY", it returns "0.600000024" and leaves i on the comma. Signs are not digits here,
    ''' so "-1.5" yields "".
    ''' </summary>
    Private Function getNumPara(ByVal aRow As String, ByRef i As Integer) As String
        Dim digits As String = ".0123456789"
        Dim aNumPara As String
        aNumPara = ""
        For i = i To aRow.Length - 1
            If aRow(i) <> " " Then
                Exit For
            End If
        Next
        For i = i To aRow.Length - 1
            If Not digits.Contains(aRow(i)) Then
                Exit For
            End If
            aNumPara &= aRow(i)
        Next
        Return aNumPara
    End Function
    ''' <summary>
    ''' Looks up only WELD_FI lines by name before parsing; WELD_ST lines are parsed through the
    ''' SrcUnit overload.
    ''' </summary>
    Private Function getWeldParas(ByVal aWeldName As String) As tWeldDat
        Dim weldUnit As New SrcUnit(getWeldFiUnit(aWeldName))
        Return getWeldParas(weldUnit)
    End Function
    ''' <summary>
    ''' Reads the type, name and PRG_NO in order, then finds the remaining keywords with IndexOf
    ''' anywhere in the line, so their order does not matter, but each must be present or an
    ''' exception is raised. Trace on "DECL WELD_FI MW8_56={PRG_NO 1,VELOCITY 0.600000024,…}": type
    ''' "FI", name "W8_56", prog "1", vel "0.600000024"; START_TIME is read only when type is "ST".
    ''' </summary>
    Private Function getWeldParas(ByVal weldUnit As SrcUnit) As tWeldDat
        Dim digits As String = "0123456789"
        Dim ausgabe As tWeldDat = Nothing
        Dim aKeyWordPosition As Integer = weldUnit.mStartLine.IndexOf("WELD_")
        If aKeyWordPosition > 0 Then
            ' Adds 5 for "WELD_", so the type read starts at its first letter and runs to the next
            ' space: "FI" or "ST".
            Dim pos As Integer = aKeyWordPosition + 5
            Dim char1, c1 As String
            'get type
            char1 = "" : c1 = ""
            For pos = pos To weldUnit.mStartLine.Length - 1
                c1 = weldUnit.mStartLine(pos)
                If c1 = " " Then
                    Exit For
                End If
                char1 &= c1
            Next
            ausgabe.type = char1
            'get name
            For pos = pos To weldUnit.mStartLine.Length - 1
                c1 = weldUnit.mStartLine(pos)
                ' Skips forward to the first M or A, the prefix letter of the name. For "WELD_ST
                ' AS11" this stops on the A, and the name read then gives "S11".
                If "MA".Contains(c1) Then
                    Exit For
                End If
            Next
            char1 = "" : c1 = ""
            pos += 1
            For pos = pos To weldUnit.mStartLine.Length - 1
                c1 = weldUnit.mStartLine(pos)
                If " =".Contains(c1) Then
                    Exit For
                End If
                char1 &= c1
            Next
            ausgabe.name = char1
            'get ={PRG_NO
            char1 = ""
            For pos = pos To weldUnit.mStartLine.Length - 1
                c1 = weldUnit.mStartLine(pos)
                If c1 = "{" Then
                    Exit For
                End If
            Next
            pos += 1
            char1 = ""
            For pos = pos To weldUnit.mStartLine.Length - 1
                c1 = weldUnit.mStartLine(pos)
                If c1 = " " Then
                    Exit For
                End If
                char1 &= c1
            Next
            ' Unlike the LDAT and PDAT parsers, this comparison is case-sensitive.
            If char1 <> "PRG_NO" Then
                Throw New Exception("'PRG_NO' expected")
            End If
            'get prg_no
            char1 = ""
            For pos = pos To weldUnit.mStartLine.Length - 1
                c1 = weldUnit.mStartLine(pos)
                If c1 <> " " Then
                    Exit For
                End If
            Next
            ' Program number digits exclude ".", so "1.0" gives prog "1".
            For pos = pos To weldUnit.mStartLine.Length - 1
                c1 = weldUnit.mStartLine(pos)
                If Not digits.Contains(c1) Then
                    Exit For
                End If
                char1 &= c1
            Next
            ausgabe.prog = char1
            'get ,velocity
            pos = weldUnit.mStartLine.IndexOf("VELOCITY")
            If pos = -1 Then
                Throw New Exception("'VELOCITY' expected in weldDat")
            End If
            'get vel
            pos += 8
            ausgabe.vel = getNumPara(weldUnit.mStartLine, pos)
            If ausgabe.type = "ST" Then
                'get start-time
                pos = weldUnit.mStartLine.IndexOf("START_TIME")
                If pos = -1 Then
                    Throw New Exception("'START_TIME' expected in weldDat")
                End If
                'get start
                pos += 10
                ausgabe.start = getNumPara(weldUnit.mStartLine, pos)
            End If
            'get weavfig_mech
            pos = weldUnit.mStartLine.IndexOf("WEAVFIG_MECH")
            If pos = -1 Then
                Throw New Exception("'WEAVFIG_MECH' expected in weldDat")
            End If
            'get weavefig
            pos += 12
            ausgabe.weavefig = getNumPara(weldUnit.mStartLine, pos)
            'get weavlen_mech
            pos = weldUnit.mStartLine.IndexOf("WEAVLEN_MECH")
            If pos = -1 Then
                Throw New Exception("'WEAVLEN_MECH' expected in weldDat")
            End If
            'get weavelen
            pos += 12
            ausgabe.weavelen = getNumPara(weldUnit.mStartLine, pos)
            'get weavamp_mech
            pos = weldUnit.mStartLine.IndexOf("WEAVAMP_MECH")
            If pos = -1 Then
                Throw New Exception("'WEAVAMP_MECH' expected in weldDat")
            End If
            'get weaveamp
            pos += 12
            ausgabe.weaveamp = getNumPara(weldUnit.mStartLine, pos)
            'get weavang_mech
            pos = weldUnit.mStartLine.IndexOf("WEAVANG_MECH")
            If pos = -1 Then
                Throw New Exception("'WEAVANG_MECH' expected in weldDat")
            End If
            'get weaveang
            pos += 12
            ausgabe.weaveang = getNumPara(weldUnit.mStartLine, pos)
            'get end_time
            pos = weldUnit.mStartLine.IndexOf("END_TIME")
            If pos = -1 Then
                Throw New Exception("'END_TIME' expected in weldDat")
            End If
            'get endtime
            pos += 8
            ausgabe.endtime = getNumPara(weldUnit.mStartLine, pos)
        End If
        Return ausgabe
    End Function
    ''' <summary>
    ''' Looks the line up through getWeldFiUnit, so only WELD_FI names are found here. After the
    ''' unit is rebuilt, the line is searched again: mLines still holds the original text, and
    ''' IndexOf finds its first equal entry, which is then replaced by the new text.
    ''' </summary>
    Private Sub setWeldParas(ByVal weldDat As tWeldDat)
        Dim weldUnit As New SrcUnit(getWeldFiUnit(weldDat.name))
        setWeldParas(weldUnit, weldDat)
        mLines(mLines.IndexOf(getWeldFiUnit(weldDat.name))) = weldUnit.mStartLine
    End Sub
    Private Sub setWeldParas(ByVal weldUnit As SrcUnit, ByVal weldDat As tWeldDat)
        ' Writes "A" before the name for type "ST" and "M" otherwise, which reverses what
        ' getWeldParas stripped. Example: type "ST", name "S12" gives "DECL WELD_ST AS12={PRG_NO
        ' 1,VELOCITY …,START_TIME …,WEAVFIG_MECH …,…,END_TIME …}". All values are written as
        ' stored, with no ".0" added.
        weldUnit.mStartLine = "DECL WELD_" & weldDat.type & If(weldDat.type = "ST", " A", " M") & weldDat.name & "={PRG_NO " & weldDat.prog & _
                    ",VELOCITY " & weldDat.vel
        If weldDat.type = "ST" Then
            weldUnit.mStartLine &= ",START_TIME " & weldDat.start
        End If
        weldUnit.mStartLine &= ",WEAVFIG_MECH " & weldDat.weavefig & _
                    ",WEAVLEN_MECH " & weldDat.weavelen & _
                    ",WEAVAMP_MECH " & weldDat.weaveamp & _
                    ",WEAVANG_MECH " & weldDat.weaveang & _
                    ",END_TIME " & weldDat.endtime & _
                    "}"
    End Sub

    ''' <summary>
    ''' Finds the PDAT line by name and parses it through the SrcUnit overload.
    ''' </summary>
    Public Function getPdatParams(ByVal aPdatName As String) As tPdat
        Dim aPdatUnit As New SrcUnit(getPdatUnit(aPdatName))
        Return getPdatParams(aPdatUnit)
    End Function
    ''' <summary>
    ''' Same single-cursor walk as the LDAT parser, but APO_DIST is read as digits, and APO_MODE is
    ''' optional. On "DECL PDAT PPDAT4={VEL 100.0,ACC 100.0,APO_DIST 100.0}", the apoDist loop stops
    ''' on "}", the following pos += 1 moves past the end, the keyword loop reads nothing, and
    ''' apoMode becomes "". With ",APO_MODE #CPTP}" the value "#CPTP" is read up to the brace.
    ''' </summary>
    Public Function getPdatParams(ByVal aPDatUnit As SrcUnit) As tPdat
        Dim digits As String = ".0123456789"
        Dim ausgabe As tPdat = Nothing
        Dim aKeyWordPosition As Integer = aPDatUnit.mStartLine.IndexOf("PDAT P")
        ' As in the LDAT parser, the keyword must not be at column 0 and must be upper case, or
        ' the result keeps all fields Nothing.
        If aKeyWordPosition > 0 Then
            Dim pos As Integer = aKeyWordPosition + 6
            Dim char1, c1 As String
            char1 = "" : c1 = ""
            For pos = pos To aPDatUnit.mStartLine.Length - 1
                c1 = aPDatUnit.mStartLine(pos)
                If c1 = "=" Then
                    Exit For
                End If
                char1 &= c1
            Next
            ausgabe.point = char1
            'search for vel
            char1 = "" : c1 = ""
            For pos = pos To aPDatUnit.mStartLine.Length - 1
                c1 = aPDatUnit.mStartLine(pos)
                If c1 = "{" Then
                    Exit For
                End If
            Next
            pos += 1
            For pos = pos To aPDatUnit.mStartLine.Length - 1
                c1 = aPDatUnit.mStartLine(pos)
                If c1 = " " Then
                    Exit For
                End If
                char1 &= c1
            Next
            If char1.ToUpper <> "VEL" Then
                Throw New Exception("'VEL' erwartet in PDAT-Zeile")
            End If
            'search value
            char1 = "" : c1 = ""
            pos += 1
            For pos = pos To aPDatUnit.mStartLine.Length - 1
                c1 = aPDatUnit.mStartLine(pos)
                If Not digits.Contains(c1) Then
                    Exit For
                End If
                char1 &= c1
            Next
            ausgabe.vel = char1
            'search acc
            char1 = "" : c1 = ""
            pos += 1
            For pos = pos To aPDatUnit.mStartLine.Length - 1
                c1 = aPDatUnit.mStartLine(pos)
                If c1 = " " Then
                    Exit For
                End If
                char1 &= c1
            Next
            If char1.ToUpper <> "ACC" Then
                Throw New Exception("'ACC' erwartet in PDAT-Zeile")
            End If
            'search value
            pos += 1
            char1 = "" : c1 = ""
            For pos = pos To aPDatUnit.mStartLine.Length - 1
                c1 = aPDatUnit.mStartLine(pos)
                If Not digits.Contains(c1) Then
                    Exit For
                End If
                char1 &= c1
            Next
            ausgabe.acc = char1
            'search apo_dist
            char1 = "" : c1 = ""
            pos += 1
            For pos = pos To aPDatUnit.mStartLine.Length - 1
                c1 = aPDatUnit.mStartLine(pos)
                If c1 = " " Then
                    Exit For
                End If
                char1 &= c1
            Next
            If char1.ToUpper <> "APO_DIST" Then
                Throw New Exception("'APO_DIST' erwartet in PDAT-Zeile")
            End If
            'search value
            char1 = "" : c1 = ""
            pos += 1
            For pos = pos To aPDatUnit.mStartLine.Length - 1
                c1 = aPDatUnit.mStartLine(pos)
                If Not digits.Contains(c1) Then
                    Exit For
                End If
                char1 &= c1
            Next
            ausgabe.apoDist = char1
            char1 = "" : c1 = ""
            pos += 1
            For pos = pos To aPDatUnit.mStartLine.Length - 1
                c1 = aPDatUnit.mStartLine(pos)
                If c1 = " " Then
                    Exit For
                End If
                char1 &= c1
            Next
            'search apoMode, if existing
            If char1 <> "" Then
                If char1 <> "APO_MODE" Then
                    Throw New Exception("'APO_MODE' expected in pdat-Row")
                End If
                char1 = "" : c1 = ""
                pos += 1
                For pos = pos To aPDatUnit.mStartLine.Length - 1
                    c1 = aPDatUnit.mStartLine(pos)
                    If c1 = "}" Then
                        Exit For
                    End If
                    char1 &= c1
                Next
                ausgabe.apoMode = char1
            Else
                ausgabe.apoMode = ""
            End If
        End If
        Return ausgabe
    End Function
    ''' <summary>
    ''' Same find, rebuild and replace steps as setWeldParas, for LDAT lines; the first argument is
    ''' the LDAT name even though it is called pdatName.
    ''' </summary>
    Public Sub setLdatParams(ByVal pdatName As String, ByVal lDatParas As tLdat)
        Dim ldatUnit As New SrcUnit(getLdatUnit(pdatName))
        setLdatParams(ldatUnit, lDatParas)
        mLines(mLines.IndexOf(getLdatUnit(pdatName))) = ldatUnit.mStartLine
    End Sub
    Public Sub setLdatParams(ByVal aLDatUnit As SrcUnit, ByVal lDatParas As tLdat)
        ' Integers get ".0" appended: vel "2" becomes "2.0", while "100.0" stays as it is. vel,
        ' acc and apoDist must not be Nothing, because IndexOf is called on them.
        If lDatParas.vel.IndexOf(".") = -1 Then
            lDatParas.vel &= ".0"
        End If
        If lDatParas.acc.IndexOf(".") = -1 Then
            lDatParas.acc &= ".0"
        End If
        If lDatParas.apoDist.IndexOf(".") = -1 Then
            lDatParas.apoDist &= ".0"
        End If
        ' The keys are always written in the fixed order the LDAT parser expects, so a line
        ' written here parses back into the same structure; the last key is written as JERK_FAC.
        Dim ldatUnit As String = "DECL LDAT L" & lDatParas.point & _
             "={VEL " & lDatParas.vel & _
             ",ACC " & lDatParas.acc & _
             ",APO_DIST " & lDatParas.apoDist & _
             ",APO_FAC " & lDatParas.apoFac & _
             ",ORI_TYP " & lDatParas.oriTyp & _
             ",CIRC_TYP " & lDatParas.circTyp & _
             ",JERK_FAC " & lDatParas.jercFac & "}"
        aLDatUnit.mStartLine = ldatUnit
    End Sub
    ''' <summary>
    ''' Same pattern for PDAT lines: parse a unit for the named line, rebuild it, and replace the
    ''' original text, found again by value, in mLines.
    ''' </summary>
    Public Sub setPdatParams(ByVal pDatName As String, ByVal pDatParas As tPdat)
        Dim pdatUnit As New SrcUnit(getPdatUnit(pDatName))
        setPdatParams(pdatUnit, pDatParas)
        mLines(mLines.IndexOf(getPdatUnit(pDatName))) = pdatUnit.mStartLine
    End Sub
    ''' <summary>
    ''' Adds ".0" to integer vel, acc and apoDist as setLdatParams does. APO_MODE is appended only
    ''' when apoMode is not empty; in VB a Nothing string also equals "", so an unset apoMode is
    ''' omitted as well.
    ''' </summary>
    Public Sub setPdatParams(ByRef aPDatUnit As SrcUnit, ByVal pDatParas As tPdat)
        If pDatParas.vel.IndexOf(".") = -1 Then
            pDatParas.vel &= ".0"
        End If
        If pDatParas.acc.IndexOf(".") = -1 Then
            pDatParas.acc &= ".0"
        End If
        If pDatParas.apoDist.IndexOf(".") = -1 Then
            pDatParas.apoDist &= ".0"
        End If
        aPDatUnit.mStartLine = "DECL PDAT P" & pDatParas.point & _
                                "={VEL " & pDatParas.vel & _
                                ",ACC " & pDatParas.acc & _
                                ",APO_DIST " & pDatParas.apoDist
        If pDatParas.apoMode <> "" Then
            aPDatUnit.mStartLine &= ",APO_MODE " & pDatParas.apoMode
        End If
        aPDatUnit.mStartLine &= "}"
    End Sub
    ''' <summary>
    ''' Finds the FDAT line by point name and parses it through the SrcUnit overload.
    ''' </summary>
    Public Function getFdatParams(ByVal aPoint As String) As tFdat
        Dim aFdatUnit As New SrcUnit(getFdatUnit(aPoint))
        Return getFdatParams(aFdatUnit)
    End Function
    ''' <summary>
    ''' Reads TOOL_NO, BASE_NO and IPO_FRAME in that order, each keyword checked; POINT2[] and
    ''' TQ_STATE are read only when a comma follows. Trace on the default "DECL FDAT FP43={TOOL_NO
    ''' 1,BASE_NO 1,IPO_FRAME #TCP,POINT2[] " ",TQ_STATE FALSE}": point1 "P43", toolNo "1", BaseNo
    ''' "1", ipFrame "#TCP", point2 " " (the single space inside the quotes), tqState "FALSE".
    ''' </summary>
    Public Function getFdatParams(ByVal fDatUnit As SrcUnit) As tFdat
        Dim digits As String = "0123456789"
        Dim ausgabe As tFdat = Nothing
        Dim aKeyWordPosition As Integer = fDatUnit.mStartLine.IndexOf("FDAT F")
        If aKeyWordPosition > 0 Then
            Dim pos As Integer = aKeyWordPosition + 6
            Dim char1, c1 As String
            char1 = "" : c1 = ""
            For pos = pos To fDatUnit.mStartLine.Length - 1
                c1 = fDatUnit.mStartLine(pos)
                If c1 = "=" Then
                    Exit For
                End If
                char1 &= c1
            Next
            ausgabe.point1 = char1
            'search for tool_no
            char1 = "" : c1 = ""
            For pos = pos To fDatUnit.mStartLine.Length - 1
                c1 = fDatUnit.mStartLine(pos)
                If c1 = "{" Then
                    Exit For
                End If
            Next
            pos += 1
            For pos = pos To fDatUnit.mStartLine.Length - 1
                c1 = fDatUnit.mStartLine(pos)
                If c1 = " " Then
                    Exit For
                End If
                char1 &= c1
            Next
            If char1.ToUpper <> "TOOL_NO" Then
                Throw New Exception("'TOOL_NO' nicht gefunden in FDAT Zeile")
            End If
            char1 = "" : c1 = ""
            For pos = pos To fDatUnit.mStartLine.Length - 1
                c1 = fDatUnit.mStartLine(pos)
                If c1 <> " " Then
                    Exit For
                End If
            Next
            For pos = pos To fDatUnit.mStartLine.Length - 1
                c1 = fDatUnit.mStartLine(pos)
                If Not digits.Contains(c1) Then
                    Exit For
                End If
                char1 &= c1
            Next
            ausgabe.toolNo = char1
            char1 = "" : c1 = ""
            ' Skips any mix of commas and spaces between the tool number and the BASE_NO keyword.
            For pos = pos To fDatUnit.mStartLine.Length - 1
                c1 = fDatUnit.mStartLine(pos)
                If Not ", ".Contains(c1) Then
                    Exit For
                End If
            Next
            For pos = pos To fDatUnit.mStartLine.Length - 1
                c1 = fDatUnit.mStartLine(pos)
                If c1 = " " Then
                    Exit For
                End If
                char1 &= c1
            Next
            If char1.ToUpper <> "BASE_NO" Then
                Throw New Exception("'BASE_NO' nicht gefunden in FDAT Zeile")
            End If
            char1 = "" : c1 = ""
            For pos = pos To fDatUnit.mStartLine.Length - 1
                c1 = fDatUnit.mStartLine(pos)
                If c1 <> " " Then
                    Exit For
                End If
            Next
            For pos = pos To fDatUnit.mStartLine.Length - 1
                c1 = fDatUnit.mStartLine(pos)
                If Not digits.Contains(c1) Then
                    Exit For
                End If
                char1 &= c1
            Next
            ausgabe.BaseNo = char1
            ' Moves to the comma or space after the base number; the pos += 1 that follows steps
            ' over it onto the IPO_FRAME keyword.
            For pos = pos To fDatUnit.mStartLine.Length - 1
                c1 = fDatUnit.mStartLine(pos)
                If ", ".Contains(c1) Then
                    Exit For
                End If
            Next
            pos += 1
            char1 = "" : c1 = ""
            For pos = pos To fDatUnit.mStartLine.Length - 1
                c1 = fDatUnit.mStartLine(pos)
                If c1 = " " Then
                    Exit For
                End If
                char1 &= c1
            Next
            If char1.ToUpper <> "IPO_FRAME" Then
                Throw New Exception("'IPO_FRAME' nicht gefunden in FDAT Zeile")
            End If
            For pos = pos To fDatUnit.mStartLine.Length - 1
                c1 = fDatUnit.mStartLine(pos)
                If c1 <> " " Then
                    Exit For
                End If
            Next
            char1 = "" : c1 = ""
            ' IPO_FRAME ends at "}", "," or a space, so both "#TCP}" and "#TCP,POINT2…" give
            ' "#TCP".
            For pos = pos To fDatUnit.mStartLine.Length - 1
                c1 = fDatUnit.mStartLine(pos)
                If "}, ".Contains(c1) Then
                    Exit For
                End If
                char1 &= c1
            Next
            ausgabe.ipFrame = char1
            For pos = pos To fDatUnit.mStartLine.Length - 1
                c1 = fDatUnit.mStartLine(pos)
                If c1 <> " " Then
                    Exit For
                End If
            Next
            ' A comma here means POINT2 follows; without one, parsing ends and point2 and tqState
            ' stay Nothing.
            If fDatUnit.mStartLine(pos) = "," Then
                'withPoint2
                char1 = "" : c1 = ""
                pos += 1
                For pos = pos To fDatUnit.mStartLine.Length - 1
                    c1 = fDatUnit.mStartLine(pos)
                    If c1 <> " " Then
                        Exit For
                    End If
                Next

                For pos = pos To fDatUnit.mStartLine.Length - 1
                    c1 = fDatUnit.mStartLine(pos)
                    If c1 = " " Then
                        Exit For
                    End If
                    char1 &= c1
                Next
                If char1 <> "POINT2[]" Then
                    Throw New Exception("'POINT2[]' erwartet in FDAT Zeile")
                End If
                char1 = "" : c1 = ""
                pos += 1
                ' The point2 value is everything between the first pair of quotes, spaces
                ' included.
                For pos = pos To fDatUnit.mStartLine.Length - 1
                    c1 = fDatUnit.mStartLine(pos)
                    If c1 = """" Then
                        Exit For
                    End If
                Next
                pos += 1
                For pos = pos To fDatUnit.mStartLine.Length - 1
                    c1 = fDatUnit.mStartLine(pos)
                    If c1 = """" Then
                        Exit For
                    End If
                    char1 &= c1
                Next
                ausgabe.point2 = char1
                pos += 1
                For pos = pos To fDatUnit.mStartLine.Length - 1
                    c1 = fDatUnit.mStartLine(pos)
                    If c1 <> " " Then
                        Exit For
                    End If
                Next
                ' TQ_STATE is optional after POINT2; when present, its value is upper-cased and
                ' must be TRUE or FALSE.
                If fDatUnit.mStartLine(pos) = "," Then
                    pos += 1
                    char1 = "" : c1 = ""
                    For pos = pos To fDatUnit.mStartLine.Length - 1
                        c1 = fDatUnit.mStartLine(pos)
                        If c1 = " " Then
                            Exit For
                        End If
                        char1 &= c1
                    Next
                    If char1 <> "TQ_STATE" Then
                        Throw New Exception("'TQ_STATE' erwartet in FDAT-Zeile")
                    End If
                    For pos = pos To fDatUnit.mStartLine.Length - 1
                        c1 = fDatUnit.mStartLine(pos)
                        If c1 <> " " Then
                            Exit For
                        End If
                    Next
                    char1 = "" : c1 = ""
                    For pos = pos To fDatUnit.mStartLine.Length - 1
                        c1 = fDatUnit.mStartLine(pos)
                        If "} ".Contains(c1) Then
                            Exit For
                        End If
                        char1 &= c1
                    Next
                    char1 = char1.ToUpper
                    If char1 <> "FALSE" And char1 <> "TRUE" Then
                        Throw New Exception("'TRUE' oder 'FALSE' erwartet in FDAT-Zeile")
                    End If
                    ausgabe.tqState = char1
                End If
            End If
        End If
        Return ausgabe
    End Function
    ''' <summary>
    ''' Same find, rebuild and replace steps for FDAT lines, keyed by point name.
    ''' </summary>
    Public Sub setFdatParas(ByVal aPoint As String, ByVal paras As tFdat)
        Dim aFdatUnit As New SrcUnit(getFdatUnit(aPoint))
        setFdatParas(aFdatUnit, paras)
        mLines(mLines.IndexOf(getFdatUnit(aPoint))) = aFdatUnit.mStartLine
    End Sub
    ''' <summary>
    ''' Always writes all five keys. An empty point2 is written as a single space between quotes,
    ''' the same form as in the default template. TypeOf is False for Nothing, so a Nothing unit is
    ''' left untouched without an error.
    ''' </summary>
    Public Sub setFdatParas(ByVal fDatUnit As SrcUnit, ByVal paras As tFdat)
        If TypeOf fDatUnit Is SrcUnit Then
            fDatUnit.mStartLine = "DECL FDAT F" & paras.point1 & "={TOOL_NO "
            fDatUnit.mStartLine &= paras.toolNo & ",BASE_NO "
            fDatUnit.mStartLine &= paras.BaseNo & ",IPO_FRAME " & paras.ipFrame
            If paras.point2 <> "" Then
                fDatUnit.mStartLine &= ",POINT2[] """ & paras.point2 & """"
            Else
                fDatUnit.mStartLine &= ",POINT2[] "" """
            End If
            fDatUnit.mStartLine &= ",TQ_STATE " & paras.tqState
            fDatUnit.mStartLine &= "}"
        End If
    End Sub
    ''' <summary>
    ''' Adjusts the motion parameters for one motion by its type text. PTP sets PDAT vel "100",
    ''' which is written as "100.0", and adds APO_MODE "#CPTP" when cont is "CONT". LIN, CIRC and
    ''' SPLINE set LDAT vel "2.0". Then the FDAT of the motion's coordinate point gets the tool and
    ''' base numbers, and tqState "TRUE" when cd is "CD", "FALSE" otherwise. An unknown type changes
    ''' nothing. Every path returns True.
    ''' </summary>
    Public Function setMovParas(ByVal point1 As String, _
                                ByVal point2 As String, _
                                ByVal movParas As MovUnitKrc.tMovDat) As Boolean
        Dim pDat As New tPdat
        Dim fDat As New tFdat
        Dim lDat As New tLdat
        Dim coordPoint As String = ""
        ' Word boundaries keep "SPLINE" out of this match, because "SPL" is followed by the letter
        ' I; the match is case-sensitive.
        Dim keyWords As New System.Text.RegularExpressions.Regex("\bSPL\b|\bSLIN\b|\bSCIRC\b")
        If keyWords.IsMatch(movParas.movType) Then
            Return True
        End If
        If movParas.movType = "PTP" Then
            pDat = getPdatParams(movParas.pdat)
            pDat.vel = "100"
            If movParas.cont = "CONT" Then
                pDat.apoMode = "#CPTP"
            End If
            setPdatParams(movParas.pdat, pDat)
            coordPoint = movParas.coord1
        ElseIf movParas.movType = "LIN" Then
            lDat = getLdatParams(movParas.pdat)
            lDat.vel = "2.0"
            setLdatParams(movParas.pdat, lDat)
            coordPoint = movParas.coord1
        ElseIf movParas.movType = "CIRC" Then
            lDat = getLdatParams(movParas.pdat)
            lDat.vel = "2.0"
            setLdatParams(movParas.pdat, lDat)
            ' For CIRC, the FDAT that is updated is the one named by coord2, the motion's second
            ' coordinate point.
            coordPoint = movParas.coord2
            fDat.point2 = movParas.coord1
        ElseIf movParas.movType = "SPLINE" Then
            lDat = getLdatParams(movParas.pdat)
            lDat.vel = "2.0"
            setLdatParams(movParas.pdat, lDat)
            coordPoint = movParas.coord1
        End If
        If coordPoint <> "" Then
            ' Reads the existing FDAT values again, so fields other than tool, base and tqState
            ' keep their current text when written back.
            fDat = getFdatParams(coordPoint)
            fDat.toolNo = movParas.toolno
            fDat.BaseNo = movParas.baseno
            If movParas.cd = "CD" Then
                fDat.tqState = "TRUE"
            Else
                fDat.tqState = "FALSE"
            End If
            setFdatParas(coordPoint, fDat)
        End If
        Return True
    End Function
    ''' <summary>
    ''' Increments the number at the end of aValue and keeps its prefix. "P12" gives "P13", "CPDAT9"
    ''' gives "CPDAT10", "W1_1" gives "W1_2", and "42" gives "43", because pos ends at -1 and the
    ''' prefix is empty. With no trailing digits, as in "S", "MM" or "", CDbl fails and the value is
    ''' reset to "P1", whatever its prefix. A number beyond Integer range also throws inside the Try
    ''' and gives "P1".
    ''' </summary>
    Public Sub incSuggValue(ByRef aValue As String)
        Dim digits As String = "0123456789"
        Dim pos As Integer = 0
        Dim startText As String = "P"
        ' Scans back from the end while the characters are digits; pos ends on the last non-digit,
        ' or at -1 when the whole text is digits or empty.
        For pos = aValue.Length - 1 To 0 Step -1
            If Not digits.Contains(aValue(pos)) Then
                Exit For
            End If
        Next
        Dim num As Integer = 1
        Try
            Dim textNum As String = aValue.Substring(pos + 1)
            startText = aValue.Substring(0, pos + 1)
            num = CInt(CDbl(textNum) + 1)
        Catch ex As Exception
            num = 1
            startText = "P"
        End Try
        aValue = startText & num.ToString
    End Sub
    ''' <summary>
    ''' The new point name is the incremented POINT2 suggestion, used for both point1 and point2,
    ''' and the PDAT name is the incremented PTP_PARAMS. Example: POINT2 "P1" and PTP_PARAMS "PDAT4"
    ''' give point "P2" and PDAT "PDAT5". The new lines are a copy of lastPointName's coordinate
    ''' line renamed to P2, a default FDAT renamed "FP2", and a default PDAT "PPDAT5" with VEL taken
    ''' from the PTP_VEL suggestion ("100" becomes "100.0"). The suggestions are only returned;
    ''' handleNewMovs writes them back.
    ''' </summary>
    Private Function handleNewPtp(ByVal lastPointName As String) As tSuggLast
        Dim suggLastValues As tSuggLast = getSuggValues()
        incSuggValue(suggLastValues.point2)
        suggLastValues.point1 = suggLastValues.point2
        incSuggValue(suggLastValues.ptpPara)
        'check and maybe insert Coord-SrcUnit
        Dim coordKopie As String = getCoordSrcUnitOfPoint(lastPointName)
        Dim coordObj As New CoordUnitKrc(coordKopie)
        coordObj.setPointName(suggLastValues.point1)
        insertSrcUnit(coordObj.mLine)
        'insert FDAT
        Dim fDatKopie As New SrcUnit(getDefaultFDATSrcUnit())
        Dim fDatObj As tFdat = getFdatParams(fDatKopie)
        fDatObj.point1 = suggLastValues.point1
        setFdatParas(fDatKopie, fDatObj)
        insertSrcUnit(fDatKopie)
        'insert PDAT
        Dim pdatKopie As New SrcUnit(getDefaultPDATSrcUnit())
        Dim pDatObj As tPdat = getPdatParams(pdatKopie)
        pDatObj.point = suggLastValues.ptpPara
        pDatObj.vel = suggLastValues.ptpVel
        setPdatParams(pdatKopie, pDatObj)
        insertSrcUnit(pdatKopie)

        Return suggLastValues
    End Function
    ''' <summary>
    ''' Same steps as handleNewPtp, but with an LDAT instead of a PDAT: CP_PARAMS "CPDAT1" becomes
    ''' "CPDAT2", and the default LDAT is written as "DECL LDAT LCPDAT2={VEL …" with VEL from the
    ''' CP_VEL suggestion, so "1" becomes "1.0".
    ''' </summary>
    Private Function handleNewLin(ByVal lastPointName As String) As tSuggLast
        Dim suggLastValues As tSuggLast = getSuggValues()
        incSuggValue(suggLastValues.point2)
        suggLastValues.point1 = suggLastValues.point2
        incSuggValue(suggLastValues.cpPara)
        'check and maybe insert Coord-SrcUnit
        Dim coordKopie As String = getCoordSrcUnitOfPoint(lastPointName)
        Dim coordObj As New CoordUnitKrc(coordKopie)
        coordObj.setPointName(suggLastValues.point1)
        insertSrcUnit(coordObj.mLine)
        'insert FDAT
        Dim fDatKopie As New SrcUnit(getDefaultFDATSrcUnit())
        Dim fDatObj As tFdat = getFdatParams(fDatKopie)
        fDatObj.point1 = suggLastValues.point1
        setFdatParas(fDatKopie, fDatObj)
        insertSrcUnit(fDatKopie)
        'insert LDat
        Dim ldatKopie As New SrcUnit(getDefaultLDATSrcUnit())
        Dim lDatObj As tLdat = getLdatParams(ldatKopie)
        lDatObj.point = suggLastValues.cpPara
        lDatObj.vel = suggLastValues.cpVel
        setLdatParams(ldatKopie, lDatObj)
        insertSrcUnit(ldatKopie)

        Return suggLastValues
    End Function
    ''' <summary>
    ''' A circle needs two points, so POINT2 is incremented twice: "P5" gives point1 "P6" and point2
    ''' "P7". Both new coordinate lines are copies of lastPointName's line under the two new names.
    ''' The FDAT carries both names, and one LDAT is made from CP_PARAMS.
    ''' </summary>
    Private Function handleNewCirc(ByVal lastPointName As String) As tSuggLast
        Dim suggLastValues As tSuggLast = getSuggValues()
        incSuggValue(suggLastValues.point2)
        suggLastValues.point1 = suggLastValues.point2
        incSuggValue(suggLastValues.point2)
        incSuggValue(suggLastValues.cpPara)
        'check and maybe insert Coord-SrcUnit
        Dim coordKopie As String = getCoordSrcUnitOfPoint(lastPointName)
        Dim coordObj As New CoordUnitKrc(coordKopie)
        coordObj.setPointName(suggLastValues.point1)
        insertSrcUnit(coordObj.mLine)
        'this second point maybe vanish
        coordKopie = getCoordSrcUnitOfPoint(lastPointName)
        Dim coordObj2 As New CoordUnitKrc(coordKopie)
        coordObj2.setPointName(suggLastValues.point2)
        insertSrcUnit(coordObj2.mLine)
        'insert FDAT
        Dim fDatKopie As New SrcUnit(getDefaultFDATSrcUnit())
        Dim fdatObj As tFdat = getFdatParams(fDatKopie)
        fdatObj.point1 = suggLastValues.point1
        fdatObj.point2 = suggLastValues.point2
        setFdatParas(fDatKopie, fdatObj)
        insertSrcUnit(fDatKopie)
        'insert LDat
        Dim ldatKopie As New SrcUnit(getDefaultLDATSrcUnit())
        Dim lDatObj As tLdat = getLdatParams(ldatKopie)
        lDatObj.point = suggLastValues.cpPara
        lDatObj.vel = suggLastValues.cpVel
        setLdatParams(ldatKopie, lDatObj)
        insertSrcUnit(ldatKopie)

        Return suggLastValues
    End Function
    ''' <summary>
    ''' Same as handleNewPtp, plus a WELD_ST line. The current START_SET name selects the line to
    ''' copy, for example "S1" finds "WELD_ST AS1". The name is then incremented to "S2", so the
    ''' copy is written as "DECL WELD_ST AS2={…" with the parameters of AS1.
    ''' </summary>
    Private Function handleNewPtpA20(ByVal lastPointName As String) As tSuggLast
        Dim suggLastValues As tSuggLast = getSuggValues()
        incSuggValue(suggLastValues.point2)
        suggLastValues.point1 = suggLastValues.point2
        incSuggValue(suggLastValues.ptpPara)
        'check and maybe insert Coord-SrcUnit
        Dim coordKopie As String = getCoordSrcUnitOfPoint(lastPointName)
        Dim coordObj As New CoordUnitKrc(coordKopie)
        coordObj.setPointName(suggLastValues.point1)
        insertSrcUnit(coordObj.mLine)
        'insert FDat
        Dim fDatKopie As New SrcUnit(getDefaultFDATSrcUnit())
        Dim fDatObj As tFdat = getFdatParams(fDatKopie)
        fDatObj.point1 = suggLastValues.point1
        setFdatParas(fDatKopie, fDatObj)
        insertSrcUnit(fDatKopie)
        'insert PDAT
        Dim pDatKopie As New SrcUnit(getDefaultPDATSrcUnit())
        Dim pDatObj As tPdat = getPdatParams(pDatKopie)
        pDatObj.point = suggLastValues.ptpPara
        pDatObj.vel = suggLastValues.ptpVel
        setPdatParams(pDatKopie, pDatObj)
        insertSrcUnit(pDatKopie)
        'insert WeldStUnit
        Dim weldStKopie As New SrcUnit(getLastWeldStUnit(suggLastValues.startSet))
        Dim weldStObj As tWeldDat = getWeldParas(weldStKopie)
        incSuggValue(suggLastValues.startSet)
        weldStObj.type = "ST"
        weldStObj.name = suggLastValues.startSet
        setWeldParas(weldStKopie, weldStObj)
        insertSrcUnit(weldStKopie)
        Return suggLastValues
    End Function
    ''' <summary>
    ''' LinA20 uses the CP_VEL suggestion and copies the WELD_ST line named by START_SET. LinA20Sw
    ''' copies the WELD_FI line named by WELD_SET, and LinA20Off the WELD_FI line named by END_SET;
    ''' both set vel to "2.0". In every case the copied line's name is incremented, for example
    ''' "W1_1" to "W1_2", and the copy keeps the type read from the source line, "ST" or "FI".
    ''' handleNewMovs routes only these three types here.
    ''' </summary>
    Private Function handleNewLinA20(ByVal lastPointName As String, ByVal aMovType As MovUnitKrc.movTypes) As tSuggLast
        Dim suggLastValues As tSuggLast = getSuggValues()
        incSuggValue(suggLastValues.point2)
        suggLastValues.point1 = suggLastValues.point2
        incSuggValue(suggLastValues.cpPara)
        'check and maybe insert Coord-SrcUnit
        Dim coordKopie As String = getCoordSrcUnitOfPoint(lastPointName)
        Dim coordObj As New CoordUnitKrc(coordKopie)
        coordObj.setPointName(suggLastValues.point1)
        insertSrcUnit(coordObj.mLine)
        'insert FDat
        Dim fDatKopie As New SrcUnit(getDefaultFDATSrcUnit())
        Dim fDatObj As tFdat = getFdatParams(fDatKopie)
        fDatObj.point1 = suggLastValues.point1
        setFdatParas(fDatKopie, fDatObj)
        insertSrcUnit(fDatKopie)
        'insert LDat
        Dim ldatKopie As New SrcUnit(getDefaultLDATSrcUnit())
        Dim lDatObj As tLdat = getLdatParams(ldatKopie)
        lDatObj.point = suggLastValues.cpPara
        If aMovType = MovUnitKrc.movTypes.LinA20 Then
            lDatObj.vel = suggLastValues.cpVel
        Else
            lDatObj.vel = "2.0" 'spalt oder schweissen
        End If
        setLdatParams(ldatKopie, lDatObj)
        insertSrcUnit(ldatKopie)
        'insert weldUnit
        Dim weldKopie As SrcUnit = Nothing
        Dim weldObj As New tWeldDat
        If aMovType = MovUnitKrc.movTypes.LinA20 Then
            weldKopie = New SrcUnit(getLastWeldStUnit(suggLastValues.startSet))
            weldObj = getWeldParas(weldKopie)
            incSuggValue(suggLastValues.startSet)
            weldObj.name = suggLastValues.startSet
        ElseIf aMovType = MovUnitKrc.movTypes.LinA20Sw Then
            weldKopie = New SrcUnit(getLastWeldFiUnit(suggLastValues.weldSet))
            weldObj = getWeldParas(weldKopie)
            incSuggValue(suggLastValues.weldSet)
            weldObj.name = suggLastValues.weldSet
        ElseIf aMovType = MovUnitKrc.movTypes.LinA20Off Then
            weldKopie = New SrcUnit(getLastWeldFiUnit(suggLastValues.endSet))
            weldObj = getWeldParas(weldKopie)
            incSuggValue(suggLastValues.endSet)
            weldObj.name = suggLastValues.endSet
        End If
        setWeldParas(weldKopie, weldObj)
        insertSrcUnit(weldKopie)

        Return suggLastValues
    End Function
    ''' <summary>
    ''' Combines handleNewCirc's two-point naming, for example "P5" giving "P6" and "P7", with the
    ''' weld-line choice of handleNewLinA20: CircA20 copies a WELD_ST line with the CP_VEL
    ''' suggestion, while CircA20Sw and CircA20Off copy WELD_FI lines from WELD_SET or END_SET with
    ''' vel "2.0".
    ''' </summary>
    Private Function handleNewCircA20(ByVal lastPointName As String, ByVal aMovType As MovUnitKrc.movTypes) As tSuggLast
        Dim suggLastValues As tSuggLast = getSuggValues()
        incSuggValue(suggLastValues.point2)
        suggLastValues.point1 = suggLastValues.point2
        incSuggValue(suggLastValues.point2)
        incSuggValue(suggLastValues.cpPara)
        'check and maybe insert Coord-SrcUnit
        Dim coordKopie As String = getCoordSrcUnitOfPoint(lastPointName)
        Dim coordObj As New CoordUnitKrc(coordKopie)
        coordObj.setPointName(suggLastValues.point1)
        insertSrcUnit(coordObj.mLine)
        'this second point may vanish
        coordKopie = getCoordSrcUnitOfPoint(lastPointName)
        Dim coordObj2 As New CoordUnitKrc(coordKopie)
        coordObj2.setPointName(suggLastValues.point2)
        insertSrcUnit(coordObj2.mLine)
        'insert fdat
        Dim fDatKopie As New SrcUnit(getDefaultFDATSrcUnit())
        Dim fDatObj As tFdat = getFdatParams(fDatKopie)
        fDatObj.point1 = suggLastValues.point1
        fDatObj.point2 = suggLastValues.point2
        setFdatParas(fDatKopie, fDatObj)
        insertSrcUnit(fDatKopie)
        'insert ldat
        Dim ldatKopie As New SrcUnit(getDefaultLDATSrcUnit())
        Dim ldatObj As tLdat = getLdatParams(ldatKopie)
        ldatObj.point = suggLastValues.cpPara
        If aMovType = MovUnitKrc.movTypes.CircA20 Then
            ldatObj.vel = suggLastValues.cpVel
        Else
            ldatObj.vel = "2.0" 'fuer Schweissen oder spalt-tasten
        End If
        setLdatParams(ldatKopie, ldatObj)
        insertSrcUnit(ldatKopie)
        'insert welding or spalt Unit
        Dim weldKopie As SrcUnit = Nothing
        Dim weldObj As tWeldDat
        If aMovType = MovUnitKrc.movTypes.CircA20 Then
            weldKopie = New SrcUnit(getLastWeldStUnit(suggLastValues.startSet))
            weldObj = getWeldParas(weldKopie)
            incSuggValue(suggLastValues.startSet)
            weldObj.name = suggLastValues.startSet
        ElseIf aMovType = MovUnitKrc.movTypes.CircA20Sw Then
            weldKopie = New SrcUnit(getLastWeldFiUnit(suggLastValues.weldSet))
            weldObj = getWeldParas(weldKopie)
            incSuggValue(suggLastValues.weldSet)
            weldObj.name = suggLastValues.weldSet
        ElseIf aMovType = MovUnitKrc.movTypes.CircA20Off Then
            weldKopie = New SrcUnit(getLastWeldFiUnit(suggLastValues.endSet))
            weldObj = getWeldParas(weldKopie)
            incSuggValue(suggLastValues.endSet)
            weldObj.name = suggLastValues.endSet
        End If
        setWeldParas(weldKopie, weldObj)
        insertSrcUnit(weldKopie)

        Return suggLastValues
    End Function
    ''' <summary>
    ''' No coordinate line is made here.
    ''' </summary>
    Private Function handleNewSpline() As tSuggLast
        ' The FDAT is named after the incremented SPL_NAME, for example "S0" to "S1", which gives
        ' "DECL FDAT FS1=…", and the LDAT after the incremented CP_PARAMS. POINT1 and POINT2 stay
        ' unchanged.
        Dim suggLastValues As tSuggLast = getSuggValues()
        incSuggValue(suggLastValues.splName)
        incSuggValue(suggLastValues.cpPara)
        'insert FDAT
        Dim fDatKopie As New SrcUnit(getDefaultFDATSrcUnit())
        Dim fDatObj As tFdat = getFdatParams(fDatKopie)
        fDatObj.point1 = suggLastValues.splName
        setFdatParas(fDatKopie, fDatObj)
        insertSrcUnit(fDatKopie)
        'insert LDat
        Dim ldatKopie As New SrcUnit(getDefaultLDATSrcUnit())
        Dim lDatObj As tLdat = getLdatParams(ldatKopie)
        lDatObj.point = suggLastValues.cpPara 'p3
        lDatObj.vel = suggLastValues.cpVel
        setLdatParams(ldatKopie, lDatObj)
        insertSrcUnit(ldatKopie)
        Return suggLastValues
    End Function
    ''' <summary>
    ''' Adds a renamed coordinate line and an FDAT for the next POINT2 name, and makes no PDAT or
    ''' LDAT, so CP_PARAMS and PTP_PARAMS are written back unchanged.
    ''' </summary>
    Private Function handleNewSpl(ByVal lastPointName As String) As tSuggLast
        Dim suggLastValues As tSuggLast = getSuggValues()
        incSuggValue(suggLastValues.point2)
        suggLastValues.point1 = suggLastValues.point2
        'insert Coord-SrcUnit
        Dim coordKopie As String = getCoordSrcUnitOfPoint(lastPointName)
        Dim coordObj As New CoordUnitKrc(coordKopie)
        coordObj.setPointName(suggLastValues.point1)
        insertSrcUnit(coordObj.mLine)
        'insert FDat
        Dim fDatKopie As New SrcUnit(getDefaultFDATSrcUnit())
        Dim fDatObj As tFdat = getFdatParams(fDatKopie)
        fDatObj.point1 = suggLastValues.point1
        setFdatParas(fDatKopie, fDatObj)
        insertSrcUnit(fDatKopie)
        Return suggLastValues
    End Function
    ''' <summary>
    ''' Same lines as handleNewSpl: one coordinate line and one FDAT under the incremented point
    ''' name.
    ''' </summary>
    Private Function handleNewSlin(ByVal lastPointName As String) As tSuggLast
        Dim suggLastValues As tSuggLast = getSuggValues()
        incSuggValue(suggLastValues.point2)
        suggLastValues.point1 = suggLastValues.point2
        'insert Coord-SrcUnit
        Dim coordKopie As String = getCoordSrcUnitOfPoint(lastPointName)
        Dim coordObj As New CoordUnitKrc(coordKopie)
        coordObj.setPointName(suggLastValues.point1)
        insertSrcUnit(coordObj.mLine)
        'insert FDat
        Dim fDatKopie As New SrcUnit(getDefaultFDATSrcUnit())
        Dim fDatObj As tFdat = getFdatParams(fDatKopie)
        fDatObj.point1 = suggLastValues.point1
        setFdatParas(fDatKopie, fDatObj)
        insertSrcUnit(fDatKopie)
        Return suggLastValues
    End Function
    ''' <summary>
    ''' Like handleNewCirc without the LDAT: two coordinate copies named after two successive
    ''' increments of POINT2, and one FDAT that names both points.
    ''' </summary>
    Private Function handleNewScirc(ByVal lastPointName As String) As tSuggLast
        Dim suggLastValues As tSuggLast = getSuggValues()
        incSuggValue(suggLastValues.point2)
        suggLastValues.point1 = suggLastValues.point2
        incSuggValue(suggLastValues.point2)
        'insert Coord-SrcUnit fuer center
        Dim coordKopie As String = getCoordSrcUnitOfPoint(lastPointName)
        Dim coordObj As New CoordUnitKrc(coordKopie)
        coordObj.setPointName(suggLastValues.point1)
        insertSrcUnit(coordObj.mLine)
        'insert Coord-SrcUnit fuer 2nd point
        coordKopie = getCoordSrcUnitOfPoint(lastPointName)
        Dim coordObj2 As New CoordUnitKrc(coordKopie)
        coordObj2.setPointName(suggLastValues.point2)
        insertSrcUnit(coordObj2.mLine)
        'insert FDat
        Dim fDatKopie As New SrcUnit(getDefaultFDATSrcUnit())
        Dim fDatObj As tFdat = getFdatParams(fDatKopie)
        fDatObj.point1 = suggLastValues.point1
        fDatObj.point2 = suggLastValues.point2
        setFdatParas(fDatKopie, fDatObj)
        insertSrcUnit(fDatKopie)
        Return suggLastValues
    End Function
    ''' <summary>
    ''' Dispatches by motion type. Whatever the branch returns is written back into LAST_BASIS and
    ''' LAST_A20 by setSuggValues, so the next call starts from the names just used. Example: two
    ''' PTP calls in a row produce P2 and then P3.
    ''' </summary>
    Public Function handleNewMovs(ByVal aMovType As MovUnitKrc.movTypes, _
                                  ByVal lastPointName As String) As tSuggLast
        Dim suggLastValues As New tSuggLast
        Select Case aMovType
            Case MovUnitKrc.movTypes.Ptp
                suggLastValues = handleNewPtp(lastPointName)
            Case MovUnitKrc.movTypes.Lin
                suggLastValues = handleNewLin(lastPointName)
            Case MovUnitKrc.movTypes.Circ
                suggLastValues = handleNewCirc(lastPointName)
            Case MovUnitKrc.movTypes.PtpA20
                suggLastValues = handleNewPtpA20(lastPointName)
            Case MovUnitKrc.movTypes.LinA20, MovUnitKrc.movTypes.LinA20Sw, MovUnitKrc.movTypes.LinA20Off
                suggLastValues = handleNewLinA20(lastPointName, aMovType)
            Case MovUnitKrc.movTypes.CircA20, MovUnitKrc.movTypes.CircA20Sw, MovUnitKrc.movTypes.CircA20Off
                suggLastValues = handleNewCircA20(lastPointName, aMovType)
            Case MovUnitKrc.movTypes.Spline
                suggLastValues = handleNewSpline()
            Case MovUnitKrc.movTypes.Spl
                suggLastValues = handleNewSpl(lastPointName)
            Case MovUnitKrc.movTypes.Slin
                suggLastValues = handleNewSlin(lastPointName)
            Case MovUnitKrc.movTypes.Scirc
                suggLastValues = handleNewScirc(lastPointName)
        End Select
        setSuggValues(suggLastValues)
        Return suggLastValues
    End Function
    Public Function getCoordSrcUnitOfPoint(ByVal aPoint As String) As String
        ' "x*" allows zero or more x between the keyword and the name, so "P44" matches both "pos
        ' p44" and "pos xp44". The \b at the end keeps "P4" from matching an "XP44" line; the first
        ' matching line in mLines wins. Returns Nothing when no line matches.
        Dim aRegEx As New System.Text.RegularExpressions.Regex("(axis|pos) x*" & aPoint.ToLower & "\b")
        For Each aLine As String In mLines
            If aRegEx.IsMatch(aLine.ToLower) Then
                Return aLine
            End If
        Next
        Return Nothing
    End Function
    ''' <summary>
    ''' Reading has a side effect: when no LAST_BASIS line exists, a default one is built, inserted
    ''' before the last line and returned, so later calls find it. The match is case-sensitive and
    ''' not anchored to the start of the line.
    ''' </summary>
    Public Function getLastBasisUnit() As String
        Dim aRegEx As New System.Text.RegularExpressions.Regex("DECL BASIS_SUGG_T LAST_BASIS")
        For Each aLine As String In mLines
            If aRegEx.IsMatch(aLine) Then
                Return aLine
            End If
        Next
        ' Each value is padded with spaces to 24 characters inside its quotes, the same layout
        ' setLastBasisValues writes.
        Dim newLine As String = "DECL BASIS_SUGG_T LAST_BASIS={POINT1[] ""P1                      "",POINT2[] ""P1                      "",CP_PARAMS[] ""CPDAT1                  "",PTP_PARAMS[] ""PDAT4                   "",CONT[] ""                        "",CP_VEL[] ""1                       "",PTP_VEL[] ""100                     "",SYNC_PARAMS[] ""SYNCDAT                 "",SPL_NAME[] ""S0                      ""}"
        insertSrcUnit(newLine)
        Return newLine
    End Function
    ''' <summary>
    ''' Like getLastBasisUnit, for LAST_A20: it creates and inserts a default line when none exists,
    ''' so it never returns Nothing.
    ''' </summary>
    Public Function getLastA20Unit() As String
        Dim aRegEx As New System.Text.RegularExpressions.Regex("DECL A20_SUGG_T LAST_A20")
        For Each aLine As String In mLines
            If aRegEx.IsMatch(aLine) Then
                Return aLine
            End If
        Next
        Dim newLine As String = "DECL A20_SUGG_T LAST_A20={WELD_MODE[] ""MM                      "",WELD_SET[] ""W1_1                    "",START_SET[] ""S1                      "",END_SET[] ""E1                      "",COMMENT[] ""comment                 "",PRG_NO[] ""1                       ""}"
        insertSrcUnit(newLine)
        Return newLine
    End Function
    ''' <summary>
    ''' Starts at the first quote at or after i and collects characters up to the next quote or
    ''' space, so the padding is dropped: POINT1[] "P1" followed by 22 spaces gives "P1". An
    ''' all-space value such as CONT[] gives "". A value containing a space is cut at that space.
    ''' </summary>
    Public Function getNextString(ByRef i As Integer, ByVal aRow As String) As String
        Dim ausgabe As String = ""
        Dim pos As Integer
        For pos = aRow.IndexOf("""", i) + 1 To aRow.Length - 1
            If """ ".Contains(aRow(pos)) Then
                Exit For
            End If
            ausgabe &= aRow(pos)
        Next
        Return ausgabe
    End Function
    ''' <summary>
    ''' Rebuilds the whole LAST_A20 line from the six fields, each padded with spaces to 24
    ''' characters: "S2" is written as "S2" plus 22 spaces. Each field must be non-Nothing and at
    ''' most 24 characters long, because the padding is taken with Substring(0, 24 - Length).
    ''' </summary>
    Public Sub setLastA20Values(ByVal suggLastA20 As tSuggLast)
        Dim spaceLine As String = "                        "
        Dim keyWords() As String = {"WELD_MODE[]", "WELD_SET[]", "START_SET[]", "END_SET[]", "COMMENT[]", "PRG_NO[]"}
        Dim a20Row As String = getLastA20Unit()
        If TypeOf a20Row Is String Then
            'fill up values to 24 length
            a20Row = "DECL A20_SUGG_T LAST_A20={" & keyWords(0) & " """ & _
                        suggLastA20.weldMode & _
                        spaceLine.Substring(0, 24 - suggLastA20.weldMode.Length) & """," & _
                        keyWords(1) & " """ & _
                        suggLastA20.weldSet & _
                        spaceLine.Substring(0, 24 - suggLastA20.weldSet.Length) & """," & _
                        keyWords(2) & " """ & _
                        suggLastA20.startSet & _
                        spaceLine.Substring(0, 24 - suggLastA20.startSet.Length) & """," & _
                        keyWords(3) & " """ & _
                        suggLastA20.endSet & _
                        spaceLine.Substring(0, 24 - suggLastA20.endSet.Length) & """," & _
                        keyWords(4) & " """ & _
                        suggLastA20.comment & _
                        spaceLine.Substring(0, 24 - suggLastA20.comment.Length) & """," & _
                        keyWords(5) & " """ & _
                        suggLastA20.prog & _
                        spaceLine.Substring(0, 24 - suggLastA20.prog.Length) & """}"
            ' getLastA20Unit is called again to find the current line text by value; the line
            ' exists because the earlier call created it if it was missing.
            mLines(mLines.IndexOf(getLastA20Unit())) = a20Row
        End If
    End Sub
    ''' <summary>
    ''' Fills one structure from both suggestion lines; either line is created with its defaults if
    ''' it is missing.
    ''' </summary>
    Public Function getSuggValues() As tSuggLast
        Dim ausgabe As New tSuggLast
        getLastBasisValues(ausgabe)
        getLastA20Values(ausgabe)
        Return ausgabe
    End Function
    ''' <summary>
    ''' Writes both suggestion lines back from one structure; every field read by the two setters
    ''' must be set, or the padding step fails.
    ''' </summary>
    Public Sub setSuggValues(ByVal suggLastValue As tSuggLast)
        setLastBasisValues(suggLastValue)
        setLastA20Values(suggLastValue)
    End Sub
    ''' <summary>
    ''' Finds each keyword by IndexOf and reads the quoted value after it. A keyword that is not
    ''' found leaves its field unchanged, which for a new structure means Nothing.
    ''' </summary>
    Public Sub getLastA20Values(ByRef suggLastA20 As tSuggLast)
        Dim keyWords() As String = {"WELD_MODE[]", "WELD_SET[]", "START_SET[]", "END_SET[]", "COMMENT[]", "PRG_NO[]"}
        Dim a20Row As String = getLastA20Unit()
        If TypeOf a20Row Is String Then
            Dim aPos As Integer = a20Row.IndexOf(keyWords(0))
            If aPos > 0 Then
                suggLastA20.weldMode = getNextString(aPos + keyWords(0).Length, a20Row)
            End If
            aPos = a20Row.IndexOf(keyWords(1))
            If aPos > 0 Then
                suggLastA20.weldSet = getNextString(aPos + keyWords(1).Length, a20Row)
            End If
            aPos = a20Row.IndexOf(keyWords(2))
            If aPos > 0 Then
                suggLastA20.startSet = getNextString(aPos + keyWords(2).Length, a20Row)
            End If
            aPos = a20Row.IndexOf(keyWords(3))
            If aPos > 0 Then
                suggLastA20.endSet = getNextString(aPos + keyWords(3).Length, a20Row)
            End If
            aPos = a20Row.IndexOf(keyWords(4))
            If aPos > 0 Then
                suggLastA20.comment = getNextString(aPos + keyWords(4).Length, a20Row)
            End If
            aPos = a20Row.IndexOf(keyWords(5))
            If aPos > 0 Then
                suggLastA20.prog = getNextString(aPos + keyWords(5).Length, a20Row)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Same rebuild and replace as setLastA20Values, for the nine LAST_BASIS fields, in the order
    ''' getLastBasisValues reads them; each value is padded to 24 characters.
    ''' </summary>
    Public Sub setLastBasisValues(ByVal suggLastBasis As tSuggLast)
        Dim spaceLine As String = "                        "
        Dim keyWords() As String = {"POINT1[]", "POINT2[]", "CP_PARAMS[]", "PTP_PARAMS[]", "CONT[]", "CP_VEL[]", _
                                    "PTP_VEL[]", "SYNC_PARAMS[]", "SPL_NAME[]"}
        Dim basisRow As String = getLastBasisUnit()
        If TypeOf basisRow Is String Then
            'fill up values to 24 length
            basisRow = "DECL BASIS_SUGG_T LAST_BASIS={" & keyWords(0) & " """ & _
                        suggLastBasis.point1 & _
                        spaceLine.Substring(0, 24 - suggLastBasis.point1.Length) & """," & _
                        keyWords(1) & " """ & _
                        suggLastBasis.point2 & _
                        spaceLine.Substring(0, 24 - suggLastBasis.point2.Length) & """," & _
                        keyWords(2) & " """ & _
                        suggLastBasis.cpPara & _
                        spaceLine.Substring(0, 24 - suggLastBasis.cpPara.Length) & """," & _
                        keyWords(3) & " """ & _
                        suggLastBasis.ptpPara & _
                        spaceLine.Substring(0, 24 - suggLastBasis.ptpPara.Length) & """," & _
                        keyWords(4) & " """ & _
                        suggLastBasis.cont & _
                        spaceLine.Substring(0, 24 - suggLastBasis.cont.Length) & """," & _
                        keyWords(5) & " """ & _
                        suggLastBasis.cpVel & _
                        spaceLine.Substring(0, 24 - suggLastBasis.cpVel.Length) & """," & _
                        keyWords(6) & " """ & _
                        suggLastBasis.ptpVel & _
                        spaceLine.Substring(0, 24 - suggLastBasis.ptpVel.Length) & """," & _
                        keyWords(7) & " """ & _
                        suggLastBasis.syncPara & _
                        spaceLine.Substring(0, 24 - suggLastBasis.syncPara.Length) & """," & _
                        keyWords(8) & " """ & _
                        suggLastBasis.splName & _
                        spaceLine.Substring(0, 24 - suggLastBasis.splName.Length) & """}"
            mLines(mLines.IndexOf(getLastBasisUnit())) = basisRow
        End If
    End Sub
    ''' <summary>
    ''' Same keyword-and-quote reading as getLastA20Values, for the nine LAST_BASIS fields.
    ''' </summary>
    Public Sub getLastBasisValues(ByRef suggLastBasis As tSuggLast)
        Dim keyWords() As String = {"POINT1[]", "POINT2[]", "CP_PARAMS[]", "PTP_PARAMS[]", "CONT[]", "CP_VEL[]", _
                                    "PTP_VEL[]", "SYNC_PARAMS[]", "SPL_NAME[]"}
        Dim basisRow As String = getLastBasisUnit()
        If TypeOf basisRow Is String Then
            Dim aPos As Integer = basisRow.IndexOf(keyWords(0))
            If aPos > 0 Then
                suggLastBasis.point1 = getNextString(aPos + keyWords(0).Length, basisRow)
            End If
            aPos = basisRow.IndexOf(keyWords(1))
            If aPos > 0 Then
                suggLastBasis.point2 = getNextString(aPos + keyWords(1).Length, basisRow)
            End If
            aPos = basisRow.IndexOf(keyWords(2))
            If aPos > 0 Then
                suggLastBasis.cpPara = getNextString(aPos + keyWords(2).Length, basisRow)
            End If
            aPos = basisRow.IndexOf(keyWords(3))
            If aPos > 0 Then
                suggLastBasis.ptpPara = getNextString(aPos + keyWords(3).Length, basisRow)
            End If
            aPos = basisRow.IndexOf(keyWords(4))
            If aPos > 0 Then
                suggLastBasis.cont = getNextString(aPos + keyWords(4).Length, basisRow)
            End If
            aPos = basisRow.IndexOf(keyWords(5))
            If aPos > 0 Then
                suggLastBasis.cpVel = getNextString(aPos + keyWords(5).Length, basisRow)
            End If
            aPos = basisRow.IndexOf(keyWords(6))
            If aPos > 0 Then
                suggLastBasis.ptpVel = getNextString(aPos + keyWords(6).Length, basisRow)
            End If
            aPos = basisRow.IndexOf(keyWords(7))
            If aPos > 0 Then
                suggLastBasis.syncPara = getNextString(aPos + keyWords(7).Length, basisRow)
            End If
            aPos = basisRow.IndexOf(keyWords(8))
            If aPos > 0 Then
                suggLastBasis.splName = getNextString(aPos + keyWords(8).Length, basisRow)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Unlike the basis and A20 lookups, this one does not create a missing line; it returns
    ''' Nothing instead.
    ''' </summary>
    Public Function getTmSuggUnit() As String
        Dim aRegEx As New System.Text.RegularExpressions.Regex("DECL TM_SUGG_T LAST_TQM")
        For Each aLine As String In mLines
            If aRegEx.IsMatch(aLine) Then
                Return aLine
            End If
        Next
        Return Nothing
    End Function
    ''' <summary>
    ''' Skips 12 characters and takes the first run of digits after that. In "DECL TM_SUGG_T
    ''' LAST_TQM={TM_ID[] "TM3 …"}" the first digits are those of "TM3", so the result is 3. Returns
    ''' -1 when the line is missing or contains no digits.
    ''' </summary>
    Public Function getSuggTmNo() As Integer
        Dim digits As String = "0123456789"
        Dim row As String = getTmSuggUnit()
        Dim digitZeile As String = ""
        Dim maxTm As Integer = -1
        If TypeOf row Is String Then
            Dim pos As Integer = 0
            If pos >= 0 Then
                pos += 12
                For pos = pos To row.Length - 1
                    If digits.Contains(row(pos)) Then
                        Exit For
                    End If
                Next
                For pos = pos To row.Length - 1
                    If Not digits.Contains(row(pos)) Then
                        Exit For
                    End If
                    digitZeile &= row(pos)
                Next
            End If
            If digitZeile.Length > 0 Then
                maxTm = CInt(digitZeile)
            End If
        End If
        Return maxTm
    End Function
    ''' <summary>
    ''' "DECL TQM_TQDAT_T TM" is 19 characters long, so index 19 is the first character after "TM"
    ''' when the line starts with the keyword; "DECL TQM_TQDAT_T TM7={…}" gives 7. Returns the
    ''' highest number found, or -1 when there are none. A matching line must have digits there,
    ''' because CDbl("") throws.
    ''' </summary>
    Public Function getMaxTm() As Integer
        Dim digits As String = "0123456789"
        Dim maxTm As Integer = -1
        Dim aRegEx As New System.Text.RegularExpressions.Regex("DECL TQM_TQDAT_T TM")
        Dim mStr As String = ""
        For Each aLine As String In mLines
            If aRegEx.IsMatch(aLine) Then
                Dim pos As Integer = 19
                mStr = ""
                For pos = pos To aLine.Length - 1
                    If Not digits.Contains(aLine(pos)) Then
                        Exit For
                    End If
                    mStr &= aLine(pos)
                Next
                If CDbl(mStr) > maxTm Then
                    maxTm = CInt(mStr)
                End If
            End If
        Next
        Return maxTm
    End Function
    ''' <summary>
    ''' Pads the text with spaces until it is 59 characters long, then closes the quote and brace.
    ''' The line is inserted only when no LAST_TQM line exists; an existing line is left unchanged
    ''' and the built text is discarded.
    ''' </summary>
    Public Sub setSuggTmLine(ByVal tmNo As Integer)
        Dim suggLine As String = "DECL TM_SUGG_T LAST_TQM={TM_ID[] ""TM" & tmNo.ToString
        Do Until suggLine.Length >= 59
            suggLine &= " "
        Loop
        suggLine &= """}"
        Dim suggUnit As String = getTmSuggUnit()
        If Not TypeOf suggUnit Is String Then
            insertSrcUnit(suggLine)
        End If
    End Sub
    ''' <summary>
    ''' The new number is one more than the highest existing TM, or 1 when there is none, and a
    ''' message box shows when that maximum differs from the suggestion line. The new declaration
    ''' takes everything from the first "=" of tm0 onward: "DECL TQM_TQDAT_T TM0={…}" becomes "DECL
    ''' TQM_TQDAT_T TM5={…}" when TM4 is the highest. Without an "=" after index 0 nothing is
    ''' inserted, but the number is still returned and passed to setSuggTmLine.
    ''' </summary>
    Public Function createTqmLines(ByVal tm0 As String) As Integer
        Dim maxTm As Integer = getMaxTm()
        Dim suggTmNo As Integer = getSuggTmNo()
        If maxTm <> suggTmNo Then
            MsgBox("ungleich maxTm:" & maxTm & " suggTm:" & suggTmNo)
        End If
        If maxTm = -1 Then
            maxTm = 1
        Else
            maxTm += 1
        End If
        Dim aTmString As String = "DECL TQM_TQDAT_T TM" & maxTm.ToString
        Dim pos As Integer = tm0.IndexOf("=")
        If pos > 0 Then
            aTmString &= tm0.Substring(pos)
            insertSrcUnit(aTmString)
        End If
        setSuggTmLine(maxTm)
        Return maxTm
    End Function
    Public Function getDefaultCoordSrcUnit() As SrcUnit
        ' A new SrcUnit is built on each call, so callers can change it without affecting later
        ' calls.
        Dim ausgabe As New SrcUnit("DECL E6POS XP44={X 465.531494,Y -528.147522,Z 824.931885,A 8.78402424,B 86.3634872,C 99.8778305,S 2,T 34,E1 0.0,E2 0.0,E3 0.0,E4 0.0,E5 0.0,E6 0.0}")
        Return ausgabe
    End Function
    ''' <summary>
    ''' Template copied by the handleNew* methods: it is parsed with getPdatParams and written back
    ''' with a new name and velocity, so it must stay in the form that parser reads.
    ''' </summary>
    Public Function getDefaultPDATSrcUnit() As String
        Return "DECL PDAT PPDAT4={VEL 100.0,ACC 100.0,APO_DIST 100.0}"
    End Function
    ''' <summary>
    ''' LDAT template with every key in the order getLdatParams expects; the handleNew* methods keep
    ''' all its values except the name and velocity.
    ''' </summary>
    Public Function getDefaultLDATSrcUnit() As String
        Return "DECL LDAT LCPDAT23={VEL 2.0,ACC 100.0,APO_DIST 200.0,APO_FAC 50.0,ORI_TYP #CONSTANT,CIRC_TYP #BASE,JERK_FAC 50.0}"
    End Function
    ''' <summary>
    ''' FDAT template that includes POINT2 and TQ_STATE, so parsing it fills every tFdat field
    ''' before the new point names are set.
    ''' </summary>
    Public Function getDefaultFDATSrcUnit() As String
        Return "DECL FDAT FP43={TOOL_NO 1,BASE_NO 1,IPO_FRAME #TCP,POINT2[] "" "",TQ_STATE FALSE}"
    End Function
    ''' <summary>
    ''' WELD_FI template in the layout getWeldParas reads: M prefix, PRG_NO first, the other keys
    ''' found by name.
    ''' </summary>
    Public Function getDefaultWeldFi() As String
        Return "DECL WELD_FI MW8_56={PRG_NO 1,VELOCITY 0.600000024,WEAVFIG_MECH 1,WEAVLEN_MECH 4.0,WEAVAMP_MECH 1.5,WEAVANG_MECH 0.0,END_TIME 0.0149999997}"
    End Function
    ''' <summary>
    ''' WELD_ST template with the A prefix and START_TIME, which getWeldParas reads only for type
    ''' "ST".
    ''' </summary>
    Public Function getDefaultWeldSt() As String
        Return "DECL WELD_ST AS11={PRG_NO 1,VELOCITY 0.600000024,START_TIME 0.0120000001,WEAVFIG_MECH 0,WEAVLEN_MECH 4.0,WEAVAMP_MECH 1.5,WEAVANG_MECH 0.0,END_TIME 0.0}"
    End Function
    ''' <summary>
    ''' Inserts at Count - 1, just before the current last line: with 10 lines the new one becomes
    ''' index 9, and the old last line moves to index 10. Repeated inserts therefore keep their call
    ''' order and all stay above the final line. The list must hold at least one line, or Insert
    ''' gets index -1 and throws.
    ''' </summary>
    Public Sub insertSrcUnit(ByVal aLine As String)
        Me.mLines.Insert(mLines.Count - 1, aLine)
    End Sub
    Public Sub insertSrcUnit(ByVal aUnit As SrcUnit)
        ' Inserts the unit's mStartLine text; only that line is added.
        insertSrcUnit(aUnit.mStartLine)
    End Sub
    Public Sub insertSrcUnits(ByVal aLines As List(Of String))
        ' Inserts the whole block before the last line, keeping its order, with the same one-line
        ' minimum as insertSrcUnit.
        Me.mLines.InsertRange(mLines.Count - 1, aLines)
    End Sub
    ''' <summary>
    ''' Inserts aComment as given at index 2 only when no line already starts with "&amp;COMMENT".
    ''' The test is case-sensitive and does not allow leading spaces, and the list needs at least
    ''' two lines.
    ''' </summary>
    Public Sub setComment(ByVal aComment As String)
        Dim commentOK As Boolean = False
        For Each aLine As String In mLines
            If aLine.StartsWith("&COMMENT") Then
                commentOK = True
                Exit For
            End If
        Next
        If Not commentOK Then
            mLines.Insert(2, aComment)
        End If
    End Sub
    Public Sub SaveAsDatFile(ByVal aFileName As String)
        Dim datFilenameLong As String = ""
        ' The .dat beside aFileName, in the case it has: "Prog2.src" gives "Prog2.dat", whose
        ' DEFDAT line takes the name Prog2. mdatFilenameLong is not changed, so save still writes
        ' to the loaded path.
        datFilenameLong = System.IO.Path.ChangeExtension(aFileName, ".dat")
        Dim lNewName As String = System.IO.Path.GetFileNameWithoutExtension(aFileName)
        Dim lRenamed As Boolean = False
        ' Overwrites any existing file (append is False) and uses the same Encoding.Default as
        ' save.
        Dim sw As New System.IO.StreamWriter(datFilenameLong, False, System.Text.Encoding.Default)
        For Each aLine As String In mLines
            ' Only the first DEFDAT line is renamed. Its second space-separated token is taken as
            ' the old name and replaced in that line: "DEFDAT  Prog1 PUBLIC" becomes "DEFDAT
            ' Prog2 PUBLIC". Replace changes every occurrence of that token within the line.
            If Not lRenamed AndAlso aLine.Trim.StartsWith("DEFDAT ") Then
                lRenamed = True
                sw.WriteLine(aLine.Replace(aLine.Split(" ".ToCharArray, StringSplitOptions.RemoveEmptyEntries)(1), lNewName))
            Else
                sw.WriteLine(aLine)
            End If
        Next
        sw.Close()
    End Sub
    ''' <summary>
    ''' Writes mLines back to the path loaded in the constructor, replacing the file's content with
    ''' the in-memory edits.
    ''' </summary>
    Public Sub save()
        Dim sw As New System.IO.StreamWriter(mdatFilenameLong, False, System.Text.Encoding.Default)
        For Each aLine As String In mLines
            sw.WriteLine(aLine)
        Next
        sw.Close()
    End Sub
End Class
