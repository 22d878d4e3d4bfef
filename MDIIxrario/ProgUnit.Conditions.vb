' Checks the condition and operand parts of a program row and rebuilds them as normalized text,
' using a hand-written scanner over one string. Except for getLangtext, the scanning functions
' share a ByRef index i: each one reads from i and leaves it on the first character it did not
' consume. parseIfCompare and parseWaitCompare drive the work. For each condition they read a left
' operand with getLeftIfPara and an operator with getCmpOp, then a right side chosen by whether
' the left operand is logical (getRightIfLogPara) or not (parseRightAna), and then a connector.
' Bracketed index options go through parseIndOptions and numbers through parseDouble, checkDouble
' and checkInteger. Any rejected input throws an Exception with a message field such as PUUnexp,
' and parseIfCompare also updates the IF-THEN state in mIfThenCount and mIfThenRowNum.
Imports System.Text

Partial Public Class ProgUnit

    ''' <summary>
    ''' Reads one bracketed index option that starts at the '[' under i and returns it rebuilt as
    ''' '[' plus the parsed content plus ']', without the surrounding spaces; on return i is one
    ''' past the closing ']'. enableGPMask allows a leading G mask before the content. Any first
    ''' character other than '[' throws PUklExp, so callers must put i exactly on the bracket, and
    ''' anything other than ']' after the content throws PUkl2Exp.
    ''' </summary>
    Private Function parseIndOptions(ByRef i As Integer, ByVal aRow As String, _
      Optional ByVal enableGPMask As Boolean = False) As String
        'ignoriert anderes als Indexoptions, d.h. er überliesst Langtext am Zeilenende, erhöht index selbst mindestens jedoch um 1!
        Dim res As New StringBuilder(30)
        If aRow.Chars(i) <> "[" Then Throw New Exception(PUklExp)
        res.Append("[")
        i += 1
        ' Skips the spaces after '['. Like every such loop in this file, it leaves i on the first
        ' non-space character, or at aRow.Length when only spaces remain, because the For loop
        ' writes directly into the ByRef index.
        For i = i To (aRow.Length - 1)
            If aRow.Chars(i) <> " " Then Exit For
        Next i
        ' An optional G mask is read first. Fixed-index parsing follows when aRow contains a "("
        ' and the bracket at hand starts with a digit or R. Otherwise parseInd2Options reads up to
        ' ':' or ']'.
        If enableGPMask Then
            If aRow.Chars(i) = "G" Then
                'G-Kanal mask expected
                res.Append(parseGpMask(i, aRow))
            End If
        End If
        'andere Indexoptionen, Ziffern oder Rxxxx haben Vorrang!
        If aRow.Contains("(") AndAlso (ziffern.Contains(aRow.Chars(i)) OrElse aRow.Chars(i) = "R") Then
            '       fester Index
            res.Append(parseInd1Options(i, aRow, 32766))
        Else
            'evtl. kommen E oder IPK oder :TIMEOUT,LBL=xxx
            'darauf nicht prüfen, wenn dies erst bei decodierung kommt (enableGpMask= true)
            'wir nehmen an, daß sich hier nicht ein logisches Symbol fehlerhaft versteckt.
            res.Append(parseInd2Options(i, aRow, ":]"))
        End If
        ' The digit form of parseInd1Options stops before the closing ']', so that bracket is
        ' checked and consumed here. For '[R[12]]' the R form has already consumed the inner ']',
        ' and this check sees the outer one.
        For i = i To (aRow.Length - 1)
            If aRow.Chars(i) <> " " Then Exit For
        Next i
        If aRow.Chars(i) <> "]" Then
            Throw New Exception(PUkl2Exp)
        End If
        res.Append("]")
        i += 1
        parseIndOptions = res.ToString
    End Function

    ''' <summary>
    ''' Reads a fixed index in one of two forms: a run of ziffern characters checked against 1..ogr
    ''' (32766 by default), or a reference 'R[n]' with n in 1..16383. In both forms skipLangtext
    ''' gets res and the ':]' terminators for whatever follows the number. The digit form leaves i
    ''' before the closing ']' for parseIndOptions, while the R form consumes its own ']'. A first
    ''' character that is neither in ziffern nor 'R' throws PUrExp.
    ''' </summary>
    Private Function parseInd1Options(ByRef i As Integer, ByVal aRow As String, _
      Optional ByVal ogr As Integer = 32766) As String
        Dim res As New StringBuilder(20)
        Dim temp As New StringBuilder(10)
        If ziffern.Contains(aRow.Chars(i)) Then
            'fester Index
            For i = i To (aRow.Length - 1)
                If Not (ziffern.Contains(aRow.Chars(i))) Then Exit For
                temp.Append(aRow.Chars(i))
            Next i
            checkInteger(temp.ToString, 1, ogr)
            res.Append(temp.ToString)
            For i = i To (aRow.Length - 1)
                If aRow.Chars(i) <> " " Then Exit For
            Next i
            skipLangtext(res, i, aRow, ":]")
            parseInd1Options = res.ToString
        Else
            ' Spaces are skipped again, so the R form is also found when i starts on blanks.
            For i = i To (aRow.Length - 1)
                If aRow.Chars(i) <> " " Then Exit For
            Next i
            If aRow.Chars(i) = "R" Then
                res.Append("R")
                i += 1
                ' The '[' must follow 'R' directly; no spaces are allowed between them, unlike in
                ' parseWaitSec.
                If aRow.Chars(i) <> "[" Then Throw New Exception(PUklExp)
                res.Append("[")
                i += 1
                For i = i To (aRow.Length - 1)
                    If Not (ziffern.Contains(aRow.Chars(i))) Then Exit For
                    temp.Append(aRow.Chars(i))
                Next i
                ' The register number is limited to 1..16383, which is narrower than the 32766
                ' default for a plain fixed index.
                checkInteger(temp.ToString, 1, 16383)
                For i = i To (aRow.Length - 1)
                    If aRow.Chars(i) <> " " Then Exit For
                Next i
                ' The digits are appended only now, after the spaces that follow them were
                ' skipped, so those spaces are not copied.
                res.Append(temp)
                skipLangtext(res, i, aRow, ":]")
                If aRow.Chars(i) <> "]" Then Throw New Exception(PUkl2Exp)
                res.Append("]")
                i += 1
            Else
                'soll eigentlich nicht auftreten. wenn es so ist , dann wird Char.Isnumber() mit aRow.chars(i)
                'nicht doch noch irgendeine Zahl liefern.
                Throw New Exception(PUrExp)
            End If
            parseInd1Options = res.ToString
        End If
    End Function

    ''' <summary>
    ''' Checks that aText is a number within ugr..ogr, both bounds inclusive, and returns True. It
    ''' never returns False, because every failure surfaces as an exception: Double.Parse throws on
    ''' text that is not a number, and a value out of range throws with PULimit formatted with the
    ''' two bounds.
    ''' </summary>
    Private Function checkDouble(ByVal aText As String, ByVal ugr As Double, ByVal ogr As Double) As Boolean
        Dim dtext As String = "1"
        Dim ds As Char = Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator.Chars(0)
        ' Accepts either '.' or ',' as the decimal separator by rewriting it to the current
        ' culture's separator before Double.Parse. Example: with ',' as the separator, '12.5'
        ' becomes '12,5' and parses to 12.5, which passes for the range 0..327.67.
        If ds = "," Then
            dtext = aText.Replace(".", ",")
        ElseIf ds = "." Then
            dtext = aText.Replace(",", ".")
        End If
        Dim wert As Double = Double.Parse(dtext)
        Dim errtext As String = String.Format(PULimit, ugr, ogr)
        If wert < ugr Or wert > ogr Then Throw New Exception(errtext)
        Return True
    End Function

    ''' <summary>
    ''' Reads a number literal at i and returns it normalized: an optional sign, digits, an optional
    ''' '.' with digits and an optional exponent. neg reports a leading '-'. Spaces are allowed only
    ''' between the sign and the digits, and they are dropped. Example: '-1.5E+3 ' gives '-1.5e+3',
    ''' sets neg to True and leaves i on the trailing space, where callers go on to read the
    ''' connector.
    ''' </summary>
    Private Function parseDouble(ByRef i As Integer, ByVal aRow As String, ByRef neg As Boolean) As String
        Dim res As New StringBuilder(20)
        neg = False
        If aRow.Chars(i) = "+" Then
            res.Append(aRow.Chars(i))
            i += 1
        ElseIf aRow.Chars(i) = "-" Then
            res.Append("-")
            i += 1
            neg = True
        End If
        For i = i To (aRow.Length - 1)
            If aRow.Chars(i) <> " " Then Exit For
        Next i
        For i = i To (aRow.Length - 1)
            If Not (ziffern.Contains((aRow.Chars(i)))) Then Exit For
            res.Append(aRow.Chars(i))
        Next i
        ' These i < aRow.Length guards are needed because the digit loop may have run to the end
        ' of the row, where Chars(i) would be out of range.
        If i < aRow.Length Then
            If aRow.Chars(i) = "." Then
                res.Append(".")
                i += 1
                For i = i To (aRow.Length - 1)
                    If Not (ziffern.Contains((aRow.Chars(i)))) Then Exit For
                    res.Append(aRow.Chars(i))
                Next i
            End If
        End If
        If i < aRow.Length Then
            If "eE".Contains(aRow.Chars(i)) Then
                ' The exponent marker is always written as a lowercase 'e', whichever case the row
                ' used.
                res.Append("e")
                i += 1
                If i < aRow.Length Then
                    If "+-".Contains(aRow.Chars(i)) Then
                        res.Append(aRow.Chars(i))
                        i += 1
                    End If
                    For i = i To (aRow.Length - 1)
                        If Not (ziffern.Contains(aRow.Chars(i))) Then Exit For
                        res.Append(aRow.Chars(i))
                    Next i
                End If
            End If
        End If
        ' Globals.parseDouble gets the assembled text. Its return value is discarded, and res is
        ' returned as built.
        Globals.parseDouble(res.ToString)
        Return res.ToString
    End Function


    ''' <summary>
    ''' Reads the right-hand side of a numeric comparison. After skipping spaces it collects a run
    ''' of 'A' and 'R' characters. Only the exact runs 'R' and 'AR' select a register form, which is
    ''' copied and followed by parseIndOptions; other input is read by parseDouble. Because
    ''' parseIndOptions does not skip spaces, the '[' must follow the letters directly: 'AR[45]'
    ''' works, but 'AR [45]' does not.
    ''' </summary>
    Private Function parseRightAna(ByRef i As Integer, ByVal right As String) As String
        'zb. "-1.12" oder "12", "R[65]", "AR[45]" oder "AR[45:R]" ...
        Dim res As New StringBuilder(20)
        Dim wa As String = ""
        For i = i To (right.Length - 1)
            If right.Chars(i) <> " " Then Exit For
        Next i
        For i = i To (right.Length - 1)
            If Not ("AR".Contains((right.Chars(i)))) Then Exit For
            wa = wa & right.Chars(i)
        Next i
        Dim neg As Boolean
        If wa = "R" Or wa = "AR" Then
            res.Append(wa)
            res.Append(parseIndOptions(i, right))
        Else
            res.Append(parseDouble(i, right, neg))
        End If
        Return res.ToString
    End Function

    ''' <summary>
    ''' Copies a '$' parameter verbatim up to the first space, '&lt;', '&gt;', '=' or ';', or up to
    ''' the end of the row, without checking its content. The '$' is part of the result because
    ''' callers put i on it. Example: '$ABC&gt;=3' yields '$ABC' with i on '&gt;', ready for
    ''' getCmpOp.
    ''' </summary>
    Private Function getSysPara(ByRef i As Integer, ByVal aRow As String) As String
        Dim sterm As String = " <>=;"
        Dim res As New StringBuilder(20)
        For i = i To (aRow.Length - 1)
            If aRow.Chars(i) <> " " Then Exit For
        Next i
        For i = i To (aRow.Length - 1)        'wie mit SysVars umgehen?
            If sterm.Contains(aRow.Chars(i)) Then Exit For
            res.Append(aRow.Chars(i))
        Next i
        'SysPara ungeprüft übernehmen.
        Return res.ToString
    End Function

    ''' <summary>
    ''' Reads a left operand. A '$' parameter is handed to getSysPara and returned without index
    ''' options and without touching isLog. Any other operand name is found by regex and must be
    ''' followed by a bracketed index option. isLog is only ever set to True here, so its value is
    ''' meaningful only if the caller passes it in as False.
    ''' </summary>
    Private Function getLeftWaitSkipPara(ByRef i As Integer, ByVal aRow As String, ByRef isLog As Boolean) As String
        'Gültige Eingaben: (I, [i1], E[2], R[x], $Paras, Ajjj ???,G[3,4] ...
        Dim res As New StringBuilder(30)
        Dim temp As New StringBuilder(30)
        For i = i To (aRow.Length - 1)
            If aRow.Chars(i) <> " " Then Exit For
        Next i
        If i < aRow.Length AndAlso aRow.Chars(i) = "$" Then
            Return getSysPara(i, aRow)
        End If

        Dim axtIsLog As Boolean = False
        ' Grows temp one character at a time and tests each prefix against rxWaitPara. Characters
        ' before the first matching prefix are still copied. Once a prefix has matched, the first
        ' prefix that no longer matches ends the scan with i on that character, so res holds the
        ' text up to the end of the matching run. If no prefix ever matches, the scan reaches the
        ' end of the row and PUUnexp is thrown.
        For i = i To (aRow.Length - 1)
            temp.Append(aRow.Chars(i))
            If rxWaitPara.IsMatch(temp.ToString) Then
                axtIsLog = True
            ElseIf axtIsLog Then           'xtIsLog wurde erkannnt
                Exit For
            End If
            res.Append(aRow.Chars(i))         'gesamten Ausdruck übernehmen
        Next i
        If axtIsLog = False Then Throw New Exception(PUUnexp)     'unbekanntes Zeichen gilt als Begrenzung
        'aRow ab dem ersten EinzelZeichen, das nicht zum Operator führen kann.
        If rxLeftLog.IsMatch(res.ToString) Then isLog = True
        'ist eine Auslese- oder Logische Para!
        For i = i To (aRow.Length - 1)
            If aRow.Chars(i) <> " " Then Exit For
        Next i
        'separater Code, da diese nicht wie bei anderen parseIndXOptions
        'folgen die Indexoptionen, ggf. werden sie hier schon Interpretiert.Ziffern etc.
        res.Append(parseIndOptions(i, aRow))
        Return res.ToString

    End Function

    ''' <summary>
    ''' Works like getLeftWaitSkipPara but recognizes the operand name with rxLeftIf. The rxLeftIf
    ''' test decides where the name ends, and the rxLeftLog test then sets isLog. With isLog set,
    ''' parseIfCompare and parseWaitCompare demand an rxLogOp operator and a getRightIfLogPara right
    ''' side; otherwise they demand an rxCompOp operator and parseRightAna.
    ''' </summary>
    Private Function getLeftIfPara(ByRef i As Integer, ByVal aRow As String, ByRef isLog As Boolean) As String
        'Gültige Eingaben: (I, [i1], E[2], R[x], $Paras, Ajjj ???,G[3,4] ...
        Dim res As New StringBuilder(30)
        Dim temp As New StringBuilder(30)
        For i = i To (aRow.Length - 1)
            If aRow.Chars(i) <> " " Then Exit For
        Next i
        If i < aRow.Length AndAlso aRow.Chars(i) = "$" Then
            Return getSysPara(i, aRow)
        End If

        Dim LeftIfLog As Boolean = False
        ' Uses the same prefix scan as getLeftWaitSkipPara. The scan stops at the first character
        ' after a run of rxLeftIf matches and leaves i on it; a row with no match throws PUUnexp.
        For i = i To (aRow.Length - 1)
            temp.Append(aRow.Chars(i))
            If rxLeftIf.IsMatch(temp.ToString) Then
                LeftIfLog = True
            ElseIf LeftIfLog Then           'LeftIfLog wurde erkannnt
                Exit For
            End If
            res.Append(aRow.Chars(i))         'gesamten Ausdruck übernehmen
        Next i
        If LeftIfLog = False Then Throw New Exception(PUUnexp)     'unbekanntes Zeichen gilt als Begrenzung
        'aRow ab dem ersten EinzelZeichen, das nicht zum Operator führen kann.
        If rxLeftLog.IsMatch(res.ToString) Then isLog = True
        'ist eine Auslese- oder Logische Para!
        For i = i To (aRow.Length - 1)
            If aRow.Chars(i) <> " " Then Exit For
        Next i
        'separater Code, da diese nicht wie bei anderen parseIndXOptions
        'folgen die Indexoptionen, ggf. werden sie hier schon Interpretiert.Ziffern etc.
        res.Append(parseIndOptions(i, aRow))

        Return res.ToString
    End Function

    ''' <summary>
    ''' Reads the right side after a logical operator using the same prefix scan, driven by
    ''' rxRightSkipLog, and throws PUUnexp when no prefix matches. Index options follow only when
    ''' the collected text does not match rxExtraTypesW. Unlike the left-side readers, it skips no
    ''' spaces before calling parseIndOptions, so the '[' must follow the name directly.
    ''' </summary>
    Private Function getRightSkipLogPara(ByRef i As Integer, ByVal aRow As String) As String       'aLine ab Operator!
        Dim res As New StringBuilder(10)
        Dim temp As New StringBuilder(10)
        For i = i To (aRow.Length - 1)
            If aRow.Chars(i) <> " " Then Exit For
        Next i
        Dim LogOpReached As Boolean = False
        'besser als für jede Operatorlänge (maxlen -minlen) zu prüfen:
        For i = i To (aRow.Length - 1)                    'auch aOp: falsche chars , z.B.gm bei Gm
            temp.Append(aRow.Chars(i))
            If rxRightSkipLog.IsMatch(temp.ToString) Then
                LogOpReached = True
            ElseIf LogOpReached Then          'LogOpReached wurde erkannnt
                Exit For
            End If
            res.Append(aRow.Chars(i))
        Next i
        If LogOpReached = False Then Throw New Exception(PUUnexp)
        If Not rxExtraTypesW.IsMatch(res.ToString) Then
            res.Append(parseIndOptions(i, aRow))
        End If
        Return res.ToString
    End Function

    ''' <summary>
    ''' Works like getRightSkipLogPara but uses rxRightIfLog. parseIfCompare and parseWaitCompare
    ''' call it when the left operand was logical.
    ''' </summary>
    Private Function getRightIfLogPara(ByRef i As Integer, ByVal aRow As String) As String       'aLine ab LogOp bei If!
        Dim res As New StringBuilder(10)
        Dim temp As New StringBuilder(10)
        For i = i To (aRow.Length - 1)
            If aRow.Chars(i) <> " " Then Exit For
        Next i
        Dim LogOpReached As Boolean = False
        'besser als für jede Operatorlänge (maxlen -minlen) zu prüfen:
        For i = i To (aRow.Length - 1)                    'auch aOp: falsche chars , z.B.gm bei Gm
            temp.Append(aRow.Chars(i))
            If rxRightIfLog.IsMatch(temp.ToString) Then
                LogOpReached = True
            ElseIf LogOpReached Then          'LogOpReached wurde erkannnt
                Exit For
            End If
            res.Append(aRow.Chars(i))
        Next i
        If LogOpReached = False Then Throw New Exception(PUUnexp)
        If Not rxExtraTypesW.IsMatch(res.ToString) Then
            res.Append(parseIndOptions(i, aRow))
        End If
        Return res.ToString
    End Function

    ''' <summary>
    ''' Returns the longest run of '=', '&lt;' and '&gt;' after optional spaces; for example, '
    ''' &gt;= 5' gives '&gt;=' with i on the space before 5. It validates nothing and may return an
    ''' empty string. The callers decide with rxLogOp or rxCompOp whether the run is acceptable.
    ''' </summary>
    Private Function getCmpOp(ByRef i As Integer, ByVal aRow As String) As String
        Dim oz As String = "=<>"
        Dim res As New StringBuilder(5)
        For i = i To (aRow.Length - 1)
            If aRow.Chars(i) <> " " Then Exit For
        Next i
        For i = i To (aRow.Length - 1)
            If Not (oz.Contains((aRow.Chars(i)))) Then Exit For
            res.Append(aRow.Chars(i))
        Next i
        Return res.ToString
    End Function

    ''' <summary>
    ''' Reads the connector after one wait condition and reports through itemExpected whether
    ''' another condition must follow. 'AND' and 'OR' come back padded with spaces and set it to
    ''' True. 'TIMEOUT,LBL' is followed by its bracketed option and sets it to False. ';' sets it to
    ''' False and returns an empty string. For any other text nothing is appended, and itemExpected
    ''' keeps the value it had on entry.
    ''' </summary>
    Private Function parseConOp(ByRef i As Integer, ByVal aRow As String, ByRef itemExpected As Boolean) As String
        'i zeigt bei call auf das erste Zeichen nach dem CompOp
        Dim res As New StringBuilder(10)
        Dim temp As New StringBuilder(10)
        Dim temp2 As New StringBuilder(10)
        Dim LogOpReached As Boolean = False
        For i = i To (aRow.Length - 1)
            If aRow.Chars(i) <> " " Then Exit For
        Next i
        ' lastPos remembers where the connector starts, so a ';' can be left unread for the
        ' caller.
        Dim lastPos As Integer = i      'pos first char of conOp
        ' Uses the same prefix scan as the operand readers, against rxConOp. Nothing is thrown
        ' when no prefix matches; temp then holds the rest of the row.
        For i = i To (aRow.Length - 1)
            temp2.Append(aRow.Chars(i))
            If rxConOp.IsMatch(temp2.ToString) Then
                LogOpReached = True
            ElseIf LogOpReached Then          'LogOpReached wurde erkannnt
                Exit For
            End If
            temp.Append(aRow.Chars(i))
        Next i
        If temp.ToString = "AND" Then
            res.Append(" AND ")
            itemExpected = True
        ElseIf temp.ToString = "OR" Then
            res.Append(" OR ")
            itemExpected = True
        ElseIf temp.ToString = "TIMEOUT,LBL" Then
            res.Append(" TIMEOUT,LBL")
            res.Append(parseIndOptions(i, aRow))
            itemExpected = False
        ElseIf temp.ToString = ";" Then
            'Semikolon zurücksetzen
            i = lastPos
            itemExpected = False
        End If
        Return res.ToString
    End Function

    ''' <summary>
    ''' Parses the conditions of an IF row up to ',' or 'THEN' and returns them normalized. Each
    ''' pass reads one condition, and the text after it must be exactly ',', 'AND', 'OR' or 'THEN';
    ''' only AND and OR start another pass. Example: 'c1 AND c2 THEN' takes two passes, appending '
    ''' AND ' after c1 and ' THEN ' after c2. ifThen is only ever set to True.
    ''' </summary>
    Private Function parseIfCompare(ByRef i As Integer, ByVal aRow As String, ByRef ifThen As Boolean) As String
        'xxxx = xxxx, AND xxxx > xxxx,xxxx< xxxx OR xxxx=xxxx THEN
        Dim res As New StringBuilder(30)
        Dim moreConditions As Boolean = False
        Dim reachedLogOp As Boolean = False
        Do
            Dim li As New StringBuilder(20)
            Dim lj As New StringBuilder(20)
            Dim firstLeftIsLog As Boolean = False
            ' Both flags are reset on every pass, so a connector from the previous condition
            ' cannot carry over.
            moreConditions = False
            reachedLogOp = False
            res.Append(getLeftIfPara(i, aRow, firstLeftIsLog))
            Dim alCompare As String = getCmpOp(i, aRow)
            'obligatorisch nach linkswert, Markiert Def. or comp. als erstes
            If firstLeftIsLog Then
                If rxLogOp.IsMatch(alCompare) Then         '<> gültige Zeichen
                    res.Append(alCompare)
                    res.Append(getRightIfLogPara(i, aRow))
                Else
                    Throw New Exception(PUuglExp)
                End If
            ElseIf rxCompOp.IsMatch(alCompare) Then        '< > =
                res.Append(alCompare)
                res.Append(parseRightAna(i, aRow))
            Else
                Throw New Exception(PUOps)
            End If
            For i = i To (aRow.Length - 1)
                If aRow.Chars(i) <> " " Then Exit For
            Next i
            ' Scans the connector against rxIfOrAnd in the same prefix manner. lj ends with the
            ' text up to the end of the matching run. When nothing matches, it holds the rest of
            ' the row, fails every comparison below and leads to PUUnexp.
            For i = i To (aRow.Length - 1)
                li.Append(aRow.Chars(i))
                If rxIfOrAnd.IsMatch(li.ToString) Then
                    reachedLogOp = True
                ElseIf reachedLogOp Then    'LogOpReached wurde erkannnt
                    Exit For
                End If
                lj.Append(aRow.Chars(i))
            Next i
            ' A comma ends the loop without setting moreConditions and leaves i after the comma
            ' for the caller.
            If lj.ToString = "," Then             '<> gültige Zeichen
                res.Append(",")                  'siehe If firLeftIsLog above!!!!!!
            ElseIf lj.ToString = "AND" Then             '<> gültige Zeichen
                res.Append(" AND ")
                moreConditions = True
            ElseIf lj.ToString = "OR" Then
                res.Append(" OR ")
                moreConditions = True
            ElseIf lj.ToString = "THEN" Then
                'Regex: IF [0-9][0-9]? xxx THEN
                If mIfThenCount > 0 Then Throw New Exception("'IF-THEN' of Line " & mIfThenRowNum & " without 'ENDIF'")
                ' An mIfThenCount above zero means an earlier THEN is still counted, and that case
                ' throws just above using mIfThenRowNum. That is why the current mRowNum is
                ' recorded here along with the increment.
                res.Append(" THEN ")
                mIfThenCount += 1
                mIfThenRowNum = mRowNum
                ifThen = True
            Else
                Throw New Exception(PUUnexp)
            End If
        Loop While moreConditions
        Return res.ToString
    End Function


    ''' <summary>
    ''' Parses the conditions of a wait row like parseIfCompare does, but parseConOp reads the
    ''' connector, and its itemExpected result decides whether another condition follows. The loop
    ''' ends after 'TIMEOUT,LBL' with its label option, or before a ';' that stays unread. If
    ''' parseConOp recognizes none of its connectors, abrechen keeps its previous value, and the
    ''' next pass tries to read another condition from where i stands.
    ''' </summary>
    Private Function parseWaitCompare(ByRef i As Integer, ByVal aRow As String) As String
        'beliebig viele Bedingungen, mit UND und ODER verknüpft
        'AL = AR, AL= AR,AL=AR, AL OP AR, AL OP aR associationOR
        'aRow hier nur Para-String => Indexoptionen folgen
        Dim abrechen As Boolean = True
        Dim ress As New StringBuilder(30)

        Do
            Dim firstLeftIsLog As Boolean = False
            ress.Append(getLeftIfPara(i, aRow, firstLeftIsLog))
            Dim alCompare As String = getCmpOp(i, aRow)
            'obligatorisch nach linkswert
            If firstLeftIsLog Then
                If rxLogOp.IsMatch(alCompare) Then         '<> gültige Zeichen
                    ress.Append(alCompare)
                    ress.Append(getRightIfLogPara(i, aRow))
                Else
                    Throw New Exception(PUuglExp)
                End If
            ElseIf rxCompOp.IsMatch(alCompare) Then
                ress.Append(alCompare)
                ress.Append(parseRightAna(i, aRow))
            Else
                Throw New Exception(PUOps)
            End If
            ress.Append(parseConOp(i, aRow, abrechen))
        Loop While abrechen

        Return ress.ToString
    End Function


    ''' <summary>
    ''' Reads a wait time, either as a literal or as a register reference, returns it normalized and
    ''' moves i past trailing spaces. A literal is a run of dZiffern characters checked by
    ''' checkDouble against 0..327.67 and padded with fillD to width 4. It must be followed by
    ''' exactly '(SEC)', which is written back as '(sec)'. A reference is 'R' or 'AR' plus '[n]'
    ''' with n in 1..16383 and an optional long text handled by skipLangtext. Anything else throws
    ''' PUarzExp.
    ''' </summary>
    Private Function parseWaitSec(ByRef i As Integer, ByVal aLine As String) As String
        'Doublette zu parasec
        Dim secOz As String = "()SEC"
        Dim res As New StringBuilder(20)
        Dim temp As New StringBuilder(10)
        For i = i To (aLine.Length - 1)
            If aLine.Chars(i) <> " " Then Exit For
        Next i
        If dZiffern.Contains(aLine.Chars(i)) Then
            For i = i To (aLine.Length - 1)
                If Not (dZiffern.Contains(aLine.Chars(i))) Then Exit For
                temp.Append(aLine.Chars(i))
            Next i
            checkDouble(temp.ToString, 0, 327.67)
            res.Append(fillD(temp.ToString, 4))
            For i = i To (aLine.Length - 1)
                If aLine.Chars(i) <> " " Then Exit For
            Next i
            Dim temp2 As New StringBuilder(6)
            ' Collects only characters from '()SEC', so '( SEC )' stops at the space and fails the
            ' '(SEC)' test with PUSecExp; spaces before the '(' are allowed.
            For i = i To (aLine.Length - 1)
                If Not (secOz.Contains(aLine.Chars(i))) Then Exit For
                temp2.Append(aLine.Chars(i))
            Next i
            If temp2.ToString <> "(SEC)" Then Throw New Exception(PUSecExp)
            res.Append("(sec)")
        Else
            Dim wa As String = ""
            For i = i To (aLine.Length - 1)
                If Not ("AR".Contains((aLine.Chars(i)))) Then Exit For
                wa = wa & aLine.Chars(i)
            Next i
            If wa = "R" Or wa = "AR" Then
                res.Append(wa)
                ' Unlike in parseRightAna and parseInd1Options, spaces between the letters and '['
                ' are skipped here.
                For i = i To (aLine.Length - 1)
                    If aLine.Chars(i) <> " " Then Exit For
                Next i
                If aLine.Chars(i) <> "[" Then Throw New Exception(PUklExp)
                res.Append("[")
                i += 1
                Dim temp2 As New StringBuilder(10)
                For i = i To (aLine.Length - 1)
                    If Not (ziffern.Contains(aLine.Chars(i))) Then Exit For
                    temp2.Append(aLine.Chars(i))  'sollte auch # oder AC zulassen...
                Next i
                checkInteger(temp2.ToString, 1, 16383)
                res.Append(temp2)
                For i = i To (aLine.Length - 1)
                    If aLine.Chars(i) <> " " Then Exit For
                Next i
                skipLangtext(res, i, aLine, ":]")
                If aLine.Chars(i) <> "]" Then Throw New Exception(PUkl2Exp)
                res.Append("]")
                i += 1
            Else
                Throw New Exception(PUarzExp)
            End If
        End If
        ' Trailing spaces are consumed so that the caller finds the next token at i.
        For i = i To (aLine.Length - 1)
            If aLine.Chars(i) <> " " Then Exit For
        Next i
        Return res.ToString
    End Function


    ''' <summary>
    ''' Looks up the long text for the reference written before position i. It finds the run of
    ''' ioZeichen characters before i and reads the number after that run. It then converts the
    ''' letters with AllScanner.getIoType and asks mLangTexteTree for the text, passing mPRIndex2. i
    ''' is passed ByVal, so the caller's position does not move.
    ''' </summary>
    Private Function getLangtext(ByVal i As Integer, ByVal aRow As String) As String
        ' es sollte jetzt immer ein langtext vorliegen. getcol() hatte ein ipk nicht zugelassen.
        Dim li As String = ""
        Dim ln As String = ""
        ' The first backward scan stops on the nearest ioZeichen character at or before i.
        For i = i To 0 Step -1
            If ioZeichen.Contains(aRow.Chars(i)) Then Exit For
        Next i
        Dim i0 As Integer = -1

        ' The second backward scan extends over the whole contiguous ioZeichen run, so i0 marks
        ' its first character. Example, assuming ioZeichen held 'E' and 'A': for 'EA12 x' with i
        ' on 'x', the first scan stops on 'A', the second sets i0 to 0, li becomes 'EA' and ln
        ' becomes '12'.
        For i = i To 0 Step -1          'suche backwards interessanten Langtextbeginn
            If ioZeichen.Contains(aRow.Chars(i)) Then
                i0 = i
            Else
                Exit For
            End If
        Next i
        For i = i0 To aRow.Length - 1
            If Not (ioZeichen.Contains(aRow.Chars(i))) Then Exit For
            li = li & aRow.Chars(i)
        Next i
        For i = i To aRow.Length - 1
            If ziffern.Contains(aRow.Chars(i)) Then Exit For
        Next i
        For i = i To aRow.Length - 1
            If Not (ziffern.Contains(aRow.Chars(i))) Then Exit For
            ln = ln & aRow.Chars(i)
        Next i
        Dim iot As IoTypes = AllScanner.getIoType(li)
        ' Integer.Parse throws when no digits follow the letters, because ln is then empty.
        Dim inr As Integer = Integer.Parse(ln)
        getLangtext = mFolgeTextBox.mMainForm.mLangTexteTree.getLangtext(iot, inr, mPRIndex2)
    End Function



End Class
