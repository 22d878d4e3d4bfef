' Parses SPS row parameters and dispatches whole rows to type-specific handlers. Every token it
' accepts (negation, type, number, bracket, operator) is appended in reading order to the shared
' list mSpsParas. getParas reads a leading row number and hands the text after "=" to
' getLogicParas, which chains getLogicPara operands joined by "&" or "+" and tracks bracket depth
' in mOpenBrackets. The analog parsers chain getAnaPara terms separated by rZeichen characters,
' passing one running index along so each step resumes where the last stopped. getSpsType and
' getSpsTypeM classify a row by the first matching regex in mSpsRx, and the handleSpsRow functions
' switch on mSpsType to call the matching handler.
Imports System.Text
Imports System.Text.RegularExpressions

Partial Public Class SpsUnit

    ''' <summary>
    ''' Expects an analog term, a logic operand, "=", then a chain of analog terms joined by
    ''' rZeichen operators; the one index i is handed to getAnaPara and getLogicPara, and each scan
    ''' below continues from whatever i holds after those calls.
    ''' </summary>
    Public Function getAnaLogicAnaParas(ByVal aParaBlock As String) As Boolean
        Dim i As Integer = 0
        getAnaPara(i, aParaBlock)

        ' Skips ahead to the first gZeichen character, where getLogicPara starts reading type
        ' letters; if none is found i equals Length and getLogicPara throws "Row-length index to
        ' high".
        For i = i To aParaBlock.Length - 1
            If gZeichen.Contains(aParaBlock(i)) Then Exit For
        Next
        getLogicPara(i, aParaBlock)

        For i = i To aParaBlock.Length - 1
            If aParaBlock(i) = "=" Then Exit For
        Next
        ' Steps past the "=" so the next analog term starts on the following character; without an
        ' "=", i ends one past Length.
        i += 1
        Dim nochAna As Boolean
        ' Each pass reads one analog term, skips spaces, then either records an rZeichen operator
        ' and loops, returns True at end of text, or throws SUUnexpChar; e.g. "... = a + b" with
        ' "+" in rZeichen adds "+" on the first pass and returns on the second.
        Do
            nochAna = False
            getAnaPara(i, aParaBlock)
            For i = i To aParaBlock.Length - 1
                If aParaBlock(i) <> " " Then Exit For
            Next
            Dim ind As Integer = -1
            ' Guards the lookup so a term that ends the text leaves ind at -1 instead of indexing
            ' past the end.
            If i < aParaBlock.Length Then ind = rZeichen.IndexOf(aParaBlock(i))
            If ind <> -1 Then
                mSpsParas.Add(rZeichen(ind))
                nochAna = True
                i += 1
            Else
                If i = aParaBlock.Length Then
                    Return True
                Else : Throw New Exception(SUUnexpChar)
                End If
            End If
        Loop While nochAna
        Return True
    End Function

    ''' <summary>
    ''' Same operator-chained loop as the tail of getAnaLogicAnaParas, but starting at index 0 with
    ''' no logic operand or "=" in front.
    ''' </summary>
    Public Function getAnaParas(ByVal aParaBlock As String) As Boolean
        Dim i As Integer = 0
        Dim nochAna As Boolean
        Do
            nochAna = False
            getAnaPara(i, aParaBlock)
            For i = i To aParaBlock.Length - 1
                If aParaBlock(i) <> " " Then Exit For
            Next
            Dim ind As Integer = -1
            If i < aParaBlock.Length Then ind = rZeichen.IndexOf(aParaBlock(i))
            If ind <> -1 Then
                mSpsParas.Add(rZeichen(ind))
                nochAna = True
                i += 1
            Else
                If i = aParaBlock.Length Then
                    Return True
                Else : Throw New Exception(SUUnexpChar)
                End If
            End If
        Loop While nochAna
        Return True
    End Function

    ''' <summary>
    ''' Reads the leading digits as a row number that must lie in 1..8, stores it in normalized form
    ''' (e.g. "07" becomes "7"), then parses the text after "=" as logic operands; no leading digit
    ''' leaves n empty and Integer.Parse throws FormatException.
    ''' </summary>
    Public Function getParas(ByVal aRow As String) As Boolean
        Dim n As String = ""
        Dim i As Integer
        For i = 0 To aRow.Length - 1
            If Not ziffern.Contains(aRow(i)) Then Exit For
            n += aRow(i)
        Next
        n = parseInteger(n, 1, 8)
        mSpsParas.Add(n)
        For i = i To aRow.Length - 1
            If aRow(i) = "=" Then
                ' Steps past the "=" before Exit For, because Exit For skips the loop's own
                ' increment.
                i += 1
                Exit For
            End If
        Next
        For i = i To aRow.Length - 1
            If aRow(i) <> " " Then Exit For
        Next
        ' Without an "=" in the row, i equals Length here and RightRow is empty, so getLogicPara
        ' throws "Row-length index to high".
        Dim RightRow As String = aRow.Substring(i)
        getLogicParas(RightRow)
        Return True
    End Function

