' Turns one command row for analog output (VPROP, delayed VPROP, KST+P) or weaving (Pendeln) into
' a parameter list, a fold caption and generated trigger rows, all kept on the shared SpsUnit
' state. Each command follows the same path: a get…Paras parser fills mSpsParas, a create…ViewPart
' method rebuilds the caption from those entries, and a handle… method writes the fold header into
' mSrcUnit.mStartLine. Several handlers also call a create…Trig… method that rewrites
' mSrcUnit.mTrigRows. The view and trigger builders read mSpsParas by index, so they must run
' after the matching parser has filled it. The parsers shown report bad input by throwing, with a
' message naming the expected token.
Imports System.Math

Partial Public Class SpsUnit

    ''' <summary>
    ''' Rebuilds the VPROP trigger rows: an ANA_DELAY assignment, then one VW(#ANAOUT, ...) call.
    ''' mTrigRows is cleared first, so repeated calls replace the rows rather than append to them.
    ''' Always returns True.
    ''' </summary>
    Public Function createAnaVpropTrigRows() As Boolean
        Dim line, part As String
        Dim iRow As SrcUnit
        Dim pos As Integer
        mSrcUnit.mTrigRows.Clear()

        ' The variable name is ANA_DELAY with parameter 1 appended, and it is set to 0 before the
        ' output call.
        line = mGap1 + "ANA_DELAY" + mSpsParas(1) + "=0"
        iRow = New SrcUnit(line)
        mSrcUnit.mTrigRows.Add(iRow)

        line = mGap1 + "VW(#ANAOUT,"

        ' The entry indices are fixed: the logic part comes from entry 2 and the analog parts from
        ' entries 3 and 5, whether or not entry 2 is "!". The literal 2 after the logic part
        ' separates this row from the KST+P row, which writes 3 in the same slot.
        pos = 2
        part = getLogicTrigPart(pos)
        line = line + part + ",2," & mSpsParas(1) + ","
        pos = pos + 1
        part = createAnalogTrigPart(pos)
        line = line + part + ","
        pos = pos + 2
        part = createAnalogTrigPart(pos)
        line = line + part + ")"

        iRow = New SrcUnit(line)
        mSrcUnit.mTrigRows.Add(iRow)
        Return True
    End Function
    ''' <summary>
    ''' Builds the caption for the delayed VPROP command. It walks the same indices as
    ''' createAnaVpropViewPart, then adds a DELAY section that ends at the [ms] entry.
    ''' </summary>
    Public Function createAnaVPropDelayViewPart() As String
        Dim foldline As String
        Dim i As Integer
        Dim pos As Integer
        Dim pos1 As Integer

        foldline = mSpsParas(0)
        foldline = foldline + mSpsParas(1) + " ( "
        foldline = foldline + mSpsParas(2) + mSpsParas(3)
        pos = 4
        ' A "!" in entry 2 is followed by one extra entry. That entry is appended, and every later
        ' index shifts by one.
        If mSpsParas(2) = "!" Then
            foldline = foldline + mSpsParas(pos)
            pos = pos + 1
        End If
        foldline = foldline + " ) = VPROP: "
        ' Skips one entry, which the caption replaces with the literal text "VPROP:".
        pos = pos + 1
        i = 0
        ' Finds the index where the value ends. If the marker is missing, the loop runs out with i
        ' = Count, so the range reaches the last entry. If pos is already past the end, i stays at
        ' pos and the range ends at pos - 1.
        For i = pos To mSpsParas.Count - 1
            If mSpsParas(i) = "[mm/Sek]" Then
                Exit For
            End If
        Next
        foldline = foldline + getAnaViewPart(pos, i - 1)
        ' The start index moves by a fixed two entries, not by the scan result i, and the next
        ' scan begins there.
        pos = pos + 2

        foldline = foldline + " [mm/Sek] OFFS: "
        ' pos1 only seeds the scan, so pos stays the start of the range passed to getAnaViewPart.
        pos1 = pos
        For i = pos1 To mSpsParas.Count - 1
            If mSpsParas(i) = "[mV]" Then
                Exit For
            End If
        Next
        foldline = foldline + getAnaViewPart(pos, i - 1)
        pos = pos + 2

        foldline = foldline + "[mV] DELAY: "
        pos1 = pos
        For i = pos1 To mSpsParas.Count - 1
            If mSpsParas(i) = "[ms]" Then
                Exit For
            End If
        Next
        foldline = foldline + getAnaViewPart(pos, i - 1)
        foldline = foldline + "[ms]"

        Return foldline

    End Function
    ''' <summary>
    ''' Builds the VPROP caption: the logic header from entries 0 to 3 (plus 4 after "!"), then the
    ''' speed value up to the [mm/Sek] entry, then the offset value up to the [mV] entry. Each value
    ''' is rendered by getAnaViewPart over the range found by scanning.
    ''' </summary>
    Public Function createAnaVpropViewPart() As String
        Dim foldline As String
        Dim i As Integer
        Dim pos As Integer
        Dim pos1 As Integer

        foldline = mSpsParas(0)
        foldline = foldline + mSpsParas(1) + " ( "
        foldline = foldline + mSpsParas(2) + mSpsParas(3)
        pos = 4
        If mSpsParas(2) = "!" Then
            foldline = foldline + mSpsParas(pos)
            pos = pos + 1
        End If
        foldline = foldline + " ) = VPROP: "
        pos = pos + 1
        i = 0
        For i = pos To mSpsParas.Count - 1
            If mSpsParas(i) = "[mm/Sek]" Then
                Exit For
            End If
        Next
        foldline = foldline + getAnaViewPart(pos, i - 1)
        pos = pos + 2

        foldline = foldline + " [mm/Sek] OFFS: "
        pos1 = pos
        For i = pos1 To mSpsParas.Count - 1
            If mSpsParas(i) = "[mV]" Then
                Exit For
            End If
        Next
        foldline = foldline + getAnaViewPart(pos, i - 1)

        foldline = foldline + "[mV]"


        Return foldline
    End Function

    ''' <summary>
    ''' Parses the delayed VPROP parameters from the block that getBackParaBlock returns and passes
    ''' on the parser's result. No caption or rows are built here.
    ''' </summary>
    Public Function handleAnaVpropDelaySps() As Boolean
        Return getAnaVpropDelayParas(getBackParaBlock)
    End Function

    ''' <summary>
    ''' Parses a delayed VPROP row and writes its fold header. At srcView and higher archive types,
    ''' leading numbering characters are stripped, the header gets the "1:" marker, and the result
    ''' of rebuilding the trigger rows is returned. Below that, the whole row is parsed, the header
    ''' has no "1:", and True is returned without touching the rows.
    ''' </summary>
    Public Function handleAnaVpropDelaySps(ByVal aRow As String) As Boolean
        Dim foldLine As String
        Dim pos As Integer
        Dim orgLine As String

        If (mArchivType >= Globals.ArchivTypes.srcView) Then
            mSpsParas.Clear()
            ' Stops at the first character outside nummerierungsZeichen. If every character is in
            ' that set, pos ends at Length and Substring yields an empty string.
            For pos = 0 To aRow.Length - 1
                If nummerierungsZeichen.Contains(aRow(pos)) = False Then
                    Exit For
                End If
            Next
            orgLine = aRow.Substring(pos)
            getAnaVpropDelayParas(orgLine)
            foldLine = Me.createAnaVPropDelayViewPart()
            ' The caption appears twice in the header, once after ;FOLD and once after %P 2:, so
            ' both copies always match.
            mSrcUnit.mStartLine = mGap0 + ";FOLD 1: " + foldLine + _
             ";%{SE}%MKUKATPVW %CVW_SPS %VANAVPROP %P 2:" + foldLine + _
             ",3:ANAVPROP"
            Return createAnaVpropDelayTrigRows()
        End If
        getAnaVpropDelayParas(aRow)
        foldLine = Me.createAnaVPropDelayViewPart()
        mSrcUnit.mStartLine = mGap0 + ";FOLD " + foldLine + _
         ";%{SE}%MKUKATPVW %CVW_SPS %VANAVPROP %P 2:" + foldLine + _
         ",3:ANAVPROP"
        Return True
    End Function
    ''' <summary>
    ''' S form of the VPROP handler. The header is indented six spaces and carries %{SE}. The
    ''' trigger rows are rebuilt and then copied into mSrcUnits, replacing its previous content. The
    ''' return values of the parser and the row builder are ignored.
    ''' </summary>
    Public Function handleAnaVpropSpsS(ByVal aRow As String) As Boolean
        Dim foldLine As String

        getAnaVpropParas(aRow)
        foldLine = Me.createAnaVpropViewPart()
        mSrcUnit.mStartLine = "      ;FOLD " + foldLine + _
         " ;%{SE}%MKUKATPVW %CVW_SPS %VANAVPROP %P 2:" + foldLine + _
         ", 3: ANAVPROP"

        createAnaVpropTrigRows()
        mSrcUnit.mSrcUnits.Clear()
        mSrcUnit.mSrcUnits.AddRange(mSrcUnit.mTrigRows)
        Return True
    End Function
    ''' <summary>
    ''' Same as handleAnaVpropSpsS, except the header is indented three spaces and carries %{E}
    ''' instead of %{SE}.
    ''' </summary>
    Public Function handleAnaVpropSpsM(ByVal aRow As String) As Boolean
        Dim foldLine As String
        getAnaVpropParas(aRow)
        foldLine = Me.createAnaVpropViewPart()
        mSrcUnit.mStartLine = "   ;FOLD " + foldLine + _
         " ;%{E}%MKUKATPVW %CVW_SPS %VANAVPROP %P 2:" + foldLine + _
         ", 3: ANAVPROP"
        createAnaVpropTrigRows()
        mSrcUnit.mSrcUnits.Clear()
        mSrcUnit.mSrcUnits.AddRange(mSrcUnit.mTrigRows)
        Return True
    End Function
    ''' <summary>
    ''' Numbered form. Leading numbering characters are removed before parsing, the header uses
    ''' mGap0 and the "1:" marker, and the row builder's result is returned. Unlike the S and M
    ''' forms, it leaves mSrcUnits unchanged.
    ''' </summary>
    Public Function handleAnaVpropSps(ByVal aRow As String) As Boolean
        Dim foldLine As String
        Dim pos As Integer
        Dim orgLine As String
        For pos = 0 To aRow.Length - 1
            If nummerierungsZeichen.Contains(aRow(pos)) = False Then
                Exit For
            End If
        Next
        orgLine = aRow.Substring(pos)
        getAnaVpropParas(orgLine)
        foldLine = Me.createAnaVpropViewPart()
        mSrcUnit.mStartLine = mGap0 + ";FOLD 1: " + foldLine + _
         " ;%{SE}%MKUKATPVW %CVW_SPS %VANAVPROP %P 2:" + foldLine + _
         ",3:ANAVPROP"
        Return createAnaVpropTrigRows()
    End Function

    ''' <summary>
    ''' Parses a row shaped as header ( logic ) = KST+P: value [mV] PENDEL: value [mV] into
    ''' mSpsParas. A single cursor, pos, walks left to right, and each loop leaves it on the
    ''' character that ends the current token. Keywords are upper-cased before comparison, but unit
    ''' tokens must match exactly, and any mismatch throws. The keyword and unit tokens are stored
    ''' between the values in text order.
    ''' </summary>
    Public Function getAnaKstpParas(ByVal aRow As String) As Boolean
        Dim pos As Integer
        Dim abbruch As Boolean
        Dim line As String
        Dim token As String

        mSpsParas.Clear()

        pos = 0
        getAnaPara(pos, aRow)
        For pos = pos To aRow.Length - 1
            If aRow(pos) = "(" Then
                Exit For
            End If
        Next

        ' Starts one past the parenthesis, so the bracket itself is not read as content.
        For pos = pos + 1 To aRow.Length - 1
            If aRow(pos) <> " " Then
                Exit For
            End If
        Next

        getLogicPara(pos, aRow)

        ' Resumes one past pos after getLogicPara, skips blanks, then searches for "=". Anything
        ' between the logic part and "=" is passed over without a check.
        For pos = pos + 1 To aRow.Length - 1
            If aRow(pos) <> " " Then
                Exit For
            End If
        Next

        For pos = pos To aRow.Length - 1
            If aRow(pos) = "=" Then
                Exit For
            End If
        Next

        For pos = pos + 1 To aRow.Length - 1
            If aRow(pos) <> " " Then
                Exit For
            End If
        Next

        'Ablauf Wort
        token = ""
        ' Collects everything up to the colon, blanks included. "KST+P :" would therefore yield
        ' "KST+P " and be rejected.
        For pos = pos To aRow.Length - 1
            If aRow(pos) = ":" Then
                Exit For
            End If
            token = token + aRow(pos)
        Next
        token = token.ToUpper
        If token = "KST+P" Then
            mSpsParas.Add(token)
        Else
            Throw New System.Exception("'KST+P' erwartet")
        End If
        ' Steps past the colon. The value text runs to the next "[" and goes to getAnaParas, and
        ' pos stays on that "[" so the unit token starts there.
        pos = pos + 1

        line = ""
        For pos = pos To aRow.Length - 1
            If aRow(pos) = "[" Then
                Exit For
            End If
            line = line + aRow(pos)
        Next

        getAnaParas(line)

        'Ablauf Wort
        token = ""
        ' The unit must be exactly "[mV]", followed by a blank or the end of the row. "[mv]" fails
        ' because this token is not case-folded.
        For pos = pos To aRow.Length - 1
            If aRow(pos) = " " Then
                Exit For
            End If
            token = token + aRow(pos)
        Next
        If token = "[mV]" Then
            mSpsParas.Add(token)
        Else
            Throw New System.Exception("'[mV]' erwartet")
        End If

        For pos = pos To aRow.Length - 1
            If aRow(pos) <> " " Then
                Exit For
            End If
        Next

        'Ablauf Wort
        token = ""
        ' The keyword token includes its colon, so "PENDEL:" must be written with no blank before
        ' the colon.
        For pos = pos To aRow.Length - 1
            If aRow(pos) = " " Then
                Exit For
            End If
            token = token + aRow(pos)
        Next
        token = token.ToUpper
        If token = "PENDEL:" Then
            mSpsParas.Add(token)
        Else
            Throw New System.Exception("'PENDEL:' erwartet")
        End If

        For pos = pos To aRow.Length - 1
            If aRow(pos) <> " " Then
                Exit For
            End If
        Next

        line = ""
        For pos = pos To aRow.Length - 1
            If aRow(pos) = "[" Then
                Exit For
            End If
            line = line + aRow(pos)
        Next

        getAnaParas(line)

        'Ablauf Wort
        token = ""
        For pos = pos To aRow.Length - 1
            If aRow(pos) = " " Then
                Exit For
            End If
            token = token + aRow(pos)
        Next
        If token = "[mV]" Then
            mSpsParas.Add(token)
        Else
            Throw New System.Exception("'[mV]' erwartet")
        End If

        unerwarteteZeichen(pos, aRow)
        Return True
    End Function
    ''' <summary>
    ''' Builds the single KST+P trigger row, VW(#ANAOUT, ...), from the same fixed entries 2, 3 and
    ''' 5 as the VPROP row. It writes 3 where that row writes 2 and adds no ANA_DELAY row. mTrigRows
    ''' is cleared first, and the method always returns True.
    ''' </summary>
    Public Function createAnaKstpTrigRow() As Boolean
        Dim line, part As String
        Dim iRow As SrcUnit
        Dim pos As Integer
        mSrcUnit.mTrigRows.Clear()

        line = mGap1 + "VW(#ANAOUT,"

        pos = 2
        part = getLogicTrigPart(pos)
        line = line + part + ",3," & mSpsParas(1) + ","
        pos = pos + 1
        part = createAnalogTrigPart(pos)
        line = line + part + ","
        pos = pos + 2
        part = createAnalogTrigPart(pos)
        line = line + part + ")"

        iRow = New SrcUnit(line)
        mSrcUnit.mTrigRows.Add(iRow)
        Return True
    End Function
    ''' <summary>
    ''' Builds the KST+P caption: the logic header, the first value up to the first [mV] entry, then
    ''' "PENDEL:" and the second value up to the next [mV] entry.
    ''' </summary>
    Public Function createAnaKstpViewPart() As String
        Dim foldline As String
        Dim i As Integer
        Dim pos As Integer
        Dim pos1 As Integer

        foldline = mSpsParas(0)
        foldline = foldline + mSpsParas(1) + " ( "
        foldline = foldline + mSpsParas(2) + mSpsParas(3)
        pos = 4
        If mSpsParas(2) = "!" Then
            foldline = foldline + mSpsParas(pos)
            pos = pos + 1
        End If
        foldline = foldline + " ) = KST+P: "
        pos = pos + 1
        i = 0
        For i = pos To mSpsParas.Count - 1
            If mSpsParas(i) = "[mV]" Then
                Exit For
            End If
        Next
        foldline = foldline + getAnaViewPart(pos, i - 1)
        foldline = foldline + " [mV] PENDEL: "
        ' The second scan starts two entries after the first value's start, not after the index
        ' where the first [mV] was found.
        pos = pos + 2
        pos1 = pos
        For i = pos1 To mSpsParas.Count - 1
            If mSpsParas(i) = "[mV]" Then
                Exit For
            End If
        Next
        foldline = foldline + getAnaViewPart(pos, i - 1)

        foldline = foldline + "[mV]"


        Return foldline
    End Function

    ''' <summary>
    ''' S form of the KST+P handler. The header is indented six spaces and carries %{SE} and the
    ''' ANAKST_P markers. The trigger row is rebuilt and copied into mSrcUnits, replacing its old
    ''' content.
    ''' </summary>
    Public Function handleAnaKstpSpsS(ByVal aRow As String) As Boolean
        Dim foldLine As String
        getAnaKstpParas(aRow)
        foldLine = Me.createAnaKstpViewPart()
        mSrcUnit.mStartLine = "      ;FOLD " + foldLine + _
         " ;%{SE}%MKUKATPVW %CVW_SPS %VANAKST_P %P 2:" + foldLine + _
         ", 3: ANAKST_P"
        createAnaKstpTrigRow()
        mSrcUnit.mSrcUnits.Clear()
        mSrcUnit.mSrcUnits.AddRange(mSrcUnit.mTrigRows)
        Return True
    End Function
    ''' <summary>
    ''' M form: three-space indent and %{E}, otherwise identical to handleAnaKstpSpsS.
    ''' </summary>
    Public Function handleAnaKstpSpsM(ByVal aRow As String) As Boolean
        Dim foldLine As String

        getAnaKstpParas(aRow)
        foldLine = Me.createAnaKstpViewPart()
        mSrcUnit.mStartLine = "   ;FOLD " + foldLine + _
         " ;%{E}%MKUKATPVW %CVW_SPS %VANAKST_P %P 2:" + foldLine + _
         ", 3: ANAKST_P"
        createAnaKstpTrigRow()
        mSrcUnit.mSrcUnits.Clear()
        mSrcUnit.mSrcUnits.AddRange(mSrcUnit.mTrigRows)
        Return True
    End Function
    ''' <summary>
    ''' Numbered form. It strips leading numbering characters, writes a "1:" header at mGap0 and
    ''' returns the row builder's result, leaving mSrcUnits alone.
    ''' </summary>
    Public Function handleAnaKstpSps(ByVal aRow As String) As Boolean
        Dim foldLine As String
        Dim pos As Integer
        Dim orgLine As String
        For pos = 0 To aRow.Length - 1
            If nummerierungsZeichen.Contains(aRow(pos)) = False Then
                Exit For
            End If
        Next
        orgLine = aRow.Substring(pos)
        getAnaKstpParas(orgLine)
        foldLine = Me.createAnaKstpViewPart()
        mSrcUnit.mStartLine = mGap0 + ";FOLD 1: " + foldLine + _
         " ;%{SE}%MKUKATPVW %CVW_SPS %VANAKST_P %P 2:" + foldLine + _
         ",3:ANAKST_P"
        Return createAnaKstpTrigRow()
    End Function

    ''' <summary>
    ''' Parses "Pendeln &lt;switch&gt; Figur: n Amplitude: n [mm] Periode: n [mm] Ebene: n [o]" into
    ''' five mSpsParas entries: switch, figure, amplitude, period and plane, in that order.
    ''' createPendelnRows and createPendelnViewPart read these entries by index. Labels are compared
    ''' case-insensitively and must touch their colon, while units must match exactly. The numbers
    ''' pass through parseInteger with the bounds 1–7, 0–30, 1–50 and -90–90.
    ''' </summary>
    Public Function getPendelnParas(ByVal aRow As String) As Boolean
        Dim pos As Integer
        Dim token As String

        mSpsParas.Clear()

        pos = 0
        token = ""
        For pos = pos To aRow.Length - 1
            If aRow(pos) = " " Then
                Exit For
            End If
            token = token + aRow(pos)
        Next
        If token.ToLower <> "pendeln" Then
            Throw New System.Exception("'Pendeln' erwartet")
        End If

        ' Skips ahead to the first character in gZeichen and takes the run of such characters as
        ' the switch word. The word is then upper-cased, so "ein" is accepted.
        For pos = pos To aRow.Length - 1
            If gZeichen.Contains(aRow(pos)) = True Then
                Exit For
            End If
        Next

        token = ""
        For pos = pos To aRow.Length - 1
            If gZeichen.Contains(aRow(pos)) = False Then
                Exit For
            End If
            token = token + aRow(pos)
        Next
        token = token.ToUpper
        If token = "EIN" Or token = "AUS" Then
            mSpsParas.Add(token)
        Else
            Throw New System.Exception("'EIN' oder 'AUS' erwartet")
        End If

        For pos = pos To aRow.Length - 1
            If aRow(pos) <> " " Then
                Exit For
            End If
        Next

        token = ""
        For pos = pos To aRow.Length - 1
            If aRow(pos) = ":" Then
                Exit For
            End If
            token = token + aRow(pos)
        Next
        If token.ToLower <> "figur" Then
            Throw New System.Exception(MyLocals.SUFigurExp)
        End If

        ' pos still sits on the colon here, so this blank skip stops at once. The digit search
        ' below is what moves past the colon and any blanks.
        For pos = pos To aRow.Length - 1
            If aRow(pos) <> " " Then
                Exit For
            End If
        Next

        token = ""
        ' Every non-digit before the number is passed over, so a character in front of the figure
        ' never reaches parseInteger.
        For pos = pos To aRow.Length - 1
            If ziffern.Contains(aRow(pos)) Then
                Exit For
            End If
        Next
        For pos = pos To aRow.Length - 1
            If ziffern.Contains(aRow(pos)) = False Then
                Exit For
            End If
            token = token + aRow(pos)
        Next

        ' The digit run goes to parseInteger with the bounds 1 and 7, and its result is stored
        ' instead of the raw text.
        token = parseInteger(token, 1, 7)
        mSpsParas.Add(token)


        token = ""
        For pos = pos To aRow.Length - 1
            If aRow(pos) <> " " Then
                Exit For
            End If
        Next
        For pos = pos To aRow.Length - 1
            If aRow(pos) = ":" Then
                Exit For
            End If
            token = token + aRow(pos)
        Next
        If token.ToLower <> "amplitude" Then
            Throw New System.Exception(MyLocals.SUAmpExp)
        End If

        For pos = pos To aRow.Length - 1
            If ziffern.Contains(aRow(pos)) Then
                Exit For
            End If
        Next

        token = ""
        For pos = pos To aRow.Length - 1
            If ziffern.Contains(aRow(pos)) = False Then
                Exit For
            End If
            token = token + aRow(pos)
        Next

        token = parseInteger(token, 0, 30)
        mSpsParas.Add(token)

        For pos = pos To aRow.Length - 1
            If aRow(pos) <> " " Then
                Exit For
            End If
        Next
        token = ""
        For pos = pos To aRow.Length - 1
            If aRow(pos) = " " Then
                Exit For
            End If
            token = token + aRow(pos)
        Next
        ' The unit must follow the number after optional blanks, and a blank or the row end must
        ' come after it.
        If token <> "[mm]" Then
            Throw New System.Exception(MyLocals.MUmmExp)
        End If

        For pos = pos To aRow.Length - 1
            If aRow(pos) <> " " Then
                Exit For
            End If
        Next
        token = ""
        For pos = pos To aRow.Length - 1
            If aRow(pos) = ":" Then
                Exit For
            End If
            token = token + aRow(pos)
        Next
        If token.ToLower <> "periode" Then
            Throw New System.Exception(MyLocals.SUPeriodeExp)
        End If


        For pos = pos To aRow.Length - 1
            If ziffern.Contains(aRow(pos)) Then
                Exit For
            End If
        Next

        token = ""
        For pos = pos To aRow.Length - 1
            If ziffern.Contains(aRow(pos)) = False Then
                Exit For
            End If
            token = token + aRow(pos)
        Next

        token = parseInteger(token, 1, 50)
        mSpsParas.Add(token)

        token = ""
        For pos = pos To aRow.Length - 1
            If aRow(pos) <> " " Then
                Exit For
            End If
        Next
        For pos = pos To aRow.Length - 1
            If aRow(pos) = " " Then
                Exit For
            End If
            token = token + aRow(pos)
        Next
        If token <> "[mm]" Then
            Throw New System.Exception(MyLocals.MUmmExp)
        End If

        token = ""
        For pos = pos To aRow.Length - 1
            If aRow(pos) <> " " Then
                Exit For
            End If
        Next
        For pos = pos To aRow.Length - 1
            If aRow(pos) = ":" Then
                Exit For
            End If
            token = token + aRow(pos)
        Next
        If token.ToLower <> "ebene" Then
            Throw New System.Exception(MyLocals.SUEbeneExp)
        End If


        For pos = pos To aRow.Length - 1
            ' The plane value uses the aziffern set, not ziffern, for both the search and the run.
            If aziffern.Contains(aRow(pos)) Then
                Exit For
            End If
        Next

        token = ""
        For pos = pos To aRow.Length - 1
            If aziffern.Contains(aRow(pos)) = False Then
                Exit For
            End If
            token = token + aRow(pos)
        Next

        token = parseInteger(token, -90, 90)
        mSpsParas.Add(token)

        For pos = pos To aRow.Length - 1
            If aRow(pos) <> " " Then
                Exit For
            End If
        Next

        token = ""
        For pos = pos To aRow.Length - 1
            If aRow(pos) = " " Then
                Exit For
            End If
            token = token + aRow(pos)
        Next
        ' Nothing after "[o]" is examined, unlike getAnaKstpParas, which ends with
        ' unerwarteteZeichen.
        If token <> "[o]" Then
            Throw New System.Exception(MyLocals.SUoExp)
        End If

        Return True
    End Function
    ''' <summary>
    ''' Builds two weaving calls that share one argument tail. VW (#VW_WEAV_C, ...), prefixed by
    ''' mGap1, becomes the only trigger row. VW (#VW_WEAV, ...), with a fixed nine-space indent, is
    ''' returned to the caller and not stored.
    ''' </summary>
    Public Function createPendelnRows() As SrcUnit
        Dim line As String
        Dim line1 As String
        Dim part As String
        mSrcUnit.mTrigRows.Clear()
        line = mGap1 + "VW (#VW_WEAV_C, TRUE, "
        line1 = "         VW (#VW_WEAV, TRUE, "
        part = ""
        part = mSpsParas(1) + ", "
        part = part + mSpsParas(2) + ", "
        part = part + mSpsParas(3) + ", "
        part = part + mSpsParas(4) + ", "
        ' Only the exact text "EIN" yields TRUE; anything else gives FALSE. For entries [EIN, 3,
        ' 10, 20, 0] the tail is "3, 10, 20, 0, TRUE )".
        If mSpsParas(0) = "EIN" Then
            part = part + "TRUE"
        Else
            part = part + "FALSE"
        End If
        part = part + " )"
        line = line + part
        Dim iRow As New SrcUnit(line)
        mSrcUnit.mTrigRows.Add(iRow)
        line1 = line1 + part
        Dim iRow1 As SrcUnit
        iRow1 = New SrcUnit(line1)
        Return iRow1
    End Function
    ''' <summary>
    ''' Renders the caption from the five entries. For [AUS, 2, 5, 8, 10] it gives "Pendeln AUS
    ''' Figur: 2 Amplitude: 5 [mm] Periode: 8 [mm] Ebene: 10[o]", with no blank before [o].
    ''' </summary>
    Public Function createPendelnViewPart() As String
        Dim foldline As String
        foldline = "Pendeln " + mSpsParas(0) + " Figur: "
        foldline = foldline + mSpsParas(1) + " Amplitude: "
        foldline = foldline + mSpsParas(2) + " [mm] Periode: "
        foldline = foldline + mSpsParas(3) + " [mm] Ebene: "
        foldline = foldline + mSpsParas(4) + "[o]"
        Return foldline
    End Function
    ''' <summary>
    ''' Parses weaving parameters from the block that getBackParaBlock returns. No caption or rows
    ''' are produced.
    ''' </summary>
    Public Function handlePendelnSps() As Boolean
        Return getPendelnParas(getBackParaBlock)
    End Function
    ''' <summary>
    ''' Parses a weaving row and writes its fold header with the WEAV markers. No trigger rows are
    ''' built here; createPendelnRows is a separate call.
    ''' </summary>
    Public Function handlePendelnSps(ByVal aRow As String) As Boolean
        Dim foldLine As String
        getPendelnParas(aRow)
        foldLine = Me.createPendelnViewPart()
        mSrcUnit.mStartLine = "      ;FOLD " + foldLine + _
         " ;%{SE}%MKUKATPVW %CVW_SPS %VWEAV %P 2:" + foldLine + _
         ",3:WEAV"
        Return True
    End Function




End Class
