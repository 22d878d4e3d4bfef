''' <summary>
''' Loads a user technology ini file into a tree of main groups, each holding subgroups, each
''' holding an ordered list of parameters with name/value options, and uses that tree to check and
''' render user call lines. The constructor runs the overridable Init, so a subclass's parser fills
''' mHauptGruppen before any other member is used. getUserParas2 splits a call line into nine
''' strings, and createResult2 turns such a list back into quoted name=number text by looking up the
''' group, the subgroup and the subgroup's first seven parameters. parsePara, with the private
''' scanners behind it, serves both ini layouts.
''' </summary>
Public Class UserIniFileF
    Public mUserIniFilename As String
    ''' <summary>
    ''' Main groups in file order; Init clears it before parsing, and the lookups below search it
    ''' linearly by the number string.
    ''' </summary>
    Public mHauptGruppen As New List(Of UserHauptGrF)

    Public Sub New(ByVal aUserIniFilename As String)
        mUserIniFilename = aUserIniFilename
        ' Init is Overridable, so for a UserIniFileF2 this call runs the derived parser; a missing
        ' file surfaces here as the FileStream exception.
        Init()
    End Sub

    ''' <summary>
    ''' Returns the text between the first two double quotes, e.g. NAME="Abc" gives Abc; with no
    ''' quote it returns an empty string, and with a single quote it returns everything after it.
    ''' </summary>
    Private Function getString(ByVal aRow As String) As String
        Dim aString As New System.Text.StringBuilder(50)
        Dim i As Integer = 0
        For i = 0 To aRow.Length - 1
            If aRow.Chars(i) = """" Then
                Exit For
            End If
        Next
        ' Skips the opening quote; when none was found i is already past the end, so the second
        ' loop does not run.
        i += 1
        For i = i To aRow.Length - 1
            If aRow.Chars(i) = """" Then
                Exit For
            Else
                aString.Append(aRow.Chars(i))
            End If
        Next
        Return aString.ToString
    End Function

    ''' <summary>
    ''' Turns a row such as V3="x":'1',"y":'2' into a UserParaF of type V and number 3 with options
    ''' x/1 and y/2; a row without a colon in its first comma piece becomes one option whose name is
    ''' the quoted text and whose value is empty.
    ''' </summary>
    Public Sub parsePara(ByVal aRow As String, ByRef aUgr As UserUnterGrF)
        Dim ziffern As String = "0123456789"
        Dim intStr As New System.Text.StringBuilder(10)
        ' The first character is the type letter (V, N or B after the Init regex), and the digits
        ' right after it are the parameter number.
        Dim celltype As String = aRow.Chars(0)
        Dim i As Integer = 1
        For i = 1 To aRow.Length - 1
            If ziffern.Contains(aRow.Chars(i)) Then
                intStr.Append(aRow.Chars(i))
            Else
                Exit For
            End If
        Next
        Dim cellnum As String = intStr.ToString
        Dim newUp As New UserParaF(celltype, cellnum)
        ' The parameter is added before the "=" check, so a row without exactly one "=" still
        ' occupies a slot with no options; createResult2 relies on slot positions.
        aUgr.mUserParas.Add(newUp)

        Dim parastring() As String = aRow.Split("="c)
        If parastring.Length <> 2 Then
            Exit Sub
        End If
        Dim purePara As String = parastring(1)
        ' Each comma piece is one option, so a quoted name or value containing a comma would be
        ' cut apart here.
        parastring = purePara.Split(","c)
        'Option as Name - Value - Pairs
        If parastring(0).Contains(":") Then

            'the options
            For i = 0 To parastring.Length - 1
                Dim tempname As String = ""
                Dim tempvalue As String = ""
                Dim j As Integer = 0
                ' Scans to the opening double quote of the option name; the name runs to the next
                ' double quote.
                For j = 0 To parastring(i).Length - 1
                    If parastring(i).Chars(j) = """" Then
                        Exit For
                    End If
                Next
                j += 1
                For j = j To parastring(i).Length - 1
                    If parastring(i).Chars(j) = """" Then
                        Exit For
                    Else
                        tempname += parastring(i).Chars(j)
                    End If
                Next
                ' From the closing name quote, looks for the single quote that opens the value; if
                ' none follows, the value stays empty.
                For j = j To parastring(i).Length - 1
                    If parastring(i).Chars(j) = "'" Then
                        Exit For
                    End If
                Next
                j += 1
                For j = j To parastring(i).Length - 1
                    If parastring(i).Chars(j) = "'" Then
                        Exit For
                    Else
                        tempvalue += parastring(i).Chars(j)
                    End If
                Next
                Dim pair As New UserParaValuePair(tempname, tempvalue)
                newUp.mOptions.Add(pair)
            Next
        Else
            'normal IO-Operand
            Dim onlyName As String = getString(purePara)
            ' The name NA marks a parameter that is hidden, e.g. N2="NA".
            If onlyName = "NA" Then
                newUp.mVisible = False
            End If
            Dim pair As New UserParaValuePair(onlyName, "")
            newUp.mOptions.Add(pair)

        End If
    End Sub

    ''' <summary>
    ''' A SUB row such as SUB4="Abc" gives a subgroup numbered 4 named Abc in the current main
    ''' group.
    ''' </summary>
    Private Sub createUgr(ByVal aHauptGr As UserHauptGrF, ByVal aRow As String)
        Dim ugr As New UserUnterGrF
        ugr.mNumber = getNums(aRow)
        ugr.mName = getString(aRow)
        aHauptGr.mUnterGruppen.Add(ugr)
    End Sub

    ''' <summary>
    ''' Returns the first run of digits anywhere in the row, e.g. [MAIN12] gives 12, or an empty
    ''' string when the row has none.
    ''' </summary>
    Private Function getNums(ByVal aRow As String) As String
        Dim ziffern As String = "0123456789"
        Dim intStr As New System.Text.StringBuilder(10)
        Dim i As Integer = 0
        For i = 0 To aRow.Length - 1
            If ziffern.Contains(aRow.Chars(i)) Then
                Exit For
            End If
        Next
        For i = i To aRow.Length - 1
            If ziffern.Contains(aRow.Chars(i)) = False Then
                Exit For
            Else
                intStr.Append(aRow.Chars(i))
            End If
        Next
        Return intStr.ToString
    End Function

    Public Overridable Sub Init()
        ' Parameter rows start with V, N or B followed by digits.
        Dim parCanRegEx As New System.Text.RegularExpressions.Regex("^(V|N|B)\d+")

        Dim infilestream As New IO.FileStream(mUserIniFilename, IO.FileMode.Open, IO.FileAccess.Read)
        Dim textreader As New IO.StreamReader(infilestream)

        mHauptGruppen.Clear()
        ' SUB rows before the first [MAIN row go into this group, which is never added to
        ' mHauptGruppen.
        Dim tempHugr As New UserHauptGrF
        Dim tempUgr As UserUnterGrF = Nothing

        Dim row As String
        Dim isFound As Boolean = False
        While textreader.Peek <> -1
            row = textreader.ReadLine.Trim

            ' Section order matters: a [MAIN row opens a group, the NAME row right after it names
            ' that group, SUB rows list its subgroups, and a [SUB row selects the subgroup that
            ' the following parameter rows fill.
            If row.StartsWith("[MAIN") Then
                'new Hauptgruppe
                tempHugr = New UserHauptGrF
                mHauptGruppen.Add(tempHugr)
                'write BenachNo
                tempHugr.mNumber = getNums(row)
                ' Only the first NAME row after a [MAIN header is taken; isFound is reset once it
                ' is used.
                isFound = True
            ElseIf isFound And row.StartsWith("NAME") Then
                'name of the Hauptgruppe
                tempHugr.mName = getString(row)
                isFound = False
            ElseIf row.StartsWith("SUB") Then
                'new Unterbenachbarung
                createUgr(tempHugr, row)
            ElseIf row.StartsWith("[SUB") Then
                'befehle der ug folgen
                Dim tempNo As String = getNums(row)
                ' The selection persists until the next [SUB row, even across a later [MAIN
                ' header, and it is looked up only in the current main group.
                tempUgr = tempHugr.getUnterGr(tempNo)

            ElseIf parCanRegEx.IsMatch(row) AndAlso TypeOf tempUgr Is UserUnterGrF Then
                'filling parameters to Unterbenachbarung
                parsePara(row, tempUgr)
            End If
        End While

        textreader.Close()
        infilestream.Close()

        If mHauptGruppen.Count = 0 Then
            Throw New Exception("No Tech Definitions found")
        End If

    End Sub

    ''' <summary>
    ''' Matches by exact string, so "01" does not find group "1"; returns Nothing when no group
    ''' matches.
    ''' </summary>
    Public Function getHauptGruppeByNo(ByVal aNo As String) As UserHauptGrF
        For Each hg As UserHauptGrF In mHauptGruppen
            If hg.mNumber = aNo Then
                Return hg
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Expects text with exactly one colon, e.g. "Abc: 12", and matches the trimmed part after it
    ''' against the group numbers; anything else returns Nothing.
    ''' </summary>
    Public Function getHauptGruppe(ByVal aText As String) As UserHauptGrF
        Dim tempStrArray() As String = aText.Split(":"c)
        If tempStrArray.Length = 2 Then
            For Each hg As UserHauptGrF In mHauptGruppen
                If hg.mNumber = tempStrArray(1).Trim Then
                    Return hg
                End If
            Next
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Validates the last call parameter: either an operand such as DO[5] or !DI[12], whose prefix
    ''' is DO, DI, F, M or R and whose digits go to Globals.checkInteger with bounds 1 and 32766, or
    ''' one of ON, OFF, 0 and 1.
    ''' </summary>
    Private Sub parseP7(ByVal apara As String)
        Dim ziffern As String = "0123456789"
        Dim tempStrArray() As String = apara.Split("["c)
        ' Exactly one "[" selects the operand form; any other text must match the constant list
        ' exactly, with case counting.
        If tempStrArray.Length = 2 Then
            Dim tempStr As String = ""
            If tempStrArray(0).StartsWith("!") Then
                tempStr = tempStrArray(0).Substring(1)
            Else
                tempStr = tempStrArray(0)
            End If
            If Array.IndexOf(New String() {"DO", "DI", "F", "M", "R"}, tempStr) < 0 Then
                Throw New Exception("'DO', 'DI', 'M', 'R' erwartet")
            End If
            tempStr = ""
            Dim j As Integer = 0
            For j = 0 To tempStrArray(1).Length - 1
                If ziffern.Contains(tempStrArray(1).Chars(j)) Then
                    tempStr += tempStrArray(1).Chars(j)
                Else
                    Exit For
                End If
            Next
            Globals.checkInteger(tempStr, 1, 32766)
            ' The character after the digit run must close the bracket; text after "]" is not
            ' checked.
            If tempStrArray(1).Chars(j) <> "]" Then
                Throw New Exception("']' erwartet")
            End If
        Else
            If Array.IndexOf(New String() {"ON", "OFF", "0", "1"}, apara) < 0 Then
                Throw New Exception("'ON', 'OFF', '0', '1' erwartet")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Example: USER(HG=1,UG=2,3,4,5,6,7,8,P7=DO[5]) gives 1, 2, 3, 4, 5, 6, 7, 8 and DO[5]; each
    ''' piece may carry a name before "=", which is dropped.
    ''' </summary>
    Public Function getUserParas2(ByVal aLine As String) As List(Of String)
        Dim myreturn As New List(Of String)
        Dim tempStrArray() As String = aLine.Split("("c)
        ' The line must contain exactly one "(", and the argument list must have exactly nine
        ' comma pieces.
        If tempStrArray.Length <> 2 Then
            Throw New Exception("Fehler in USER CALL")
        End If
        tempStrArray = tempStrArray(1).Split(","c)
        If tempStrArray.Length <> 9 Then
            Throw New Exception("Falsche Parameterzahl in VW_USER CALL")
        End If
        'Hauptgr, ug und numerische Parameter lesen
        Dim tempStr As String = ""
        Dim tempStr2 As String = ""
        For i = 0 To tempStrArray.Length - 2
            Dim splt() As String = tempStrArray(i).Split("="c)
            If splt.Length = 2 Then
                myreturn.Add(splt(1).Trim)
            Else
                myreturn.Add(tempStrArray(i).Trim)
            End If
        Next
        ' Only checks that each of the first eight values is an integer; Integer.Parse throws a
        ' FormatException or OverflowException otherwise, and the parsed value is not kept.
        For Each s As String In myreturn
            Dim j As Integer = Integer.Parse(s)
        Next

        'letzten Parameter lesen
        Dim splt2() As String = tempStrArray(tempStrArray.Length - 1).Split("="c)
        If splt2.Length = 2 Then
            tempStr = splt2(1).Trim
        Else
            tempStr = tempStrArray(tempStrArray.Length - 1).Trim
        End If
        ' Drops the closing parenthesis and anything after it, so DO[5]) becomes DO[5].
        For i = 0 To tempStr.Length - 1
            If tempStr.Chars(i) = ")" Then
                Exit For
            Else
                tempStr2 += tempStr.Chars(i)
            End If
        Next
        parseP7(tempStr2)
        myreturn.Add(tempStr2)
        'Anzahl pruefen
        If myreturn.Count <> 9 Then
            Throw New Exception("Falsche Parameterzahl in VW_USER CALL")
        End If
        Return myreturn
    End Function

    ''' <summary>
    ''' Takes the nine strings from getUserParas2; the first two must name a loaded group and one of
    ''' its subgroups, and that subgroup must hold at least seven parameters, since the lookups
    ''' below use them without checking.
    ''' </summary>
    Public Function createResult2(ByVal paralist As List(Of String)) As String
        Dim aStr As New System.Text.StringBuilder(50)
        ' The output opens with a quote, so the group name becomes "Name"=number, e.g.
        ' "Abc"=1,"Def"=2, for group 1 and subgroup 2.
        aStr.Append("""")

        Dim i As Integer = 0
        Dim tempHg As UserHauptGrF = Nothing
        Dim tempUg As UserUnterGrF = Nothing
        'Hauptgruppe
        For i = 0 To mHauptGruppen.Count - 1
            If paralist.Item(0) = mHauptGruppen.Item(i).mNumber Then
                tempHg = mHauptGruppen.Item(i)
                aStr.Append(tempHg.mName)
                aStr.Append("""=")
                aStr.Append(tempHg.mNumber)
                Exit For
            End If
        Next
        'Unterbenachbarung
        aStr.Append(",""")
        For i = 0 To tempHg.mUnterGruppen.Count - 1
            If paralist.Item(1) = tempHg.mUnterGruppen.Item(i).mNumber Then
                tempUg = tempHg.mUnterGruppen.Item(i)
                aStr.Append(tempUg.mName)
                aStr.Append("""=")
                aStr.Append(tempUg.mNumber)
                Exit For
            End If
        Next
        aStr.Append(",")
        'Parameter
        Dim tempPara As UserParaF = Nothing
        ' List entries 2 to 7 pair with the subgroup's first six parameter slots in file order; B
        ' parameters write nothing here, not even a comma.
        For i = 2 To 7
            tempPara = tempUg.mUserParas.Item(i - 2)
            ' N parameters write their first option name and the given number, or " " when the
            ' name is empty.
            If tempPara.mParaType = "N" Then
                If tempPara.mOptions(0).mName.Length > 0 Then
                    If tempPara.mOptions(0).mName = "NA" Then
                        aStr.Append("""NA""=")
                        aStr.Append(paralist.Item(i))
                    Else
                        aStr.Append("""")
                        aStr.Append(tempPara.mOptions(0).mName)
                        aStr.Append("""=")
                        aStr.Append(paralist.Item(i))
                    End If
                Else
                    aStr.Append(""" ""=" + paralist.Item(i))
                End If
                aStr.Append(",")
            ElseIf tempPara.mParaType = "V" Then
                ' For V parameters the given number is looked up among the option values, and the
                ' matching option name is written with it.
                Dim found As Boolean = False
                'look for the correct value
                For j As Integer = 0 To tempPara.mOptions.Count - 1
                    If paralist.Item(i) = tempPara.mOptions(j).mValue Then
                        'found then write them
                        found = True
                        aStr.Append("""")
                        aStr.Append(tempPara.mOptions(j).mName)
                        aStr.Append("""=")
                        aStr.Append(tempPara.mOptions(j).mValue)
                        Exit For
                    End If
                Next
                ' An unknown value is still written, with a blank name.
                If found = False Then
                    'write space as indicator
                    aStr.Append(""" ""=" + paralist.Item(i))
                End If
                aStr.Append(",")
            End If
        Next
        'p7
        tempPara = tempUg.mUserParas.Item(6)
        If tempPara.mOptions.Count <> 0 Then
            aStr.Append("""")
            aStr.Append(tempPara.mOptions(0).mName)
            aStr.Append("""=")
            aStr.Append(paralist.Item(8))
        End If
        Return aStr.ToString
    End Function

End Class

''' <summary>
''' Reads the alternative layout, in which V01 rows list the main groups, V02 rows list the
''' subgroups, and [V01 headers open the blocks of parameters.
''' </summary>
Public Class UserIniFileF2
    Inherits UserIniFileF

    Public Sub New(ByVal aUserIniFilename As String)
        ' The base constructor calls Init, which dispatches to the override below, so parsing is
        ' finished when this returns.
        MyBase.New(aUserIniFilename)
    End Sub

  
    ''' <summary>
    ''' Collects characters up to the closing double quote and leaves i just past it, so getNum can
    ''' continue from there.
    ''' </summary>
    Private Function getGrName(ByVal aRow As String, ByRef i As Integer) As String
        Dim result As String = ""
        While i <= aRow.Length - 1
            If aRow.Chars(i) = """" Then
                i += 1
                Exit While
            Else
                result += aRow.Chars(i)
                i += 1
            End If
        End While
        Return result
    End Function

    ''' <summary>
    ''' Skips to the next digit run from i and returns it, leaving i on the first character after
    ''' the digits.
    ''' </summary>
    Private Function getNum(ByVal aRow As String, ByRef i As Integer) As String
        Dim result As String = ""
        Dim ziffern As String = "0123456789"

        While i <= aRow.Length - 1
            If ziffern.Contains(aRow.Chars(i)) Then
                Exit While
            Else
                i += 1
            End If
        End While
        While i <= aRow.Length - 1
            If ziffern.Contains(aRow.Chars(i)) = False Then
                Exit While
            Else
                result += aRow.Chars(i)
                i += 1
            End If
        End While
        Return result
    End Function

    Public Overrides Sub Init()

        Dim parCanRegEx As New System.Text.RegularExpressions.Regex("^(V|N|B)\d+")

        Dim infilestream As New IO.FileStream(mUserIniFilename, IO.FileMode.Open, IO.FileAccess.Read)
        Dim textreader As New IO.StreamReader(infilestream)
        ' Finally closes the reader and the stream even when a row throws; unlike the base parser,
        ' an empty result is not an error here.
        Try

        mHauptGruppen.Clear()
        Dim curHg As Integer = 0
        Dim curUg As Integer = 0
        Dim curParaGroupHG As Integer = 0
        Dim curParaGroupUG As Integer = 0
        Dim countPara As Integer = 0
        While textreader.Peek <> -1
            Dim row As String = textreader.ReadLine().Trim()
            ' V01 and V02 are tested before the parameter regex because ^(V|N|B)\d+ would match
            ' them too.
            If row.StartsWith("V01") Then
                'read HG
                For i = 0 To row.Length - 1
                    ' Every quoted name on the row is a group followed by its number, e.g.
                    ' V01="Abc"=1,"Def"=2 gives groups Abc/1 and Def/2; getGrName and getNum move
                    ' i, and Next then skips one more character.
                    If row.Chars(i) = """" Then
                        'read nextchars
                        'until "
                        i += 1
                        Dim tempHgName As String = getGrName(row, i)
                        Dim newHG As New UserHauptGrF
                        newHG.mName = tempHgName
                        Dim tempHgNum As String = getNum(row, i)
                        newHG.mNumber = tempHgNum
                        mHauptGruppen.Add(newHG)
                    End If
                Next
            ElseIf row.StartsWith("V02") Then
                'read UG
                Dim newUg As UserUnterGrF = Nothing
                For i = 0 To row.Length - 1
                    If row.Chars(i) = """" Then
                        'read nextchars
                        'until "
                        i += 1
                        Dim tempUgName As String = getGrName(row, i)
                        newUg = New UserUnterGrF
                        newUg.mName = tempUgName
                        newUg.mNumber = getNum(row, i)
                        ' Each V02 row fills the next main group in list order, so the first V02
                        ' row belongs to the first V01 entry; more V02 rows than groups raises an
                        ' index error.
                        mHauptGruppen.Item(curHg).mUnterGruppen.Add(newUg)
                    End If
                Next
                'new HG
                curHg += 1
                curUg = 0
                countPara = 0
            ElseIf row.StartsWith("[V01") Then
                ' A header such as [V01'2','1'] splits at single quotes into five parts; the group
                ' number stays 1-based and the subgroup number becomes 0-based.
                Dim tempSplitStringArray() As String = row.Split("'"c)
                If tempSplitStringArray.Length = 5 Then
                    Dim tempStr1 As String = tempSplitStringArray(1)
                    Dim tempStr2 As String = tempSplitStringArray(3)

                    curParaGroupHG = Integer.Parse(tempStr1)
                    curParaGroupUG = Integer.Parse(tempStr2) - 1
                End If
            ElseIf parCanRegEx.IsMatch(row) Then
                ' The header must match the expected position, e.g. after the second V02 row and
                ' its first block of seven, only [V01'2','2'] is accepted.
                If curParaGroupHG <> curHg Or curParaGroupUG <> curUg Then
                    Throw New Exception("Fehler in VW_USER Gruppenindex")
                Else
                    parsePara(row, mHauptGruppen(curHg - 1).mUnterGruppen(curUg))
                    countPara += 1
                    ' Each subgroup takes exactly seven parameter rows, after which the next
                    ' subgroup is expected.
                    If countPara = 7 Then
                        countPara = 0
                        curUg += 1
                    End If
                End If
            End If
        End While

        Finally
            textreader.Close()
            infilestream.Close()
        End Try

    End Sub

End Class