#Region "Logic getPara"

    ''' <summary>
    ''' Reads one operand starting at i and advances i past it by reference, appending an optional
    ''' "!", the upper-cased type and its digit string; for example "!T12" with "T" in LogicTypes
    ''' beyond index 1 adds "!", "T" and "12" after checking 12 against that type's limit.
    ''' </summary>
    Public Function getLogicPara(ByRef i As Integer, ByVal aRow As String) As Boolean
        If i > aRow.Length - 1 Then Throw New Exception("Row-length index to high")
        Dim einausFlag As Boolean = False
        Dim einausFound As Boolean = False
        Dim oTyp As String = ""
        Dim oPara As New System.Text.StringBuilder(10)

        For i = i To aRow.Length - 1
            If aRow(i) <> " " Then Exit For
        Next
        ' If only spaces remained, i equals Length here and indexing aRow(i) throws
        ' IndexOutOfRangeException.
        If aRow(i) = "!" Then
            mSpsParas.Add("!")
            einausFlag = True
            i += 1
        End If
        For i = i To aRow.Length - 1
            If aRow(i) <> " " Then Exit For
        Next
        For i = i To aRow.Length - 1
            If Not gZeichen.Contains(aRow(i)) Then Exit For
            oTyp += aRow(i)
        Next

        ' Upper-casing makes the type match case-insensitive, and the upper-cased form is what
        ' gets stored.
        oTyp = oTyp.ToUpper
        ' The first two LogicTypes entries take neither a number nor a "!" negation; a "!" already
        ' read in front of them throws SUEinAusNot.
        If (oTyp = LogicTypes(0)) Or (oTyp = LogicTypes(1)) Then
            einausFound = True
            If einausFlag Then
                Throw New Exception(SUEinAusNot)
            End If
        End If

        ' The type is appended before it is validated, so when a later check throws, mSpsParas
        ' already holds this operand's partial entries.
        mSpsParas.Add(oTyp)

        'Nummer aufbauen
        For i = i To aRow.Length - 1
            If aRow(i) <> " " Then Exit For
        Next
        For i = i To aRow.Length - 1
            If Not ziffern.Contains(aRow(i)) Then Exit For
            oPara.Append(aRow(i))
            ' The first digit following a number-less type throws SUEinAusNums.
            If einausFound Then Throw New Exception(SUEinAusNums)
        Next

        'ist das überhaupt ein LogicTyp?
        Dim LogicArtOK As Boolean = False
        ' Types from index 2 on need a number in 1..LogicLimits(j), and an empty digit string
        ' makes Integer.Parse throw; the normalized value parseInteger returns is discarded, so
        ' digits such as "007" are stored as typed.
        For j As Integer = 0 To LogicTypes.Length - 1
            If oTyp = LogicTypes(j) Then
                If oTyp <> LogicTypes(0) And oTyp <> LogicTypes(1) Then
                    parseInteger(oPara.ToString, 1, LogicLimits(j))
                    LogicArtOK = True
                    Exit For
                Else
                    LogicArtOK = True
                    Exit For
                End If
            End If
        Next
        ' A type not present in LogicTypes, including an empty one, throws SUUnexpChar.
        If Not LogicArtOK Then Throw New Exception(SUUnexpChar)

        ' Number-less types store an empty string here, so each operand always contributes a type
        ' entry and a number entry.
        mSpsParas.Add(oPara.ToString)
        Return True
    End Function
#End Region 'getPara

#Region "Logic getParas"
    ''' <summary>
    ''' Parses operands separated by "&amp;" or "+", each optionally wrapped in brackets, counting
    ''' open brackets in mOpenBrackets, which is reset on every call.
    ''' </summary>
    Public Function getLogicParas(ByVal rightRow As String) As Boolean
        mOpenBrackets = 0
        Dim weiter As Boolean = False
        Dim zaehler As Integer = 0
        Dim j As Integer = 0

        Do
            weiter = False

            'Klammer auf ...
            For j = j To rightRow.Length - 1
                If rightRow(j) <> " " Then Exit For
            Next
            For j = j To rightRow.Length - 1
                If rightRow(j) <> "(" Then Exit For
                mSpsParas.Add("(")
                mOpenBrackets += 1
                ' Archive types below 128 allow a bracket depth of one, so "((" throws at the
                ' second "(".
                If mArchivType < 128 Then
                    If mOpenBrackets > 1 Then Throw New Exception("Zu viele offene Klammern")
                End If
            Next
            ' zaehler counts operands already parsed, so an operand beyond the eleventh throws
            ' SUNumParas.
            If zaehler = 11 Then Throw New Exception(SUNumParas)

            getLogicPara(j, rightRow)
            zaehler += 1

            For j = j To rightRow.Length - 1
                If rightRow(j) <> " " Then Exit For
            Next
            ' Each ")" lowers the depth with no check at this point; too many closers leave a
            ' negative count that the final check rejects.
            For j = j To rightRow.Length - 1
                If rightRow(j) <> ")" Then
                    Exit For
                End If
                mOpenBrackets -= 1
                mSpsParas.Add(")")
            Next

            For j = j To rightRow.Length - 1
                If rightRow(j) <> " " Then Exit For
            Next

            ' After an operand, end of text ends the loop, "&" or "+" continues it, and anything
            ' else throws SUUnexpChar; a trailing operator makes the next getLogicPara throw
            ' because j has reached Length.
            If j < rightRow.Length Then
                If rightRow(j) = "&" Then
                    mSpsParas.Add("&")
                    weiter = True
                    j += 1
                ElseIf rightRow(j) = "+" Then
                    mSpsParas.Add("+")
                    weiter = True
                    j += 1
                Else : Throw New Exception(SUUnexpChar)
                End If
            End If
        Loop While weiter
        ' Any leftover or over-closed bracket throws SUKlammer; e.g. "(A1" leaves a count of 1.
        If mOpenBrackets <> 0 Then Throw New Exception(SUKlammer)
        Return True
    End Function
#End Region 'getParas

#Region "parseInteger, validiere Ana-Para"
    ''' <summary>
    ''' Returns the canonical text of an integer in ugr..ogr inclusive, e.g. "007" with 1..8 gives
    ''' "7", and "9" throws SUAllowed with "1 - 8"; Integer.Parse throws FormatException on empty or
    ''' non-numeric text and OverflowException beyond Int32.
    ''' </summary>
    Public Function parseInteger(ByVal aText As String, ByVal ugr As Integer, ByVal ogr As Integer) As String
        Dim num As Integer = Integer.Parse(aText)
        If num >= ugr And num <= ogr Then
            Return num.ToString
        Else : Throw New Exception(SUAllowed & ugr & " - " & ogr)
        End If
    End Function

    ''' <summary>
    ''' The first analog type accepts -limit..limit (a limit of 100 allows -100 to 100), and all
    ''' others accept 1..limit; an unlisted type throws SUNoPara, and pText is not changed even
    ''' though it is passed by reference.
    ''' </summary>
    Private Function validateAnaParas(ByRef pText As String, ByVal pTypeText As String) As String
        Select Case pTypeText
            Case AnalogTypes(0)         'T
                Return parseInteger(pText, AnalogLimits(0) * -1, AnalogLimits(0))
            Case AnalogTypes(1)         'V
                Return parseInteger(pText, 1, AnalogLimits(1))
            Case AnalogTypes(2)         'ZP
                Return parseInteger(pText, 1, AnalogLimits(2))
            Case AnalogTypes(3)         'ZI
                Return parseInteger(pText, 1, AnalogLimits(3))
            Case AnalogTypes(4)         'ZD
                Return parseInteger(pText, 1, AnalogLimits(4))
            Case AnalogTypes(5)         'ER
                Return parseInteger(pText, 1, AnalogLimits(5))
            Case AnalogTypes(6)
                Return parseInteger(pText, 1, AnalogLimits(6))
            Case AnalogTypes(7)
                Return parseInteger(pText, 1, AnalogLimits(7))
            Case AnalogTypes(8)
                Return parseInteger(pText, 1, AnalogLimits(8))
            Case AnalogTypes(9)
                Return parseInteger(pText, 1, AnalogLimits(9))
            Case Else : Throw New Exception(SUNoPara)
        End Select
    End Function
#End Region 'validiere Ana-Para

    ''' <summary>
    ''' Counts each call in mLoopCounter, drops everything up to and including the first "FOLD",
    ''' strips leading numbering characters, lower-cases the rest and returns the index of the first
    ''' matching mSpsRx regex, so the list order decides which type wins.
    ''' </summary>
    Public Function getSpsType(ByVal aRow As String) As Integer
        mLoopCounter += 1
        Dim k As Integer
        'Hier muss "FOLD ___ xxxxxx" zu "xxxxxx" ausgefiltert werden.
        Dim index As Integer = aRow.IndexOf("FOLD")

        If index <> -1 Then
            ' For example "1.2 FOLD abc" becomes " abc".
            aRow = aRow.Substring(index + 4)
        End If
        For k = 0 To aRow.Length - 1
            If Not nummerierungsZeichen.Contains(aRow(k)) Then Exit For
        Next
        Dim String1 As String = aRow.Substring(k).ToLower
        For k = 0 To mSpsRx.Count - 1
            If mSpsRx.Item(k).IsMatch(String1) Then Return k
        Next
        ' An empty remainder yields 17 only when no regex matches the empty string, because the
        ' regexes are tried first.
        If String1 = "" Then Return 17
        Return -1
    End Function

    ''' <summary>
    ''' Classifies like getSpsType without touching mLoopCounter, but looks for "FOLD " including
    ''' the space and cuts only four characters, so that space stays in front of the remainder.
    ''' </summary>
    Public Function getSpsTypeM(ByVal aRow As String) As Integer
        Dim k As Integer
        'Hier muss "FOLD ___ xxxxxx" zu "xxxxxx" ausgefiltert werden.
        Dim index As Integer = aRow.IndexOf("FOLD ")

        Dim SpsFound As Boolean = False

        If index <> -1 Then
            aRow = aRow.Substring(index + 4)
        End If
        For k = 0 To aRow.Length - 1
            If Not nummerierungsZeichen.Contains(aRow(k)) Then Exit For
        Next
        Dim String1 As String = aRow.Substring(k).ToLower
        For k = 0 To mSpsRx.Count - 1
            If mSpsRx.Item(k).IsMatch(String1) Then
                SpsFound = True
                Exit For
            End If
        Next
        If SpsFound Then
            ' A match at index 14 is reported as 42 inside a macro step or trigger and as 43
            ' otherwise, which selects handleUserSM or handleUserRM in handleSpsRowM.
            If k = 14 Then
                'handelt es sich um Userroutine in einem Makro
                If mIsMakroStep Then
                    Return 42
                ElseIf mIsMakroTrigger Then
                    Return 42
                Else
                    Return 43
                End If
            Else
                Return k
            End If
        End If
        If String1 = "" Then Return 17
        ' "goto label" must be tested before "label", since every "goto label" row also contains
        ' "label".
        If String1.Contains("goto label") Then Return 10
        If String1.Contains("label") Then Return 15
        Return -1
    End Function

    ''' <summary>
    ''' Maps a row's type to its mInsertOrder entry; unclassified rows throw, and the getSpsType
    ''' call also increments mLoopCounter.
    ''' </summary>
    Public Function getInsertOrder(ByVal aRow As String) As Integer
        Dim type As Integer = getSpsType(aRow)
        If type = -1 Then Throw New Exception("Sps-Typ is -1 in 'getInsertOrder'")
        Return mInsertOrder(type)
    End Function

