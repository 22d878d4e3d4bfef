''' <summary>
''' Handles one motion row: it parses the row's header text back into a positional parameter list,
''' builds the short display text from the row's stored parameters, and appends generated program
''' lines to the footer. Each parse method moves one cursor, pos, along the row and repeats the same
''' small steps: skip spaces, read a name up to '=', read digits and pass them to
''' mSpsUnit.parseInteger with fixed bounds, then read a unit up to the next space. The first
''' mismatch throws an Exception. Every list starts with a type code (1 for PTP and KPTP, 2 LIN, 3
''' CIR, 4 KLIN, 5 KCIR) or with "LIN SUCHEN", and ends with "MOVE_TYPE" and a motion tag. The
''' handle methods read mSrcUnit.mParas and mSrcUnit.mSpsFlags and add SrcUnit rows to
''' mFooter.mSrcUnits in the order they are called, and setSpsCallCounterPara numbers triggered rows
''' through a counter passed by reference.
''' </summary>
Public Class MovUnit8
    Inherits MovUnit

    ''' <summary>
    ''' Passes all three arguments on to MovUnit unchanged; this class declares no fields of its
    ''' own.
    ''' </summary>
    Public Sub New(ByVal aSrcUnit As SrcUnit, ByVal aMainForm As MainFormExt, ByVal aKRCType As Globals.ArchivTypes)
        MyBase.New(aSrcUnit, aMainForm, aKRCType)
    End Sub

    ''' <summary>
    ''' Builds the parameter text of a plain motion row by joining fixed slices of mSrcUnit.mParas.
    ''' Index 0 and everything from index 18 on are left out of the text.
    ''' </summary>
    Public Overrides Function createMovViewPart() As String
        ' A short list is reported to the user and yields an empty string instead of an exception,
        ' so callers get "" rather than an index error. The check demands 20 entries although only
        ' indices 1 to 17 are read.
        If mSrcUnit.mParas.Count < 20 Then
            MsgBox("Fehler: zu wenig MovParameter")
            Return ""
        End If

        Dim retVal As String = ""
        ' Members of a group are joined with no separator and each group gets one leading space.
        ' Positions 1-3, 4-6, 7-9 and 14-16 form triples, 10-11 and 12-13 form pairs, and 17
        ' stands alone, matching the name/value/unit layout the parsers produce.
        retVal = retVal & " " & mSrcUnit.mParas(1) & mSrcUnit.mParas(2) & mSrcUnit.mParas(3)
        retVal = retVal & " " & mSrcUnit.mParas(4) & mSrcUnit.mParas(5) & mSrcUnit.mParas(6)
        retVal = retVal & " " & mSrcUnit.mParas(7) & mSrcUnit.mParas(8) & mSrcUnit.mParas(9)
        retVal = retVal & " " & mSrcUnit.mParas(10) & mSrcUnit.mParas(11)
        retVal = retVal & " " & mSrcUnit.mParas(12) & mSrcUnit.mParas(13)
        retVal = retVal & " " & mSrcUnit.mParas(14) & mSrcUnit.mParas(15) & mSrcUnit.mParas(16)
        retVal = retVal & " " & mSrcUnit.mParas(17)
        Return retVal
    End Function
    ''' <summary>
    ''' Rebuilds the display text of a search row from the positions parseLinSuchenValues fills: 9
    ''' and 10 hold the Fern code and number, 11 to 13 the Vred name, value and unit, and 15 and 16
    ''' the Nah code and number. Index 18 is read, so the list needs at least 19 entries; index 17
    ''' is skipped.
    ''' </summary>
    Public Overrides Function createLinSuchenViewPart() As String
        Dim retVal As String = "LIN SUCHEN"
        retVal = retVal & " " & mSrcUnit.mParas(1) & mSrcUnit.mParas(2) & mSrcUnit.mParas(3)
        retVal = retVal & " " & mSrcUnit.mParas(4) & mSrcUnit.mParas(5)
        retVal = retVal & " " & mSrcUnit.mParas(6) & mSrcUnit.mParas(7)
        retVal = retVal & " " & mSrcUnit.mParas(8)
        ' Turns the stored code back into a letter. Only "1" shows as E and any other value shows
        ' as M, so codes "2" and "99" at position 9 followed by position 10 holding "99" display
        ' as "M99".
        If mSrcUnit.mParas(9) = "1" Then
            retVal = retVal & "E"
        Else
            retVal = retVal & "M"
        End If
        retVal = retVal & mSrcUnit.mParas(10)
        retVal = retVal & " " & mSrcUnit.mParas(11) & mSrcUnit.mParas(12) & mSrcUnit.mParas(13)
        retVal = retVal & " " & mSrcUnit.mParas(14)
        ' The Nah code is decoded by the same rule as the Fern code above: "1" shows E, anything
        ' else shows M.
        If mSrcUnit.mParas(15) = "1" Then
            retVal = retVal & "E"
        Else
            retVal = retVal & "M"
        End If
        retVal = retVal & mSrcUnit.mParas(16)
        retVal = retVal & " " & mSrcUnit.mParas(18)
        Return retVal
    End Function


    ''' <summary>
    ''' Parses a PTP row such as "PTP VB=100% VE=0% ACC=100% RobWzg=1 Base=0 SPSTrig=0[1/100s]" into
    ''' 19 entries: "1", then the name, value and unit for VB, VE and ACC, the name and value for
    ''' RobWzg and Base, the name, value and unit for SPSTrig, then "MOVE_TYPE" and "#PTP_MOTION".
    ''' The keywords must appear in exactly this order.
    ''' </summary>
    Public Overrides Function parsePtpValues(ByVal aRow As String) As List(Of String)
        Dim numbers As String = "0123456789"
        Dim signs As String = "ABCDEFGHIJKLMNOPQRSTUVWXYZ"
        ' ņBsp.: PTP P2 VB=30 % 
        Dim newList As New List(Of String)
        Dim pos As Integer = 0

        ' 1. ÜBERSPRINGEN BIS ERSTES ZEICHEN vom Typ Zeichen
        For pos = 0 To aRow.Length - 1
            ' Only uppercase A to Z count as letters here, so leading spaces, punctuation and
            ' lowercase text are skipped. A row with no uppercase letter leaves pos equal to
            ' aRow.Length, and every later loop then reads nothing.
            If signs.Contains(CChar(aRow(pos))) Then
                Exit For
            End If
        Next

        ' 2. Typ lesen  Zeichen oder Ziffern
        Dim item As String = ""
        ' Collects the unbroken run of uppercase letters as the motion keyword. A digit, space or
        ' '=' ends the run, so "PTP VB" yields "PTP".
        For pos = pos To aRow.Length - 1
            If Not signs.Contains(CChar(aRow(pos))) Then
                Exit For
            End If
            item = item & aRow(pos)
        Next
        ' Typ übernehmen
        If item <> getMoveName() Then
            ' A row whose keyword differs from this unit's own motion name is rejected, so editing
            ' the text cannot turn, for example, a PTP row into a LIN row.
            Throw New Exception("Bewegungstyp ändern ist nicht erlaubt" & vbNewLine & _
                                "(Sps-Kommentare müssen mit '1: --' eingegeben werden.)")
        End If
        ' Position 0 carries the numeric type code that the getDefault rows also use as their
        ' first %P entry.
        newList.Add("1") ' für PTP value=1 usw.

        ' 3. ÜBERSPRINGEN BIS ERSTES ZEICHEN vom Typ  Leerzeichen
        For pos = pos To aRow.Length - 1
            ' Leaves pos on the first non-space character after the keyword.
            If aRow(pos) <> " " Then
                Exit For
            End If
        Next

        ' 4. Spaltenname lesen bis zum '=' 'VB='
        item = ""
        ' The name read does not stop at spaces, so any stray text before the '=' becomes part of
        ' the name and fails the check. For "P2 VB=30%" the name read is "P2 VB=". If a row has no
        ' '=', the name is the rest of the row.
        For pos = pos To aRow.Length - 1
            If aRow(pos) = "=" Then
                item = item & "="
                Exit For
            End If
            item = item & CStr(aRow(pos))
        Next
        ' Typ übernehmen
        If item <> "VB=" Then
            Throw New Exception("'VB=' erwartet")
        End If
        newList.Add(item)
        ' Steps over the '=' so the digit read starts on the value.
        pos = pos + 1

        ' 5. Value (erste Ziffern) bis erstes Sonderzeichen (Space) lesen: INITIAL
        item = ""
        ' Only the digits 0 to 9 are taken. A sign, a decimal point or a space ends the value, so
        ' "VB=-5" yields an empty value string.
        For pos = pos To aRow.Length - 1
            If Not numbers.Contains(CChar(aRow(pos))) Then
                Exit For
            End If
            item = item & aRow(pos)
        Next
        ' Bounds 1 and 100 go to mSpsUnit.parseInteger, and its string result replaces item before
        ' it is stored.
        item = mSpsUnit.parseInteger(item, 1, 100)
        newList.Add(item)

        ' =====================
        ' 6. ÜBERSPRINGEN BIS ERSTES ZEICHEN vom Typ  Leerzeichen
        item = ""
        ' The unit is read from the character right after the digits up to the next space. The
        ' unit must therefore follow the value with no gap: "VB=30%" gives "%", while "VB=30 %"
        ' gives an empty unit and throws.
        For pos = pos To aRow.Length - 1
            If aRow(pos) = " " Then
                Exit For
            End If
            item = item & aRow(pos)
        Next
        If item <> "%" Then
            Throw New Exception("'%' erwartet")
        End If
        newList.Add(item)
        ' ======================

        ' 7. ÜBERSPRINGEN BIS ERSTES ZEICHEN vom Typ  Leerzeichen
        item = ""
        ' Skips the spaces that separate the unit from the next keyword.
        For pos = pos To aRow.Length - 1
            If aRow(pos) <> " " Then
                Exit For
            End If
        Next

        ' 8. Spaltenname lesen bis zum '='
        item = ""
        For pos = pos To aRow.Length - 1
            If aRow(pos) = "=" Then
                item = item & "="
                Exit For
            End If
            item = item & CStr(aRow(pos))
        Next
        ' Typ übernehmen
        If item <> "VE=" Then
            Throw New Exception("'VE=' erwartet")
        End If
        newList.Add(item)
        pos = pos + 1

        ' 9. Value (erste Ziffern) bis erstes Sonderzeichen (Space) lesen: VELED
        item = ""
        For pos = pos To aRow.Length - 1
            If Not numbers.Contains(CChar(aRow(pos))) Then
                Exit For
            End If
            item = item & aRow(pos)
        Next
        ' VE accepts 0 to 100, while VB and ACC start at 1.
        item = mSpsUnit.parseInteger(item, 0, 100)
        newList.Add(item)

        ' =====================
        ' 10. ÜBERSPRINGEN BIS ERSTES ZEICHEN vom Typ  Leerzeichen
        item = ""
        For pos = pos To aRow.Length - 1
            If aRow(pos) = " " Then
                Exit For
            End If
            item = item & aRow(pos)
        Next
        If item <> "%" Then
            Throw New Exception("'%' erwartet")
        End If
        newList.Add(item)
        ' ======================

        ' 11. ÜBERSPRINGEN BIS ERSTES ZEICHEN vom Typ  Leerzeichen
        item = ""
        For pos = pos To aRow.Length - 1
            If aRow(pos) <> " " Then
                Exit For
            End If
        Next

        ' 12. Spaltenname lesen bis zum '='
        item = ""
        For pos = pos To aRow.Length - 1
            If aRow(pos) = "=" Then
                item = item & "="
                Exit For
            End If
            item = item & CStr(aRow(pos))
        Next
        ' Typ übernehmen
        If item <> "ACC=" Then
            Throw New Exception("'ACC=' erwartet")
        End If
        newList.Add(item)
        pos = pos + 1

        ' 13. Value (erste Ziffern) bis erstes Sonderzeichen (Space) lesen: BESCHL
        item = ""
        For pos = pos To aRow.Length - 1
            If Not numbers.Contains(CChar(aRow(pos))) Then
                Exit For
            End If
            item = item & aRow(pos)
        Next
        ' ACC is bounded 1 to 100 like VB.
        item = mSpsUnit.parseInteger(item, 1, 100)
        newList.Add(item)

        ' ====================
        ' 14. ÜBERSPRINGEN BIS ERSTES ZEICHEN vom Typ  Leerzeichen "%"
        item = ""
        For pos = pos To aRow.Length - 1
            If aRow(pos) = " " Then
                Exit For
            End If
            item = item & aRow(pos)
        Next
        If item <> "%" Then
            Throw New Exception("'%' erwartet")
        End If
        newList.Add(item)
        ' ================

        ' 15. ÜBERSPRINGEN BIS ERSTES ZEICHEN vom Typ  Leerzeichen
        item = ""
        For pos = pos To aRow.Length - 1
            If aRow(pos) <> " " Then
                Exit For
            End If
        Next

        ' 16. Spaltenname lesen bis zum '='
        item = ""
        For pos = pos To aRow.Length - 1
            If aRow(pos) = "=" Then
                item = item & "="
                Exit For
            End If
            item = item & CStr(aRow(pos))
        Next
        ' Typ übernehmen
        If item <> "RobWzg=" Then
            Throw New Exception("'RobWzg=' erwartet")
        End If
        newList.Add(item)
        pos = pos + 1

        ' 17. Value (erste Ziffern) bis erstes Sonderzeichen (Space) lesen: RobWzg
        item = ""
        For pos = pos To aRow.Length - 1
            If Not numbers.Contains(CChar(aRow(pos))) Then
                Exit For
            End If
            item = item & aRow(pos)
        Next
        ' RobWzg and Base below are both bounded 0 to 32.
        item = mSpsUnit.parseInteger(item, 0, 32)
        newList.Add(item)

        ' 18. ÜBERSPRINGEN BIS ERSTES ZEICHEN vom Typ  Leerzeichen
        item = ""
        For pos = pos To aRow.Length - 1
            If aRow(pos) <> " " Then
                Exit For
            End If
        Next

        ' 19. Spaltenname lesen bis zum '='
        item = ""
        For pos = pos To aRow.Length - 1
            If aRow(pos) = "=" Then
                item = item & "="
                Exit For
            End If
            item = item & CStr(aRow(pos))
        Next
        ' Typ übernehmen
        If item <> "Base=" Then
            Throw New Exception("'Base=' erwartet")
        End If
        newList.Add(item)
        pos = pos + 1

        ' 20. Value (erste Ziffern) bis erstes Sonderzeichen (Space) lesen: Base
        item = ""
        For pos = pos To aRow.Length - 1
            If Not numbers.Contains(CChar(aRow(pos))) Then
                Exit For
            End If
            item = item & aRow(pos)
        Next
        item = mSpsUnit.parseInteger(item, 0, 32)
        newList.Add(item)

        ' 21. ÜBERSPRINGEN BIS ERSTES ZEICHEN vom Typ  Leerzeichen
        item = ""
        For pos = pos To aRow.Length - 1
            If aRow(pos) <> " " Then
                Exit For
            End If
        Next

        ' 22. Spaltenname lesen bis zum '='
        item = ""
        For pos = pos To aRow.Length - 1
            If aRow(pos) = "=" Then
                item = item & "="
                Exit For
            End If
            item = item & CStr(aRow(pos))
        Next
        ' Typ übernehmen
        If item <> "SPSTrig=" Then
            Throw New Exception("'SPSTrig=' erwartet")
        End If
        newList.Add(item)
        pos = pos + 1

        ' 23. Value (erste Ziffern) bis erstes Sonderzeichen (Space) lesen: SPSTrig
        item = ""
        For pos = pos To aRow.Length - 1
            If Not numbers.Contains(CChar(aRow(pos))) Then
                Exit For
            End If
            item = item & aRow(pos)
        Next
        ' SPSTrig accepts 0 to 100 and must be followed directly by the unit "[1/100s]".
        item = mSpsUnit.parseInteger(item, 0, 100)
        newList.Add(item)

        ' ====================
        ' 24. ÜBERSPRINGEN BIS ERSTES ZEICHEN vom Typ  Leerzeichen "[1/100s]"
        item = ""
        For pos = pos To aRow.Length - 1
            If aRow(pos) = " " Then
                Exit For
            End If
            item = item & aRow(pos)
        Next
        ' This is the last check; anything after the next space following "[1/100s]" is never
        ' examined.
        If item <> "[1/100s]" Then
            Throw New Exception("'[1/100s]' erwartet")
        End If
        newList.Add(item)

        ' 25. Kopfdaten auffüllen und returnen
        newList.Add("MOVE_TYPE")
        newList.Add("#PTP_MOTION")

        Return (newList)
    End Function


    ''' <summary>
    ''' Parses LIN and CIR rows with the same layout as parsePtpValues. The differences are: VB is a
    ''' path speed bounded 1 to 2000 with unit "[mm/s]", errors use the localized MyLocals texts,
    ''' and the tag is "#PATH_MOTION". Example: "LIN VB=1750[mm/s] VE=0% ACC=1% RobWzg=1 Base=0
    ''' SPSTrig=0[1/100s]" yields "2" at position 0.
    ''' </summary>
    Public Overrides Function parseLinCirValues(ByVal aRow As String) As List(Of String)
        Dim numbers As String = "0123456789"
        Dim signs As String = "ABCDEFGHIJKLMNOPQRSTUVWXYZ"
        ' &LIN P4 VB=500 mm/s
        Dim newList As New List(Of String)
        Dim pos As Integer = 0

        ' 1. ÜBERSPRINGEN BIS ERSTES ZEICHEN vom Typ Zeichen
        For pos = 0 To aRow.Length - 1
            If signs.Contains(CChar(aRow(pos))) Then
                Exit For
            End If
        Next

        ' 2. Typ lesen  Zeichen
        Dim item As String = ""
        For pos = pos To aRow.Length - 1
            If Not signs.Contains(CChar(aRow(pos))) Then
                Exit For
            End If
            item = item & aRow(pos)
        Next
        ' Typ übernehmen
        If item <> getMoveName() Then
            ' The message comes from MyLocals, unlike the fixed German text in parsePtpValues.
            Throw New Exception(MyLocals.MUNoTypeChange)
        End If
        ' The code is chosen from mMovType, not from the keyword just read. Only Lin gives "2" and
        ' Circ gives "3"; any other mMovType adds no code, so the list then starts with "VB=".
        If mMovType = MovUnit.movTypes.Lin Then
            newList.Add("2") ' für PTP value=1 usw.
        ElseIf mMovType = MovUnit.movTypes.Circ Then
            newList.Add("3")
        End If

        ' 3. ÜBERSPRINGEN BIS ERSTES ZEICHEN vom Typ  Leerzeichen
        For pos = pos To aRow.Length - 1
            If aRow(pos) <> " " Then
                Exit For
            End If
        Next

        ' 4. Spaltenname lesen bis zum '=' 'VB='
        item = ""
        For pos = pos To aRow.Length - 1
            If aRow(pos) = "=" Then
                item = item & "="
                Exit For
            End If
            item = item & CStr(aRow(pos))
        Next
        ' Typ übernehmen
        If item <> "VB=" Then
            Throw New Exception(MyLocals.MUVbExp)
        End If
        newList.Add(item)
        pos = pos + 1

        ' 5. Value (erste Ziffern) bis erstes Sonderzeichen (Space) lesen: INITIAL
        item = ""
        For pos = pos To aRow.Length - 1
            If Not numbers.Contains(CChar(aRow(pos))) Then
                Exit For
            End If
            item = item & aRow(pos)
        Next
        ' The upper bound is 2000 here, against 100 for the percentage speed of PTP rows.
        item = mSpsUnit.parseInteger(item, 1, 2000)
        newList.Add(item)

        ' 6. ÜBERSPRINGEN BIS ERSTES ZEICHEN vom Typ  Leerzeichen "[mm/s]"
        item = ""
        For pos = pos To aRow.Length - 1
            If aRow(pos) = " " Then
                Exit For
            End If
            item = item & aRow(pos)
        Next
        ' The unit must be exactly "[mm/s]"; a bare "mm/s" fails.
        If item <> "[mm/s]" Then
            Throw New Exception(MyLocals.MUmmsExp)
        End If
        newList.Add(item)

        ' 7. ÜBERSPRINGEN BIS ERSTES ZEICHEN vom Typ  Leerzeichen
        item = ""
        For pos = pos To aRow.Length - 1
            If aRow(pos) <> " " Then
                Exit For
            End If
        Next

        ' 8. Spaltenname lesen bis zum '='
        item = ""
        For pos = pos To aRow.Length - 1
            If aRow(pos) = "=" Then
                item = item & "="
                Exit For
            End If
            item = item & CStr(aRow(pos))
        Next
        ' Typ übernehmen
        If item <> "VE=" Then
            Throw New Exception(MyLocals.MUVeExp)
        End If
        newList.Add(item)
        pos = pos + 1

        ' 9. Value (erste Ziffern) bis erstes Sonderzeichen (Space) lesen: VELED
        item = ""
        For pos = pos To aRow.Length - 1
            If Not numbers.Contains(CChar(aRow(pos))) Then
                Exit For
            End If
            item = item & aRow(pos)
        Next
        ' VE stays a percentage from 0 to 100 in path rows, as in PTP rows.
        item = mSpsUnit.parseInteger(item, 0, 100)
        newList.Add(item)

        ' 10. ÜBERSPRINGEN BIS ERSTES ZEICHEN vom Typ  Leerzeichen
        item = ""
        For pos = pos To aRow.Length - 1
            If aRow(pos) = " " Then
                Exit For
            End If
            item = item & aRow(pos)
        Next
        If item <> "%" Then
            Throw New Exception(MyLocals.MUooExp)
        End If
        newList.Add(item)

        ' 11. ÜBERSPRINGEN BIS ERSTES ZEICHEN vom Typ  Leerzeichen
        item = ""
        For pos = pos To aRow.Length - 1
            If aRow(pos) <> " " Then
                Exit For
            End If
        Next

        ' 12. Spaltenname lesen bis zum '='
        item = ""
        For pos = pos To aRow.Length - 1
            If aRow(pos) = "=" Then
                item = item & "="
                Exit For
            End If
            item = item & CStr(aRow(pos))
        Next
        ' Typ übernehmen
        If item <> "ACC=" Then
            Throw New Exception(MyLocals.MUAccExp)
        End If
        newList.Add(item)
        pos = pos + 1

        ' 13. Value (erste Ziffern) bis erstes Sonderzeichen (Space) lesen: BESCHL
        item = ""
        For pos = pos To aRow.Length - 1
            If Not numbers.Contains(CChar(aRow(pos))) Then
                Exit For
            End If
            item = item & aRow(pos)
        Next
        item = mSpsUnit.parseInteger(item, 1, 100)
        newList.Add(item)

        ' 14. ÜBERSPRINGEN BIS ERSTES ZEICHEN vom Typ  Leerzeichen
        item = ""
        For pos = pos To aRow.Length - 1
            If aRow(pos) = " " Then
                Exit For
            End If
            item = item & aRow(pos)
        Next
        If item <> "%" Then
            Throw New Exception(MyLocals.MUooExp)
        End If
        newList.Add(item)

        ' 15. ÜBERSPRINGEN BIS ERSTES ZEICHEN vom Typ  Leerzeichen
        item = ""
        For pos = pos To aRow.Length - 1
            If aRow(pos) <> " " Then
                Exit For
            End If
        Next

        ' 16. Spaltenname lesen bis zum '='
        item = ""
        For pos = pos To aRow.Length - 1
            If aRow(pos) = "=" Then
                item = item & "="
                Exit For
            End If
            item = item & CStr(aRow(pos))
        Next
        ' Typ übernehmen
        If item <> "RobWzg=" Then
            Throw New Exception(MyLocals.MU8RobWzgExp)
        End If
        newList.Add(item)
        pos = pos + 1

        ' 17. Value (erste Ziffern) bis erstes Sonderzeichen (Space) lesen: RobWzg
        item = ""
        For pos = pos To aRow.Length - 1
            If Not numbers.Contains(CChar(aRow(pos))) Then
                Exit For
            End If
            item = item & aRow(pos)
        Next
        ' RobWzg and Base keep the 0 to 32 range used for every motion type in this class.
        item = mSpsUnit.parseInteger(item, 0, 32)
        newList.Add(item)

        ' 18. ÜBERSPRINGEN BIS ERSTES ZEICHEN vom Typ  Leerzeichen
        item = ""
        For pos = pos To aRow.Length - 1
            If aRow(pos) <> " " Then
                Exit For
            End If
        Next

        ' 19. Spaltenname lesen bis zum '='
        item = ""
        For pos = pos To aRow.Length - 1
            If aRow(pos) = "=" Then
                item = item & "="
                Exit For
            End If
            item = item & CStr(aRow(pos))
        Next
        ' Typ übernehmen
        If item <> "Base=" Then
            Throw New Exception(MyLocals.MU8BaseExp)
        End If
        newList.Add(item)
        pos = pos + 1

        ' 20. Value (erste Ziffern) bis erstes Sonderzeichen (Space) lesen: Base
        item = ""
        For pos = pos To aRow.Length - 1
            If Not numbers.Contains(CChar(aRow(pos))) Then
                Exit For
            End If
            item = item & aRow(pos)
        Next
        item = mSpsUnit.parseInteger(item, 0, 32)
        newList.Add(item)

        ' 21. ÜBERSPRINGEN BIS ERSTES ZEICHEN vom Typ  Leerzeichen
        item = ""
        For pos = pos To aRow.Length - 1
            If aRow(pos) <> " " Then
                Exit For
            End If
        Next

        ' 22. Spaltenname lesen bis zum '='
        item = ""
        For pos = pos To aRow.Length - 1
            If aRow(pos) = "=" Then
                item = item & "="
                Exit For
            End If
            item = item & CStr(aRow(pos))
        Next
        ' @8 Typ übernehmen
        If item <> "SPSTrig=" Then
            Throw New Exception(MyLocals.MUSpstrigExp)
        End If
        newList.Add(item)
        pos = pos + 1

        ' @9 Value (erste Ziffern) bis erstes Sonderzeichen (Space) lesen: SPSTrig
        item = ""
        For pos = pos To aRow.Length - 1
            If Not numbers.Contains(CChar(aRow(pos))) Then
                Exit For
            End If
            item = item & aRow(pos)
        Next
        ' SPSTrig keeps the 0 to 100 range and is followed by "[1/100s]", as in PTP rows.
        item = mSpsUnit.parseInteger(item, 0, 100)
        newList.Add(item)

        ' @10 ÜBERSPRINGEN BIS ERSTES ZEICHEN vom Typ  Leerzeichen "[1/100s]"
        item = ""
        For pos = pos To aRow.Length - 1
            If aRow(pos) = " " Then
                Exit For
            End If
            item = item & aRow(pos)
        Next
        If item <> "[1/100s]" Then
            Throw New Exception(MyLocals.MU100Exp)
        End If
        newList.Add(item)

        ' @12 Kopfdaten auffüllen und returnen
        newList.Add("MOVE_TYPE")
        newList.Add("#PATH_MOTION")

        Return (newList)
    End Function

    ''' <summary>
    ''' Parses a KPTP row with the PTP layout except that "Genau=" with a value from 0 to 300 and
    ''' unit "[mm]" replaces the VE slot, and the tag is "#KPTP_MOTION". It is not an override,
    ''' unlike the other parsers.
    ''' </summary>
    Function parseKptpValues(ByVal aRow As String) As List(Of String)
        Dim numbers As String = "0123456789"
        Dim signs As String = "ABCDEFGHIJKLMNOPQRSTUVWXYZ"
        ' ņBsp.: PTP P2 VB=30 % 
        Dim newList As New List(Of String)
        Dim pos As Integer = 0

        ' 1. ÜBERSPRINGEN BIS ERSTES ZEICHEN vom Typ Zeichen
        For pos = 0 To aRow.Length - 1
            If signs.Contains(CChar(aRow(pos))) Then
                Exit For
            End If
        Next

        ' 2. Typ lesen  Zeichen oder Ziffern
        Dim item As String = ""
        For pos = pos To aRow.Length - 1
            If Not signs.Contains(CChar(aRow(pos))) Then
                Exit For
            End If
            item = item & aRow(pos)
        Next
        ' Typ übernehmen
        If item <> getMoveName() Then
            Throw New Exception("Bewegungstyp ändern ist nicht erlaubt" & vbNewLine & _
                                "(Sps-Kommentare müssen mit '1: --' eingegeben werden.)")
        End If
        ' The type code "1" is the same as for PTP. A KPTP list differs from a PTP list only in
        ' its name at index 4, its unit at index 6 and its tag.
        newList.Add("1") ' für PTP value=1 usw.

        ' 3. ÜBERSPRINGEN BIS ERSTES ZEICHEN vom Typ  Leerzeichen
        For pos = pos To aRow.Length - 1
            If aRow(pos) <> " " Then
                Exit For
            End If
        Next

        ' 4. Spaltenname lesen bis zum '=' 'VB='
        item = ""
        For pos = pos To aRow.Length - 1
            If aRow(pos) = "=" Then
                item = item & "="
                Exit For
            End If
            item = item & CStr(aRow(pos))
        Next
        ' Typ übernehmen
        If item <> "VB=" Then
            Throw New Exception("'VB=' erwartet")
        End If
        newList.Add(item)
        pos = pos + 1

        ' 5. Value (erste Ziffern) bis erstes Sonderzeichen (Space) lesen: INITIAL
        item = ""
        For pos = pos To aRow.Length - 1
            If Not numbers.Contains(CChar(aRow(pos))) Then
                Exit For
            End If
            item = item & aRow(pos)
        Next
        item = mSpsUnit.parseInteger(item, 1, 100)
        newList.Add(item)

        ' =====================
        ' 6. ÜBERSPRINGEN BIS ERSTES ZEICHEN vom Typ  Leerzeichen
        item = ""
        For pos = pos To aRow.Length - 1
            If aRow(pos) = " " Then
                Exit For
            End If
            item = item & aRow(pos)
        Next
        If item <> "%" Then
            Throw New Exception("'%' erwartet")
        End If
        newList.Add(item)
        ' ======================

        ' 7. ÜBERSPRINGEN BIS ERSTES ZEICHEN vom Typ  Leerzeichen
        item = ""
        For pos = pos To aRow.Length - 1
            If aRow(pos) <> " " Then
                Exit For
            End If
        Next

        ' 8. Spaltenname lesen bis zum '='
        item = ""
        For pos = pos To aRow.Length - 1
            If aRow(pos) = "=" Then
                item = item & "="
                Exit For
            End If
            item = item & CStr(aRow(pos))
        Next
        ' Typ übernehmen
        If item <> "Genau=" Then
            Throw New Exception(MyLocals.MUGenauExp)
        End If
        newList.Add(item)
        pos = pos + 1

        ' 9. Value (erste Ziffern) bis erstes Sonderzeichen (Space) lesen: Genau
        item = ""
        For pos = pos To aRow.Length - 1
            If Not numbers.Contains(CChar(aRow(pos))) Then
                Exit For
            End If
            item = item & aRow(pos)
        Next
        ' Genau accepts 0 to 300.
        item = mSpsUnit.parseInteger(item, 0, 300)
        newList.Add(item)

        ' 10. ÜBERSPRINGEN BIS ERSTES ZEICHEN vom Typ  Leerzeichen
        item = ""
        For pos = pos To aRow.Length - 1
            If aRow(pos) = " " Then
                Exit For
            End If
            item = item & aRow(pos)
        Next
        ' The unit must be exactly "[mm]", written directly after the digits.
        If item <> "[mm]" Then
            Throw New Exception(MyLocals.MUmmExp)
        End If
        newList.Add(item)

        ' 11. ÜBERSPRINGEN BIS ERSTES ZEICHEN vom Typ  Leerzeichen
        item = ""
        For pos = pos To aRow.Length - 1
            If aRow(pos) <> " " Then
                Exit For
            End If
        Next

        ' 12. Spaltenname lesen bis zum '='
        item = ""
        For pos = pos To aRow.Length - 1
            If aRow(pos) = "=" Then
                item = item & "="
                Exit For
            End If
            item = item & CStr(aRow(pos))
        Next
        ' Typ übernehmen
        If item <> "ACC=" Then
            Throw New Exception("'ACC=' erwartet")
        End If
        newList.Add(item)
        pos = pos + 1

        ' 13. Value (erste Ziffern) bis erstes Sonderzeichen (Space) lesen: BESCHL
        item = ""
        For pos = pos To aRow.Length - 1
            If Not numbers.Contains(CChar(aRow(pos))) Then
                Exit For
            End If
            item = item & aRow(pos)
        Next
        item = mSpsUnit.parseInteger(item, 1, 100)
        newList.Add(item)

        ' ====================
        ' 14. ÜBERSPRINGEN BIS ERSTES ZEICHEN vom Typ  Leerzeichen "%"
        item = ""
        For pos = pos To aRow.Length - 1
            If aRow(pos) = " " Then
                Exit For
            End If
            item = item & aRow(pos)
        Next
        If item <> "%" Then
            Throw New Exception("'%' erwartet")
        End If
        newList.Add(item)
        ' ================

        ' 15. ÜBERSPRINGEN BIS ERSTES ZEICHEN vom Typ  Leerzeichen
        item = ""
        For pos = pos To aRow.Length - 1
            If aRow(pos) <> " " Then
                Exit For
            End If
        Next

        ' 16. Spaltenname lesen bis zum '='
        item = ""
        For pos = pos To aRow.Length - 1
            If aRow(pos) = "=" Then
                item = item & "="
                Exit For
            End If
            item = item & CStr(aRow(pos))
        Next
        ' Typ übernehmen
        If item <> "RobWzg=" Then
            Throw New Exception("'RobWzg=' erwartet")
        End If
        newList.Add(item)
        pos = pos + 1

        ' 17. Value (erste Ziffern) bis erstes Sonderzeichen (Space) lesen: RobWzg
        item = ""
        For pos = pos To aRow.Length - 1
            If Not numbers.Contains(CChar(aRow(pos))) Then
                Exit For
            End If
            item = item & aRow(pos)
        Next
        item = mSpsUnit.parseInteger(item, 0, 32)
        newList.Add(item)

        ' 18. ÜBERSPRINGEN BIS ERSTES ZEICHEN vom Typ  Leerzeichen
        item = ""
        For pos = pos To aRow.Length - 1
            If aRow(pos) <> " " Then
                Exit For
            End If
        Next

        ' 19. Spaltenname lesen bis zum '='
        item = ""
        For pos = pos To aRow.Length - 1
            If aRow(pos) = "=" Then
                item = item & "="
                Exit For
            End If
            item = item & CStr(aRow(pos))
        Next
        ' Typ übernehmen
        If item <> "Base=" Then
            Throw New Exception("'Base=' erwartet")
        End If
        newList.Add(item)
        pos = pos + 1

        ' 20. Value (erste Ziffern) bis erstes Sonderzeichen (Space) lesen: Base
        item = ""
        For pos = pos To aRow.Length - 1
            If Not numbers.Contains(CChar(aRow(pos))) Then
                Exit For
            End If
            item = item & aRow(pos)
        Next
        item = mSpsUnit.parseInteger(item, 0, 32)
        newList.Add(item)

        ' 21. ÜBERSPRINGEN BIS ERSTES ZEICHEN vom Typ  Leerzeichen
        item = ""
        For pos = pos To aRow.Length - 1
            If aRow(pos) <> " " Then
                Exit For
            End If
        Next

        ' 22. Spaltenname lesen bis zum '='
        item = ""
        For pos = pos To aRow.Length - 1
            If aRow(pos) = "=" Then
                item = item & "="
                Exit For
            End If
            item = item & CStr(aRow(pos))
        Next
        ' Typ übernehmen
        If item <> "SPSTrig=" Then
            Throw New Exception("'SPSTrig=' erwartet")
        End If
        newList.Add(item)
        pos = pos + 1

        ' 23. Value (erste Ziffern) bis erstes Sonderzeichen (Space) lesen: SPSTrig
        item = ""
        For pos = pos To aRow.Length - 1
            If Not numbers.Contains(CChar(aRow(pos))) Then
                Exit For
            End If
            item = item & aRow(pos)
        Next
        item = mSpsUnit.parseInteger(item, 0, 100)
        newList.Add(item)

        ' ====================
        ' 24. ÜBERSPRINGEN BIS ERSTES ZEICHEN vom Typ  Leerzeichen "[1/100s]"
        item = ""
        For pos = pos To aRow.Length - 1
            If aRow(pos) = " " Then
                Exit For
            End If
            item = item & aRow(pos)
        Next
        If item <> "[1/100s]" Then
            Throw New Exception("'[1/100s]' erwartet")
        End If
        newList.Add(item)

        ' 25. Kopfdaten auffüllen und returnen
        newList.Add("MOVE_TYPE")
        ' "#KPTP_MOTION" is the only thing besides the Genau slot that tells this list apart from
        ' a PTP list.
        newList.Add("#KPTP_MOTION")

        Return (newList)
    End Function

    ''' <summary>
    ''' Parses KLIN and KCIR rows. It combines the path speed of parseLinCirValues (VB from 1 to
    ''' 2000 with "[mm/s]") with the Genau slot of parseKptpValues (0 to 300 with "[mm]"), and ends
    ''' with "#GLUE_MOTION".
    ''' </summary>
    Public Overrides Function parseKlinKcirValues(ByVal aRow As String) As List(Of String)
        Dim numbers As String = "0123456789"
        Dim signs As String = "ABCDEFGHIJKLMNOPQRSTUVWXYZ"
        ' &LIN P4 VB=500 mm/s
        Dim newList As New List(Of String)
        Dim pos As Integer = 0

        ' 1. ÜBERSPRINGEN BIS ERSTES ZEICHEN vom Typ Zeichen
        For pos = 0 To aRow.Length - 1
            If signs.Contains(CChar(aRow(pos))) Then
                Exit For
            End If
        Next

        ' 2. Typ lesen  Zeichen
        Dim item As String = ""
        For pos = pos To aRow.Length - 1
            If Not signs.Contains(CChar(aRow(pos))) Then
                Exit For
            End If
            item = item & aRow(pos)
        Next
        ' Typ übernehmen
        If item <> getMoveName() Then
            Throw New Exception(MyLocals.MUNoTypeChange)
        End If
        ' The codes 4 and 5 again come from mMovType; any other motion type adds no code, which
        ' shifts all later positions down by one.
        If mMovType = MovUnit.movTypes.Klin Then
            newList.Add("4") ' für PTP value=1 usw.
        ElseIf mMovType = MovUnit.movTypes.Kcirc Then
            newList.Add("5")
        End If

        ' 3. ÜBERSPRINGEN BIS ERSTES ZEICHEN vom Typ  Leerzeichen
        For pos = pos To aRow.Length - 1
            If aRow(pos) <> " " Then
                Exit For
            End If
        Next

        ' 4. Spaltenname lesen bis zum '=' 'VB='
        item = ""
        For pos = pos To aRow.Length - 1
            If aRow(pos) = "=" Then
                item = item & "="
                Exit For
            End If
            item = item & CStr(aRow(pos))
        Next
        ' Typ übernehmen
        If item <> "VB=" Then
            Throw New Exception(MyLocals.MUVbExp)
        End If
        newList.Add(item)
        pos = pos + 1

        ' 5. Value (erste Ziffern) bis erstes Sonderzeichen (Space) lesen: INITIAL
        item = ""
        For pos = pos To aRow.Length - 1
            If Not numbers.Contains(CChar(aRow(pos))) Then
                Exit For
            End If
            item = item & aRow(pos)
        Next
        ' The VB bounds are the same as for LIN and CIR rows.
        item = mSpsUnit.parseInteger(item, 1, 2000)
        newList.Add(item)

        ' 6. ÜBERSPRINGEN BIS ERSTES ZEICHEN vom Typ  Leerzeichen "[mm/s]"
        item = ""
        For pos = pos To aRow.Length - 1
            If aRow(pos) = " " Then
                Exit For
            End If
            item = item & aRow(pos)
        Next
        If item <> "[mm/s]" Then
            Throw New Exception(MyLocals.MUmmsExp)
        End If
        newList.Add(item)

        ' 7. ÜBERSPRINGEN BIS ERSTES ZEICHEN vom Typ  Leerzeichen
        item = ""
        For pos = pos To aRow.Length - 1
            If aRow(pos) <> " " Then
                Exit For
            End If
        Next

        ' 8. Spaltenname lesen bis zum '='
        item = ""
        For pos = pos To aRow.Length - 1
            If aRow(pos) = "=" Then
                item = item & "="
                Exit For
            End If
            item = item & CStr(aRow(pos))
        Next
        ' Typ übernehmen
        If item <> "Genau=" Then
            Throw New Exception(MyLocals.MUGenauExp)
        End If
        newList.Add(item)
        pos = pos + 1

        ' 9. Value (erste Ziffern) bis erstes Sonderzeichen (Space) lesen: Genau
        item = ""
        For pos = pos To aRow.Length - 1
            If Not numbers.Contains(CChar(aRow(pos))) Then
                Exit For
            End If
            item = item & aRow(pos)
        Next
        ' The Genau bounds are the same as in parseKptpValues.
        item = mSpsUnit.parseInteger(item, 0, 300)
        newList.Add(item)

        ' 10. ÜBERSPRINGEN BIS ERSTES ZEICHEN vom Typ  Leerzeichen
        item = ""
        For pos = pos To aRow.Length - 1
            If aRow(pos) = " " Then
                Exit For
            End If
            item = item & aRow(pos)
        Next
        If item <> "[mm]" Then
            Throw New Exception(MyLocals.MUmmExp)
        End If
        newList.Add(item)

        ' 11. ÜBERSPRINGEN BIS ERSTES ZEICHEN vom Typ  Leerzeichen
        item = ""
        For pos = pos To aRow.Length - 1
            If aRow(pos) <> " " Then
                Exit For
            End If
        Next

        ' 12. Spaltenname lesen bis zum '='
        item = ""
        For pos = pos To aRow.Length - 1
            If aRow(pos) = "=" Then
                item = item & "="
                Exit For
            End If
            item = item & CStr(aRow(pos))
        Next
        ' Typ übernehmen
        If item <> "ACC=" Then
            Throw New Exception("'ACC=' erwartet")
        End If
        newList.Add(item)
        pos = pos + 1

        ' 13. Value (erste Ziffern) bis erstes Sonderzeichen (Space) lesen: BESCHL
        item = ""
        For pos = pos To aRow.Length - 1
            If Not numbers.Contains(CChar(aRow(pos))) Then
                Exit For
            End If
            item = item & aRow(pos)
        Next
        item = mSpsUnit.parseInteger(item, 1, 100)
        newList.Add(item)

        ' 14. ÜBERSPRINGEN BIS ERSTES ZEICHEN vom Typ  Leerzeichen
        item = ""
        For pos = pos To aRow.Length - 1
            If aRow(pos) = " " Then
                Exit For
            End If
            item = item & aRow(pos)
        Next
        If item <> "%" Then
            Throw New Exception(MyLocals.MUNoTypeChange)
        End If
        newList.Add(item)

        ' 15. ÜBERSPRINGEN BIS ERSTES ZEICHEN vom Typ  Leerzeichen
        item = ""
        For pos = pos To aRow.Length - 1
            If aRow(pos) <> " " Then
                Exit For
            End If
        Next

        ' 16. Spaltenname lesen bis zum '='
        item = ""
        For pos = pos To aRow.Length - 1
            If aRow(pos) = "=" Then
                item = item & "="
                Exit For
            End If
            item = item & CStr(aRow(pos))
        Next
        ' Typ übernehmen
        If item <> "RobWzg=" Then
            Throw New Exception(MyLocals.MU8RobWzgExp)
        End If
        newList.Add(item)
        pos = pos + 1

        ' 17. Value (erste Ziffern) bis erstes Sonderzeichen (Space) lesen: RobWzg
        item = ""
        For pos = pos To aRow.Length - 1
            If Not numbers.Contains(CChar(aRow(pos))) Then
                Exit For
            End If
            item = item & aRow(pos)
        Next
        item = mSpsUnit.parseInteger(item, 0, 32)
        newList.Add(item)

        ' 18. ÜBERSPRINGEN BIS ERSTES ZEICHEN vom Typ  Leerzeichen
        item = ""
        For pos = pos To aRow.Length - 1
            If aRow(pos) <> " " Then
                Exit For
            End If
        Next

        ' 19. Spaltenname lesen bis zum '='
        item = ""
        For pos = pos To aRow.Length - 1
            If aRow(pos) = "=" Then
                item = item & "="
                Exit For
            End If
            item = item & CStr(aRow(pos))
        Next
        ' Typ übernehmen
        If item <> "Base=" Then
            Throw New Exception(MyLocals.MU8BaseExp)
        End If
        newList.Add(item)
        pos = pos + 1

        ' 20. Value (erste Ziffern) bis erstes Sonderzeichen (Space) lesen: Base
        item = ""
        For pos = pos To aRow.Length - 1
            If Not numbers.Contains(CChar(aRow(pos))) Then
                Exit For
            End If
            item = item & aRow(pos)
        Next
        item = mSpsUnit.parseInteger(item, 0, 32)
        newList.Add(item)

        ' 21. ÜBERSPRINGEN BIS ERSTES ZEICHEN vom Typ  Leerzeichen
        item = ""
        For pos = pos To aRow.Length - 1
            If aRow(pos) <> " " Then
                Exit For
            End If
        Next

        ' 22. Spaltenname lesen bis zum '='
        item = ""
        For pos = pos To aRow.Length - 1
            If aRow(pos) = "=" Then
                item = item & "="
                Exit For
            End If
            item = item & CStr(aRow(pos))
        Next
        ' Typ übernehmen
        If item <> "SPSTrig=" Then
            Throw New Exception(MyLocals.MUSpstrigExp)
        End If
        newList.Add(item)
        pos = pos + 1

        ' @9 Value (erste Ziffern) bis erstes Sonderzeichen (Space) lesen: SPSTrig
        item = ""
        For pos = pos To aRow.Length - 1
            If Not numbers.Contains(CChar(aRow(pos))) Then
                Exit For
            End If
            item = item & aRow(pos)
        Next
        item = mSpsUnit.parseInteger(item, 0, 100)
        newList.Add(item)

        ' @10 ÜBERSPRINGEN BIS ERSTES ZEICHEN vom Typ  Leerzeichen "[1/100s]"
        item = ""
        For pos = pos To aRow.Length - 1
            If aRow(pos) = " " Then
                Exit For
            End If
            item = item & aRow(pos)
        Next
        If item <> "[1/100s]" Then
            Throw New Exception(MyLocals.MU100Exp)
        End If
        newList.Add(item)

        ' @12 Kopfdaten auffüllen und returnen
        newList.Add("MOVE_TYPE")
        ' The glue tag sets these lists apart from LIN and CIR lists, which otherwise differ only
        ' in the Genau slot.
        newList.Add("#GLUE_MOTION")

        Return (newList)
    End Function

    ''' <summary>
    ''' For search rows only, emits one interrupt declaration whose trigger is built from the Nah
    ''' code at position 15 and the Nah number at position 16. Example: "1" and "5" produce
    ''' "INTERRUPT DECL 12 WHEN $IN[5] DO VW (#SUCH_STOP,TRUE)". Other motion types add nothing.
    ''' </summary>
    Public Overrides Function handleInterrupt12Row() As Boolean
        If mMovType = movTypes.LinSuchen Then
            ' =================================
            ' INTERRUPT DECL 12 WHEN .....
            ' =================================
            Dim cond As String = ""
            ' Code "1" (E) chooses an input, code "2" (M) a cycle flag, and any other code throws.
            If mSrcUnit.mParas(15) = "1" Then 'SPSTrig
                cond = String.Format("$IN[{0}]", mSrcUnit.mParas(16))
            ElseIf mSrcUnit.mParas(15) = "2" Then 'SPSTrig
                cond = String.Format("$CYCFLAG[{0}]", mSrcUnit.mParas(16))
            Else
                Throw New Exception(MyLocals.MUPara12)
            End If
            ' The nine leading spaces keep the generated row aligned with the other footer rows
            ' built in this class.
            Dim row As String = "         INTERRUPT DECL 12 WHEN "
            row = row & cond & " DO VW (#SUCH_STOP,TRUE)"
            Dim retValSrcUnit As New SrcUnit(row)
            mFooter.mSrcUnits.Add(retValSrcUnit)
        End If
    End Function
    ''' <summary>
    ''' Emits a trigger row for rows that carry an SPS trigger, except search rows, whose trigger is
    ''' handled by handleLinSuchenRows. The method returns True whether or not a row was added.
    ''' </summary>
    Public Overrides Function handleSpsTrigCallRow(ByVal spsCallCounter As Integer) As Boolean
        If mSrcUnit.mSpsFlags.mHasSpsTrig AndAlso Not mMovType = movTypes.LinSuchen Then
            Dim trigNrStr As String
            ' This And does not short-circuit, so all three flags are always read. The first
            ' branch gives a text expression, for example counter 7 becomes "7+10000*UES_RES".
            ' With only the VE flag the result is the literal sum 10007, and otherwise it is plain
            ' "7".
            If mSrcUnit.mSpsFlags.mVeFlag And mSrcUnit.mSpsFlags.mHasMakro And Not mSrcUnit.mSpsFlags.mHasRepeatMakro Then
                trigNrStr = spsCallCounter.ToString & "+10000*UES_RES"
            ElseIf mSrcUnit.mSpsFlags.mVeFlag Then
                trigNrStr = (10000 + spsCallCounter).ToString
            Else
                trigNrStr = spsCallCounter.ToString
            End If

            Dim delay As String = "0"
            ' Position 15 holds the SPSTrig value. A zero value gives delay 0; any other value is
            ' negated with a zero appended, so "5" becomes "-50" and "12" becomes "-120". CDbl
            ' throws on text that is not a number.
            If CDbl(mSrcUnit.mParas(15)) <> 0 Then
                delay = "-" & mSrcUnit.mParas(15) & "0"
            End If

            ' Example: counter 3, no VE flag and SPSTrig "5" give "TRIGGER WHEN DISTANCE=1
            ' DELAY=-50 DO SPS_TRIG(3) PRIO=-1".
            Dim row As String = "         TRIGGER WHEN DISTANCE=1 DELAY=" & delay _
            & " DO SPS_TRIG(" & trigNrStr & ") PRIO=-1"
            Dim retValSrcUnit As New SrcUnit(row)
            mFooter.mSrcUnits.Add(retValSrcUnit)
        End If
        Return True
    End Function
    ''' <summary>
    ''' Parses a search row such as "LIN SUCHEN VB=1750[mm/s] RobWzg=1 Base=0 Fern=M99 Vred=10%
    ''' Nah=M5" into 19 entries: the keyword, the VB name, value and unit, the RobWzg and Base names
    ''' and values, the Fern name, code and number, the Vred name, value and unit, the Nah name,
    ''' code and number, then "MOVE_TYPE" and "#PATH_MOTION". There is no VE, ACC or SPSTrig slot.
    ''' </summary>
    Overrides Function parseLinSuchenValues(ByVal aRow As String) As List(Of String)
        Dim numbers As String = "0123456789"
        Dim signs As String = "ABCDEFGHIJKLMNOPQRSTUVWXYZ"

        '  0123456789012345678
        ' "LIN SUCHEN VB=500[mm/s]  RobWzg=1 Base=0 Fern= M99 Vred=10% Nah=M5"
        ' LIN SUCHEN VB=1750[mm/s] RobWzg=1 Base=0 Fern=M99 Vred=10% Nah=M5 


        Dim newList As New List(Of String)
        Dim pos As Integer
        Dim item As String = ""
        Dim vLimit As Integer

        ' The keyword is found anywhere in the row, so any text before it is ignored. Without it
        ' the row is rejected before anything is added.
        pos = aRow.IndexOf("LIN SUCHEN")
        If pos = -1 Then
            Throw New Exception(MyLocals.MULinSuchenExp)
        End If
        ' The scan that follows starts 10 characters further on, which is the length of "LIN
        ' SUCHEN", so it begins on the character right after the keyword.
        newList.Add("LIN SUCHEN")

        ' *1. Überspringen bis zu 1. Leerzeichen nach VB=
        For pos = pos + 10 To aRow.Length - 1
            If aRow(pos) <> " " Then
                Exit For
            End If
        Next

        ' 2. Spaltenname lesen bis zum '='
        item = ""
        For pos = pos To aRow.Length - 1
            If aRow(pos) = "=" Then
                item = item & "="
                Exit For
            End If
            item = item & CStr(aRow(pos))
        Next
        ' Typ übernehmen
        If item <> "VB=" Then
            Throw New Exception(MyLocals.MUVbExp)
        End If
        newList.Add(item)
        pos = pos + 1

        ' 3. Value (erste Ziffern) bis erstes Sonderzeichen (Space) lesen
        item = ""
        For pos = pos To aRow.Length - 1
            If Not numbers.Contains(CChar(aRow(pos))) Then
                Exit For
            End If
            item = item & aRow(pos)
        Next
        ' The VB bounds are the same as for LIN rows.
        item = mSpsUnit.parseInteger(item, 1, 2000)
        newList.Add(item)

        ' 4. ÜBERSPRINGEN BIS ERSTES ZEICHEN vom Typ  Leerzeichen "[mm/s]"
        item = ""
        For pos = pos To aRow.Length - 1
            If aRow(pos) = " " Then
                Exit For
            End If
            item = item & aRow(pos)
        Next
        If item <> "[mm/s]" Then
            Throw New Exception(MyLocals.MUmmsExp)
        End If
        newList.Add(item)

        '* 5. Überspringen bis zu 1. Leerzeichen nach [mm/s]
        For pos = pos To aRow.Length - 1
            If aRow(pos) <> " " Then
                Exit For
            End If
        Next

        ' 6. Spaltenname lesen bis zum '='
        item = ""
        For pos = pos To aRow.Length - 1
            If aRow(pos) = "=" Then
                item = item & "="
                Exit For
            End If
            item = item & CStr(aRow(pos))
        Next
        ' Typ übernehmen
        If item <> "RobWzg=" Then
            Throw New Exception(MyLocals.MU8RobWzgExp)
        End If
        newList.Add(item)
        pos = pos + 1

        ' 7. Value (erste Ziffern) bis erstes Sonderzeichen (Space) lesen
        item = ""
        For pos = pos To aRow.Length - 1
            If Not numbers.Contains(CChar(aRow(pos))) Then
                Exit For
            End If
            item = item & aRow(pos)
        Next
        ' The RobWzg range is the same as in the other parsers.
        item = mSpsUnit.parseInteger(item, 0, 32)
        newList.Add(item)

        '* 8. Überspringen bis zu 1. Leerzeichen nach item
        For pos = pos To aRow.Length - 1
            If aRow(pos) <> " " Then
                Exit For
            End If
        Next

        ' 9. Spaltenname lesen bis zum '='
        item = ""
        For pos = pos To aRow.Length - 1
            If aRow(pos) = "=" Then
                item = item & "="
                Exit For
            End If
            item = item & CStr(aRow(pos))
        Next
        ' Typ übernehmen
        If item <> "Base=" Then
            Throw New Exception(MyLocals.MU8BaseExp)
        End If
        newList.Add(item)
        pos = pos + 1

        ' 10. Value (erste Ziffern) bis erstes Sonderzeichen (Space) lesen
        item = ""
        For pos = pos To aRow.Length - 1
            ' Unlike every other value read, Base tolerates spaces after its '=', so "Base= 0" is
            ' accepted.
            If aRow(pos) <> " " Then
                Exit For
            End If
        Next
        item = ""
        For pos = pos To aRow.Length - 1
            If Not numbers.Contains(CChar(aRow(pos))) Then
                Exit For
            End If
            item = item & aRow(pos)
        Next
        item = mSpsUnit.parseInteger(item, 0, 32)
        newList.Add(item)

        '* 11. Überspringen bis zu 1. Leerzeichen nach 'Fern='
        For pos = pos To aRow.Length - 1
            If aRow(pos) <> " " Then
                Exit For
            End If
        Next

        ' 12. Spaltenname lesen bis zum '='
        item = ""
        For pos = pos To aRow.Length - 1
            If aRow(pos) = "=" Then
                item = item & "="
                Exit For
            End If
            item = item & CStr(aRow(pos))
        Next
        ' Typ übernehmen
        If item <> "Fern=" Then
            Throw New Exception(MyLocals.MUFernExp)
        End If
        newList.Add(item)
        pos = pos + 1

        '13. E ó M Ziffer bis zum "VRED="
        item = ""
        ' Reads the run of uppercase letters right after "Fern="; it must be exactly "E" or "M". A
        ' space after the '=' gives an empty run and throws, so "Fern= M99" is rejected, and
        ' "EM99" is rejected too.
        For pos = pos To aRow.Length - 1
            If Not signs.Contains(CChar(aRow(pos))) Then
                Exit For
            End If
            item = item & aRow(pos)
        Next
        ' Grenze: E = IO-Limit, M = 200
        If item = "E" Then
            newList.Add("1")
            ' For E the upper bound comes from the I/O settings of the main form at parse time.
            ' For M it is fixed at 200, so "Fern=M250" fails while "Fern=M99" passes.
            vLimit = mMainForm.mIoSettings.mIoLimit
        ElseIf item = "M" Then
            newList.Add("2")
            vLimit = 200
        Else
            Throw New Exception(MyLocals.MUEMExp)
        End If

        ' 14. ÜBERSPRUNGEN BIS ZUR 1.Ziffer
        item = ""
        For pos = pos To aRow.Length - 1
            If Not numbers.Contains(CChar(aRow(pos))) Then
                Exit For
            End If
            item = item & aRow(pos)
        Next
        ' The Fern number is bounded by the limit chosen from the letter, and stored at position
        ' 10 right after the code.
        item = mSpsUnit.parseInteger(item, 1, vLimit)
        newList.Add(item)

        ' 15. Überspringen bis zu 1. Leerzeichen nach "Vred="
        item = ""
        For pos = pos To aRow.Length - 1
            If aRow(pos) <> " " Then
                Exit For
            End If
        Next
        ' Spaltenname lesen bis zum '='
        item = ""
        For pos = pos To aRow.Length - 1
            If aRow(pos) = "=" Then
                item = item & "="
                Exit For
            End If
            item = item & CStr(aRow(pos))
        Next
        ' Typ übernehmen
        If item <> "Vred=" Then
            Throw New Exception(MyLocals.MUVredExp)
        End If
        newList.Add(item)

        item = ""
        ' Steps over the '=' of "Vred=".
        pos = pos + 1
        ' 16. Value (erste Ziffern) bis erstes Sonderzeichen (Space) lesen
        For pos = pos To aRow.Length - 1
            If Not numbers.Contains(CChar(aRow(pos))) Then
                Exit For
            End If
            item = item & aRow(pos)
        Next
        ' Vred is a percentage from 1 to 100 and must be followed directly by "%".
        item = mSpsUnit.parseInteger(item, 1, 100)
        newList.Add(item)

        ' 17. ÜBERSPRINGEN BIS ERSTES ZEICHEN vom Typ  Leerzeichen "%"
        item = ""
        For pos = pos To aRow.Length - 1
            If aRow(pos) = " " Then
                Exit For
            End If
            item = item & aRow(pos)
        Next
        If item <> "%" Then
            Throw New Exception(MyLocals.MUooExp)
        End If
        newList.Add(item)

        ' 18. Überspringen bis zu 1. Leerzeichen danach
        item = ""
        For pos = pos To aRow.Length - 1
            If aRow(pos) <> " " Then
                Exit For
            End If
        Next
        ' Spaltenname lesen bis zum '='
        item = ""
        For pos = pos To aRow.Length - 1
            If aRow(pos) = "=" Then
                item = item & "="
                Exit For
            End If
            item = item & CStr(aRow(pos))
        Next
        ' Typ übernehmen
        If item <> "Nah=" Then
            Throw New Exception(MyLocals.MUNahExp)
        End If
        newList.Add(item)

        '* 19. E ó M
        item = ""
        ' Steps over the '=' of "Nah=" so the letter read starts on E or M.
        pos = pos + 1
        For pos = pos To aRow.Length - 1
            If Not signs.Contains(CChar(aRow(pos))) Then
                Exit For
            End If
            item = item & aRow(pos)
        Next

        ' Grenze: E = IO-Limit, M = 200
        If item = "E" Then
            ' Nah codes and limits follow the same rule as Fern: E gives "1" with the I/O limit, M
            ' gives "2" with the limit 200.
            newList.Add("1")
            vLimit = mMainForm.mIoSettings.mIoLimit
        ElseIf item = "M" Then
            newList.Add("2")
            vLimit = 200
        Else
            Throw New Exception(MyLocals.MUEMExp)
        End If

        item = ""
        For pos = pos To aRow.Length - 1
            If Not numbers.Contains(CChar(aRow(pos))) Then
                Exit For
            End If
            item = item & aRow(pos)
        Next
        ' Anything after the Nah digits is not examined.
        item = mSpsUnit.parseInteger(item, 1, vLimit)
        newList.Add(item)

        ' 20.1. Detail:Kopfdaten auffüllen und returnen
        newList.Add("MOVE_TYPE")
        newList.Add("#PATH_MOTION")

        Return newList
    End Function
    ''' <summary>
    ''' Maps a search list onto the 19-entry layout of parseLinCirValues. Entries 0 to 3 (keyword
    ''' and VB) and 4 to 7 (RobWzg and Base) are copied, and fixed values are inserted for VE 0%,
    ''' ACC 100% and SPSTrig 0. The Fern, Vred and Nah data are dropped, and entry 0 keeps whatever
    ''' the search list held there rather than the LIN code "2". An input with fewer than 8 entries
    ''' throws on indexing.
    ''' </summary>
    Public Overrides Function prepareLinSuchenValues(ByVal LinSuchenValues As List(Of String)) As List(Of String)
        ' hier wird die Suchbewegung als LIN-Bewegung umgesetzt. Ganz Einfach. Ohne "LIN_SUCHEN"

        ' LIN-Values wie sie der Anwender im Viewer sieht
        Dim linValues As List(Of String) = New List(Of String)( _
            { _
              LinSuchenValues(0), _
              LinSuchenValues(1), _
              LinSuchenValues(2), _
              LinSuchenValues(3), _
              "VE=", _
              "0", _
              "%", _
              "ACC=", _
              "100", _
              "%", _
              LinSuchenValues(4), _
              LinSuchenValues(5), _
              LinSuchenValues(6), _
              LinSuchenValues(7), _
              "SPSTrig=", _
              "0", _
              "[1/100s]", _
              "MOVE_TYPE", _
              "#PATH_MOTION" _
            })
        ' The result has VE, ACC, RobWzg, Base and SPSTrig at the same indices a LIN list from
        ' parseLinCirValues uses, so code that reads LIN lists by position can take it.
        Return linValues
    End Function
    ''' <summary>
    ''' Appends the footer rows of a search motion: the target point, the start call with the search
    ''' parameters, and, when the row has an SPS trigger, an end marker. It reads the same positions
    ''' parseLinSuchenValues fills and always returns True.
    ''' </summary>
    Overrides Function handleLinSuchenRows(ByVal point As Integer) As Boolean

        ' For point 4 this gives "Z_PUNKT=P4".
        Dim rowStr As String = "         Z_PUNKT=P" & point
        Dim retValSrcUnit As New SrcUnit(rowStr)
        mFooter.mSrcUnits.Add(retValSrcUnit)

        ' The arguments are the Nah number (16), the Fern number (10) and the Vred value (12), in
        ' that order. With Fern=M99, Vred=10% and Nah=M5 the row so far reads "VW
        ' (#SUCH_START,TRUE,5,99,10".
        rowStr = "         VW (#SUCH_START,TRUE," & mSrcUnit.mParas(16) & ","
        rowStr = rowStr & mSrcUnit.mParas(10) & "," & mSrcUnit.mParas(12)
        Dim startFlag As String = ""
        ' The Fern code at position 9 and the Nah code at position 15 combine into one flag: E/E
        ' gives 1, M/E gives 2, E/M gives 3 and M/M gives 4. Codes other than "1" or "2" leave the
        ' flag empty, which yields ",," in the row.
        If mSrcUnit.mParas(9) = "1" And mSrcUnit.mParas(15) = "1" Then
            startFlag = "1"
        ElseIf mSrcUnit.mParas(9) = "2" And mSrcUnit.mParas(15) = "1" Then
            startFlag = "2"
        ElseIf mSrcUnit.mParas(9) = "1" And mSrcUnit.mParas(15) = "2" Then
            startFlag = "3"
        ElseIf mSrcUnit.mParas(9) = "2" And mSrcUnit.mParas(15) = "2" Then
            startFlag = "4"
        End If
        rowStr = rowStr & "," & startFlag & ","
        ' The last argument tells the start call whether this row carries an SPS trigger, so M99
        ' and M5 without a trigger end as ",4,FALSE)".
        If mSrcUnit.mSpsFlags.mHasSpsTrig Then
            rowStr = rowStr & "TRUE)"
        Else
            rowStr = rowStr & "FALSE)"
        End If
        retValSrcUnit = New SrcUnit(rowStr)
        mFooter.mSrcUnits.Add(retValSrcUnit)

        ' The end marker is added only together with TRUE above, keeping the two rows consistent.
        If mSrcUnit.mSpsFlags.mHasSpsTrig Then
            retValSrcUnit = New SrcUnit("         SEARCH_END = TRUE")
            mFooter.mSrcUnits.Add(retValSrcUnit)
        End If

        Return True
    End Function
    ''' <summary>
    ''' For every child unit classed as USR (SPS type 14), a UserSpsUnit8 builds a parameter line
    ''' and the matching advance lines are appended to the footer. The ini file is checked only when
    ''' such a child exists; TypeOf gives False for Nothing, so a missing file then throws.
    ''' </summary>
    Overrides Function handleUsrAdvRows(ByVal aUserIniFile8 As UserIniFile) As Boolean
        If mSrcUnit.mSpsFlags.mHasUsr Then
            For Each unit As SrcUnit In mSrcUnit.mSrcUnits
                ' unit = ASSIGN_15 Call Usr_NameUsr ... "Nein$Ja"
                If mSpsUnit.getSpsType(unit.mStartLine) = 14 Then 'ist USR!
                    If TypeOf aUserIniFile8 Is UserIniFile Then
                        ' The child unit is wrapped with the fixed archive type and user SPS type,
                        ' whatever type this motion unit was created with.
                        Dim usrUnit As New UserSpsUnit8(unit, mMainForm, Globals.ArchivTypes.VKRC8, SpsUnit.SpsTypes.userType)
                        Dim paraLine As String = usrUnit.createParaLine
                        Dim retValUnit As List(Of SrcUnitBase) = usrUnit.getUserAdvLines(paraLine)
                        ' AddRange keeps the order of the returned lines, and children are visited
                        ' in list order, so the footer receives the USR blocks in program order.
                        mFooter.mSrcUnits.AddRange(retValUnit)
                    Else
                        Throw New Exception("Missing vw_User.Ini File")
                    End If
                End If
            Next
        End If
        Return True
    End Function
    ''' <summary>
    ''' Same walk as handleUsrAdvRows, but it appends the main lines from getUserMainLines.
    ''' </summary>
    Public Overrides Function handleUsrMainRows(ByVal aUserIniFile As UserIniFile) As Boolean
        If mSrcUnit.mSpsFlags.mHasUsr Then
            ' The ini file is required as soon as the USR flag is set, before any child is looked
            ' at, even if no child turns out to be of type 14.
            If aUserIniFile Is Nothing Then
                Throw New Exception("Missing vw_User.ini")
            End If

            For Each unit As SrcUnit In mSrcUnit.mSrcUnits
                ' unit = ASSIGN_15 Call Usr_NameUsr ... "Nein$Ja"
                If mSpsUnit.getSpsType(unit.mStartLine) = 14 Then 'ist USR!
                    If TypeOf aUserIniFile Is UserIniFile Then
                        Dim usrUnit As New UserSpsUnit8(unit, mMainForm, Globals.ArchivTypes.VKRC8, SpsUnit.SpsTypes.userType)
                        Dim paraLine As String = usrUnit.createParaLine
                        ' Only the kind of generated lines differs from handleUsrAdvRows; the
                        ' parameter line is built the same way.
                        Dim retValUnit As List(Of SrcUnitBase) = usrUnit.getUserMainLines(paraLine)
                        mFooter.mSrcUnits.AddRange(retValUnit)
                    End If
                End If
            Next
        End If
        Return True
    End Function
    Function handleServozangeParaRows() As Boolean
        If mSrcUnit.mSpsFlags.mHasServozange Then
            For Each unit As SrcUnit In mSrcUnit.mSrcUnits
                mSpsUnit.getSpsType(unit.mStartLine)
            Next
        End If
    End Function

    ''' <summary>
    ''' Hands out the next SPS trigger number. A triggered row raises the caller's counter by one
    ''' through ByRef and stores the new value; a row without a trigger stores "-1" and leaves the
    ''' counter alone. Example: counter 4 and a triggered row store "5", and the caller continues
    ''' from 5.
    ''' </summary>
    Overrides Function setSpsCallCounterPara(ByRef spsCallCounter As Integer) As Boolean
        Dim retVal As Boolean
        Dim errFlag As Integer = 0
        ' Search rows keep the number one slot further on, at index 21 instead of 20.
        If mMovType = movTypes.LinSuchen Then
            errFlag = 1
        End If

        If mSrcUnit.mSpsFlags.mHasSpsTrig Then
            spsCallCounter = spsCallCounter + 1
            ' mParas must already hold the target index; a shorter list throws here.
            mSrcUnit.mParas(20 + errFlag) = spsCallCounter.ToString

        Else
            mSrcUnit.mParas(20 + errFlag) = "-1"
        End If
        Return retVal
    End Function

    ''' <summary>
    ''' Copies only the start line of the default row for aMovType into this unit; the end line, the
    ''' children and the parameter list stay as they were.
    ''' </summary>
    Public Overrides Sub setDefaultStartLine(ByVal aMovType As MovUnit.movTypes)
        ' Vorbelegung vom Typ Start von einer bestehenden Bewegungszeile einer anderen Bewegungszeile
        Dim aSrcUnit As SrcUnit
        aSrcUnit = getDefaultMovSrcUnit(aMovType)
        ' getDefaultMovSrcUnit builds a new default unit on every call, so only its start line
        ' survives.
        mSrcUnit.mStartLine = aSrcUnit.mStartLine
    End Sub
    ''' <summary>
    ''' Builds a fresh default PTP row: a fold header with the readable parameter text, the same
    ''' values as %P entries, the closing ";ENDFOLD", and an empty SPS block followed by a footer as
    ''' children.
    ''' </summary>
    Public Overrides Function getDefaultPtpSrcUnit() As SrcUnit
        ' The header text and the %P entries must agree. Entry 1 is the type code 1 that
        ' parsePtpValues puts at position 0, entries 2 to 17 repeat VB=100%, VE=0%, ACC=100%,
        ' RobWzg=1, Base=0 and SPSTrig=0[1/100s], and entry 21 differs from the -1 the LIN default
        ' uses.
        Dim retVal As New SrcUnit("   ;FOLD PTP VB=100% VE=0% ACC=100% RobWzg=1 Base=0 SPSTrig=0[1/100s] ;%{P}%MKUKATPVW,%CMOVE8,%VPTP,%P 1:1, 2: VB=, 3:100, 4:%, 5: VE=, 6:0, 7:%, 8: ACC=, 9:100, 10:%, 11: RobWzg=, 12:1, 13: Base=, 14:0, 15: SPSTrig=, 16:0, 17:[1/100s], 18: , 19:0, 20:-1, 21:1")
        retVal.mEndLine = "   ;ENDFOLD"
        ' The empty SPS block is added before the footer; every getDefault method below keeps this
        ' child order.
        retVal.mSrcUnits.Add(getDefaultLeerSps)
        retVal.mSrcUnits.Add(getDefaultFooter)
        Return retVal
    End Function
    Public Overrides Function getDefaultLinSrcUnit() As SrcUnit
        ' Entry 1 is 2, the code parseLinCirValues gives Lin rows, and VB 1750 lies inside that
        ' parser's 1 to 2000 range.
        Dim retVal As New SrcUnit("   ;FOLD LIN VB=1750[mm/s] VE=0% ACC=1% RobWzg=1 Base=0 SPSTrig=0[1/100s]  ;%{P}%MKUKATPVW,%CMOVE8,%VLIN,%P 1:2, 2: VB=, 3:1750, 4:[mm/s], 5: VE=, 6:0, 7:%, 8: ACC=, 9:1, 10:%, 11: RobWzg=, 12:1, 13: Base=, 14:0, 15: SPSTrig=, 16:0, 17:[1/100s], 18: , 19:3, 20:-1, 21:-1")
        retVal.mEndLine = "   ;ENDFOLD"
        retVal.mSrcUnits.Add(getDefaultLeerSps)
        retVal.mSrcUnits.Add(getDefaultFooter)
        Return retVal
    End Function
    Public Overrides Function getDefaultCirSrcUnit() As SrcUnit
        ' Same as the LIN default except for type code 3 and the numbers in entries 19 and 20.
        Dim retVal As New SrcUnit("   ;FOLD CIR VB=1750[mm/s] VE=0% ACC=1% RobWzg=1 Base=0 SPSTrig=0[1/100s]  ;%{P}%MKUKATPVW,%CMOVE8,%VCIR,%P 1:3, 2: VB=, 3:1750, 4:[mm/s], 5: VE=, 6:0, 7:%, 8: ACC=, 9:1, 10:%, 11: RobWzg=, 12:1, 13: Base=, 14:0, 15: SPSTrig=, 16:0, 17:[1/100s], 18: , 19:4, 20:5, 21:-1")
        retVal.mEndLine = "   ;ENDFOLD"
        retVal.mSrcUnits.Add(getDefaultLeerSps)
        retVal.mSrcUnits.Add(getDefaultFooter)
        Return retVal
    End Function

    Public Overrides Function getDefaultKlinSrcUnit() As SrcUnit
        ' KLIN puts Genau=1[mm] in the VE slot, so entries 5 to 7 hold "Genau=", 1 and "[mm]",
        ' matching parseKlinKcirValues, and entry 1 is its code 4.
        Dim retVal As New SrcUnit("   ;FOLD KLIN VB=1750[mm/s] Genau=1[mm] ACC=1% RobWzg=1 Base=0 SPSTrig=0[1/100s]  ;%{P}%MKUKATPVW,%CMOVE8,%VKLIN,%P 1:4, 2: VB=, 3:1750, 4:[mm/s], 5: Genau=, 6:1, 7:[mm], 8: ACC=, 9:1, 10:%, 11: RobWzg=, 12:1, 13: Base=, 14:0, 15: SPSTrig=, 16:0, 17:[1/100s], 18: , 19:6, 20:-1, 21:-1")
        retVal.mEndLine = "   ;ENDFOLD"
        retVal.mSrcUnits.Add(getDefaultLeerSps)
        retVal.mSrcUnits.Add(getDefaultFooter)
        Return retVal
    End Function

    Public Overrides Function getDefaultKcirSrcUnit() As SrcUnit
        ' KCIR uses code 5 with the same Genau slot as KLIN.
        Dim retVal As New SrcUnit("   ;FOLD KCIR VB=1750[mm/s] Genau=1[mm] ACC=1% RobWzg=1 Base=0 SPSTrig=0[1/100s]  ;%{P}%MKUKATPVW,%CMOVE8,%VKCIR,%P 1:5, 2: VB=, 3:1750, 4:[mm/s], 5: Genau=, 6:1, 7:[mm], 8: ACC=, 9:1, 10:%, 11: RobWzg=, 12:1, 13: Base=, 14:0, 15: SPSTrig=, 16:0, 17:[1/100s], 18: , 19:7, 20:8, 21:-1")
        retVal.mEndLine = "   ;ENDFOLD"
        retVal.mSrcUnits.Add(getDefaultLeerSps)
        retVal.mSrcUnits.Add(getDefaultFooter)
        Return retVal
    End Function

    Public Overrides Function getDefaultLinSuchenSrcUnit() As SrcUnit
        ' The %P entries follow parseLinSuchenValues position for position: Fern=M99 appears as
        ' 10:2 and 11:99 because M is coded "2", and Nah=M5 as 16:2 and 17:5. This default has one
        ' entry more than the others, which matches the shifted index in setSpsCallCounterPara.
        Dim retVal As New SrcUnit("   ;FOLD LIN SUCHEN VB=1750[mm/s] RobWzg=1 Base=0 Fern=M99 Vred=10% Nah=M5  ;%{P}%MKUKATPVW,%CSUCHEN8,%VSUCHEN,%P 1:LIN SUCHEN, 2: VB=, 3:1750, 4:[mm/s], 5: RobWzg=, 6:1, 7: Base=, 8:0, 9: Fern=, 10:2, 11:99, 12: Vred=, 13:10, 14:%, 15: Nah=, 16:2, 17:5, 18: , 19: , 20:9, 21:-1, 22:3")
        retVal.mEndLine = "   ;ENDFOLD"
        retVal.mSrcUnits.Add(getDefaultLeerSps)
        retVal.mSrcUnits.Add(getDefaultFooter)
        Return retVal
    End Function

End Class
