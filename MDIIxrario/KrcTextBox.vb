' Loads a text file into a rich text editor control and, when committed (F2 or Commit), re-indents
' it. updateAll walks the lines and lets getRowType classify each one by trying mrxTypeStrings in
' order. A handle…Row method per row type then rewrites the line with its keyword in upper case
' and pushes or pops mStack. The stack depth mGapLen sets the indent string mGap, and the shared
' row index mRowNum lets stack items and error texts cite 1-based rows. A block mismatch throws,
' and updateAll turns it into an ErrClass for the status text. highlightAll renders mText as Rtf,
' UpdateView keeps scroll and caret around it, and undo and redo store whole Rtf snapshots with
' mRtf as the latest.
Imports System.Text
Imports System.Text.RegularExpressions

Public Class KrcTextBox
    Inherits PrinterClass

    Public Sub New(ByVal aMainForm As MainFormExt, ByVal aFilename As String)

        ' Field initializers run right after MyBase.New returns, so mrxTypeStrings is already
        ' filled when the loop below compiles it.
        MyBase.New(aMainForm, aFilename)

        ' The regexes are added in array order, and getRowType relies on that order: pattern index
        ' i maps to rowtype value i + 1.
        For i As Integer = 0 To mrxTypeStrings.Length - 1
            mrxRowtypes.Add(New Regex(mrxTypeStrings(i)))
        Next
        mGap = ""
        ' mrxBlau is handed to the inherited mrxKeyword field, and ';' becomes the comment
        ' character, which matches the "^;" comment pattern.
        mrxKeyword = mrxBlau
        mCommentChar = ";"c
        Dim mnItem As New ToolStripMenuItem
        mnItem.Text = "Suchen"
        ContextMenuStrip.Items.Add(mnItem)
        Dim mnItem2 As New ToolStripMenuItem
        mnItem2.Text = "Gehe zu Definition F12"
        ContextMenuStrip.Items.Add(mnItem2)
        ' The "Suchen" item calls suchen and the second item calls goToDef, the same method F12
        ' reaches through the KeyDown handler.
        AddHandler mnItem.Click, AddressOf suchen
        AddHandler mnItem2.Click, AddressOf goToDef
        ' openFile must run before highlightAll, because highlightAll renders whatever mText holds
        ' at this point.
        openFile()

        highlightAll()


    End Sub

    Public Overrides Sub Commit(Optional ByVal withSaveUndo As Boolean = True)
        setDirtyFlag()
        ' The snapshot is taken before re-indenting, so one undo step returns to the text as typed
        ' before the reformat.
        If withSaveUndo Then SaveUndo()
        Dim lCrsr As Cursor = mMainForm.Cursor
        mMainForm.Cursor = Cursors.WaitCursor
        ' updateAll sets its result to True on both its success path and its error path, so the
        ' view is normally redrawn, even when the text only got partly re-indented.
        If updateAll() Then
            UpdateView()
        End If
        mMainForm.Cursor = lCrsr
    End Sub
    ' Declaration of parameters

    Public Structure StackItem
        ''' <summary>
        ''' rownum is 1-based (mRowNum + 1) and names the row that opened the block, or the latest
        ''' CASE, DEFAULT or ELSE row that re-pushed it.
        ''' </summary>
        Public rownum As Integer
        Public arowtype As rowtype
    End Structure
    ''' <summary>
    ''' Values 1 to 24 must line up with the entries of mrxTypeStrings, because getRowType converts
    ''' a pattern index plus one into this enum. Reordering either side breaks classification.
    ''' emptytype (0) and commontype (25) are never produced by a pattern.
    ''' </summary>
    Enum rowtype
        emptytype
        commenttype
        deftype
        endtype
        deffcttype
        endfcttype
        switchtype
        casetype
        endswitchtype
        defaulttype
        iftype
        elsetype
        endiftype
        fortype
        endfortype
        whiletype
        endwhiletype
        repeattype
        untiltype
        defdattype
        enddattype
        defscripttype
        endsrcripttype
        deftptype
        endtptype
        commontype

    End Enum
    ''' <summary>
    ''' The regex is case-sensitive and needs one space on each side of a word, so "ELSE" alone on a
    ''' line or "else" in lower case does not match.
    ''' </summary>
    Private mrxBlau As New Regex(" GOTO | TRUE | FALSE | DEFDAT | EXT | ENDDAT | EXTFCT | UNTIL | LOOP | ENDLOOP | REPEAT | BOOL | CHAR | ELSE " +
                                         "| AND | OR | DEF | CASE | SWITCH | ENDSWITCH | IF | NOT | THEN | DEFAULT | ENDIF | CONTINUE | WHILE | ENDWHILE | WAIT | SEC | DECL | END " +
                                         "| FOR | TO | ENDFOR | INT | REAL | FRAME | DEFFCT | WHEN | DO | ENDFCT | GLOBAL | RETURN | STRUC | ENUM " +
                                         "| SIGNAL | DEFSCRIPT | ENDSCRIPT | DEFTP | ENDTP ")

    ''' <summary>
    ''' These are compiled in the constructor from mrxTypeStrings, one regex per entry, in the same
    ''' order.
    ''' </summary>
    Private mrxRowtypes As New List(Of Regex)
    ''' <summary>
    ''' Indent string appended before each formatted row: two spaces per nesting level, kept in step
    ''' with mGapLen by setGap.
    ''' </summary>
    Private mGap As String = ""
    ''' <summary>
    ''' Current nesting depth. putStack raises it and popStack lowers it, so it always equals the
    ''' number of items on mStack.
    ''' </summary>
    Private mGapLen As Integer = 0
    ''' <summary>
    ''' Also serves as the loop counter in updateAll, so putStack and the error handler can read the
    ''' row being processed.
    ''' </summary>
    Private mRowNum As Integer = 0

    ''' <summary>
    ''' Holds one item per open block. SWITCH bodies take two items (the switch plus the latest case
    ''' or default), and an ELSE replaces its IF item.
    ''' </summary>
    Private mStack As New Stack(Of StackItem)
    ''' <summary>
    ''' Patterns are tested on the upper-cased row with any ';' comment cut off, and the first match
    ''' wins. "DEF " needs a trailing space, so DEFFCT and DEFDAT rows fall through to their own
    ''' patterns. "^END$" only matches a bare END. IF, FOR, WHILE and UNTIL accept a following space
    ''' or '('.
    ''' </summary>
    Private mrxTypeStrings() As String = {"^;", "^(GLOBAL )*DEF ", "^END$", "^(GLOBAL )*DEFFCT ", "^ENDFCT\b", "^SWITCH\b", "^CASE\b", "^ENDSWITCH\b", "^DEFAULT$", "^IF(\s|\()", "^ELSE\b", "^ENDIF\b", "^FOR(\s|\()", _
                                          "^ENDFOR\b", "^WHILE(\s|\()", "^ENDWHILE\b", "^REPEAT\b", "^UNTIL(\s|\()", "^DEFDAT\b", "^ENDDAT\b", "^DEFSCRIPT\b", "^ENDSCRIPT\b", "^DEFTP\b", "^ENDTP\b"}

    ''' <summary>
    ''' Deepens the indent first and then records the opening row, so rows appended after this call
    ''' get the new indent.
    ''' </summary>
    Private Sub putStack(ByVal aRowType As rowtype)
        Dim lStackItem As StackItem
        mGapLen += 1
        setGap()
        lStackItem.arowtype = aRowType
        ' mRowNum is 0-based, so a block opened on the first line is recorded as row 1.
        lStackItem.rownum = mRowNum + 1
        mStack.Push(lStackItem)
    End Sub
    ''' <summary>
    ''' Maps depths 0 to 14 to 0 to 28 spaces. For any other depth no case matches, and mGap keeps
    ''' the string from the previous call, so a depth of 15 still indents by 28 spaces.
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
    ''' expectedRowtype is only used for the message when the stack is empty, meaning a closing row
    ''' came without any open block. Callers check the returned item's type themselves.
    ''' </summary>
    Private Function popStack(ByVal expectedRowtype As rowtype) As StackItem
        Dim lStackItem As StackItem
        If mStack.Count > 0 Then
            lStackItem = mStack.Pop
            mGapLen -= 1
            setGap()
        Else
            ' This exception, like every other one thrown while formatting, travels up to
            ' updateAll's Catch, which ties it to row mRowNum + 1.
            Throw New System.Exception("Fehlendes " + expectedRowtype.ToString)
        End If
        Return lStackItem
    End Function
    ''' <summary>
    ''' The caller passes a trimmed row, so a line with only blanks arrives as "" and is classified
    ''' as empty.
    ''' </summary>
    Private Function getRowType(ByVal aRow As String) As rowtype
        Dim row As String = aRow.ToUpper
        If row = "" Then
            Return rowtype.emptytype
        End If
        If row.StartsWith(";") Then
            Return rowtype.commenttype
        Else
            Dim pos As Integer = -1
            ' pos = 0 was already handled as a comment, so only a ';' later in the row cuts it.
            ' For example, "if a then ; x" becomes "IF A THEN" and matches pattern 9, giving
            ' iftype (10).
            pos = row.IndexOf(";")
            If pos > 0 Then
                row = row.Substring(0, pos).Trim
            End If
            ' After the cut the row holds no ';', so pattern 0 ("^;") can't match here. The first
            ' pattern that matches decides the type.
            For pos = 0 To mrxRowtypes.Count - 1
                If mrxRowtypes(pos).IsMatch(row) Then
                    Return CType(pos + 1, rowtype)
                End If
            Next
            Return rowtype.commontype
        End If
    End Function
    ''' <summary>
    ''' Rebuilds the line as "DEF " or "GLOBAL DEF " plus the rest of the row as written. For
    ''' example, "global   def  Foo()" becomes "GLOBAL DEF Foo()".
    ''' </summary>
    Private Function handleDefRow(ByVal aRow As String) As String
        Dim result As New StringBuilder(30)
        Dim lWord As New StringBuilder(30)
        Dim lPos As Integer = 0

        ' Reads the first word up to the first space. Only spaces separate words here.
        For lPos = 0 To aRow.Length - 1
            If aRow(lPos) = " " Then
                Exit For
            End If
            lWord.Append(aRow.Chars(lPos))
        Next
        If lWord.ToString.ToUpper = "GLOBAL" Then
            result.Append("GLOBAL ")
            lWord = New StringBuilder(10)
            ' Skips the spaces after GLOBAL and reads the next word. A second GLOBAL, which the
            ' DEF pattern still accepts, fails the DEF check below.
            For lPos = lPos To aRow.Length - 1
                If aRow.Chars(lPos) <> " " Then
                    Exit For
                End If
            Next
            For lPos = lPos To aRow.Length - 1
                If aRow.Chars(lPos) = " " Then
                    Exit For
                End If
                lWord.Append(aRow.Chars(lPos))
            Next
            If lWord.ToString.ToUpper <> "DEF" Then
                Throw New System.Exception("'DEF' expected")
            End If
            result.Append("DEF ")
        ElseIf lWord.ToString.ToUpper = "DEF" Then
            result.Append("DEF ")
        Else
            Throw New System.Exception("'DEF' or 'GLOBAL' expected")
        End If
        
        ' Skips the spaces after the keyword, and the rest (name, parameters, trailing comment) is
        ' copied unchanged.
        For lPos = lPos To aRow.Length - 1
            If aRow.Chars(lPos) <> " " Then
                Exit For
            End If
        Next
        For lPos = lPos To aRow.Length - 1
            result.Append(aRow.Chars(lPos))
        Next
        ' The push comes after the text is built. updateAll has already appended the old mGap, so
        ' the DEF line stays at the outer level and its body is indented one level deeper.
        putStack(rowtype.deftype)

        Return result.ToString

    End Function
    ''' <summary>
    ''' Pops first, so updateAll's following mGap append puts END back at the level of its DEF.
    ''' </summary>
    Private Function handleEndRow(ByVal aRow As String) As String
        Dim result As New StringBuilder(30)
        Dim lPos As Integer = 0

        result.Append("END ")
        Dim lStackItem As StackItem = popStack(rowtype.deftype)
        ' Any other open block on top, such as an unclosed IF, is reported with its type and the
        ' row it started on.
        If lStackItem.arowtype <> rowtype.deftype Then
            Throw New System.Exception(lStackItem.arowtype.ToString + " von Zeile " + CStr(lStackItem.rownum) + " unvollständig")
        End If

        ' Starts after the three letters of END. For example, "END   ;x" skips to the ';' at index
        ' 6 and yields "END ;x". A bare "END" yields "END " with the trailing space.
        For lPos = 3 To aRow.Length - 1
            If aRow.Chars(lPos) <> " " Then
                Exit For
            End If
        Next

        For lPos = lPos To aRow.Length - 1
            result.Append(aRow.Chars(lPos))
        Next

        Return result.ToString
    End Function
    ''' <summary>
    ''' Same scheme as handleDefRow, but for DEFFCT and ENDFCT blocks, pushing deffcttype instead.
    ''' </summary>
    Private Function handleDefFctRow(ByVal aRow As String) As String
        Dim result As New StringBuilder(30)
        Dim lWord As New StringBuilder(30)
        Dim lPos As Integer = 0

        For lPos = 0 To aRow.Length - 1
            If aRow(lPos) = " " Then
                Exit For
            End If
            lWord.Append(aRow.Chars(lPos))
        Next
        If lWord.ToString.ToUpper = "GLOBAL" Then
            result.Append("GLOBAL ")
            lWord = New StringBuilder(10)
            For lPos = lPos To aRow.Length - 1
                If aRow.Chars(lPos) <> " " Then
                    Exit For
                End If
            Next
            For lPos = lPos To aRow.Length - 1
                If aRow.Chars(lPos) = " " Then
                    Exit For
                End If
                lWord.Append(aRow.Chars(lPos))
            Next
            If lWord.ToString.ToUpper <> "DEFFCT" Then
                Throw New System.Exception("'DEFFCT' erwartet")
            End If
            result.Append("DEFFCT ")
        ElseIf lWord.ToString.ToUpper = "DEFFCT" Then
            result.Append("DEFFCT ")
        Else
            Throw New System.Exception("'DEFFCT' or 'GLOBAL' expected")
        End If

        For lPos = lPos To aRow.Length - 1
            If aRow.Chars(lPos) <> " " Then
                Exit For
            End If
        Next
        For lPos = lPos To aRow.Length - 1
            result.Append(aRow.Chars(lPos))
        Next
        putStack(rowtype.deffcttype)

        Return result.ToString

    End Function
    ''' <summary>
    ''' Pops the DEFFCT block before updateAll appends the indent, then copies whatever follows the
    ''' six letters of ENDFCT after skipping spaces.
    ''' </summary>
    Private Function handleEndFctRow(ByVal aRow As String) As String
        Dim result As New StringBuilder(30)
        Dim lPos As Integer = 0

        result.Append("ENDFCT ")
        Dim lStackItem As StackItem = popStack(rowtype.deffcttype)
        If lStackItem.arowtype <> rowtype.deffcttype Then
            Throw New System.Exception(lStackItem.arowtype.ToString + " von Zeile " + CStr(lStackItem.rownum) + " unvollständig")
        End If

        For lPos = 6 To aRow.Length - 1
            If aRow.Chars(lPos) <> " " Then
                Exit For
            End If
        Next

        For lPos = lPos To aRow.Length - 1
            result.Append(aRow.Chars(lPos))
        Next
        Return result.ToString
    End Function
    ''' <summary>
    ''' Copies the switch expression after the six letters of SWITCH, then opens a switchtype block.
    ''' </summary>
    Private Function handleSwitchRow(ByVal aRow As String) As String
        Dim result As New StringBuilder(30)
        Dim lPos As Integer = 0

        result = New StringBuilder(30)
        result.Append("SWITCH ")

        For lPos = 6 To aRow.Length - 1
            If aRow.Chars(lPos) <> " " Then
                Exit For
            End If
        Next

        For lPos = lPos To aRow.Length - 1
            result.Append(aRow.Chars(lPos))
        Next
        putStack(rowtype.switchtype)
        Return result.ToString
    End Function
    ''' <summary>
    ''' CASE closes the previous CASE body, if any, and re-pushes the switch, and updateAll then
    ''' pushes casetype on top. Traced from depth L: SWITCH at L (depth L+1); CASE pops to L and
    ''' re-pushes to L+1, written at L+1, case pushed to L+2; the next CASE pops twice and pushes
    ''' back to L+1. So CASE rows sit one level in and their bodies two levels in.
    ''' </summary>
    Private Function handleCaseRow(ByVal aRow As String) As String
        Dim result As New StringBuilder(30)
        Dim lPos As Integer = 0

        result.Append("CASE ")
        For lPos = 4 To aRow.Length - 1
            If aRow.Chars(lPos) <> " " Then
                Exit For
            End If
        Next

        For lPos = lPos To aRow.Length - 1
            result.Append(aRow.Chars(lPos))
        Next
        Dim lStackItem As StackItem = popStack(rowtype.switchtype)
        ' Only a casetype is dropped here. If a DEFAULT is on top, it reaches the check below and
        ' is reported, so a CASE can't follow DEFAULT.
        If lStackItem.arowtype = rowtype.casetype Then
            lStackItem = popStack(rowtype.switchtype)
        End If
        If lStackItem.arowtype <> rowtype.switchtype Then
            Throw New System.Exception(lStackItem.arowtype.ToString + " von Zeile " + CStr(lStackItem.rownum) + " unvollständig")
        End If
        ' Re-pushing records the CASE row as the switch's rownum, so an unclosed switch is later
        ' reported at its latest CASE row.
        putStack(rowtype.switchtype)
        Return result.ToString
    End Function
    ''' <summary>
    ''' Closes the last CASE or DEFAULT body, if there is one, and then the switch itself, returning
    ''' the depth to the SWITCH row's level. ENDSWITCH right after SWITCH pops only the switch.
    ''' </summary>
    Private Function handleEndSwitchRow(ByVal aRow As String) As String
        Dim lStackItem As StackItem = popStack(rowtype.endswitchtype)
        If lStackItem.arowtype = rowtype.casetype Or lStackItem.arowtype = rowtype.defaulttype Then
            lStackItem = popStack(rowtype.endswitchtype)
        End If
        If lStackItem.arowtype <> rowtype.switchtype Then
            Throw New System.Exception(lStackItem.arowtype.ToString + " von Zeile " + CStr(lStackItem.rownum) + " unvollständig")
        End If

        Dim result As New StringBuilder(30)
        result.Append("ENDSWITCH ")

        Dim lPos As Integer

        ' Nine is the length of ENDSWITCH. Any text after it is kept after skipping spaces.
        For lPos = 9 To aRow.Length - 1
            If aRow.Chars(lPos) <> " " Then
                Exit For
            End If
        Next

        For lPos = lPos To aRow.Length - 1
            result.Append(aRow.Chars(lPos))
        Next
        Return result.ToString
    End Function
    ''' <summary>
    ''' Works like a CASE row. updateAll pushes defaulttype afterwards, and since only casetype is
    ''' dropped here, a second DEFAULT finds defaulttype on top and is rejected.
    ''' </summary>
    Private Function handleDefaultRow(ByVal aRow As String) As String
        Dim lStackItem As StackItem = popStack(rowtype.switchtype)
        If lStackItem.arowtype = rowtype.casetype Then
            lStackItem = popStack(rowtype.switchtype)
        End If
        If lStackItem.arowtype <> rowtype.switchtype Then
            Throw New System.Exception(lStackItem.arowtype.ToString + " von Zeile " + CStr(lStackItem.rownum) + " unvollständig")
        End If
        putStack(rowtype.switchtype)
        Dim result As New StringBuilder(20)
        result.Append("DEFAULT ")

        Dim lPos As Integer

        For lPos = 7 To aRow.Length - 1
            If aRow.Chars(lPos) <> " " Then
                Exit For
            End If
        Next

        For lPos = lPos To aRow.Length - 1
            result.Append(aRow.Chars(lPos))
        Next
        Return result.ToString
    End Function
    ''' <summary>
    ''' Starting at index 2 keeps a condition glued to the keyword. For example, "IF(a)" matches
    ''' "^IF\(" and is rewritten as "IF (a)".
    ''' </summary>
    Private Function handleIfRow(ByVal aRow As String) As String
        Dim result As New StringBuilder(30)
        Dim lPos As Integer = 0

        result.Append("IF ")
        For lPos = 2 To aRow.Length - 1
            If aRow.Chars(lPos) <> " " Then
                Exit For
            End If
        Next

        For lPos = lPos To aRow.Length - 1
            result.Append(aRow.Chars(lPos))
        Next

        putStack(rowtype.iftype)
        Return result.ToString
    End Function
    ''' <summary>
    ''' Pops the IF so ELSE is written at the IF's level. updateAll then pushes iftype again, so the
    ''' else body is indented and ENDIF closes that new item.
    ''' </summary>
    Private Function handleElseRow(ByVal aRow As String) As String
        Dim lStackItem As StackItem = popStack(rowtype.iftype)
        If lStackItem.arowtype <> rowtype.iftype Then
            Throw New System.Exception(lStackItem.arowtype.ToString + " von Zeile " + CStr(lStackItem.rownum) + " unvollständig")
        End If
        Dim result As New StringBuilder(20)
        result.Append("ELSE ")

        Dim lPos As Integer

        For lPos = 4 To aRow.Length - 1
            If aRow.Chars(lPos) <> " " Then
                Exit For
            End If
        Next

        For lPos = lPos To aRow.Length - 1
            result.Append(aRow.Chars(lPos))
        Next
        Return result.ToString
    End Function
    ''' <summary>
    ''' ENDIF accepts an iftype on top, whether that came from IF or from an ELSE.
    ''' </summary>
    Private Function handleEndifRow(ByVal aRow As String) As String
        Dim lStackItem As StackItem = popStack(rowtype.iftype)
        If lStackItem.arowtype <> rowtype.iftype Then
            Throw New System.Exception(lStackItem.arowtype.ToString + " von Zeile " + CStr(lStackItem.rownum) + " unvollständig")
        End If
        Dim result As New StringBuilder(20)
        result.Append("ENDIF ")
        Dim lPos As Integer
        For lPos = 5 To aRow.Length - 1
            If aRow.Chars(lPos) <> " " Then
                Exit For
            End If
        Next
        For lPos = lPos To aRow.Length - 1
            result.Append(aRow.Chars(lPos))
        Next
        Return result.ToString
    End Function
    ''' <summary>
    ''' Copies everything after the three letters of FOR (loop variable, range, any comment) and
    ''' opens a fortype block.
    ''' </summary>
    Private Function handleForRow(ByVal aRow As String) As String
        Dim result As New StringBuilder(30)
        Dim lPos As Integer = 0

        result.Append("FOR ")

        For lPos = 3 To aRow.Length - 1
            If aRow.Chars(lPos) <> " " Then
                Exit For
            End If
        Next

        For lPos = lPos To aRow.Length - 1
            result.Append(aRow.Chars(lPos))
        Next

        putStack(rowtype.fortype)

        Return result.ToString
    End Function
    ''' <summary>
    ''' Pops the FOR block before updateAll appends the indent, so ENDFOR lines up with its FOR.
    ''' </summary>
    Private Function handleEndforRow(ByVal aRow As String) As String
        Dim lStackItem As StackItem = popStack(rowtype.fortype)
        If lStackItem.arowtype <> rowtype.fortype Then
            Throw New System.Exception(lStackItem.arowtype.ToString + " von Zeile " + CStr(lStackItem.rownum) + " unvollständig")
        End If

        Dim result As New StringBuilder(20)
        result.Append("ENDFOR ")
        Dim lPos As Integer
        For lPos = 6 To aRow.Length - 1
            If aRow.Chars(lPos) <> " " Then
                Exit For
            End If
        Next
        For lPos = lPos To aRow.Length - 1
            result.Append(aRow.Chars(lPos))
        Next
        Return result.ToString
    End Function
    ''' <summary>
    ''' Same pattern as handleForRow, with WHILE opening a whiletype block.
    ''' </summary>
    Private Function handleWhileRow(ByVal aRow As String) As String
        Dim result As New StringBuilder(30)
        Dim lPos As Integer = 0

        result.Append("WHILE ")
        For lPos = 5 To aRow.Length - 1
            If aRow.Chars(lPos) <> " " Then
                Exit For
            End If
        Next

        For lPos = lPos To aRow.Length - 1
            result.Append(aRow.Chars(lPos))
        Next
        putStack(rowtype.whiletype)

        Return result.ToString
    End Function
    ''' <summary>
    ''' Closes the WHILE block. Eight is the length of ENDWHILE.
    ''' </summary>
    Private Function handleEndwhileRow(ByVal aRow As String) As String
        Dim lStackItem As StackItem = popStack(rowtype.whiletype)
        If lStackItem.arowtype <> rowtype.whiletype Then
            Throw New System.Exception(lStackItem.arowtype.ToString + " von Zeile " + CStr(lStackItem.rownum) + " unvollständig")
        End If
        Dim result As New StringBuilder(20)
        result.Append("ENDWHILE ")
        Dim lPos As Integer
        For lPos = 8 To aRow.Length - 1
            If aRow.Chars(lPos) <> " " Then
                Exit For
            End If
        Next
        For lPos = lPos To aRow.Length - 1
            result.Append(aRow.Chars(lPos))
        Next
        Return result.ToString
    End Function
    ''' <summary>
    ''' The push happens before building the text. That is harmless, because updateAll appended mGap
    ''' before the call, so REPEAT stays at the outer level.
    ''' </summary>
    Private Function handleRepeatRow(ByVal aRow As String) As String
        putStack(rowtype.repeattype)
        Dim result As New StringBuilder(20)
        result.Append("REPEAT ")

        Dim lPos As Integer
        For lPos = 6 To aRow.Length - 1
            If aRow.Chars(lPos) <> " " Then
                Exit For
            End If
        Next

        For lPos = lPos To aRow.Length - 1
            result.Append(aRow.Chars(lPos))
        Next

        Return result.ToString
    End Function
    ''' <summary>
    ''' UNTIL closes a REPEAT. The pop runs after the text is built, but still before updateAll
    ''' appends the indent, so UNTIL lines up with REPEAT.
    ''' </summary>
    Private Function handleUntilRow(ByVal aRow As String) As String
        Dim result As New StringBuilder(30)
        Dim lPos As Integer = 0

        result.Append("UNTIL ")
        For lPos = 5 To aRow.Length - 1
            If aRow.Chars(lPos) <> " " Then
                Exit For
            End If
        Next

        For lPos = lPos To aRow.Length - 1
            result.Append(aRow.Chars(lPos))
        Next

        Dim lStackItem As StackItem = popStack(rowtype.repeattype)
        If lStackItem.arowtype <> rowtype.repeattype Then
            Throw New System.Exception(lStackItem.arowtype.ToString + " von Zeile " + CStr(lStackItem.rownum) + " unvollständig")
        End If
        Return result.ToString
    End Function
    ''' <summary>
    ''' Opens a defdattype block, so declarations up to ENDDAT are indented one level.
    ''' </summary>
    Private Function handleDefdatRow(ByVal aRow As String) As String
        Dim result As New StringBuilder(30)
        result.Append("DEFDAT ")

        putStack(rowtype.defdattype)
        Dim lPos As Integer
        For lPos = 6 To aRow.Length - 1
            If aRow.Chars(lPos) <> " " Then
                Exit For
            End If
        Next

        For lPos = lPos To aRow.Length - 1
            result.Append(aRow.Chars(lPos))
        Next

        Return result.ToString
    End Function
    Private Function handleEnddatRow(ByVal aRow As String) As String
        Dim result As New StringBuilder(30)
        Dim lPos As Integer = 0

        result.Append("ENDDAT ")
        Dim lStackItem As StackItem = popStack(rowtype.defdattype)
        If lStackItem.arowtype <> rowtype.defdattype Then
            Throw New System.Exception(lStackItem.arowtype.ToString + " von Zeile " + CStr(lStackItem.rownum) + " unvollständig")
        End If

        ' Unlike most closing handlers, this copies from index 6 without skipping spaces, so
        ' "ENDDAT ;x" becomes "ENDDAT  ;x".
        For lPos = 6 To aRow.Length - 1
            result.Append(aRow.Chars(lPos))
        Next

        Return result.ToString
    End Function
    ''' <summary>
    ''' Opens a defscripttype block. Nine is the length of DEFSCRIPT.
    ''' </summary>
    Private Function handleDefscriptRow(ByVal aRow As String) As String
        Dim result As New StringBuilder(30)
        result.Append("DEFSCRIPT ")

        putStack(rowtype.defscripttype)
        Dim lPos As Integer
        For lPos = 9 To aRow.Length - 1
            If aRow.Chars(lPos) <> " " Then
                Exit For
            End If
        Next

        For lPos = lPos To aRow.Length - 1
            result.Append(aRow.Chars(lPos))
        Next

        Return result.ToString
    End Function
    Private Function handleEndscriptRow(ByVal aRow As String) As String
        Dim result As New StringBuilder(30)
        Dim lPos As Integer = 0

        result.Append("ENDSCRIPT ")
        Dim lStackItem As StackItem = popStack(rowtype.defscripttype)
        If lStackItem.arowtype <> rowtype.defscripttype Then
            Throw New System.Exception(lStackItem.arowtype.ToString + " von Zeile " + CStr(lStackItem.rownum) + " unvollständig")
        End If

        ' Copies from index 9 without skipping spaces, so any blank after ENDSCRIPT is kept next
        ' to the appended one.
        For lPos = 9 To aRow.Length - 1
            result.Append(aRow.Chars(lPos))
        Next

        Return result.ToString
    End Function
    ''' <summary>
    ''' Opens a deftptype block. Five is the length of DEFTP.
    ''' </summary>
    Private Function handleDeftpRow(ByVal aRow As String) As String
        Dim result As New StringBuilder(30)
        result.Append("DEFTP ")

        putStack(rowtype.deftptype)
        Dim lPos As Integer
        For lPos = 5 To aRow.Length - 1
            If aRow.Chars(lPos) <> " " Then
                Exit For
            End If
        Next

        For lPos = lPos To aRow.Length - 1
            result.Append(aRow.Chars(lPos))
        Next

        Return result.ToString
    End Function
    Private Function handleEndtpRow(ByVal aRow As String) As String
        Dim result As New StringBuilder(30)
        Dim lPos As Integer = 0

        result.Append("ENDTP ")
        ' endtptype is passed only for the empty-stack message. The check below requires a
        ' deftptype on top.
        Dim lStackItem As StackItem = popStack(rowtype.endtptype)
        If lStackItem.arowtype <> rowtype.deftptype Then
            Throw New System.Exception(lStackItem.arowtype.ToString + " von Zeile " + CStr(lStackItem.rownum) + " unvollständig")
        End If

        For lPos = 5 To aRow.Length - 1
            result.Append(aRow.Chars(lPos))
        Next

        Return result.ToString
    End Function
    ''' <summary>
    ''' Rows that don't open or close a block are copied as they are. updateAll only adds the
    ''' current indent.
    ''' </summary>
    Private Function handleCommonRow(ByVal aRow As String) As String
        Dim result As New StringBuilder(30)
        Dim lPos As Integer = 0
        For lPos = lPos To aRow.Length - 1
            result.Append(aRow.Chars(lPos))
        Next
        Return result.ToString
    End Function

    ''' <summary>
    ''' Renders mText into the control's Rtf with redraw suspended, and also clears the control's
    ''' own undo history. With an empty mText the Rtf is left untouched, but the cursor is restored
    ''' and mLineHeight is recomputed either way.
    ''' </summary>
    Public Overloads Overrides Function highlightAll() As Boolean
        Dim lCrsr As Cursor = [Cursor]
        [Cursor] = Cursors.WaitCursor

        initializeRtf()
        Dim sb As New StringBuilder

        If mText <> "" Then


            mTick = My.Computer.Clock.TickCount

            ' The value returned by the first pass only sizes the builder for the second pass, and
            ' only the second pass's output is kept.
            Dim pos As Integer = highlightText(mText, sb, 0)
            sb = New StringBuilder(pos + 2)
            pos = highlightText(mText, sb, pos)


            Dim aNewRtf As String = sb.ToString

            mRtf += aNewRtf

            ' Turning WM_SETREDRAW off while the Rtf is replaced keeps the control from repainting
            ' during the load.
            SendMessage(Handle, WM_SETREDRAW, False, Nothing)
            Rtf = mRtf
            SendMessage(Handle, WM_SETREDRAW, 1, Nothing)
            ClearUndo()

        End If

        [Cursor] = lCrsr
        mLineHeight = getLineHeight()

        Return True
    End Function

    ''' <summary>
    ''' highlightAll resets scroll and caret when it replaces the Rtf, so both are captured first
    ''' and put back afterwards.
    ''' </summary>
    Public Overloads Overrides Sub UpdateView()
        Dim tPos As UInteger = GetScrollPos(Handle, SB_VERT)
        Dim lSelStart As Integer = SelectionStart

        SendMessage(Handle, WM_SETREDRAW, False, Nothing)

        highlightAll()

        ' WM_VSCROLL with SB_THUMBPOSITION carries the position in the high word of wParam, which
        ' is why tPos is multiplied by &H10000. For example, tPos = 5 gives 5 * 65536 +
        ' SB_THUMBPOSITION.
        Dim wParam As UInteger = SB_THUMBPOSITION + &H10000& * tPos
        ' The scroll message is only posted when SetScrollPos does not return -1. Because it is
        ' posted, the control handles it after this method returns.
        If SetScrollPos(Handle, SB_VERT, tPos, True) <> -1 Then
            PostMessageA(Handle, WM_VSCROLL, wParam, 0)
        End If
        SelectionStart = lSelStart
        SendMessage(Handle, WM_SETREDRAW, 1, Nothing)
        Me.Refresh()
        UpdateStatus()
    End Sub

    ''' <summary>
    ''' Re-indents every line of Lines into mText. Opening rows append mGap before their handler
    ''' deepens it, and closing rows call their handler (which pops) before appending mGap. That is
    ''' what puts a block's first and last rows at the same level.
    ''' </summary>
    Private Function updateAll() As Boolean

        ' Clearing mErrClass and the stack at the start keeps one Commit's error or open blocks
        ' from leaking into the next.
        mErrClass = Nothing
        mGapLen = 0
        Dim isUpdated As Boolean = False
        mStack.Clear()
        Dim lText As New StringBuilder(10000)
        Try

            mText = ""

            Dim rows() As String = Lines
            ' mRowNum, a field, is the loop variable, so putStack and the Catch block see which
            ' row is being handled.
            For mRowNum = 0 To rows.Length - 1
                Dim row As String = rows(mRowNum).Trim
                Dim lRowType As rowtype = getRowType(row)
                Dim lNewRow As String = ""

                Select Case lRowType
                    Case rowtype.commenttype
                        lText.Append(mGap)
                        lText.Append(row)

                    Case rowtype.deftype

                        lText.Append(mGap)
                        lNewRow = handleDefRow(row)
                        lText.Append(lNewRow)

                    Case rowtype.endtype
                        lNewRow = handleEndRow(row)
                        lText.Append(mGap)
                        lText.Append(lNewRow)

                    Case rowtype.deffcttype
                        lText.Append(mGap)
                        lNewRow = handleDefFctRow(row)
                        lText.Append(lNewRow)

                    Case rowtype.endfcttype
                        lNewRow = handleEndFctRow(row)
                        lText.Append(mGap)
                        lText.Append(lNewRow)

                    Case rowtype.switchtype
                        lText.Append(mGap)
                        lNewRow = handleSwitchRow(row)
                        lText.Append(lNewRow)

                    Case rowtype.casetype
                        lNewRow = handleCaseRow(row)
                        lText.Append(mGap)
                        lText.Append(lNewRow)
                        ' Pushing casetype after the CASE row is written makes the rows under it
                        ' one level deeper. handleCaseRow and handleEndSwitchRow expect this item.
                        putStack(rowtype.casetype)

                    Case rowtype.endswitchtype
                        lNewRow = handleEndSwitchRow(row)
                        lText.Append(mGap)
                        lText.Append(lNewRow)

                    Case rowtype.defaulttype
                        lNewRow = handleDefaultRow(row)
                        lText.Append(mGap)
                        lText.Append(lNewRow)
                        putStack(rowtype.defaulttype)

                    Case rowtype.iftype
                        lText.Append(mGap)
                        lNewRow = handleIfRow(row)
                        lText.Append(lNewRow)

                    Case rowtype.elsetype
                        lNewRow = handleElseRow(row)
                        lText.Append(mGap)
                        lText.Append(lNewRow)
                        ' The fresh iftype item gives the ELSE branch its own indent and is what
                        ' ENDIF later pops.
                        putStack(rowtype.iftype)

                    Case rowtype.endiftype
                        lNewRow = handleEndifRow(row)
                        lText.Append(mGap)
                        lText.Append(lNewRow)

                    Case rowtype.fortype
                        lText.Append(mGap)
                        lNewRow = handleForRow(row)
                        lText.Append(lNewRow)

                    Case rowtype.endfortype
                        lNewRow = handleEndforRow(row)
                        lText.Append(mGap)
                        lText.Append(lNewRow)

                    Case rowtype.whiletype
                        lText.Append(mGap)
                        lNewRow = handleWhileRow(row)
                        lText.Append(lNewRow)

                    Case rowtype.endwhiletype
                        lNewRow = handleEndwhileRow(row)
                        lText.Append(mGap)
                        lText.Append(lNewRow)

                    Case rowtype.repeattype
                        lText.Append(mGap)
                        lNewRow = handleRepeatRow(row)
                        lText.Append(lNewRow)

                    Case rowtype.untiltype
                        lNewRow = handleUntilRow(row)
                        lText.Append(mGap)
                        lText.Append(lNewRow)

                    Case rowtype.defdattype
                        lText.Append(mGap)
                        lNewRow = handleDefdatRow(row)
                        lText.Append(lNewRow)

                    Case rowtype.enddattype
                        lNewRow = handleEnddatRow(row)
                        lText.Append(mGap)
                        lText.Append(lNewRow)
                    Case rowtype.defscripttype
                        lText.Append(mGap)
                        lNewRow = handleDefscriptRow(row)
                        lText.Append(lNewRow)

                    Case rowtype.endsrcripttype
                        lNewRow = handleEndscriptRow(row)
                        lText.Append(mGap)
                        lText.Append(lNewRow)
                    Case rowtype.deftptype
                        lText.Append(mGap)
                        lNewRow = handleDeftpRow(row)
                        lText.Append(lNewRow)

                    Case rowtype.endtptype
                        lNewRow = handleEndtpRow(row)
                        lText.Append(mGap)
                        lText.Append(lNewRow)
                    Case rowtype.commontype
                        lNewRow = handleCommonRow(row)
                        lText.Append(mGap)
                        lText.Append(lNewRow)

                    Case rowtype.emptytype


                End Select
                ' Each row ends with vbCrLf, whatever its type.
                lText.Append(vbCrLf)
            Next
            ' Any item left means a block was never closed, and only the topmost (innermost) one
            ' is reported. At this point mRowNum equals rows.Length, so the status shows a row one
            ' past the last line.
            If mStack.Count > 0 Then
                Dim lItem As StackItem = popStack(rowtype.commontype)
                Throw New System.Exception(lItem.arowtype.ToString + "von Zeile" + CStr(lItem.rownum) + " unvollständig")
            End If

            mText = lText.ToString
            isUpdated = True
        Catch ex As Exception
            ' mRowNum is 0-based, so this gives the 1-based failing row.
            mErrClass = New ErrClass(mRowNum + 1, ex.Message)

            ' lText already holds the rows formatted before the failure. From the failing row on,
            ' the original lines are appended unchanged, so mText still has all rows.
            For pos As Integer = mRowNum To Lines.Length - 1
                lText.Append(Lines(pos))
                lText.Append(vbCrLf)
            Next

            mText = lText.ToString
            isUpdated = True
        End Try

        UpdateStatus()

        Return isUpdated
    End Function
    ''' <summary>
    ''' Status shows the ready text EBReady when there is no formatting error, and otherwise the
    ''' text of the recorded ErrClass.
    ''' </summary>
    Private Sub UpdateStatus()
        If mErrClass Is Nothing Then
            mStatusText = EBReady
        Else
            mStatusText = mErrClass.GetErrText
        End If
    End Sub

    ''' <summary>
    ''' FileShare.ReadWrite lets the file be opened even while another process has it open for
    ''' writing. Encoding.Default reads it in the system's default code page.
    ''' </summary>
    Public Sub openFile()
        Try
            Dim fs As New IO.FileStream(mFilename, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.ReadWrite)
            Dim sr As New IO.StreamReader(fs, System.Text.Encoding.Default)

            mText = sr.ReadToEnd
            sr.Close()
            fs.Close()

        Catch ea As Exception
            ' On failure mText keeps its previous value, and the error is only shown to the user.
            MsgBox(ea.Message, MsgBoxStyle.OkOnly)
        End Try

    End Sub

    ''' <summary>
    ''' Nothing is written to disk here. Yes shows StrNotSave and clears the dirty flag, No keeps
    ''' the flag, and both let the caller go on (True). Only Cancel returns False.
    ''' </summary>
    Public Overrides Function saveOrSaveAs(ByVal closeType As saveTypes) As Boolean
        If isDirty Then
            Dim response As MsgBoxResult = MsgBox(CBTSysFile + vbCrLf + CBTSysFile1 + mFilename + CBTSysFile2, vbCritical + vbYesNoCancel, CBTSysFile3)
            If response = vbYes Then     ' User chose Yes.
                MsgBox(StrNotSave)
                ClearDirtyFlag()
                Return True
            ElseIf response = vbNo Then     ' User chose No.

                Return True
            ElseIf response = vbCancel Then     ' User chose Cancel.

                Return False
            End If
        Else
            Return True
        End If

    End Function


    ''' <summary>
    ''' Writes the control's current text as plain text (no Rtf formatting) to the given file, and
    ''' always reports success.
    ''' </summary>
    Public Overrides Function SaveAs(ByVal aFilename As String) As Boolean
        SaveFile(aFilename, RichTextBoxStreamType.PlainText)
        Return True
    End Function

    ''' <summary>
    ''' Save does not write the file. When there are changes it only shows StrNotSave and clears the
    ''' dirty flag.
    ''' </summary>
    Public Overrides Sub Save()
        If isDirty Then
            MsgBox(StrNotSave)
            ClearDirtyFlag()
        End If
    End Sub

    Private Sub InitializeComponent()
        SuspendLayout()

        ResumeLayout(False)

    End Sub

    ''' <summary>
    ''' Called after each key release and on Enter. Once the caret has left the row last marked as
    ''' modified, zeileFaerben and SaveUndo run for that row.
    ''' </summary>
    Public Overrides Sub OnLineChanged()

        MyBase.OnLineChanged()
        mCurrentRow = GetLineFromCharIndex(SelectionStart)
        If mLastModifiedRow <> -1 Then
            If mCurrentRow <> mLastModifiedRow Then
                zeileFaerben()
                SaveUndo()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Returns Nothing when the control is hosted in anything other than a KrcTabPage.
    ''' </summary>
    Private Function getKrcTabPage() As KrcTabPage
        If TypeOf Parent Is KrcTabPage Then

            Return CType(Parent, KrcTabPage)
        Else

            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' The text left after removing the selection is re-rendered through highlightAll. The caret is
    ''' put back at the start of the removed range.
    ''' </summary>
    Public Overrides Sub delete()
        If SelectionLength > 0 Then
            setDirtyFlag()
            SaveUndo()
            Dim lSelStart As Integer = Me.SelectionStart
            mText = Text.Remove(Me.SelectionStart, SelectionLength)

            highlightAll()
            Me.SelectionStart = lSelStart
        End If

    End Sub



    ''' <summary>
    ''' Runs only on the clean-to-dirty change, so the tab title gets a single "*". getKrcTabPage
    ''' must return a tab page here, or the With block has no object.
    ''' </summary>
    Public Overrides Sub setDirtyFlag()
        If Not isDirty Then
            With getKrcTabPage()
                .Text += "*"
                isDirty = True
                mMainForm.mDirtyArchiv = True
            End With
        End If

    End Sub
    ''' <summary>
    ''' Removes the "*" only if the title ends with one. mMainForm.mDirtyArchiv is left set.
    ''' </summary>
    Public Overrides Sub ClearDirtyFlag()
        If isDirty Then
            With getKrcTabPage()
                If .Text.EndsWith("*") Then
                    .Text = .Text.Remove(.Text.Length - 1, 1)
                End If
                isDirty = False
            End With
        End If

    End Sub
    Private Sub CommonTextBox_VScroll(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VScroll
        ' The cast requires the parent to be a KrcTabPage. Line numbers are redrawn on each scroll
        ' so they stay in line with the text.
        CType(Parent, KrcTabPage).drawLineNumbers()
    End Sub

    Private Sub CommonTextBox_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' Back and Delete don't raise KeyPress, so the modified row is recorded here instead.
        If e.KeyCode = Keys.Back Or e.KeyCode = Keys.Delete Then
            mLastModifiedRow = GetLineFromCharIndex(SelectionStart)
            setDirtyFlag()
        End If

        Select Case e.KeyCode
            Case Keys.F2
                ' F2 runs the full re-indent and redraw through Commit.
                Commit()
            Case Keys.F3
                mMainForm.goBack()
            Case Keys.F4
                mMainForm.goForward()
            Case Keys.F12
                goToDef()
        End Select

    End Sub

    ''' <summary>
    ''' Checking after each key release lets arrow keys or other caret moves off a modified row
    ''' trigger its recolouring.
    ''' </summary>
    Private Sub CommonTextBox_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        OnLineChanged()

    End Sub

    Private Sub CommonTextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress

        ' The row is read before the typed character is inserted, so it is the row being edited.
        mLastModifiedRow = GetLineFromCharIndex(SelectionStart)
        setDirtyFlag()
        mMDIParent.UndoToolStripMenuItem.Enabled = True
        ' Enter moves to a new row, so the line-change check runs right away instead of waiting
        ' for KeyUp.
        If e.KeyChar = ControlChars.Cr Then
            OnLineChanged()
        End If

    End Sub
    ''' <summary>
    ''' mRtf always holds the latest snapshot. The previous one goes onto the undo buffer and the
    ''' current Rtf becomes the new latest.
    ''' </summary>
    Public Overrides Sub SaveUndo()

        mUndoBuffer.LimitedPush(mRtf)
        mRtf = Rtf

    End Sub
    ''' <summary>
    ''' Saves the state before an undo so LimitedRedo can return to it.
    ''' </summary>
    Public Overrides Sub saveRedo()
        mRedoBuffer.LimitedPush(Rtf)
        mRtf = Rtf
    End Sub

    ''' <summary>
    ''' Restores the last undo snapshot. It saves the current state for redo first, then keeps
    ''' scroll and caret where they were. For example, a caret at 120 in text now 80 characters long
    ''' ends up at 80.
    ''' </summary>
    Public Overrides Sub LimitedUndo()
        If mUndoBuffer.Count > 0 Then
            saveRedo()
            setDirtyFlag()
            Dim tPos As Integer = GetScrollPos(Handle, SB_VERT)
            Dim lPos As Integer = SelectionStart
            ' mRtf takes the restored snapshot, so a later SaveUndo pushes this state rather than
            ' the one undone.
            mRtf = CStr(mUndoBuffer.Pop)

            SendMessage(Handle, WM_SETREDRAW, False, Nothing)
            Rtf = mRtf
            If SetScrollPos(Handle, SB_VERT, tPos, True) <> -1 Then
                PostMessageA(Handle, WM_VSCROLL, SB_THUMBPOSITION + &H10000& * tPos, 0)
            End If
            If lPos >= Text.Length() Then
                lPos = Text.Length
            End If
            SelectionStart = lPos
            SendMessage(Handle, WM_SETREDRAW, 1, Nothing)
            Me.Refresh()
        End If
    End Sub
    ''' <summary>
    ''' Mirror of LimitedUndo. SaveUndo pushes the current state onto the undo buffer before the
    ''' redo snapshot replaces it.
    ''' </summary>
    Public Overrides Sub LimitedRedo()
        If mRedoBuffer.Count > 0 Then
            SaveUndo()
            setDirtyFlag()
            mRtf = CStr(mRedoBuffer.Pop)
            Dim tPos As Integer = GetScrollPos(Handle, SB_VERT)

            Dim lPos As Integer = SelectionStart
            SendMessage(Handle, WM_SETREDRAW, False, Nothing)

            Rtf = mRtf

            If SetScrollPos(Handle, SB_VERT, tPos, True) <> -1 Then
                PostMessageA(Handle, WM_VSCROLL, SB_THUMBPOSITION + &H10000& * tPos, 0)
            End If
            If lPos >= Text.Length() Then
                lPos = Text.Length
            End If
            SelectionStart = lPos
            SendMessage(Handle, WM_SETREDRAW, 1, Nothing)
            Me.Refresh()
        End If
    End Sub
    ''' <summary>
    ''' Returns the word around aCharIndex, bounded by the characters in Symbols or a line feed. For
    ''' "a:=foo.bar", index 5 scans back to '=' at 2 and then forward to '.' at 6, giving "foo".
    ''' </summary>
    Public Overrides Function getTextAtPos(ByVal aCharIndex As Integer, ByRef num As String) As String
        Dim Symbols As String = "[]:,.()=+-*{}\/<>#&! "

        Dim res As String = ""
        ' An index past the end is moved to the last character. With empty text it becomes -1,
        ' both loops are skipped, and "" is returned.
        If aCharIndex >= Text.Length Then
            aCharIndex = Text.Length - 1
        End If

        Dim pos As Integer
        ' If the character at the index is itself a delimiter, the scan stops there and the
        ' forward loop returns the word after it.
        For pos = aCharIndex To 0 Step -1
            If Symbols.Contains(Text.Chars(pos)) Or Text.Chars(pos) = vbLf Then
                Exit For
            End If

        Next
        For pos = pos + 1 To Text.Length - 1
            If Symbols.Contains(Text.Chars(pos)) Or Text.Chars(pos) = vbLf Then
                Exit For
            End If

            res += Text.Chars(pos)

        Next

        Return res.Trim
    End Function
    ''' <summary>
    ''' Uses the selected text if there is one, and otherwise the word at the caret. SearchClass
    ''' looks it up under mMainForm.mUnzippedPath, and a hit opens the definition in a new tab.
    ''' </summary>
    Private Sub goToDef()
        Dim num As String = ""

        Dim lWort As String = ""
        If SelectionLength = 0 Then
            lWort = getTextAtPos(SelectionStart, num)
        Else
            lWort = SelectedText
        End If

        Dim lOldInstance As SearchClass
        Dim lCrsr As Cursor = Cursor

        Try
            Cursor = Cursors.WaitCursor

            lOldInstance = New SearchClass(Me, mMainForm.mUnzippedPath, lWort)
            If lOldInstance.mSuccess Then
                mMainForm.addTabofDefinition(lOldInstance.mResPath, lOldInstance.mResNr, lOldInstance.mResWord, lOldInstance.mLineNo)


            Else
                MsgBox("Definition nicht gefunden:" + vbCrLf + lWort)
            End If

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
        Cursor = lCrsr
    End Sub
    ''' <summary>
    ''' aRegExpression uses .NET regex syntax over the whole text. The undo snapshot comes first, so
    ''' a failing pattern still leaves one extra undo step.
    ''' </summary>
    Public Overrides Sub replaceAll(ByVal aRegExpression As String, ByVal replacetext As String)
        SaveUndo()
        Dim lRegEx As New Regex(aRegExpression)
        ' The replaced text goes into mText, which highlightAll renders. This keeps the
        ' highlighting consistent with the new text.
        mText = lRegEx.Replace(Text, replacetext)

        highlightAll()
        setDirtyFlag()
    End Sub
    ''' <summary>
    ''' This editor doesn't support the command, so it only shows a message.
    ''' </summary>
    Public Overrides Sub punkteBereinigen()
        MsgBox("Command not available here")
    End Sub
    Public Overrides Sub punkteNummerieren()
        MsgBox("Command not available here")
    End Sub
End Class
