' Turns single statement rows of several kinds (repeat macros, comments, labels, timer stops,
' flags, counters, step conditions, expert rows) into fold header lines and generated rows on the
' current mSrcUnit. Most kinds run the same pipeline: a get...Paras method clears and refills the
' shared mSpsParas list, a create...ViewPart method renders display text from fixed indices of
' that list, and a create...TrigRows method builds the output rows. S and M handlers write headers
' indented by six or three spaces with a %{SE} or %{E} marker. Unsuffixed handlers strip leading
' numbering characters and prefix mGap0 and ";FOLD 1: ". All of them share mSpsParas and mSrcUnit,
' so parsing must run before view and row building for the same row.
Imports MDIIxrario.Globals

Partial Public Class SpsUnit

    ''' <summary>
    ''' Supplies mIoSettings, whose mMaxStep and mSwitchCon are read by the Schritt methods, so it
    ''' must be assigned before they run.
    ''' </summary>
    Public mMainForm As MainFormExt

    ''' <summary>
    ''' Fills mSpsParas in this order: REPEAT, MAKRO, the macro number, the condition characters,
    ''' the condition value, then the logic entries from getLogicParas. createRepeatMakroViewPart
    ''' reads the list by index in that same order.
    ''' </summary>
    Function getRepeatMakroParas(aParaBlock As String) As Boolean
        mSpsParas.Clear()
        mSpsParas.Add("REPEAT")
        mSpsParas.Add("MAKRO")
        Dim i As Integer
        ' Description of Makro
        Dim s As String = ""

        Dim k As String = ""
        ' Index 12 is the first character after the 12-character prefix "REPEAT MAKRO", so the
        ' macro number must follow it directly.
        For i = 12 To aParaBlock.Length - 1
            If Not ziffern.Contains(aParaBlock(i)) Then
                Exit For
            End If
            s = s & aParaBlock(i)
        Next
        ' The digit run goes to parseInteger with bounds 1 and 999, and its result is what gets
        ' stored; a row with no digits hands over "".
        s = parseInteger(s, 1, 999)
        mSpsParas.Add(s)
        ' MChar of Repeat Condition
        s = ""
        ' Each "For i = i" loop resumes where the previous loop exited; once a loop runs to
        ' completion, i equals the length, and the later loops do nothing.
        For i = i To aParaBlock.Length - 1
            If kZeichen.Contains(aParaBlock(i)) Or ziffern.Contains(aParaBlock(i)) Then Exit For
        Next
        For i = i To aParaBlock.Length - 1
            If Not kZeichen.Contains(aParaBlock(i)) Then Exit For
            k = k & aParaBlock(i)
        Next
        mSpsParas.Add(k)
        ' Value of Repeat Condition
        For i = i To aParaBlock.Length - 1
            If Not ziffern.Contains(aParaBlock(i)) Then
                Exit For
            End If
            s = s & aParaBlock(i)
        Next
        ' The value is appended only when validateAnaParas accepts it together with the condition
        ' characters; otherwise the logic entries that follow start at index 4 instead of 5.
        If validateAnaParas(s, k) Then
            mSpsParas.Add(s)
        End If
        ' Search for "=" beginning logical Part
        For i = i To aParaBlock.Length - 1
            If aParaBlock(i) = "=" Then Exit For
        Next
        ' Steps past the "=" so that only the logic expression is handed to getLogicParas.
        i = i + 1
        getLogicParas(aParaBlock.Substring(i))
        Return True
    End Function
    ''' <summary>
    ''' Produces exactly one trigger row: the macro SELECT call followed by the text from
    ''' createRepeatParaLine.
    ''' </summary>
    Function createRepeatMakroTrigRows() As Boolean
        mSrcUnit.mTrigRows.Clear()
        Dim row As String
        row = mGap1
        row = row & "SEL_RES=SELECT(#CYC_MAKRO,"
        ' For archive types older than v6_0, the row is rebuilt without the SEL_RES= assignment
        ' and keeps only the SELECT call.
        If mArchivType < ArchivTypes.v6_0 Then
            row = mGap1 & "SELECT(#CYC_MAKRO,"
        End If
        row = row & createRepeatParaLine()
        Dim t As SrcUnit = New SrcUnit(row)
        mSrcUnit.mTrigRows.Add(t)
        Return True
    End Function
    Function createRepeatMakroViewPart() As String
        ' Entries 2, 3 and 4 are joined with no separator, so macro 12 gives "REPEAT MAKRO12 N= "
        ' with the condition characters and value directly after it. The logic view starts at
        ' index 5.
        Dim viewPart As String = "REPEAT MAKRO" & mSpsParas(2) & " N= " & mSpsParas(3) & mSpsParas(4) & " STOP= "
        Dim stelle As Integer = 5
        viewPart &= getLogicViewPart(stelle, 0)
        Return viewPart
    End Function
    ''' <summary>
    ''' Parse, view and trigger steps must run in this order because each one reads what the
    ''' previous one stored. The trigger rows then replace the contents of mSrcUnits.
    ''' </summary>
    Function handleRepeatMakroSpsS(ByVal aRow As String) As Boolean
        getRepeatMakroParas(aRow)
        Dim viewPart As String = createRepeatMakroViewPart()
        mSrcUnit.mStartLine = "      ;FOLD " & viewPart & " ;%{SE}%MKUKATPVW %CVW_SPS %VCYCUP %P 2:" & viewPart & ", 3: CYCUP"
        createRepeatMakroTrigRows()
        mSrcUnit.mSrcUnits.Clear()
        mSrcUnit.mSrcUnits.AddRange(mSrcUnit.mTrigRows)
        Return True
    End Function
    ''' <summary>
    ''' Matches handleRepeatMakroSpsS except for the three-space indent and the %{E} marker in the
    ''' fold header.
    ''' </summary>
    Function handleRepeatMakroSpsM(ByVal aRow As String) As Boolean
        getRepeatMakroParas(aRow)
        Dim viewPart As String = createRepeatMakroViewPart()
        mSrcUnit.mStartLine = "   ;FOLD " & viewPart & " ;%{E}%MKUKATPVW %CVW_SPS %VCYCUP %P 2:" & viewPart & ", 3: CYCUP"
        createRepeatMakroTrigRows()
        mSrcUnit.mSrcUnits.Clear()
        mSrcUnit.mSrcUnits.AddRange(mSrcUnit.mTrigRows)
        Return True
    End Function
    ''' <summary>
    ''' Numbering characters are skipped first so that index 12 lines up after "REPEAT MAKRO". The
    ''' trigger rows stay in mTrigRows, and mSrcUnits is not touched.
    ''' </summary>
    Function handleRepeatMakroSps(ByVal aRow As String) As Boolean
        Dim i As Integer
        Dim sub1, viewPart As String
        For i = 0 To aRow.Length - 1
            If Not nummerierungsZeichen.Contains(aRow(i)) Then Exit For
        Next
        sub1 = aRow.Substring(i)
        getRepeatMakroParas(sub1)
        viewPart = createRepeatMakroViewPart()
        mSrcUnit.mStartLine = mGap0 & ";FOLD 1: " & viewPart & " ;%{SE}%MKUKATPVW %CVW_SPS %VCYCUP %P 2:" & viewPart & ",3:CYCUP"
        Return createRepeatMakroTrigRows()
    End Function
    ''' <summary>
    ''' Uses the whole row, unparsed, both as the fold title and as parameter 2.
    ''' </summary>
    Function handleCommentSpsS(aRow As String) As Boolean
        mSrcUnit.mStartLine = "      ;FOLD " & aRow & " ;%{SE}%MKUKATPVW %CVW_COM %VCOMMENT %P 2:" & aRow & ", 3: VW_COMMENT"
        Return True
    End Function
    Function handleCommentSpsM(aRow As String) As Boolean
        mSrcUnit.mStartLine = "   ;FOLD " & aRow & " ;%{E}%MKUKATPVW %CVW_COM %VCOMMENT %P 2:" & aRow & ", 3: VW_COMMENT"
        Return True
    End Function
    ''' <summary>
    ''' Takes the text between the first and the last "--"; anything other than blanks after the
    ''' last "--" raises SUUnexpChar. Example: "-- Hello --" gives i = 0 and k = 9, so Substring(2,
    ''' 7) is " Hello ", which is trimmed to "Hello".
    ''' </summary>
    Function handleCommentSps(ByVal aRow As String) As Boolean
        Dim i As Integer = aRow.IndexOf("--")
        Dim k As Integer = aRow.LastIndexOf("--")
        If aRow.Substring(k + 2).Trim <> "" Then Throw New Exception(MyLocals.SUUnexpChar)
        Dim s As String = aRow.Substring(i + 2, k - i - 2)
        s = s.Trim
        mSrcUnit.mStartLine = mGap0 & ";FOLD 1: -- " & s & " -- ;%{SE}%MKUKATPVW %CVW_COM %VCOMMENT %P 2:-- " & s & " --,3:VW_COMMENT"
        Return True
    End Function
    ''' <summary>
    ''' Only shows a message box; the row is not parsed and mSrcUnit is not changed.
    ''' </summary>
    Function handleUserSps(aRow As String) As Boolean
        MsgBox("handleUserSps in SpsUnit aufgerufen")
        Return True
    End Function
    ''' <summary>
    ''' Splits the row at its first digit. Entry 0 is the trimmed text before the digit ("Label"
    ''' from "Label 7"), and entry 1 is the digit run passed to parseInteger with bounds 1 and
    ''' 32000. The position after the digits goes to unerwarteteZeichen together with the row.
    ''' </summary>
    Function getLabelParas(ByVal aRow As String) As Boolean
        mSpsParas.Clear()
        Dim i As Integer
        Dim s As String = ""
        For i = 0 To aRow.Length - 1
            If ziffern.Contains(aRow(i)) Then Exit For
            s = s & aRow(i)
        Next
        s = s.Trim
        mSpsParas.Add(s)
        s = ""
        For i = i To aRow.Length - 1
            If Not ziffern.Contains(aRow(i)) Then Exit For
            s = s & aRow(i)
        Next
        s = parseInteger(s, 1, 32000)
        mSpsParas.Add(s)
        If mSpsParas.Count <> 2 Then Throw New Exception(MyLocals.SUMissingParas)
        unerwarteteZeichen(i, aRow)
        Return True
    End Function
    ''' <summary>
    ''' Builds "SPSLabel&lt;number&gt;_C&lt;trigger no&gt;:" indented by twelve spaces; label 7 with
    ''' trigger "2" gives "SPSLabel7_C2:".
    ''' </summary>
    Function createLabelTrigRows(aSpsTrigNo As String) As Boolean
        mSrcUnit.mTrigRows.Clear()
        Dim row As String = "            SPSLabel"
        row &= mSpsParas(1) & "_C"
        row &= aSpsTrigNo & ":"
        Dim u As SrcUnit = New SrcUnit(row)
        mSrcUnit.mTrigRows.Add(u)
        Return True
    End Function
    ''' <summary>
    ''' Replaces mSrcUnits with one %{H} fold closed by ";ENDFOLD", whose only child is
    ''' "Label&lt;number&gt;:", for example "Label7:".
    ''' </summary>
    Function createLabelTrigRowsM() As Boolean
        mSrcUnit.mSrcUnits.Clear()
        Dim fs As SrcUnit = New SrcUnit("      ;FOLD  ;%{H}")
        fs.mEndLine = "      ;ENDFOLD"
        Dim row As String = "         Label"
        row &= mSpsParas(1) & ":"
        Dim u As SrcUnit = New SrcUnit(row)
        fs.mSrcUnits.Add(u)
        mSrcUnit.mSrcUnits.Add(fs)
        Return True
    End Function
    Function createLabelViewPart() As String
        Return "SPSLabel " & mSpsParas(1)
    End Function
    Function createLabelViewPartM() As String
        Return "Label " & mSpsParas(1)
    End Function
    ''' <summary>
    ''' Parses the block returned by getBackParaBlock and builds no header and no rows.
    ''' </summary>
    Function handleLabelSps() As Boolean
        Return getLabelParas(getBackParaBlock())
    End Function
    Function handleLabelSpsS(aRow As String) As Boolean
        getLabelParas(aRow)
        Dim viewPart As String = createLabelViewPartM()
        mSrcUnit.mStartLine = "      ;FOLD " & viewPart & " ;%{SE}%MKUKATPVW,%CCONTROL,%VLABEL,%P 1:"
        ' Runs after mSpsParas is filled and before the label fold is built. That fold replaces
        ' mSrcUnits directly, so nothing is copied from mTrigRows here.
        setGotoValuesOfSrcUnit()
        createLabelTrigRowsM()
        Return True
    End Function
    ''' <summary>
    ''' Matches handleLabelSpsS except for the three-space indent and the %{E} marker.
    ''' </summary>
    Function handleLabelSpsM(aRow As String) As Boolean
        getLabelParas(aRow)
        Dim viewPart As String = createLabelViewPartM()
        mSrcUnit.mStartLine = "   ;FOLD " & viewPart & " ;%{E}%MKUKATPVW,%CCONTROL,%VLABEL,%P 1:"
        setGotoValuesOfSrcUnit()
        createLabelTrigRowsM()
        Return True
    End Function
    ''' <summary>
    ''' Uses the "SPSLabel " view text instead of "Label " and only sets the header; no rows are
    ''' generated.
    ''' </summary>
    Function handleLabelSps(ByVal aRow As String) As Boolean
        Dim i As Integer
        Dim sub1, viewPart As String
        For i = 0 To aRow.Length - 1
            If Not nummerierungsZeichen.Contains(aRow(i)) Then Exit For
        Next
        sub1 = aRow.Substring(i)
        getLabelParas(sub1)
        viewPart = createLabelViewPart()
        mSrcUnit.mStartLine = mGap0 & ";FOLD 1: " & viewPart & " ;%{SE}%MKUKATPVW %CCONTROL %VLABEL %P 2:" & viewPart & ",3:LABEL"
        Return True
    End Function
    ''' <summary>
    ''' Expects "t&lt;number&gt; &lt;condition&gt; = STOP". Entry 0 is "t" and entry 1 is the timer
    ''' number, bounded by AnalogLimits(3). getLogicPara reads the condition starting at the first
    ''' gZeichen character.
    ''' </summary>
    Function getTStopParas(ByVal aRow As String) As Boolean
        mSpsParas.Clear()
        mSpsParas.Add("t")
        Dim i As Integer
        'parameter 1
        Dim s As String = ""
        ' Index 0 holds the leading "t", so digits are read from index 1.
        For i = 1 To aRow.Length - 1
            If Not ziffern.Contains(aRow(i)) Then Exit For
            s = s & aRow(i)
        Next
        s = parseInteger(s, 1, AnalogLimits(3))
        mSpsParas.Add(s)
        ' View comparison
        For i = i To aRow.Length - 1
            If gZeichen.Contains(aRow(i)) Then Exit For
        Next
        getLogicPara(i, aRow)
        ' parameter 2
        ' Search for "=" beginning logical Part
        For i = i To aRow.Length - 1
            If aRow(i) = "=" Then Exit For
        Next
        i = i + 1
        ' Skips the spaces after "=", then reads one word up to the next space; it must be exactly
        ' "STOP", matched case-sensitively.
        For i = i To aRow.Length - 1
            If aRow(i) <> " " Then Exit For
        Next
        s = ""
        For i = i To aRow.Length - 1
            If aRow(i) = " " Then Exit For
            s = s & aRow(i)
        Next
        If s <> "STOP" Then Throw New Exception(MyLocals.SUStop)
        unerwarteteZeichen(i, aRow)
        Return True
    End Function
    ''' <summary>
    ''' Builds VW(#SET_TIME,&lt;logic&gt;,&lt;timer number&gt;,1,0), taking the logic trigger text
    ''' from index 2 onward.
    ''' </summary>
    Function createTStopTrigRows() As Boolean
        mSrcUnit.mTrigRows.Clear()
        Dim trigRow As String = mGap1 & "VW(#SET_TIME,"
        Dim logicPartIndex As Integer = 2
        trigRow &= getLogicTrigPart(logicPartIndex)
        trigRow &= ","
        trigRow &= mSpsParas(1) & ",1,0)"
        Dim t As SrcUnit = New SrcUnit(trigRow)
        mSrcUnit.mTrigRows.Add(t)
        Return True
    End Function
    ''' <summary>
    ''' Timer 3 renders as "t3 ( &lt;condition&gt; ) = STOP".
    ''' </summary>
    Function createTStopViewPart() As String
        Dim viewPart As String = "t" & mSpsParas(1) & " ( "
        Dim stelle As Integer = 2
        viewPart &= getLogicViewPart(stelle, 0)
        viewPart &= " ) = STOP"
        Return viewPart
    End Function
    ''' <summary>
    ''' Six-space %{SE} header; the trigger rows are copied into the cleared mSrcUnits.
    ''' </summary>
    Function handleTStopSpsS(ByVal aRow As String) As Boolean
        getTStopParas(aRow)
        Dim viewPart As String = createTStopViewPart()
        mSrcUnit.mStartLine = "      ;FOLD " & viewPart & " ;%{SE}%MKUKATPVW %CVW_SPS %VTSTOP %P 2:" & viewPart & ", 3: TSTOP"
        createTStopTrigRows()
        mSrcUnit.mSrcUnits.Clear()
        mSrcUnit.mSrcUnits.AddRange(mSrcUnit.mTrigRows)
        Return True
    End Function
    ''' <summary>
    ''' Three-space %{E} variant of handleTStopSpsS.
    ''' </summary>
    Function handleTStopSpsM(ByVal aRow As String) As Boolean
        getTStopParas(aRow)
        Dim viewPart As String = createTStopViewPart()
        mSrcUnit.mStartLine = "   ;FOLD " & viewPart & " ;%{E}%MKUKATPVW %CVW_SPS %VTSTOP %P 2:" & viewPart & ", 3: TSTOP"
        createTStopTrigRows()
        mSrcUnit.mSrcUnits.Clear()
        mSrcUnit.mSrcUnits.AddRange(mSrcUnit.mTrigRows)
        Return True
    End Function
    ''' <summary>
    ''' Strips numbering characters and returns the result of createTStopTrigRows, with the rows
    ''' left only in mTrigRows.
    ''' </summary>
    Function handleTStopSps(ByVal aRow As String) As Boolean
        Dim i As Integer
        Dim sub1, viewPart As String
        For i = 0 To aRow.Length - 1
            If Not nummerierungsZeichen.Contains(aRow(i)) Then Exit For
        Next
        sub1 = aRow.Substring(i)
        getTStopParas(sub1)
        viewPart = createTStopViewPart()
        mSrcUnit.mStartLine = mGap0 & ";FOLD 1: " & viewPart & " ;%{SE}%MKUKATPVW %CVW_SPS %VTSTOP %P 2:" & viewPart & ",3:TSTOP"
        Return createTStopTrigRows()
    End Function
    ''' <summary>
    ''' getLogicPara reads the part before "=" from position 0; the builders later take the flag
    ''' number from index 1 and the expression from index 2. If "=" is missing or is the last
    ''' character, stelle ends at the row length and MUIsExp is raised.
    ''' </summary>
    Function getMerkerParas(ByVal aRow As String) As Boolean
        Dim stelle As Integer
        mSpsParas.Clear()
        stelle = 0
        getLogicPara(stelle, aRow)
        For stelle = stelle To aRow.Length - 1
            If aRow(stelle) = "=" Then
                stelle = stelle + 1
                Exit For
            End If
        Next
        If stelle >= aRow.Length Then Throw New Exception(MyLocals.MUIsExp)
        Return getLogicParas(aRow.Substring(stelle))
    End Function
    Function createMerkerSpsTrigRows() As Boolean
        mSrcUnit.mTrigRows.Clear()
        Dim trigRow As String
        ' The first row assigns the logic expression to $CYCFLAG[<n>].
        trigRow = mGap1 & "$CYCFLAG[" & mSpsParas(1) & "] = "
        Dim logicPartIndex As Integer = 2
        trigRow &= getLogicTrigPart(logicPartIndex)
        Dim t As SrcUnit = New SrcUnit(trigRow)
        mSrcUnit.mTrigRows.Add(t)
        ' For archive types older than v6_0, a second row stores the readable expression as a
        ' quoted string (Chr(34) is a double quote) in $CYC_DEF<n>[]. The index is reset to 2 so
        ' that this text starts at the same entry as the trigger.
        If mArchivType < ArchivTypes.v6_0 Then
            logicPartIndex = 2
            trigRow = mGap1 & "$CYC_DEF" & mSpsParas(1) & "[]=" & Chr(34) _
                   & getLogicViewPart(logicPartIndex, 0) & Chr(34)
            mSrcUnit.mTrigRows.Add(New SrcUnit(trigRow))
        End If
        Return True
    End Function
    Function createMerkerViewPart() As String
        ' Flag 5 renders as "M5 = " followed by the expression view from index 2.
        Dim viewPart As String = "M" & mSpsParas(1) & " = "
        Dim stelle As Integer = 2
        viewPart &= getLogicViewPart(stelle, 0)
        Return viewPart
    End Function
    ''' <summary>
    ''' Same S pipeline as the other handlers, with the BOASG view type.
    ''' </summary>
    Function handleMerkerSpsS(ByVal aRow As String) As Boolean
        getMerkerParas(aRow)
        Dim viewPart As String = createMerkerViewPart()
        mSrcUnit.mStartLine = "      ;FOLD " & viewPart & " ;%{SE}%MKUKATPVW %CVW_SPS %VBOASG %P 2:" & viewPart & ", 3: BOASG"
        createMerkerSpsTrigRows()
        mSrcUnit.mSrcUnits.Clear()
        mSrcUnit.mSrcUnits.AddRange(mSrcUnit.mTrigRows)
        Return True
    End Function
    Function handleMerkerSpsM(ByVal aRow As String) As Boolean
        getMerkerParas(aRow)
        Dim viewPart As String = createMerkerViewPart()
        mSrcUnit.mStartLine = "   ;FOLD " & viewPart & " ;%{E}%MKUKATPVW %CVW_SPS %VBOASG %P 2:" & viewPart & ", 3: BOASG"
        createMerkerSpsTrigRows()
        mSrcUnit.mSrcUnits.Clear()
        mSrcUnit.mSrcUnits.AddRange(mSrcUnit.mTrigRows)
        Return True
    End Function
    ''' <summary>
    ''' Strips numbering characters; the rows stay in mTrigRows.
    ''' </summary>
    Function handleMerkerSps(ByVal aRow As String) As Boolean
        Dim i As Integer
        Dim sub1, viewPart As String
        For i = 0 To aRow.Length - 1
            If Not nummerierungsZeichen.Contains(aRow(i)) Then Exit For
        Next
        sub1 = aRow.Substring(i)
        getMerkerParas(sub1)
        viewPart = createMerkerViewPart()
        mSrcUnit.mStartLine = mGap0 & ";FOLD 1: " & viewPart & " ;%{SE}%MKUKATPVW %CVW_SPS %VBOASG %P 2:" & viewPart & ",3:BOASG"
        Return createMerkerSpsTrigRows()
    End Function
    ''' <summary>
    ''' Builds VW(#COUNTER,&lt;logic&gt;,&lt;start value from entry 1&gt;,&lt;analog part&gt;). The
    ''' index variable given to getLogicTrigPart is passed on to createAnalogTrigPart without being
    ''' reset to 2.
    ''' </summary>
    Function createCounterTrigRows() As Boolean
        mSrcUnit.mTrigRows.Clear()
        Dim trigRow As String
        trigRow = mGap1 & "VW(#COUNTER,"
        Dim logicPartIndex As Integer = 2
        trigRow &= getLogicTrigPart(logicPartIndex)
        ' Anfangswert
        trigRow &= "," & mSpsParas(1)
        ' Analogteil + "2 ) = A/E/Z/R"
        trigRow &= ","
        trigRow &= createAnalogTrigPart(logicPartIndex) & ")"
        Dim t As SrcUnit = New SrcUnit(trigRow)
        mSrcUnit.mTrigRows.Add(t)
        Return True
    End Function
    Function createCounterViewPart() As String
        ' Entries 0 and 1 form the name, and entries 2 and 3 form the bracket content. When entry
        ' 2 is "!", entry 4 is shown as well and the analog view starts at 5 instead of 4. Entries
        ' "Z","3","!","E","7" give "Z3 ( !E7 ) = ".
        Dim viewPart As String = mSpsParas(0)
        viewPart &= mSpsParas(1) & " ( "
        ' Stelle nach '('
        Dim stelle As Integer = 4
        ' "2 ) = A/E/Z/R"
        viewPart &= mSpsParas(2) & mSpsParas(3)
        ' Indirekter spaltenindex
        If mSpsParas(2) = "!" Then
            viewPart &= mSpsParas(stelle)
            stelle = stelle + 1
        End If
        viewPart &= " ) = "
        ' Analogteil
        viewPart &= getAnaViewPart(stelle, 0)
        Return viewPart
    End Function
    ''' <summary>
    ''' mSpsParas is cleared before getAnaLogicAnaParas fills it; the rest is the S pipeline with
    ''' the ARIASG view type.
    ''' </summary>
    Function handleCounterSpsS(ByVal aRow As String) As Boolean
        mSpsParas.Clear()
        getAnaLogicAnaParas(aRow)
        Dim viewPart As String = createCounterViewPart()
        mSrcUnit.mStartLine = "      ;FOLD " & viewPart & " ;%{SE}%MKUKATPVW %CVW_SPS %VARIASG %P 2:" & viewPart & ", 3: ARIASG"
        createCounterTrigRows()
        mSrcUnit.mSrcUnits.Clear()
        mSrcUnit.mSrcUnits.AddRange(mSrcUnit.mTrigRows)
        Return True
    End Function
    ''' <summary>
    ''' Three-space %{E} variant of handleCounterSpsS.
    ''' </summary>
    Function handleCounterSpsM(ByVal aRow As String) As Boolean
        mSpsParas.Clear()
        getAnaLogicAnaParas(aRow)
        Dim viewPart As String = createCounterViewPart()
        mSrcUnit.mStartLine = "   ;FOLD " & viewPart & " ;%{E}%MKUKATPVW %CVW_SPS %VARIASG %P 2:" & viewPart & ", 3: ARIASG"
        createCounterTrigRows()
        mSrcUnit.mSrcUnits.Clear()
        mSrcUnit.mSrcUnits.AddRange(mSrcUnit.mTrigRows)
        Return True
    End Function
    ''' <summary>
    ''' Strips numbering characters after clearing mSpsParas; the rows stay in mTrigRows.
    ''' </summary>
    Function handleCounterSps(ByVal aRow As String) As Boolean
        mSpsParas.Clear()
        Dim i As Integer
        Dim sub1, viewPart As String
        For i = 0 To aRow.Length - 1
            If Not nummerierungsZeichen.Contains(aRow(i)) Then Exit For
        Next
        sub1 = aRow.Substring(i)
        getAnaLogicAnaParas(sub1)
        viewPart = createCounterViewPart()
        mSrcUnit.mStartLine = mGap0 & ";FOLD 1: " & viewPart & " ;%{SE}%MKUKATPVW %CVW_SPS %VARIASG %P 2:" & viewPart & ",3:ARIASG"
        Return createCounterTrigRows()
    End Function
    ''' <summary>
    ''' "Schritt" may appear anywhere in the row; reading starts 7 characters past it (its length),
    ''' skips spaces, and takes the digit run bounded by mMaxStep. A missing "Schritt" or "="
    ''' throws, and everything after the "=" goes to getLogicParas.
    ''' </summary>
    Function getSchrittIstParas(ByVal aRow As String) As Boolean
        Dim stelle As Integer
        mSpsParas.Clear()
        mSpsParas.Add("Schritt")
        Dim s As String = ""
        stelle = aRow.IndexOf("Schritt")
        If stelle < 0 Then Throw New Exception("'Schritt' erwartet")
        stelle += 7
        For stelle = stelle To aRow.Length - 1
            If aRow(stelle) <> " " Then Exit For
        Next
        For stelle = stelle To aRow.Length - 1
            If Not ziffern.Contains(aRow(stelle)) Then Exit For
            s = s & aRow(stelle)
        Next
        s = parseInteger(s, 1, mMainForm.mIoSettings.mMaxStep)
        mSpsParas.Add(s)
        Dim stopFe As Boolean = False
        For stelle = stelle To aRow.Length - 1
            If aRow(stelle) = "=" Then
                stelle = stelle + 1
                stopFe = True
                Exit For
            End If
        Next
        If Not stopFe Then Throw New Exception("'=' erwartet")
        getLogicParas(aRow.Substring(stelle))
        Return True
    End Function
    Function createSchrittViewPart() As String
        Dim viewPart As String = "Schritt " & mSpsParas(1) & " = "
        Dim stelle As Integer = 2
        viewPart &= getLogicViewPart(stelle, 0)
        Return viewPart
    End Function
    ''' <summary>
    ''' Writes straight into mSrcUnits, not mTrigRows. Inside an IF on the logic expression, the
    ''' current step variable named by mSwitchCon is first saved to PREVSTEP and then set to the
    ''' step number; with step 4 the rows read "PREVSTEP = &lt;var&gt;" and then "&lt;var&gt; = 4".
    ''' </summary>
    Function createSchrittIstTrigRows() As Boolean
        mSrcUnit.mSrcUnits.Clear()
        Dim trigRow As String = "         IF "
        Dim logicPartIndex As Integer = 2
        trigRow &= getLogicTrigPart(logicPartIndex) & " THEN"
        mSrcUnit.mSrcUnits.Add(New SrcUnit(trigRow))
        mSrcUnit.mSrcUnits.Add(New SrcUnit("            PREVSTEP = " & mMainForm.mIoSettings.mSwitchCon))
        trigRow = "            " & mMainForm.mIoSettings.mSwitchCon & " = " & mSpsParas(1)
        mSrcUnit.mSrcUnits.Add(New SrcUnit(trigRow))
        mSrcUnit.mSrcUnits.Add(New SrcUnit("         ENDIF"))
        Return True
    End Function
    ''' <summary>
    ''' The IF block replaces mSrcUnits directly, so nothing is copied from mTrigRows.
    ''' </summary>
    Function handleSchrittIstSpsS(aRow As String) As Boolean
        getSchrittIstParas(aRow)
        Dim vp As String = createSchrittViewPart()
        mSrcUnit.mStartLine = "      ;FOLD " & vp & "  ;%{SE}%MKUKATPVW %CVW_SPS %VST_CON %P 2:" & vp & " , 3: ST_CON"
        createSchrittIstTrigRows()
        Return True
    End Function
    ''' <summary>
    ''' Everything after "VEXPERT", trimmed, becomes the fold title with the %{PSE} marker; a row
    ''' without "VEXPERT" throws.
    ''' </summary>
    Function handleExpertRow(aRow As String) As Boolean
        Dim text As String = ""
        Dim index As Integer
        index = aRow.IndexOf("VEXPERT")
        If index >= 0 Then
            index = index + 7
            text = aRow.Substring(index).Trim
        Else
            Throw New Exception("'VEXPERT' erwartet")
        End If
        mSrcUnit.mStartLine = "   ;FOLD " & text & " ;%{PSE}%MKUKATPVW,%CUSER,%VEXPERT"
    End Function
    ''' <summary>
    ''' With more than five entries, emits the record-start, move, play and SKIP lines; otherwise it
    ''' emits the ENDSKIP and record-stop lines. Entry 4 supplies the number in every line, and
    ''' point becomes P&lt;point&gt;. Record start takes getLogicPart(Count - 2), and the move line
    ''' takes getLogicPart(7).
    ''' </summary>
    Function createIbgnParaLines(ByVal point As String) As List(Of SrcUnitBase)
        Dim lines As List(Of SrcUnitBase) = New List(Of SrcUnitBase)
        Dim row As String
        If mSpsParas.Count > 5 Then
            row = "         IBGN(#IBGN_RECORD_START,"
            row &= getLogicPart(mSpsParas.Count - 2) & ","
            row &= mSpsParas(4) & ",0,FALSE,P" & point & ")"
            lines.Add(New SrcUnit(row))
            row = "         IBGN(#IBGN_MOVE,TRUE," & mSpsParas(4) & ",0,"
            row &= getLogicPart(7) & ",P" & point & ")"
            lines.Add(New SrcUnit(row))
            row = "         MOVE_EMI " & Chr(34) & "VW_ASCII" & Chr(34) & " " & Chr(34) & "IBGN"
            ' A one-character number is zero-padded in the file name: "3" gives "IBGN03.IBG",
            ' while "12" gives "IBGN12.IBG".
            If mSpsParas(4).ToString.Length = 1 Then
                row &= "0"
            End If
            row &= mSpsParas(4) & ".IBG" & Chr(34) & " FLT 0 EXEC IBGN_PLAY"
            lines.Add(New SrcUnit(row))
            row = "         SKIP " & mSpsParas(4) & " EXEC SKIP_FLAG"
            lines.Add(New SrcUnit(row))
        Else
            row = "         ENDSKIP " & mSpsParas(4)
            lines.Add(New SrcUnit(row))
            row = "         IBGN (#IBGN_RECORD_STOP, TRUE, " & mSpsParas(4) & ", 0, FALSE, P" & point & ")"
            lines.Add(New SrcUnit(row))
        End If
        Return lines
    End Function
End Class