#Region "handleSpsRree"
    ''' <summary>
    ''' Strips the leading numbering characters, takes the type from mSrcUnit.mSpsType rather than
    ''' classifying aRow, and calls the matching handler.
    ''' </summary>
    Public Function handleSpsRowS(ByVal aRow As String) As Integer
        'schneide alle Ziffern und Punkte ab
        Dim i As Integer
        For i = 0 To aRow.Length - 1
            If Not nummerierungsZeichen.Contains(aRow(i)) Then Exit For
        Next
        aRow = aRow.Substring(i)
        mSpsType = mSrcUnit.mSpsType

        ' Type 35 keeps its surrounding whitespace; every other type is trimmed first.
        If mSpsType <> 35 Then
            aRow = aRow.Trim
        End If

        Select Case mSpsType
            Case 0  'out
                handleOutSpsS(aRow)
            Case 3  'Flag
                handleFlagSpsS(aRow)
            Case 5  'warte
                handleWarteSpsS(aRow)
            Case 6  'Timer wahlweise Integer oder Real
                handleTimerSpsS(aRow)
            Case 9  'bin
                handleBinSpsS(aRow)
            Case 10  'goto <z.B. GOTO Label 10>
                handleGotoSpsS(aRow)
            Case 11  'GOTO n-Mal Nummer, Bezugssymbol   'Richtung           'Makro gestellt jetzt REPEAT
                handleRepeatMakroSpsS(aRow)
            Case 12   'Kommentar <z.B. " xxxx">
                handleCommentSpsS(aRow)
            Case 13  'makro
                handleMakroSpsS(aRow)
            Case 15  'label
                handleLabelSpsS(aRow)
            Case 16  'tstop
                handleTStopSpsS(aRow)
            Case 19  'counter
                handleCounterSpsS(aRow)
            Case 18  'merker
                handleMerkerSpsS(aRow)
            Case 20  'bereich
                handleZangeSpsS(aRow)
            Case 22  'Aufeinandervergleich
                handleVergleichSpsS(aRow)
            Case 23  'Puls  'nicht vorhanden
                handlePulsSpsM(aRow)
            Case 26  'Warte-Zeit
                handleWarteZeitSpsS(aRow)
            Case 27  'verriegelung
                handleVerriegelungSpsS(aRow)
            Case 28  'ana-Konstante
                handleAnaKonstSpsS(aRow)
            Case 30  'Analog Vorschub Regelzeit
                handleAnaVpropSpsS(aRow)
            Case 31  'Analog Kostp
                handleAnaKstpSpsS(aRow)
            Case 33  '
                handleVerrAusSpsS(aRow)
            Case 34  'IbusA
                handleIbusASpsS(aRow)
            Case 42   'Userroutine Matching
                handleUserSM(aRow)
            Case 43   'Userroutine RegEx
                handleUserRM(aRow)
            Case 37 'Warte-Zeit
                handleWarteZeit3SpsS(aRow)
            Case 38 'Schritt_ist
                handleSchrittIstSpsS(aRow)


            ' Types 17 and 35 are accepted without a handler, and any unlisted type throws
            ' SUMakroSps followed by the row text.
            Case 17, 35
                Return mSpsType
            Case Else
                Throw New Exception(SUMakroSps & vbCrLf & aRow)
        End Select
        Return mSpsType
    End Function
    ''' <summary>
    ''' Classifies the row itself and cross-checks it against a second row, from getBackParaBlock or
    ''' from getShortSpsRow for goto and label rows; the two types must agree or SUSpsTyp is thrown,
    ''' naming the second type when it is known.
    ''' </summary>
    Public Function handleSpsRowM(ByVal aRow As String) As Integer
        'schneide alle Ziffern und Punkte ab
        Dim i As Integer
        For i = 0 To aRow.Length - 1
            If Not nummerierungsZeichen.Contains(aRow(i)) Then Exit For
        Next
        aRow = aRow.Substring(i)
        mSpsType = getSpsTypeM(aRow)
        ' Types 35 and 44 skip both the cross-check and the trim.
        If (mSpsType <> 35) And (mSpsType <> 44) Then
            Dim SpsType2 As Integer
            If mSpsType <> 10 And mSpsType <> 15 Then
                Dim ParaBlock2 As String = getBackParaBlock()
                SpsType2 = getSpsTypeM(ParaBlock2)
            Else
                'bei Label und Goto zweite Zeile holen
                SpsType2 = getSpsTypeM(getShortSpsRow)
            End If
            If mSpsType <> SpsType2 Then
                If SpsType2 = -1 Then Throw New Exception(SUSpsTyp)
                Throw New Exception(SUSpsTyp & mSpsTypes(SpsType2))
            End If
            aRow = aRow.Trim()
        End If
        Select Case mSpsType
            Case 0  'out
                handleOutSpsM(aRow)
            Case 3  'Flag
                handleFlagSpsM(aRow)
            Case 5  'warte
                handleWarteSpsM(aRow)
            Case 6  'Timer wahlweise Integer oder Real
                handleTimerSpsM(aRow)
            Case 9  'bin
                handleBinSpsM(aRow)
            Case 10  'goto <z.B. GOTO Label 10>
                handleGotoSpsM(aRow)
            Case 11  'GOTO n-Mal Nummer, Bezugssymbol   'Richtung           'Makro gestellt jetzt REPEAT
                handleRepeatMakroSpsM(aRow)
            Case 12   'Kommentar <z.B. " xxxx">
                handleCommentSpsM(aRow)
            Case 13  'makro
                handleMakroSpsM(aRow)
            Case 15  'label
                handleLabelSpsM(aRow)
            Case 16  'tstop
                handleTStopSpsM(aRow)
            Case 19  'counter
                handleCounterSpsM(aRow)
            Case 18  'merker
                handleMerkerSpsM(aRow)
            Case 20  'bereich
                handleZangeSpsM(aRow)
            Case 21  'Position
                handlePositionsFlagM(aRow)
            Case 22 'Aufeinandervergleich
                handleVergleichSpsM(aRow)
            Case 23  'Puls  'nicht vorhanden
                handlePulsSpsM(aRow)
            Case 26  'Warte-Zeit
                handleWarteZeitSpsM(aRow)
            Case 27  'verriegelung
                handleVerriegelungSpsM(aRow)
            Case 28  'ana-Konstante
                handleAnaKonstSpsM(aRow)
            Case 30  'Analog Vorschub Regelzeit
                handleAnaVpropSpsM(aRow)
            Case 31  'Analog Kostp
                handleAnaKstpSpsM(aRow)
            Case 33  '
                handleVerrAusSpsM(aRow)
            Case 34  'IbusA
                handleIbusASpsM(aRow)
            Case 42   'Userroutine Matching
                handleUserSM(aRow)
            Case 43   'Userroutine RegEx
                handleUserRM(aRow)
            Case 37  'Warte-Zeit3
                handleWarteZeit3SpsM(aRow)
            Case 38  'Schritt_Ist
                handleSchrittIstSpsS(aRow)
            Case 44
                handleExpertRow(aRow)
            ' Types 17, 35 and 45 return without a handler; type 45 still has to pass the
            ' cross-check above.
            Case 17, 35, 45
                Return mSpsType
            Case Else
                Throw New Exception(SUMakroSps & vbCrLf & aRow)
        End Select
        Return mSpsType
    End Function
    ''' <summary>
    ''' Trims the row and dispatches on the type stored in mSrcUnit; this variant also covers types
    ''' such as 1, 2, 4, 7, 8, 14 and 36, and only the two BS handlers receive schaltpktErlaubt.
    ''' </summary>
    Public Function handleSpsRow(ByVal aRow As String, ByVal schaltpktErlaubt As Integer) As Integer
        aRow = aRow.Trim
        mSpsType = -1
        mSpsType = mSrcUnit.mSpsType

        Dim ParaBlock2 As String = getBackParaBlock()

        ' Comment rows get a leading space on the fetched parameter block.
        If mSpsType = 12 Then
            ParaBlock2 = " " + ParaBlock2
        End If

        Select Case mSpsType
            Case 0  'out
                handleOutSps(aRow)
            Case 3  'Flag
                handleFlagSps(aRow)
            Case 4  'Fb
                handleFbSps(aRow)
            Case 5  'warte
                handleWarteSps(aRow)
            Case 6  'Timer wahlweise Integer oder Real
                handleTimerSps(aRow)
            Case 7  'upz..
                handleRepeatUpSps(aRow)
            Case 8  'up..
                handleUpSps(aRow)
            Case 9  'bin
                handleBinSps(aRow)
            Case 10  'goto <z.B. GOTO Label 10>
                handleGotoSps(aRow)
            Case 11  'GOTO n-Mal Nummer, Bezugssymbol   'Richtung           'Makro gestellt jetzt REPEAT
                handleRepeatMakroSps(aRow)
            Case 12   'Kommentar <z.B. " xxxx">
                handleCommentSps(aRow)
            Case 13  'makro
                handleMakroSps(aRow)
            Case 14  'makro-user
                handleUserSps(aRow)
            Case 15  'label
                handleLabelSps(aRow)
            Case 16  'tstop
                handleTStopSps(aRow)
            Case 18  'merker
                handleMerkerSps(aRow)
            Case 19  'counter
                handleCounterSps(aRow)
            Case 20  'bereich
                handleZangeSps(aRow)
            Case 22  'Aufeinandervergleich
                handleVergleichSps(aRow)
            Case 23  'Puls  'nicht vorhanden
                handlePulsSps(aRow)
            Case 24  'fb
                handleFbOnlSps(aRow)
            Case 25  '
                handleWarteOnlSps(aRow)
            Case 26  'Warte-Zeit
                handleWarteZeitSps(aRow)
            Case 27  'verriegelung
                handleVerriegelungSps(aRow)
            Case 28  'ana-Konstante
                handleAnaKonstSps(aRow)
            Case 29  'Analog Vorschub
                handleAnaVpropDelaySps(aRow)
            Case 30  'Analog Vorschub Regelzeit
                handleAnaVpropSps(aRow)
            Case 31  'Analog Kostp
                handleAnaKstpSps(aRow)
            Case 32  'pendeln
                handlePendelnSps(aRow)
            Case 1  'BS 
                handleBsSps(aRow, schaltpktErlaubt)
            Case 2  'BS-ANA
                handleBsAnaSps(aRow, schaltpktErlaubt)
            Case 33  '
                handleVerrAusSps(aRow)
            Case 34  'IbusA
                handleIbusASps(aRow)
            Case 36  'ServoZange
                handleServozangeSps(aRow)
            Case 37  'Warte-Zeit3
                handleWarteZeit3Sps(aRow)
            Case 40  'IbgnSps
                handleIbgnSps(aRow)
            Case 17
                Return mSpsType
            ' Type 17 returns unhandled; any type not listed throws SUSpsNot.
            Case Else
                Throw New Exception(SUSpsNot)
        End Select
        Return mSpsType
    End Function
#End Region
End Class
