' Implements a rich-text editor control for keyword-structured program files. It loads a file into
' mText, renders it highlighted and, on Commit, re-indents every row by tracking open blocks on a
' stack. updateAll classifies each trimmed row with the mrxRowtypes patterns and hands it to a
' handle*Row function, which normalizes the keyword and pushes or pops mStack. Those calls move
' mGapLen and mGap, the indentation they all share. Signal names in the lines are collected into
' sorted lists and listed with descriptions from the main form. Changes written to mText only show
' after highlightAll or UpdateView.
Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Text

''' <summary>
''' Editing paths such as delete, replaceAll and Commit write the new plain text into the inherited
''' mText and then call highlightAll. highlightAll renders from mText rather than from the control's
''' current contents, so skipping that call leaves the view stale.
''' </summary>
Public Class AbbTextBox
    Inherits MDIIxrario.PrinterClass

    ''' <summary>
    ''' Each keyword is padded with a blank on both sides, so it only matches where blanks surround
    ''' it. The constructor hands this pattern to the inherited mRxKeyword.
    ''' </summary>
    Private mrxBlau As New Regex(" ENDFUNC | FUNC | RETURN | VAR | ENDRECORD | RECORD | PERS | ENDMODULE | ENDPROC | PROC | CONST | LOCAL | MODULE | GOTO | TRUE | FALSE | DEFDAT | EXT | ENDDAT | EXTFCT | UNTIL | LOOP | ENDLOOP | REPEAT | BOOL | CHAR | ELSE | ELSEIF |  AND | OR | DEF | CASE | TEST | ENDTEST | IF | NOT | THEN | DEFAULT | ENDIF | CONTINUE | WHILE | ENDWHILE | WAIT | SEC | DECL | END | FOR | TO | ENDFOR | INT | REAL | FRAME | DEFFCT | WHEN | DO | ALIAS | TRAP | ENDTRAP | EXIT ")   'Regex Terminalsymbole
    ''' <summary>
    ''' Matches a non-word character, then one of six lowercase two-letter prefixes, then at least
    ''' one more word character. The leading \W is part of the match, so callers drop the first
    ''' character of the value or prepend a blank to the text. For " SetDO do_valve, 1;" the match
    ''' is " do_valve" and the name used is "do_valve". Matching is case-sensitive, so "DO_valve" is
    ''' not found.
    ''' </summary>
    Private mrxSignal As New Regex("\W(do|di|go|gi|ao|ai)\w+")    'Regex für Signale   
    ''' <summary>
    ''' Compiled once in the constructor from mrxTypeStrings, in the same order, so index i here
    ''' still maps to rowtype i + 1 in getRowType.
    ''' </summary>
    Private mrxRowtypes As New List(Of Regex)   'Regex für Row types
    ''' <summary>
    ''' Indentation string for the current block depth. setGap rebuilds it whenever putStack or
    ''' popStack changes mGapLen, and updateAll puts it in front of every non-empty row.
    ''' </summary>
    Private mGap As String = ""                 'mGap zeichen
    ''' <summary>
    ''' Current block depth, kept in step with mStack.Count. updateAll resets both to zero, and
    ''' after that only putStack and popStack change them, each by one.
    ''' </summary>
    Private mGapLen As Integer = 0              'Gap Index to gap sign
    ''' <summary>
    ''' Zero-based index of the row updateAll is processing. putStack stores it plus one as the
    ''' opener's row, and handleIfRow and handleWhileRow start their look-ahead from it. The error
    ''' path also reports it plus one.
    ''' </summary>
    Private mRowNum As Integer = 0
    ''' <summary>
    ''' Signal names found by getLangtextsOfLine, each stored with key and value equal. SortedList
    ''' keeps them alphabetical, which is the order fillCurrentInfo lists them in. The other mLT*
    ''' lists below share this layout and are emptied together by clearLangtexts.
    ''' </summary>
    Private mLTDigitAusg As New SortedList(Of String, String)   'lokale Kopie des langtextTree
    Private mLTDigitEing As New SortedList(Of String, String)   'lokale Kopie des langtextTree
    Private mLTMerker As New SortedList(Of String, String)      'lokale Kopie des langtextTree
    Private mLTFlags As New SortedList(Of String, String)       'lokale Kopie des langtextTree
    Private mLTZaehler As New SortedList(Of String, String)     'lokale Kopie des langtextTree
    Private mLTTimer As New SortedList(Of String, String)       'lokale Kopie des langtextTree
    Private mLTAnaEing As New SortedList(Of String, String)     'lokale Kopie des langtextTree
    Private mLTAnaAusg As New SortedList(Of String, String)     'lokale Kopie des langtextTree
    Private mLTProcPar As New SortedList(Of String, String)     'lokale Kopie des langtextTree
    Private mLTGroupAusg As New SortedList(Of String, String)   'lokale Kopie des langtextTree
    Private mLTGroupEing As New SortedList(Of String, String)   'lokale Kopie des langtextTree
    Private mLTCrossIn As New SortedList(Of String, String)     'lokale Kopie des langtextTree
    Private mLTCrossOut As New SortedList(Of String, String)    'lokale Kopie des langtextTree

    ''' <summary>
    ''' fillCommands fills this from MDIParent1.mAbbDefs, and it is handed to each new
    ''' CommandSelector as its completion source.
    ''' </summary>
    Private mAbbCommands As New AutoCompleteStringCollection     'abb commands for autocompletion
    ''' <summary>
    ''' addNewCommand creates a new one each time, and a mouse click on the editor hides and
    ''' disposes the current one.
    ''' </summary>
    Private mCommandSelector As CommandSelector

    'Structure type for stack handling
    Structure StackItem
        ''' <summary>
        ''' One-based row of the opening line. The handle*Row functions and updateAll use it only in
        ''' their error messages.
        ''' </summary>
        Public rownum As Integer
        Public arowtype As rowtype
    End Structure

    'Rowtypes
    Enum rowtype
        ''' <summary>
        ''' getRowType returns pattern index plus one, so values 1 to 25 must follow the order of
        ''' mrxTypeStrings. emptytype (0) is for blank rows. commontype, one past the last pattern's
        ''' value, is the fallback when no pattern matches. A new member needs its pattern inserted
        ''' at the same position.
        ''' </summary>
        emptytype = 0
        commenttype
        endproctype     'ENDPROC
        proctype        'PROC
        functype        'FUNC
        endfunctype     'ENDFUNC
        testtype        'TEST
        casetype        'CASE
        endtesttype     'ENDTEST
        defaulttype     'DEFAULT
        iftype          'IF...THEN
        elseiftype      'ELSEIF
        elsetype        'ELSE
        endiftype       'ENDIF
        fortype         'FOR ...
        endfortype      'ENDFOR
        whiletype       'WHILE ...
        endwhiletype    'ENDWHILE
        repeattype      'REPEAT
        untiltype       'UNTIL ...
        moduletype      'MODULE\
        endmoduletype
        recordtype      'RECORD
        endrecordtype
        traptype        'TRAP
        endtraptype     'ENDTRAP
        commontype
    End Enum
    ''' <summary>
    ''' Open blocks, innermost on top. It is cleared at the start of updateAll, and any entry still
    ''' left after the last row is reported as an unclosed block. A TEST block holds two entries
    ''' while a CASE or DEFAULT is open.
    ''' </summary>
    Private mStack As New Stack(Of StackItem)
    ''' <summary>
    ''' Order is binding: getRowType turns entry i into rowtype i + 1. A keyword must stand as a
    ''' whole word at the row's start, so a name such as testWert is no TEST. The patterns are
    ''' tested against the upper-cased row.
    ''' </summary>
    Private mrxTypeStrings As String() = {"^!", "^ENDPROC\b", "^(LOCAL )*PROC ", "^(LOCAL )*FUNC ", "^ENDFUNC\b", "^TEST\b", "^CASE ", _
                                               "^ENDTEST\b", "^DEFAULT\b", "^IF(\s|\()", "^ELSEIF(\s|\()", "^ELSE\b", "^ENDIF\b", "^FOR(\s|\()", "^ENDFOR\b", _
                                               "^WHILE(\s|\()", "^ENDWHILE\b", "^REPEAT\b", "^UNTIL(\s|\()", "^MODULE(\s|\()", "^ENDMODULE\b", _
                                               "^RECORD\b", "^ENDRECORD\b", "^(LOCAL )*TRAP ", "^ENDTRAP\b"}

    ''' <summary>
    ''' Order matters. The row-type regexes are compiled before anything can call updateAll, and the
    ''' inherited settings are set before openFile fills mText. UpdateView comes last, rendering the
    ''' text and collecting its signal names.
    ''' </summary>
    Sub New(ByVal aMainForm As MainFormExt, ByVal aFilename As String)

        MyBase.New(aMainForm, aFilename)

        'Define regular expressions for types of rows
        For i As Integer = 0 To mrxTypeStrings.Length - 1
            mrxRowtypes.Add(New Regex(mrxTypeStrings(i)))
        Next

        fillCommands()
        ' Inherited settings for this file type: the keyword regex, the comment character and the
        ' mRechenZeichen and mZiffern character sets. All are in place before the first render.
        mRxKeyword = mrxBlau
        mCommentChar = "!"c
        mRechenZeichen = "[],()=+-*{}\/<>#&$:"
        mZiffern = ";.0123456789"


        'ini contextmenus whiled designer contextmenu is buggy!!!!!
        Dim zm1 As New System.Windows.Forms.ToolStripMenuItem
        zm1.Text = MyLocals.FTBAbbSuchen

        Dim zm2 As New System.Windows.Forms.ToolStripMenuItem
        zm2.Text = MyLocals.FTBAbbGotoDef

        Dim zm3 As New System.Windows.Forms.ToolStripMenuItem
        zm3.Text = MyLocals.FTBNewCommand

        ' The three items are appended to the inherited ContextMenuStrip, so any items already on
        ' it stay first. Their handlers take no arguments, which Visual Basic's relaxed delegate
        ' conversion allows for Click.
        ContextMenuStrip.Items.Add(zm1)
        ContextMenuStrip.Items.Add(zm2)
        ContextMenuStrip.Items.Add(zm3)

        AddHandler zm1.Click, AddressOf Me.suchen
        AddHandler zm2.Click, AddressOf Me.goToDef
        AddHandler zm3.Click, AddressOf Me.addNewCommand

        openFile()
        UpdateView()
    End Sub

    ''' <summary>
    ''' Reads the whole file into mText using Encoding.Default, the system code page on .NET
    ''' Framework. On any error it only shows the exception message and leaves mText as it was; the
    ''' constructor then renders whatever mText holds.
    ''' </summary>
    Public Sub openFile()

        Try
            Dim fs1 As New FileStream(mFilename, FileMode.Open, FileAccess.Read)
            Dim s1 As New StreamReader(fs1, System.Text.Encoding.Default)
            mText = s1.ReadToEnd()
            s1.Close()
            fs1.Close()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' Clears first, so calling it again does not duplicate entries.
    ''' </summary>
    Sub fillCommands()
        mAbbCommands.Clear()
        For Each myAbbDef As AbbDefClass In MDIIxrario.MDIParent1.mAbbDefs
            mAbbCommands.Add(myAbbDef.mText)
        Next
    End Sub

    ''' <summary>
    ''' Looks for an exact, case-sensitive match of mText in MDIParent1.mAbbDefs and returns its
    ''' mComment. With several matches the last one wins, and without any match the result is "No
    ''' comment".
    ''' </summary>
    Public Function getAbbComment(ByVal aCommand As String) As String
        getAbbComment = "No comment"
        For Each myAbbDef As AbbDefClass In MDIIxrario.MDIParent1.mAbbDefs
            If myAbbDef.mText = aCommand Then getAbbComment = myAbbDef.mComment
        Next
    End Function

    ''' <summary>
    ''' Sorts a signal name into a list by its first two characters and adds it only once, so a
    ''' signal used on many rows appears once. A name with another prefix is ignored. A name shorter
    ''' than two characters makes Substring throw, and the empty Catch swallows that.
    ''' </summary>
    Private Sub addToCurrentLangtextList(ByVal aIo As String)
        Try
            Dim ioChars As String = aIo.Substring(0, 2)
            Select Case ioChars
                Case "do"
                    If Not mLTDigitAusg.ContainsKey(aIo) Then
                        mLTDigitAusg.Add(aIo, aIo)
                    End If
                Case "di"
                    If Not mLTDigitEing.ContainsKey(aIo) Then
                        mLTDigitEing.Add(aIo, aIo)
                    End If

                Case "go"
                    If Not mLTGroupAusg.ContainsKey(aIo) Then
                        mLTGroupAusg.Add(aIo, aIo)
                    End If

                Case "gi"
                    If Not mLTGroupEing.ContainsKey(aIo) Then
                        mLTGroupEing.Add(aIo, aIo)
                    End If
                Case "ai"
                    If Not mLTAnaEing.ContainsKey(aIo) Then
                        mLTAnaEing.Add(aIo, aIo)
                    End If

                Case "ao"
                    If Not mLTAnaAusg.ContainsKey(aIo) Then
                        mLTAnaAusg.Add(aIo, aIo)
                    End If
                Case Else

            End Select
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Collects every signal name on one trimmed row. Rows that are empty, start with the comment
    ''' character or contain a double quote are skipped whole, so names inside comments or on rows
    ''' with string literals are not listed.
    ''' </summary>
    Private Sub getLangtextsOfLine(ByVal aLine As String)
        Dim i As Integer    'Index der aktuellen Zer¸cksetzt
        Dim m As Match
        Dim foundIo As String       'gefundener Signalname
        If aLine = "" Then Exit Sub
        If aLine(0) = "!" Then Exit Sub
        If aLine.Contains(Chr(34)) Then Exit Sub


        i = 0
        Do While (i < aLine.Length)
            ' Each search resumes at the end of the previous match. For "SetDO do1, 1; SetDO do2,
            ' 0;" the first match is " do1" ending at index 9. The next search from 9 finds "
            ' do2", and a failed search sets i to the length to leave the loop.
            m = mrxSignal.Match(aLine, i)
            If m.Success Then
                'Abbruchbedingung
                i = m.Index + m.Length

                ' Drops the non-word character that mrxSignal needs in front of the name.
                foundIo = m.Value.Substring(1)
                addToCurrentLangtextList(foundIo)
            Else
                i = aLine.Length
            End If
        Loop
    End Sub

    ''' <summary>
    ''' Called before each rescan, so names removed from the text also drop out of the list.
    ''' </summary>
    Private Sub clearLangtexts()
        mLTDigitAusg.Clear()
        mLTDigitEing.Clear()
        mLTMerker.Clear()
        mLTFlags.Clear()
        mLTZaehler.Clear()
        mLTTimer.Clear()
        mLTAnaEing.Clear()
        mLTAnaAusg.Clear()
        mLTProcPar.Clear()
        mLTGroupAusg.Clear()
        mLTGroupEing.Clear()
        mLTCrossIn.Clear()
        mLTCrossOut.Clear()
    End Sub

    ''' <summary>
    ''' Rebuilds the main form's langtext list from the collected names in a fixed group order: di,
    ''' do, gi, go, ai, ao, each group alphabetical. Each entry is the name, a tab, and the text
    ''' getLangtextAbb returns for that IoTypes value and name.
    ''' </summary>
    Public Overrides Sub fillCurrentInfo()
        Dim mHeillist As String = ""
        Dim mLangtext As String = ""
        mMainForm.mLangTexteList.Items.Clear()
        '#############################################
        For Each zentry As KeyValuePair(Of String, String) In mLTDigitEing
            mLangtext = mMainForm.mLangTexteTree.getLangtextAbb(IoTypes.digitIn, zentry.Value)
            mHeillist = zentry.Value & vbTab & mLangtext
            mMainForm.mLangTexteList.Items.Add(mHeillist)
        Next zentry
        '#############################################
        For Each zentry As KeyValuePair(Of String, String) In mLTDigitAusg
            mLangtext = mMainForm.mLangTexteTree.getLangtextAbb(IoTypes.digitOut, zentry.Value)
            mHeillist = zentry.Value & vbTab & mLangtext
            mMainForm.mLangTexteList.Items.Add(mHeillist)
        Next zentry
        '#############################################
        For Each zentry As KeyValuePair(Of String, String) In mLTGroupEing
            mLangtext = mMainForm.mLangTexteTree.getLangtextAbb(IoTypes.binin, zentry.Value)
            mHeillist = zentry.Value & vbTab & mLangtext
            mMainForm.mLangTexteList.Items.Add(mHeillist)
        Next zentry
        '#############################################
        For Each zentry As KeyValuePair(Of String, String) In mLTGroupAusg
            mLangtext = mMainForm.mLangTexteTree.getLangtextAbb(IoTypes.binout, zentry.Value)
            mHeillist = zentry.Value & vbTab & mLangtext
            mMainForm.mLangTexteList.Items.Add(mHeillist)
        Next zentry
        '#############################################
        For Each zentry As KeyValuePair(Of String, String) In mLTAnaEing
            mLangtext = mMainForm.mLangTexteTree.getLangtextAbb(IoTypes.anain, zentry.Value)
            mHeillist = zentry.Value & vbTab & mLangtext
            mMainForm.mLangTexteList.Items.Add(mHeillist)
        Next zentry
        '#############################################
        For Each zentry As KeyValuePair(Of String, String) In mLTAnaAusg
            mLangtext = mMainForm.mLangTexteTree.getLangtextAbb(IoTypes.anaout, zentry.Value)
            mHeillist = zentry.Value & vbTab & mLangtext
            mMainForm.mLangTexteList.Items.Add(mHeillist)
        Next zentry
        '#############################################

    End Sub

    ''' <summary>
    ''' The lists are cleared first, so the result reflects only the current text. Rows are trimmed
    ''' before scanning so that an indented comment still starts with '!' and is skipped.
    ''' </summary>
    Public Sub refreshLangtexts()
        Dim aLine As String
        mTick = My.Computer.Clock.TickCount
        clearLangtexts()
        For Each aLine In Me.Lines
            getLangtextsOfLine(aLine.Trim)
        Next aLine
        fillCurrentInfo()
    End Sub

    ''' <summary>
    ''' Maps the name's two-letter prefix to an IoTypes value and returns getLangtextAbb's text. An
    ''' unknown prefix gives an empty string and blanks the status-strip langtext, and so does a
    ''' failing lookup.
    ''' </summary>
    Private Function showLangtext(ByVal ioChars As String) As String
        Dim iotype As String = ""
        Dim lio1chars As String = ioChars.Substring(0, 2)
        Try

            Select Case lio1chars
                Case "do"
                    iotype = mMainForm.mLangTexteTree.getLangtextAbb(IoTypes.digitOut, ioChars)
                Case "di"
                    iotype = mMainForm.mLangTexteTree.getLangtextAbb(IoTypes.digitIn, ioChars)
                Case "go"
                    iotype = mMainForm.mLangTexteTree.getLangtextAbb(IoTypes.binout, ioChars)
                Case "gi"
                    iotype = mMainForm.mLangTexteTree.getLangtextAbb(IoTypes.binin, ioChars)
                Case "ao"
                    iotype = mMainForm.mLangTexteTree.getLangtextAbb(IoTypes.anaout, ioChars)
                Case "ai"
                    iotype = mMainForm.mLangTexteTree.getLangtextAbb(IoTypes.anain, ioChars)
            End Select
            If iotype = "" Then mMDIParent.ToolStripLangtext.Text = ""
        Catch ex As Exception
            mMDIParent.ToolStripLangtext.Text = ""
            Return ""
        End Try
        Return iotype
    End Function


    ''' <summary>
    ''' Shows in the status strip either the description of the signal under the mouse or the
    ''' command comment for the word there. A blank is prepended because mrxSignal needs a non-word
    ''' character before the name, so "do_x" becomes " do_x" and matches. The function returns True
    ''' on both paths.
    ''' </summary>
    Private Function ShowLangTextToolTip() As Boolean

        Dim myMDIParent1 As MDIParent1 = Me.TopLevelControl
        Dim p As Integer = Me.GetCharIndexFromPosition(mMousePoint)
        Dim aString As String = " " & getTextAtPos(p)
        Dim len As Integer = aString.Length
        If mrxSignal.IsMatch(aString) Then

            aString = aString.Trim()
            Dim iotext As String = Me.showLangtext(aString)
            If iotext = "" Then iotext = MyLocals.EBNoLangtext
            Dim statusText As String = "         " & aString & ": " & iotext
            Me.Focus()
            myMDIParent1.ToolStripLangtext.Text = statusText
            Return True
        End If
        ' Not a signal name, so the trimmed word is looked up as a command and the status shows
        ' its comment or "No comment".
        Dim mTitle As String = Me.getAbbComment(aString.Trim)
        myMDIParent1.ToolStripLangtext.Text = mTitle
        Return True
    End Function
    ''' <summary>
    ''' Marks the text dirty, then re-indents it with updateAll under a wait cursor and re-renders.
    ''' updateAll returns True on success and on error, so the view is always refreshed, and the
    ''' error status becomes visible too.
    ''' </summary>
    Overrides Sub Commit(Optional withSaveUndo As Boolean = True)
        Me.setDirtyFlag()

        Dim saveOldCursor As System.Windows.Forms.Cursor = mMainForm.Cursor
        mMainForm.Cursor = Cursors.WaitCursor

        Dim lUneu As Boolean = updateAll()
        If lUneu Then
            Me.UpdateView()
        End If

        mMainForm.Cursor = saveOldCursor
    End Sub

    'Stack Funtions
    Private Sub putStack(ByVal aRowType As rowtype)
        ' Opens a block. The depth goes up before the item is pushed, and updateAll has already
        ' written the opener's gap. So the opener's own row stays at the outer level and only the
        ' following rows move in.
        Dim aStackItem As StackItem
        mGapLen += 1
        Call setGap()
        aStackItem.arowtype = aRowType
        aStackItem.rownum = mRowNum + 1
        mStack.Push(aStackItem)
    End Sub

    ''' <summary>
    ''' Gives two blanks per level from 0 to 14. A depth above 14 leaves mGap as it was, so
    ''' indentation stops growing at 28 blanks.
    ''' </summary>
    Private Sub setGap()

        Select Case mGapLen
            Case 0
                mGap = ""
            Case 1
                mGap = "  "
            Case 2
                mGap = "    "
            Case 3
                mGap = "      "
            Case 4
                mGap = "        "
            Case 5
                mGap = "          "
            Case 6
                mGap = "            "
            Case 7
                mGap = "              "
            Case 8
                mGap = "                "
            Case 9
                mGap = "                  "
            Case 10
                mGap = "                    "
            Case 11
                mGap = "                      "
            Case 12
                mGap = "                        "
            Case 13
                mGap = "                          "
            Case 14
                mGap = "                            "
        End Select
    End Sub


    ''' <summary>
    ''' Closes a block. With an empty stack it throws, naming the expected rowtype, and updateAll
    ''' turns that into the error for the current row. Otherwise it pops and lowers the depth;
    ''' checking that the popped type fits is left to the caller.
    ''' </summary>
    Private Function popStack(ByVal expectedRowtype As rowtype) As StackItem
        If mStack.Count > 0 Then
            popStack = mStack.Pop
            mGapLen -= 1
            Call setGap()
            Return popStack

        Else
            Throw New Exception("Fehlendes " & expectedRowtype.ToString)
        End If
    End Function


    ''' <summary>
    ''' Upper-cases the row so the keyword patterns need only capitals, and cuts off a trailing
    ''' comment. So "endif ! done" is tested as "ENDIF" and yields endiftype. A row starting with
    ''' '!' is a comment as a whole.
    ''' </summary>
    Private Function getRowType(ByVal aRow As String) As rowtype
        Dim i As Integer = 0
        Dim myRow = aRow.ToUpper
        If myRow = "" Then Return rowtype.emptytype
        If myRow.StartsWith("!") Then Return rowtype.commenttype
        Dim indexToComment As Integer = -1
        indexToComment = myRow.IndexOf("!")
        If indexToComment > 0 Then myRow = myRow.Substring(0, indexToComment).Trim

        For i = 0 To mrxRowtypes.Count - 1
            If mrxRowtypes(i).IsMatch(myRow) Then
                ' The first matching pattern decides, so when two patterns match one row the
                ' earlier one wins.
                Return CType(i + 1, rowtype)
            End If
        Next i
        Return rowtype.commontype
    End Function

    ''' <summary>
    ''' Normalizes a TRAP header: the keywords are written in capitals with one blank after each,
    ''' and the rest of the row is copied as it stands. "local   trap  myTrap" becomes "LOCAL TRAP
    ''' myTrap". A first word that is neither LOCAL nor TRAP throws, and so does LOCAL followed by
    ''' another word; updateAll reports that row.
    ''' </summary>
    Private Function handleTrapRow(ByVal aRow As String) As String
        Dim myResult As New StringBuilder(30)
        Dim keyword As New StringBuilder(30)
        Dim i1 As Integer = 0
        For i1 = 0 To aRow.Length - 1
            If aRow(i1) = " " Then Exit For
            keyword.Append(aRow(i1))
        Next i1
        If keyword.ToString.ToUpper = "LOCAL" Then
            myResult.Append("LOCAL ")
            keyword = New StringBuilder(10)
            For i1 = i1 To aRow.Length - 1
                If aRow(i1) <> " " Then Exit For
            Next i1
            For i1 = i1 To aRow.Length - 1
                If aRow(i1) = " " Then Exit For
                keyword.Append(aRow(i1))
            Next i1
            If keyword.ToString.ToUpper <> "TRAP" Then Throw New Exception("'TRAP' expected")
            myResult.Append("TRAP ")
        Else
            If keyword.ToString.ToUpper = "TRAP" Then
                myResult.Append("TRAP ")
            Else
                Throw New Exception("'TRAP' or 'LOCAL' expected")
            End If
        End If
        For i1 = i1 To aRow.Length - 1
            If aRow(i1) <> " " Then Exit For
        Next i1
        For i1 = i1 To aRow.Length - 1
            myResult.Append(aRow(i1))
        Next i1
        Call putStack(rowtype.traptype)
        Return myResult.ToString
    End Function

    ''' <summary>
    ''' Same scan as handleTrapRow, for PROC headers: "Proc main()" becomes "PROC main()", and a
    ''' PROC block is pushed.
    ''' </summary>
    Private Function handleProcRow(ByVal aRow As String) As String
        Dim myResult As New StringBuilder(30)
        Dim keyword As New StringBuilder(30)
        Dim i1 As Integer = 0
        For i1 = 0 To aRow.Length - 1
            If aRow(i1) = " " Then Exit For
            keyword.Append(aRow(i1))
        Next i1
        If keyword.ToString.ToUpper = "LOCAL" Then
            myResult.Append("LOCAL ")
            keyword = New StringBuilder(10)
            For i1 = i1 To aRow.Length - 1
                If aRow(i1) <> " " Then Exit For
            Next i1
            For i1 = i1 To aRow.Length - 1
                If aRow(i1) = " " Then Exit For
                keyword.Append(aRow(i1))
            Next i1
            If keyword.ToString.ToUpper <> "PROC" Then Throw New Exception("'PROC' expected")
            myResult.Append("PROC ")
        Else
            If keyword.ToString.ToUpper = "PROC" Then
                myResult.Append("PROC ")
            Else
                Throw New Exception("'PROC' or 'LOCAL' expected")
            End If
        End If
        For i1 = i1 To aRow.Length - 1
            If aRow(i1) <> " " Then Exit For
        Next i1
        For i1 = i1 To aRow.Length - 1
            myResult.Append(aRow(i1))
        Next i1
        Call putStack(rowtype.proctype)
        Return myResult.ToString
    End Function
    ''' <summary>
    ''' Checks that the innermost open block is a TRAP; a different block throws with that block's
    ''' type and row. Then it writes the keyword in capitals, skips the blanks after its seven
    ''' characters and copies the rest. "endtrap   ! end" gives "ENDTRAP ! end".
    ''' </summary>
    Private Function handleEndTrapRow(ByVal aRow As String) As String
        Dim myResult As New StringBuilder(30)
        Dim i1 As Integer = 0
        myResult.Append("ENDTRAP ")
        Dim myStackItem = popStack(rowtype.endtraptype)
        If myStackItem.arowtype <> rowtype.traptype Then
            Throw New Exception(myStackItem.arowtype.ToString & " von Zeile " & myStackItem.rownum & " unvollständig")
        End If
        For i1 = 7 To aRow.Length - 1
            If aRow(i1) <> " " Then Exit For
        Next i1
        For i1 = i1 To aRow.Length - 1
            myResult.Append(aRow(i1))
        Next i1
        Return myResult.ToString
    End Function

    ''' <summary>
    ''' Same steps as handleEndTrapRow, for a PROC block.
    ''' </summary>
    Private Function handleEndProcRow(ByVal aRow As String) As String
        Dim myResult As New StringBuilder(30)
        Dim i1 As Integer = 0
        myResult.Append("ENDPROC ")
        Dim myStackItem = popStack(rowtype.proctype)
        If myStackItem.arowtype <> rowtype.proctype Then
            Throw New Exception(myStackItem.arowtype.ToString & " von Zeile " & myStackItem.rownum & " unvollständig")
        End If
        For i1 = 7 To aRow.Length - 1
            If aRow(i1) <> " " Then Exit For
        Next i1
        For i1 = i1 To aRow.Length - 1
            myResult.Append(aRow(i1))
        Next i1
        Return myResult.ToString
    End Function
    ''' <summary>
    ''' Same scan as handleProcRow, for FUNC headers with an optional LOCAL in front; it pushes a
    ''' FUNC block.
    ''' </summary>
    Private Function handleFuncRow(ByVal aRow As String) As String
        Dim myResult As New StringBuilder(30)
        Dim keyword As New StringBuilder(30)
        Dim i1 As Integer = 0

        For i1 = 0 To aRow.Length - 1
            If aRow(i1) = " " Then Exit For
            keyword.Append(aRow(i1))
        Next i1
        If keyword.ToString.ToUpper = "LOCAL" Then
            myResult.Append("LOCAL ")
            keyword = New StringBuilder(10)
            For i1 = i1 To aRow.Length - 1
                If aRow(i1) <> " " Then Exit For
            Next i1
            For i1 = i1 To aRow.Length - 1
                If aRow(i1) = " " Then Exit For
                keyword.Append(aRow(i1))
            Next i1
            If keyword.ToString.ToUpper <> "FUNC" Then Throw New Exception("'FUNC' erwartet")
            myResult.Append("FUNC ")
        Else
            If keyword.ToString.ToUpper = "FUNC" Then
                myResult.Append("FUNC ")
            Else
                Throw New Exception("'FUNC' or 'LOCAL' expected")
            End If
        End If

        For i1 = i1 To aRow.Length - 1
            If aRow(i1) <> " " Then Exit For
        Next i1
        For i1 = i1 To aRow.Length - 1
            myResult.Append(aRow(i1))
        Next i1
        Call putStack(rowtype.functype)
        Return myResult.ToString
    End Function

    ''' <summary>
    ''' Same steps as handleEndProcRow, for a FUNC block.
    ''' </summary>
    Private Function handleEndFuncRow(ByVal aRow As String) As String
        Dim myResult As New StringBuilder(30)
        Dim i1 As Integer = 0
        myResult.Append("ENDFUNC ")
        Dim myStackItem = popStack(rowtype.functype)
        If myStackItem.arowtype <> rowtype.functype Then
            Throw New Exception(myStackItem.arowtype.ToString & " von Zeile " & myStackItem.rownum & " unvollständig")
        End If
        For i1 = 7 To aRow.Length - 1
            If aRow(i1) <> " " Then Exit For
        Next i1
        For i1 = i1 To aRow.Length - 1
            myResult.Append(aRow(i1))
        Next i1
        Return myResult.ToString
    End Function

    ''' <summary>
    ''' Writes TEST in capitals, copies the selector expression and opens a TEST block. CASE and
    ''' DEFAULT rows later pop and re-push this entry.
    ''' </summary>
    Private Function handleTestRow(ByVal aRow As String) As String
        Dim myResult As New StringBuilder(30)
        Dim i1 As Integer = 0
        myResult = New StringBuilder(30)
        myResult.Append("TEST ")
        For i1 = 4 To aRow.Length - 1
            If aRow(i1) <> " " Then Exit For
        Next i1
        For i1 = i1 To aRow.Length - 1
            myResult.Append(aRow(i1))
        Next i1
        Call putStack(rowtype.testtype)
        Return myResult.ToString
    End Function

    ''' <summary>
    ''' A CASE row sits one level inside TEST, and its statements one level deeper. With TEST at
    ''' depth 0, the first CASE pops TEST (depth 0) and pushes it again (1). It is then written with
    ''' 2 blanks, and updateAll pushes CASE (2), so its statements get 4 blanks. Each later CASE
    ''' pops both entries and ends up at the same place.
    ''' </summary>
    Private Function handleCaseRow(ByVal aRow As String) As String
        Dim myStackItem As StackItem
        Dim myResult As New StringBuilder(30)
        Dim i1 As Integer = 0
        myResult.Append("CASE ")
        For i1 = 4 To aRow.Length - 1
            If aRow(i1) <> " " Then Exit For
        Next i1
        For i1 = i1 To aRow.Length - 1
            myResult.Append(aRow(i1))
        Next i1
        myStackItem = popStack(rowtype.testtype)
        ' Only a CASE is popped away here. An open DEFAULT stays on top and then fails the TEST
        ' check, so a CASE after DEFAULT is reported as an error.
        If myStackItem.arowtype = rowtype.casetype Then
            myStackItem = popStack(rowtype.testtype)
        End If
        If myStackItem.arowtype <> rowtype.testtype Then
            Throw New Exception(myStackItem.arowtype.ToString & " von Zeile " & myStackItem.rownum & " unvollständig")
        End If
        Call putStack(rowtype.testtype)
        Return myResult.ToString
    End Function

    ''' <summary>
    ''' Closes a TEST. An open CASE or DEFAULT entry is popped first, and then the TEST itself must
    ''' be on top. Both pops run before updateAll appends the gap, so ENDTEST returns to TEST's
    ''' level.
    ''' </summary>
    Private Function handleEndSwitchRow(ByVal aRow As String) As String
        Dim myStackItem = popStack(rowtype.endtesttype)
        If myStackItem.arowtype = rowtype.casetype Or myStackItem.arowtype = rowtype.defaulttype Then
            myStackItem = popStack(rowtype.endtesttype)
        End If
        If myStackItem.arowtype <> rowtype.testtype Then
            Throw New Exception(myStackItem.arowtype.ToString & " von Zeile " & myStackItem.rownum & " unvollständig")
        End If
        Dim myResult As New StringBuilder(30)
        myResult.Append("ENDTEST ")
        Dim i1 As Integer
        For i1 = 9 To aRow.Length - 1
            If aRow(i1) <> " " Then Exit For
        Next i1
        For i1 = i1 To aRow.Length - 1
            myResult.Append(aRow(i1))
        Next i1
        Return myResult.ToString
    End Function

    ''' <summary>
    ''' Same stack steps as handleCaseRow, after which updateAll pushes a DEFAULT entry. The keyword
    ''' is written without a trailing blank, and the rest is copied after skipping blanks.
    ''' </summary>
    Private Function handleDefaultRow(ByVal aRow As String) As String
        Dim myResult As New StringBuilder(20)
        Dim myStackItem = popStack(rowtype.testtype)
        If myStackItem.arowtype = rowtype.casetype Then
            myStackItem = popStack(rowtype.testtype)
        End If
        If myStackItem.arowtype <> rowtype.testtype Then
            Throw New Exception(myStackItem.arowtype.ToString & " von Zeile " & myStackItem.rownum & " unvollständig")
        End If
        Call putStack(rowtype.testtype)
        myResult.Append("DEFAULT")
        Dim i1 As Integer
        For i1 = 7 To aRow.Length - 1
            If aRow(i1) <> " " Then Exit For
        Next i1
        For i1 = i1 To aRow.Length - 1
            myResult.Append(aRow(i1))
        Next i1

        Return myResult.ToString
    End Function

    ''' <summary>
    ''' Only an IF whose code ends in THEN opens a block; a row ending in ';' is a one-line IF and
    ''' leaves the depth as is. If neither ends the row, the following entries of mLines are read as
    ''' its continuation until one does. "IF a &gt; 0 THEN ! start" is tested as "IF a &gt; 0 THEN"
    ''' and pushes an IF block, while "IF a &gt; 0 b := 1;" pushes nothing.
    ''' </summary>
    Private Function handleIfRow(ByVal aRow As String) As String
        Dim myResult As New StringBuilder(30)
        Dim i1 As Integer = 0
        myResult.Append("IF ")
        For i1 = 2 To aRow.Length - 1
            If aRow(i1) <> " " Then Exit For
        Next i1
        For i1 = i1 To aRow.Length - 1
            myResult.Append(aRow(i1))
        Next i1
        Dim found As Boolean = False
        Dim j1 As Integer = mRowNum
        Do While Not found And j1 < mLines.Length
            ' Like getRowType, a trailing comment and blanks are not part of the row's end.
            Dim aCode As String = aRow.Split("!"c)(0).Trim
            If aCode.ToUpper.EndsWith("THEN") Then
                Call putStack(rowtype.iftype)
                found = True
            ElseIf aCode.EndsWith(";") Then
                found = True
            Else
                j1 += 1
                aRow = mLines(j1)
            End If
        Loop
        If Not found Then Throw New Exception("'IF' rowtype unvollständig")

        Return myResult.ToString
    End Function

    ''' <summary>
    ''' ELSEIF closes the open IF branch, so it lines up with IF and ENDIF. updateAll then pushes a
    ''' new IF entry after writing the row, so the rows after it are indented again. Anything other
    ''' than an IF on top throws.
    ''' </summary>
    Private Function handleElseIfRow(ByVal aRow As String) As String
        Dim myStackItem = popStack(rowtype.iftype)
        If myStackItem.arowtype <> rowtype.iftype Then
            Throw New Exception(myStackItem.arowtype.ToString & " von Zeile " & myStackItem.rownum & " unvollständig")
        End If
        Dim myResult As New StringBuilder(20)
        Dim i1 As Integer
        myResult.Append("ELSEIF ")
        For i1 = 6 To aRow.Length - 1
            If aRow(i1) <> " " Then Exit For
        Next i1
        For i1 = i1 To aRow.Length - 1
            myResult.Append(aRow(i1))
        Next i1
        Dim found As Boolean = False
        Dim j1 As Integer = mRowNum
        Do While Not found And j1 < mLines.Length
            If aRow.ToUpper.EndsWith("THEN") Then
                found = True
            ElseIf aRow.EndsWith(";") Then
                found = True
            Else
                j1 += 1
                aRow = mLines(j1)
            End If
        Loop
        Return myResult.ToString

    End Function


    ''' <summary>
    ''' Same stack steps as handleElseIfRow. It pops the IF entry so ELSE is written at the IF
    ''' level, and updateAll pushes a fresh IF entry for the rows that follow.
    ''' </summary>
    Private Function handleElseRow(ByVal aRow As String) As String
        Dim myStackItem = popStack(rowtype.iftype)
        If myStackItem.arowtype <> rowtype.iftype Then
            Throw New Exception(myStackItem.arowtype.ToString & " von Zeile " & myStackItem.rownum & " unvollständig")
        End If
        Dim myResult As New StringBuilder(20)
        Dim i1 As Integer
        myResult.Append("ELSE ")
        For i1 = 4 To aRow.Length - 1
            If aRow(i1) <> " " Then Exit For
        Next i1
        For i1 = i1 To aRow.Length - 1
            myResult.Append(aRow(i1))
        Next i1
        Return myResult.ToString

    End Function

    ''' <summary>
    ''' Ends the IF block. The pop happens before updateAll writes the gap, so ENDIF returns to the
    ''' IF's indentation.
    ''' </summary>
    Private Function handleEndifRow(ByVal aRow As String) As String
        Dim myStackItem = popStack(rowtype.iftype)
        If myStackItem.arowtype <> rowtype.iftype Then
            Throw New Exception(myStackItem.arowtype.ToString & " von Zeile " & myStackItem.rownum & " unvollständig")
        End If
        Dim myResult As New StringBuilder(20)
        Dim i1 As Integer
        myResult.Append("ENDIF ")
        For i1 = 5 To aRow.Length - 1
            If aRow(i1) <> " " Then Exit For
        Next i1
        For i1 = i1 To aRow.Length - 1
            myResult.Append(aRow(i1))
        Next i1
        Return myResult.ToString
    End Function

    ''' <summary>
    ''' Every FOR row opens a block, and the text after the keyword is copied as it stands.
    ''' </summary>
    Private Function handleForRow(ByVal aRow As String) As String
        Dim myResult As New StringBuilder(30)
        Dim i1 As Integer
        myResult.Append("FOR ")
        For i1 = 3 To aRow.Length - 1
            If aRow(i1) <> " " Then Exit For
        Next i1
        For i1 = i1 To aRow.Length - 1
            myResult.Append(aRow(i1))
        Next i1
        Call putStack(rowtype.fortype)
        Return myResult.ToString
    End Function

    ''' <summary>
    ''' Requires an open FOR on top and writes ENDFOR at the FOR's level.
    ''' </summary>
    Private Function handleEndforRow(ByVal aRow As String) As String
        Dim myStackItem = popStack(rowtype.fortype)
        If myStackItem.arowtype <> rowtype.fortype Then
            Throw New Exception(myStackItem.arowtype.ToString & " von Zeile " & myStackItem.rownum & " unvollständig")
        End If
        Dim myResult As New StringBuilder(20)
        Dim i1 As Integer
        myResult.Append("ENDFOR ")
        For i1 = 6 To aRow.Length - 1
            If aRow(i1) <> " " Then Exit For
        Next i1
        For i1 = i1 To aRow.Length - 1
            myResult.Append(aRow(i1))
        Next i1
        Return myResult.ToString
    End Function

    ''' <summary>
    ''' Works like handleIfRow. A WHILE block opens only when the code, with any comment removed,
    ''' ends in DO. A row ending in ';' opens none. Any other row makes the following lines count as
    ''' the condition's continuation.
    ''' </summary>
    Private Function handleWhileRow(ByVal aRow As String) As String
        Dim myResult As New StringBuilder(30)
        Dim i1 As Integer
        myResult.Append("WHILE ")
        For i1 = 5 To aRow.Length - 1
            If aRow(i1) <> " " Then Exit For
        Next i1
        For i1 = i1 To aRow.Length - 1
            myResult.Append(aRow(i1))
        Next i1
        Dim found As Boolean = False
        Dim j1 As Integer = mRowNum
        Do While Not found And j1 < mLines.Length
            Dim aCode As String = aRow.Split("!"c)(0).Trim
            If aCode.ToUpper.EndsWith("DO") Then
                Call putStack(rowtype.whiletype)
                found = True
            ElseIf aCode.EndsWith(";") Then
                found = True
            Else
                j1 += 1
                aRow = mLines(j1)
            End If
        Loop
        Return myResult.ToString
    End Function

    ''' <summary>
    ''' Requires an open WHILE on top and writes ENDWHILE at the WHILE's level.
    ''' </summary>
    Private Function handleEndwhileRow(ByVal aRow As String) As String
        Dim myStackItem = popStack(rowtype.whiletype)
        If myStackItem.arowtype <> rowtype.whiletype Then
            Throw New Exception(myStackItem.arowtype.ToString & " von Zeile " & myStackItem.rownum & " unvollständig")
        End If
        Dim myResult As New StringBuilder(20)
        Dim i1 As Integer
        myResult.Append("ENDWHILE ")
        For i1 = 8 To aRow.Length - 1
            If aRow(i1) <> " " Then Exit For
        Next i1
        For i1 = i1 To aRow.Length - 1
            myResult.Append(aRow(i1))
        Next i1
        Return myResult.ToString
    End Function

    ''' <summary>
    ''' REPEAT opens a block. updateAll has already written its gap, so only the rows up to UNTIL
    ''' are indented.
    ''' </summary>
    Private Function handleRepeatRow(ByVal aRow As String) As String
        Call putStack(rowtype.repeattype)
        Dim myResult As New StringBuilder(20)
        Dim i1 As Integer
        myResult.Append("REPEAT ")
        For i1 = 6 To aRow.Length - 1
            If aRow(i1) <> " " Then Exit For
        Next i1
        For i1 = i1 To aRow.Length - 1
            myResult.Append(aRow(i1))
        Next i1
        Return myResult.ToString
    End Function
    ''' <summary>
    ''' UNTIL closes the REPEAT block. updateAll writes the gap after this call, so UNTIL lines up
    ''' with REPEAT.
    ''' </summary>
    Private Function handleUntilRow(ByVal aRow As String) As String
        Dim myResult As New StringBuilder(30)
        Dim i1 As Integer
        myResult.Append("UNTIL ")
        For i1 = 5 To aRow.Length - 1
            If aRow(i1) <> " " Then Exit For
        Next i1
        For i1 = i1 To aRow.Length - 1
            myResult.Append(aRow(i1))
        Next i1
        Dim MyStackItem As StackItem = popStack(rowtype.repeattype)
        If MyStackItem.arowtype <> rowtype.repeattype Then
            Throw New Exception(MyStackItem.arowtype.ToString & " von Zeile " & MyStackItem.rownum & " unvollständig")
        End If
        Return myResult.ToString
    End Function

    ''' <summary>
    ''' MODULE opens a block, so every row up to ENDMODULE gets one extra level.
    ''' </summary>
    Private Function handleModuleRow(ByVal aRow As String) As String
        Dim myResult As New StringBuilder(30)
        Dim i1 As Integer
        myResult.Append("MODULE ")
        For i1 = 6 To aRow.Length - 1
            If aRow(i1) <> " " Then Exit For
        Next i1
        For i1 = i1 To aRow.Length - 1
            myResult.Append(aRow(i1))
        Next i1
        Call putStack(rowtype.moduletype)
        Return myResult.ToString
    End Function

    ''' <summary>
    ''' Requires an open MODULE on top; the blank skip starts after the nine characters of
    ''' ENDMODULE.
    ''' </summary>
    Private Function handleEndModuleRow(ByVal aRow As String) As String
        Dim myResult As New StringBuilder(30)
        Dim i1 As Integer
        i1 = 9
        myResult.Append("ENDMODULE ")
        Dim myStackItem = popStack(rowtype.moduletype)
        If myStackItem.arowtype <> rowtype.moduletype Then
            Throw New Exception(myStackItem.arowtype.ToString & " von Zeile " & myStackItem.rownum & " unvollständig")
        End If
        For i1 = i1 To aRow.Length - 1
            If aRow(i1) <> " " Then Exit For
        Next i1
        For i1 = i1 To aRow.Length - 1
            myResult.Append(aRow(i1))
        Next i1
        Return myResult.ToString
    End Function

    ''' <summary>
    ''' RECORD opens a block for its field rows.
    ''' </summary>
    Private Function handleRecordRow(ByVal aRow As String) As String
        Dim myResult As New StringBuilder(30)
        Dim i1 As Integer
        myResult.Append("RECORD ")
        For i1 = 6 To aRow.Length - 1
            If aRow(i1) <> " " Then Exit For
        Next i1
        For i1 = i1 To aRow.Length - 1
            myResult.Append(aRow(i1))
        Next i1
        Call putStack(rowtype.recordtype)
        Return myResult.ToString
    End Function

    ''' <summary>
    ''' Requires an open RECORD on top and writes ENDRECORD at the RECORD's level.
    ''' </summary>
    Private Function handleEndRecordRow(ByVal aRow As String) As String
        Dim myResult As New StringBuilder(30)
        Dim i1 As Integer
        i1 = 9
        myResult.Append("ENDRECORD ")
        Dim myStackItem = popStack(rowtype.recordtype)
        If myStackItem.arowtype <> rowtype.recordtype Then
            Throw New Exception(myStackItem.arowtype.ToString & " von Zeile " & myStackItem.rownum & " unvollständig")
        End If
        For i1 = i1 To aRow.Length - 1
            If aRow(i1) <> " " Then Exit For
        Next i1
        For i1 = i1 To aRow.Length - 1
            myResult.Append(aRow(i1))
        Next i1
        Return myResult.ToString
    End Function

    ''' <summary>
    ''' Copies the trimmed row unchanged; only the gap that updateAll puts in front of it changes.
    ''' </summary>
    Private Function handleCommonRow(ByVal aRow As String) As String
        Dim myResult As New StringBuilder(30)
        Dim i1 As Integer = 0
        For i1 = i1 To aRow.Length - 1
            myResult.Append(aRow(i1))
        Next i1

        Return myResult.ToString
    End Function

    'Methode für automatisches Einrücken
    Private Function updateAll() As Boolean


        Dim myStackItem As StackItem
        ' Resets all state shared with the handlers, so an earlier run leaves no open blocks or
        ' depth behind, whether it completed or stopped on an error.
        mErrClass = Nothing
        mGapLen = 0
        Dim UneuerText As Boolean = False
        mStack.Clear()
        Dim returnString As New StringBuilder(10000)


        Try
            mText = ""
            ' Works on a snapshot of the control's lines. handleIfRow and handleWhileRow read
            ' later entries of this array for continuations.
            mLines = Me.Lines
            For mRowNum = 0 To mLines.Length - 1
                ' Trimming drops the old indentation, so each run recomputes it from the block
                ' structure alone.
                Dim row As String = mLines(mRowNum).Trim
                Dim myRowType As rowtype = getRowType(row)
                Dim myString As String = ""
                ' Openers append the gap before their handler pushes. Closers let their handler
                ' pop first and then append the gap, so both ends of a block share one level. For
                ' "PROC main()", "x := 1;", "ENDPROC" at depth 0, the output is "PROC main()", "
                ' x := 1;", "ENDPROC".
                Select Case myRowType
                    Case rowtype.commenttype
                        returnString.Append(mGap)
                        returnString.Append(row)
                    Case rowtype.proctype
                        returnString.Append(mGap)
                        myString = handleProcRow(row)
                        returnString.Append(myString)
                    Case rowtype.endproctype
                        myString = handleEndProcRow(row)
                        returnString.Append(mGap)
                        returnString.Append(myString)
                    Case rowtype.functype
                        returnString.Append(mGap)
                        myString = handleFuncRow(row)
                        returnString.Append(myString)
                    Case rowtype.endfunctype
                        myString = handleEndFuncRow(row)
                        returnString.Append(mGap)
                        returnString.Append(myString)
                    Case rowtype.testtype
                        returnString.Append(mGap)
                        myString = handleTestRow(row)
                        returnString.Append(myString)
                    Case rowtype.casetype
                        myString = handleCaseRow(row)
                        returnString.Append(mGap)
                        returnString.Append(myString)
                        ' The extra CASE entry puts the statements below one level deeper than the
                        ' CASE keyword. The next CASE, DEFAULT or ENDTEST pops it again.
                        Call putStack(rowtype.casetype)
                    Case rowtype.endtesttype
                        myString = handleEndSwitchRow(row)
                        returnString.Append(mGap)
                        returnString.Append(myString)
                    Case rowtype.defaulttype
                        myString = handleDefaultRow(row)
                        returnString.Append(mGap)
                        returnString.Append(myString)
                        Call putStack(rowtype.defaulttype)
                    Case rowtype.iftype
                        returnString.Append(mGap)
                        myString = handleIfRow(row)
                        returnString.Append(myString)
                    Case rowtype.elseiftype
                        myString = handleElseIfRow(row)
                        returnString.Append(mGap)
                        returnString.Append(myString)
                        ' Reopens the IF block that handleElseIfRow closed, so the branch body is
                        ' indented and a later ELSE, ELSEIF or ENDIF finds an IF on top.
                        Call putStack(rowtype.iftype)
                    Case rowtype.elsetype
                        myString = handleElseRow(row)
                        returnString.Append(mGap)
                        returnString.Append(myString)
                        Call putStack(rowtype.iftype)
                    Case rowtype.endiftype
                        myString = handleEndifRow(row)
                        returnString.Append(mGap)
                        returnString.Append(myString)
                    Case rowtype.fortype
                        returnString.Append(mGap)
                        myString = handleForRow(row)
                        returnString.Append(myString)
                    Case rowtype.endfortype
                        myString = handleEndforRow(row)
                        returnString.Append(mGap)
                        returnString.Append(myString)
                    Case rowtype.whiletype
                        returnString.Append(mGap)
                        myString = handleWhileRow(row)
                        returnString.Append(myString)
                    Case rowtype.endwhiletype
                        myString = handleEndwhileRow(row)
                        returnString.Append(mGap)
                        returnString.Append(myString)
                    Case rowtype.repeattype
                        returnString.Append(mGap)
                        myString = handleRepeatRow(row)
                        returnString.Append(myString)
                    Case rowtype.untiltype
                        myString = handleUntilRow(row)
                        returnString.Append(mGap)
                        returnString.Append(myString)
                    Case rowtype.moduletype
                        returnString.Append(mGap)
                        myString = handleModuleRow(row)
                        returnString.Append(myString)
                    Case rowtype.endmoduletype
                        myString = handleEndModuleRow(row)
                        returnString.Append(mGap)
                        returnString.Append(myString)
                    Case rowtype.recordtype
                        returnString.Append(mGap)
                        myString = handleRecordRow(row)
                        returnString.Append(myString)
                    Case rowtype.endrecordtype
                        myString = handleEndRecordRow(row)
                        returnString.Append(mGap)
                        returnString.Append(myString)
                    Case rowtype.commontype
                        myString = handleCommonRow(row)
                        returnString.Append(mGap)
                        returnString.Append(myString)
                    Case rowtype.traptype
                        returnString.Append(mGap)
                        myString = handleTrapRow(row)
                        returnString.Append(myString)
                    Case rowtype.endtraptype
                        myString = handleEndTrapRow(row)
                        returnString.Append(mGap)
                        returnString.Append(myString)
                    ' Blank rows, including rows that held only blanks, become bare line breaks.
                    Case rowtype.emptytype : 'do nothing
                End Select
                ' Every row, the last one too, is followed by CR LF, so the rebuilt text ends with
                ' a line break.
                returnString.Append(vbCrLf)
            Next
            ' Blocks are still open after the last row, so the innermost one is reported with its
            ' opening row. The For loop has left mRowNum equal to the row count. The error row
            ' therefore becomes the row count plus one, and no raw rows are appended.
            If mStack.Count > 0 Then
                myStackItem = popStack(rowtype.commontype)
                Throw New Exception(myStackItem.arowtype.ToString & "von Zeile" & myStackItem.rownum & " unvollständig")
            End If
            'update the working text
            mText = returnString.ToString
            updateAll = True

        Catch ex As Exception

            ' The error is tied to the one-based row being processed. Rows already handled keep
            ' their new indentation. From the failing row on, the control's lines are appended as
            ' they are, so the text keeps all its rows.
            mErrClass = New ErrClass(mRowNum + 1, ex.Message)
            For i As Integer = mRowNum To Me.Lines.Length - 1
                returnString.Append(Me.Lines(i))
                returnString.Append(vbCrLf)
            Next

            mText = returnString.ToString
            ' Returns True on error as well, so Commit re-renders and the status shows the
            ' message.
            updateAll = True
        End Try
        'fill statusText
        UpdateStatus()
    End Function


    ''' <summary>
    ''' After updateAll, mErrClass is Nothing exactly when the run finished without error, and then
    ''' the status reads ready.
    ''' </summary>
    Private Sub UpdateStatus()
        If mErrClass Is Nothing Then
            mStatusText = MyLocals.EBReady
        Else
            mStatusText = mErrClass.GetErrText()
        End If

    End Sub
    ''' <summary>
    ''' Decides whether the editor may close, saving first if asked. mSaveNone returns True at once.
    ''' Once mSaveAll is set, each later call saves without asking. Dialog results: Retry saves this
    ''' file and sets save-all, Abort closes all without saving, Yes saves, No closes unsaved,
    ''' Cancel returns False.
    ''' </summary>
    Overrides Function saveOrSaveAs(ByVal closeType As saveTypes) As Boolean
        If mMainForm.mSaveNone Then Return True

        If Not mMainForm.mSaveAll Then
            If Not Me.isNewFile Then
                If Me.isDirty Then

                    Dim msgResult As MsgBoxResult
                    Dim myDialog As New SaveAllDlg
                    ' A positive closeType disables the two all-files buttons, so the dialog only
                    ' offers choices for this file.
                    If CInt(closeType) > 0 Then
                        myDialog.btAlleSpeichern.Enabled = False
                        myDialog.btNoAll.Enabled = False
                    End If

                    myDialog.LblBez.Text = MyLocals.CBTSysFile1 + mFilename + MyLocals.CBTSysFile2
                    msgResult = myDialog.ShowDialog()
                    If msgResult = MsgBoxResult.Retry Then
                        mMainForm.mSaveAll = True
                        MDIParent1.mIsCommitting = True
                    End If
                    If msgResult = MsgBoxResult.Abort Then
                        'don't save, but close all files
                        mMainForm.mSaveNone = True
                        Return True
                    ElseIf msgResult = MsgBoxResult.Yes Or msgResult = MsgBoxResult.Retry Then
                        'save
                        Me.Save()
                        Return True
                    ElseIf msgResult = MsgBoxResult.No Then
                        'close this file, but don't save
                        Return True
                    ElseIf msgResult = MsgBoxResult.Cancel Then 'do nothing
                        Return False
                    End If

                Else
                    Return True
                End If
            End If

        Else

            Me.Save()
            Return True
        End If
    End Function
    ''' <summary>
    ''' Writes the control's plain text to the given path without RTF formatting.
    ''' </summary>
    Overrides Function SaveAs(ByVal aFilename As String) As Boolean
        Me.SaveFile(aFilename, RichTextBoxStreamType.PlainText)
        Return True
    End Function
    Overrides Sub Save()
        If isDirty Then
            MsgBox(MyLocals.StrNotSave)
            Me.ClearDirtyFlag()
        End If
    End Sub
    Private Sub InitializeComponent()
        Me.SuspendLayout()
        Me.ResumeLayout(False)

    End Sub
    ''' <summary>
    ''' Runs when the caret has moved to a row other than the one last edited. That row is
    ''' re-colored and an undo snapshot is taken.
    ''' </summary>
    Public Overrides Sub OnLineChanged()
        MyBase.OnLineChanged()
        Me.mCurrentRow = Me.GetLineFromCharIndex(Me.SelectionStart)
        If mLastModifiedRow <> -1 Then
            If mCurrentRow <> mLastModifiedRow Then
                Me.zeileFaerben()
                Call SaveUndo()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Renders mText. With the _avalonedit setting, the plain text is assigned directly. Otherwise
    ''' highlightAbb builds RTF, which is assigned with redrawing suspended. Then scroll position
    ''' and caret are restored and the control's own undo is cleared, because undo runs through the
    ''' RTF snapshots in mUndoBuffer.
    ''' </summary>
    Public Overrides Function highlightAll() As Boolean
        If mMDIParent.mSettings._avalonedit Then
            Text = mText
        Else
            mIsHighlighting = True
            Dim ipos As UInt32 = GetScrollPos(Me.Handle, SB_VERT)
            Dim savesellength As Integer = Me.SelectionStart
            initializeRtf()
            Dim z As New StringBuilder()
            If mText <> "" Then
                Dim nextpart As Integer

                mTick = My.Computer.Clock.TickCount
                ' The first call's return value sizes a fresh builder and is passed as the start
                ' argument of the second call. Only the second call's output is appended to mRtf
                ' as initializeRtf left it.
                nextpart = highlightAbb(mText, z, 0)
                z = New StringBuilder(nextpart + 2)
                nextpart = highlightAbb(mText, z, nextpart) 'bei Text mit \r\n

                Dim mrtfpart As String = z.ToString()

                mRtf = mRtf + mrtfpart

                SendMessage(Me.Handle, WM_SETREDRAW, 0, 0)      '$
                Me.Rtf = mRtf
                ' Packs the saved scroll position into the high word and 4 into the low word; for
                ' ipos = 3 this gives 4 + 196608 = 196612.
                Dim wParam As UInt32 = 4 + 65536UI * ipos

                If SetScrollPos(Me.Handle, SB_VERT, ipos, True) <> -1 Then PostMessageA(Me.Handle, WM_VSCROLL, wParam, 0)
                Me.SelectionStart = savesellength
                SendMessage(Me.Handle, WM_SETREDRAW, 1, 0)      '$
                Me.Refresh()
                Me.ClearUndo()
                mIsHighlighting = False
            End If
        End If
        highlightAll = True
    End Function

    ''' <summary>
    ''' Order matters: rendering comes first. The signal lists are then rebuilt from the control's
    ''' Lines, which must already hold the new text, and the status and line height follow.
    ''' </summary>
    Public Overrides Sub UpdateView()
        Me.highlightAll()
        Me.refreshLangtexts()
        UpdateStatus()
        mLineHeight = getLineHeight()
    End Sub

    ''' <summary>
    ''' Walks up the parent chain through SplitterPanel, SplitContainer and BaseTabPage and returns
    ''' the tab page. Any other nesting gives Nothing.
    ''' </summary>
    Private Function getAbbTabPage() As AbbTabPage
        If TypeOf Me.Parent Is SplitterPanel Then
            Dim mySplitterPanel As SplitterPanel = Me.Parent
            If TypeOf mySplitterPanel.Parent Is SplitContainer Then
                Dim mySplitContainer As SplitContainer = mySplitterPanel.Parent
                If TypeOf mySplitContainer.Parent Is BaseTabPage Then
                    Return mySplitContainer.Parent
                End If
            End If
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Takes an undo snapshot first, then removes the selection through mText and a full re-render.
    ''' The caret goes back to where the selection started.
    ''' </summary>
    Public Overrides Sub delete()
        If Me.SelectionLength > 0 Then
            setDirtyFlag()
            Me.SaveUndo()
            Dim l As Integer = Me.SelectionStart
            mText = Me.Text.Remove(Me.SelectionStart, SelectionLength)
            Me.highlightAll()
            Me.SelectionStart = l
        End If
    End Sub
    ''' <summary>
    ''' The asterisk is added only on the first change, so repeated edits do not stack asterisks;
    ''' mDirtyArchiv is set as well.
    ''' </summary>
    Public Overrides Sub setDirtyFlag()
        If Not Me.isDirty Then
            Dim myTabPage As AbbTabPage = getAbbTabPage()
            myTabPage.Text += "*"
            Me.isDirty = True
            mMainForm.mDirtyArchiv = True   'needed for asking to save 
        End If
    End Sub
    ''' <summary>
    ''' Removes one trailing asterisk, and only if the title still ends with one.
    ''' </summary>
    Public Overrides Sub ClearDirtyFlag()
        If Me.isDirty Then
            Dim myTabPage As AbbTabPage = getAbbTabPage()
            If myTabPage.Text.EndsWith("*") Then myTabPage.Text = myTabPage.Text.Remove(myTabPage.Text.Length - 1, 1)
            Me.isDirty = False
        End If

    End Sub

    ''' <summary>
    ''' Looks up the selected text, or the word at the caret when nothing is selected. A local hit
    ''' opens a tab at the definition. Any exception inside the search is swallowed, and the cursor
    ''' is restored either way.
    ''' </summary>
    Private Sub goToDef()
        Dim lLookForword As String = "", tmpCursor As Cursor
        tmpCursor = Me.Cursor
        If Me.SelectionLength = 0 Then
            lLookForword = getTextAtPos(Me.SelectionStart)
        Else
            lLookForword = Me.SelectedText
        End If
        Try
            Cursor = Cursors.WaitCursor
            Dim sc As New SearchClassAbb(Me, mMainForm.mUnzippedPath, lLookForword.Trim)
            If sc.mSuccess = SearchClassAbb.defresult.local Then
                mMainForm.addTabofDefinition(sc.mResPath, sc.mResNr, sc.mResWord, -1)
            Else
                If sc.mSuccess = SearchClassAbb.defresult.abbreference Then
                    'just fill langtextlist
                Else
                    MsgBox("Definition nicht gefunden")
                End If
            End If
        Catch ex As Exception
        End Try


        Cursor = tmpCursor
    End Sub

    ''' <summary>
    ''' Opens a CommandSelector child at the mouse position, raised by half a line height, with a
    ''' tooltip giving the chosen command's comment. With mLineHeight 16 and mouse Y 100, the
    ''' selector's top is at 92.
    ''' </summary>
    Private Sub addNewCommand()

        mCommandSelector = New CommandSelector(CType(Me, AbbTextBox), mAbbCommands)
        Dim sp As Point = mMousePoint
        sp.Y = mMousePoint.Y - mLineHeight / 2

        mCommandSelector.Location = sp
        mCommandSelector.Parent = Me
        mToolTip.AutoPopDelay = 5000
        mToolTip.InitialDelay = 1000
        mToolTip.ReshowDelay = 500
        mToolTip.ShowAlways = True
        Dim commandText = getAbbComment(mCommandSelector.Text)
        mToolTip.SetToolTip(mCommandSelector, commandText)
        mToolTip.ToolTipTitle = mCommandSelector.Text
        mCommandSelector.Show()
        mCommandSelector.Focus()
    End Sub

    ''' <summary>
    ''' Inserts the chosen command at the caret by putting it on the clipboard and pasting, which
    ''' replaces whatever the clipboard held. The text is then marked dirty.
    ''' </summary>
    Public Sub handleCommandsKeyDown(ByVal aCommand As String)

        Clipboard.SetText(aCommand)
        MyBase.Paste()
        Me.Focus()
        setDirtyFlag()
    End Sub


    ''' <summary>
    ''' Back and Delete record the edited row and mark the text dirty. F2 commits, F3 and F4 go back
    ''' and forward, and F12 goes to the definition.
    ''' </summary>
    Private Sub CommonTextBox_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Back Or e.KeyCode = Keys.Delete Then
            mLastModifiedRow = Me.GetLineFromCharIndex(Me.SelectionStart)
            Me.setDirtyFlag()
        End If
        Select Case e.KeyCode
            Case Keys.F2 : 'F2 regardless whether tree or box
                Me.Commit()
            Case Keys.F3
                mMainForm.goBack()
            Case Keys.F4
                mMainForm.goForward()
            Case Keys.F12   'F12 goto definition
                goToDef()
        End Select

    End Sub

    ''' <summary>
    ''' Every key release checks whether the caret has left the last edited row.
    ''' </summary>
    Private Sub CommonTextBox_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        Me.OnLineChanged()
    End Sub

    ''' <summary>
    ''' Any typed character marks its row as the last edited and enables the undo menu item. Enter
    ''' also runs the row-change check at once.
    ''' </summary>
    Private Sub CommonTextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress

        mLastModifiedRow = Me.GetLineFromCharIndex(Me.SelectionStart)
        Me.setDirtyFlag()

        'if above modified row or first character in row enable undo
        mMDIParent.UndoToolStripMenuItem.Enabled = True
        If e.KeyChar = ControlChars.Cr Then   'crlf
            Me.OnLineChanged()
        End If

    End Sub
    ''' <summary>
    ''' Stores the mouse position, which ShowLangTextToolTip and addNewCommand read, and updates the
    ''' status text for the word under it.
    ''' </summary>
    Private Sub AbbTextBox_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        mMDIParent.ToolBarToolStripMenuItem.Text = ""
        mMousePoint = e.Location
        Call ShowLangTextToolTip()
    End Sub
    ''' <summary>
    ''' Hides the tooltip and disposes any open CommandSelector.
    ''' </summary>
    Private Sub AbbTextBox_MouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseClick
        mToolTip.Hide(Me)
        If Not (mCommandSelector Is Nothing) Then
            mCommandSelector.Hide()
            mCommandSelector.Dispose()
        End If
    End Sub
    ''' <summary>
    ''' Pushes the previous snapshot held in mRtf, not the current contents, and then records the
    ''' current RTF as the new snapshot. Undo therefore restores the state from before the last
    ''' change.
    ''' </summary>
    Public Overrides Sub SaveUndo()
        mUndoBuffer.LimitedPush(Me.mRtf)
        mRtf = Me.Rtf
    End Sub
    ''' <summary>
    ''' Pushes the current RTF for redo and updates the snapshot.
    ''' </summary>
    Public Overrides Sub saveRedo()
        mRedoBuffer.LimitedPush(Me.Rtf)
        mRtf = Me.Rtf
    End Sub
    ''' <summary>
    ''' Saves the current state for redo before restoring anything. The popped RTF is then restored
    ''' with redrawing suspended, keeping the scroll position and clamping the caret to the new text
    ''' length.
    ''' </summary>
    Public Overrides Sub LimitedUndo()
        If mUndoBuffer.Count > 0 Then
            Call saveRedo()
            Me.setDirtyFlag()
            Dim scrollPos As Integer
            Dim mySelectStart As Integer
            scrollPos = GetScrollPos(Handle, SB_VERT)
            mySelectStart = Me.SelectionStart
            mRtf = CType(mUndoBuffer.Pop, String)
            SendMessage(Handle, WM_SETREDRAW, 0, 0)
            Rtf = mRtf

            If SetScrollPos(Handle, SB_VERT, scrollPos, True) <> -1 Then PostMessageA(Handle, WM_VSCROLL, CUInt(4 + 65536L * scrollPos), 0)
            If mySelectStart >= Text.Length Then mySelectStart = Text.Length
            Me.SelectionStart = mySelectStart
            SendMessage(Handle, WM_SETREDRAW, 1, 0)
            Me.Refresh()
            Me.mDatListCtrl.updateView()
        End If
    End Sub
    ''' <summary>
    ''' Mirrors LimitedUndo: the current state goes to the undo buffer first, then the popped redo
    ''' RTF is restored.
    ''' </summary>
    Public Overrides Sub LimitedRedo()
        If mRedoBuffer.Count > 0 Then
            Me.SaveUndo()
            Me.setDirtyFlag()
            mRtf = CType(mRedoBuffer.Pop, String)

            Dim scrollPos As Integer
            Dim mySelectStart As Integer

            scrollPos = GetScrollPos(Handle, SB_VERT)
            mySelectStart = Me.SelectionStart
            SendMessage(Handle, WM_SETREDRAW, 0, 0)
            Rtf = mRtf


            If SetScrollPos(Handle, SB_VERT, scrollPos, True) <> -1 Then PostMessageA(Handle, WM_VSCROLL, CUInt(4 + 65536L * scrollPos), 0)
            If mySelectStart >= Text.Length Then mySelectStart = Text.Length
            Me.SelectionStart = mySelectStart
            SendMessage(Handle, WM_SETREDRAW, 1, 0)
            Me.Refresh()
            Me.mDatListCtrl.updateView()
        End If
    End Sub

    ''' <summary>
    ''' Takes the undo snapshot before replacing. It then applies the caller's pattern to every
    ''' match in the control's text and re-renders from mText.
    ''' </summary>
    Overrides Sub replaceAll(ByVal aRegExpression As String, ByVal replacetext As String)
        SaveUndo()
        Dim myRegEx As New Regex(aRegExpression)

        mText = myRegEx.Replace(Me.Text, replacetext)

        highlightAll()
        setDirtyFlag()
    End Sub

    ''' <summary>
    ''' Not offered for this file type; only a message is shown.
    ''' </summary>
    Overrides Sub punkteBereinigen()
        MsgBox("Command not available here")
    End Sub
    Overrides Sub punkteNummerieren()
        MsgBox("Command not available here")
    End Sub
    Private Function readFrame(ByVal aLine As String) As AbbFrame
        Return Nothing
    End Function
    ''' <summary>
    ''' Parses a robtarget declaration, finding the keyword regardless of case, and returns Nothing
    ''' for a line without it. The name runs from the first non-blank after the keyword up to ':',
    ''' and AbbFrame.getAbbFrame reads the frame. The remaining values are successive runs of
    ''' characters in myRechenZeichen. For runs "1", "0", "-1", "0", the result is cf1 = "1", cf4 =
    ''' "0", cf6 = "-1", cfx = "0", followed by eax_a to eax_f.
    ''' </summary>
    Public Function getAbbPos(ByVal aLine As String) As AbbPos
        Dim myRechenZeichen As String = ".-+eE1234567890"
        Dim i As Integer
        Dim myAbbPos As New AbbPos
        i = aLine.ToLower.IndexOf("robtarget")
        If i = -1 Then
            'not a robtarget expression

            Return Nothing
        End If
        'read name of point
        i += 9
        For i = i To aLine.Length - 1
            If aLine(i) <> " " Then Exit For
        Next
        For i = i To aLine.Length - 1
            If aLine(i) = ":" Then Exit For
            myAbbPos.pos += aLine(i)
        Next
        'read value of Frame
        myAbbPos.frame = AbbFrame.getAbbFrame(aLine, i)

        'get value of point
        For i = i To aLine.Length - 1
            ' Characters outside myRechenZeichen, such as brackets and commas, separate the
            ' values. The letters e and E count as part of a number, so an exponent like 9E9 stays
            ' in one run.
            If myRechenZeichen.Contains(aLine(i)) Then Exit For
        Next
        With myAbbPos
            For i = i To aLine.Length - 1
                If Not myRechenZeichen.Contains(aLine(i)) Then Exit For
                .cf1 += aLine(i)
            Next
            For i = i To aLine.Length - 1
                If myRechenZeichen.Contains(aLine(i)) Then Exit For
            Next
            For i = i To aLine.Length - 1
                If Not myRechenZeichen.Contains(aLine(i)) Then Exit For
                .cf4 += aLine(i)
            Next
            For i = i To aLine.Length - 1
                If myRechenZeichen.Contains(aLine(i)) Then Exit For
            Next
            For i = i To aLine.Length - 1
                If Not myRechenZeichen.Contains(aLine(i)) Then Exit For
                .cf6 += aLine(i)
            Next
            For i = i To aLine.Length - 1
                If myRechenZeichen.Contains(aLine(i)) Then Exit For
            Next
            For i = i To aLine.Length - 1
                If Not myRechenZeichen.Contains(aLine(i)) Then Exit For
                .cfx += aLine(i)
            Next
            For i = i To aLine.Length - 1
                If myRechenZeichen.Contains(aLine(i)) Then Exit For
            Next
            For i = i To aLine.Length - 1
                If Not myRechenZeichen.Contains(aLine(i)) Then Exit For
                .eax_a += aLine(i)
            Next
            For i = i To aLine.Length - 1
                If myRechenZeichen.Contains(aLine(i)) Then Exit For
            Next
            For i = i To aLine.Length - 1
                If Not myRechenZeichen.Contains(aLine(i)) Then Exit For
                .eax_b += aLine(i)
            Next
            For i = i To aLine.Length - 1
                If myRechenZeichen.Contains(aLine(i)) Then Exit For
            Next
            For i = i To aLine.Length - 1
                If Not myRechenZeichen.Contains(aLine(i)) Then Exit For
                .eax_c += aLine(i)
            Next
            For i = i To aLine.Length - 1
                If myRechenZeichen.Contains(aLine(i)) Then Exit For
            Next
            For i = i To aLine.Length - 1
                If Not myRechenZeichen.Contains(aLine(i)) Then Exit For
                .eax_d += aLine(i)
            Next
            For i = i To aLine.Length - 1
                If myRechenZeichen.Contains(aLine(i)) Then Exit For
            Next
            For i = i To aLine.Length - 1
                If Not myRechenZeichen.Contains(aLine(i)) Then Exit For
                .eax_e += aLine(i)
            Next
            For i = i To aLine.Length - 1
                If myRechenZeichen.Contains(aLine(i)) Then Exit For
            Next
            For i = i To aLine.Length - 1
                If Not myRechenZeichen.Contains(aLine(i)) Then Exit For
                .eax_f += aLine(i)
            Next
        End With
        Return myAbbPos

    End Function
    ''' <summary>
    ''' Rewrites each line containing "robtarget " plus a known point name, ignoring case. The text
    ''' up to and including the keyword is kept, and the rest becomes a blank and createAbbPosLine.
    ''' Only mText is rebuilt, with CR LF after each line, so the caller has to render it.
    ''' </summary>
    Public Sub updateAllAbbPos(ByVal allAbbPos As List(Of AbbPos))
        Dim mylines As String() = Me.Lines
        mText = ""
        For Each aLine As String In mylines
            For Each myAbbPos As AbbPos In allAbbPos
                Dim i As Integer = aLine.ToLower.IndexOf("robtarget " & myAbbPos.pos.ToLower)
                If i > 0 Then
                    aLine = aLine.Substring(0, i + 9) & " " & myAbbPos.createAbbPosLine
                End If
            Next
            mText += aLine & vbCrLf
        Next
    End Sub

    ''' <summary>
    ''' Collects an AbbPos for every line containing lowercase "robtarget", leaving out any line for
    ''' which getAbbPos returns Nothing.
    ''' </summary>
    Public Function getRobtargetList() As List(Of AbbPos)
        Dim returnList As New List(Of AbbPos)
        Dim mylines As String() = Me.Lines
        For i As Integer = 0 To mylines.Length - 1
            If mylines(i).Contains("robtarget") Then
                Dim myCalAbbPos As AbbPos = getAbbPos(mylines(i))
                If Not (myCalAbbPos Is Nothing) Then returnList.Add(myCalAbbPos)
            End If
        Next
        Return returnList
    End Function

End Class
