' Loads a text file into a rich text box and colours it using the keyword pattern and comment
' character set in the constructor. Files ending in .evt are cut down to printable ASCII first.
' highlightAll rebuilds the whole content from mText, so delete and replaceAll rewrite mText and
' then re-highlight. Undo and redo keep whole RTF snapshots in mUndoBuffer and mRedoBuffer, with
' mrtf holding the latest one. Key handlers add an asterisk to the tab caption for unsaved
' changes. Save and saveOrSaveAs only show a message; SaveAs alone writes the file.
Option Strict On

Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Text
Imports MDIIxrario.MDIExtender

Public Class CommonTextBox

    ''' <summary>
    ''' Every alternative is a word with a space on each side, and no options are given, so matching
    ''' is case-sensitive and a keyword at the start or end of a line, or next to a tab or
    ''' punctuation, is not coloured.
    ''' </summary>
    Private mrxBlau As New Regex(" GOTO | TRUE | FALSE | " & _
                                 "DEFDAT | EXT | ENDDAT | EXTFCT | UNTIL | LOOP | ENDLOOP | REPEAT | " & _
                                 "BOOL | CHAR | ELSE | AND | OR | DEF | CASE | SWITCH | ENDSWITCH | IF | NOT | " & _
                                 "THEN | DEFAULT | ENDIF | CONTINUE | WHILE | ENDWHILE | WAIT | SEC | " & _
                                 "DECL | END | FOR | TO | ENDFOR | INT | REAL | FRAME | DEFFCT | " & _
                                 "WHEN | DO | ENDFCT | GLOBAL | RETURN | " & _
                                 "DEFSCRIPT | ENDSCRIPT | DEFTP | ENDTP ")
    Private mGap As String = ""
    Private mGapLen As Integer = 0

    Public Sub New(ByVal aMainForm As MainFormExt, ByVal aFilename As String)
        MyBase.New(aMainForm, aFilename)

        mGap = ""
        ' Set before highlightAll runs at the end of the constructor, which is the first colouring
        ' pass.
        mRxKeyword = mrxBlau
        mCommentChar = ";"c

        Dim SearchToolStripMenuItem As New ToolStripMenuItem
        SearchToolStripMenuItem.Text = "Suchen"
        ContextMenuStrip.Items.Add(SearchToolStripMenuItem)
        AddHandler SearchToolStripMenuItem.Click, Sub(sender As Object, e As EventArgs) Me.suchen()

        ' The order matters: openFile fills mText, and highlightAll does nothing with an empty
        ' mText.
        openFile()
        highlightAll()
    End Sub

    Public Overrides Sub Commit(Optional withSaveUndo As Boolean = True)
    End Sub

    Public Overrides Sub UpdateView()
        ' highlightAll replaces the whole content, which loses the scroll position and the caret,
        ' so both are saved here and put back afterwards.
        Dim scrollpos As UInteger = GetScrollPos(Handle, SB_VERT)
        Dim selStart As Integer = SelectionStart

        SendMessage(Handle, WM_SETREDRAW, 0, IntPtr.Zero)
        highlightAll()
        ' WM_VSCROLL carries the request in its low word and the position in its high word, so
        ' scroll position 3 gives SB_THUMBPOSITION + 3 * &H10000.
        Dim wscr As UInteger = CUInt(SB_THUMBPOSITION + &H10000L * scrollpos)
        If SetScrollPos(Handle, SB_VERT, CInt(scrollpos), True) <> -1 Then
            PostMessageA(Handle, WM_VSCROLL, wscr, 0)
        End If

        SelectionStart = selStart
        SendMessage(Handle, WM_SETREDRAW, 1, IntPtr.Zero)
        Refresh()
        UpdateStatus()
    End Sub

    Private Sub UpdateStatus()
        If mErrClass Is Nothing Then
            mStatusText = EBReady
        Else
            mStatusText = mErrClass.GetErrText
        End If
    End Sub

    ''' <summary>
    ''' Each byte 10, 13 or 32 to 126 becomes the character with that code, and all other bytes are
    ''' dropped rather than decoded. If the read fails, a message is shown and mText keeps its old
    ''' value.
    ''' </summary>
    Private Sub openLogFile()
        Try
            Dim data() As Byte
            Dim sb_out As New StringBuilder

            '  read file into buffer
            data = My.Computer.FileSystem.ReadAllBytes(mFilename)

            For i As Integer = 0 To data.Length - 1

                '  filter data
                Select Case data(i)
                    Case 10, 13
                        '   keep LFs and CRs
                        sb_out.Append(ChrW(data(i)))

                    Case 32 To 126
                        '   keep printable chars
                        sb_out.Append(ChrW(data(i)))

                    Case Else : '   ignore other characters

                End Select

            Next i
            mText = sb_out.ToString

        Catch Ex As Exception
            MsgBox(Ex.Message)
        End Try
    End Sub
    Public Sub openFile()

        ' The name is lower-cased before the check, so ".EVT" also counts as a log file.
        If mFilename.ToLower.EndsWith(".evt") Then
            openLogFile()
        Else

            Dim ins As FileStream
            Dim FileRead As StreamReader

            ' A plain FileMode.Open asks for read/write access, which fails on read-only or locked
            ' files. The fallback opens the file read-only and lets other processes keep writing
            ' to it.
            Try
                ins = New FileStream(mFilename, FileMode.Open)
                FileRead = New StreamReader(CType(ins, Stream), System.Text.Encoding.Default)
                mText = FileRead.ReadToEnd
                FileRead.Close()
                ins.Close()
            Catch ex As Exception
                Try
                    ins = New FileStream(mFilename, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
                    FileRead = New StreamReader(CType(ins, Stream), System.Text.Encoding.Default)
                    mText = FileRead.ReadToEnd
                    FileRead.Close()
                    ins.Close()
                Catch x As Exception
                    MsgBox(x.Message)
                End Try
            End Try
        End If
    End Sub

    ''' <summary>
    ''' OkCancel (1) Or AbortRetryIgnore (2) gives 3, the Yes/No/Cancel style. Yes clears the dirty
    ''' flag without writing, No returns True and leaves the flag set, and Cancel returns False. Any
    ''' other result falls through to the default False.
    ''' </summary>
    Public Overrides Function saveOrSaveAs(ByVal closeType As saveTypes) As Boolean
        If isDirty Then
            Dim result As MsgBoxResult = MsgBox(CBTSysFile & Chr(13) & Chr(10) & _
                                                CBTSysFile1 & mFilename & CBTSysFile2, _
                                                MsgBoxStyle.OkCancel Or MsgBoxStyle.AbortRetryIgnore Or MsgBoxStyle.Critical, _
                                                CBTSysFile3)
            If result = MsgBoxResult.Yes Then
                MsgBox(StrNotSave)
                clearDirtyFlag()
                Return True
            ElseIf result = MsgBoxResult.No Then
                Return True
            ElseIf result = MsgBoxResult.Cancel Then
                Return False
            End If
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Writes the visible text as plain text, not RTF. It always returns True and does not touch
    ''' the dirty flag.
    ''' </summary>
    Public Overrides Function SaveAs(ByVal aFilename As String) As Boolean
        SaveFile(aFilename, RichTextBoxStreamType.PlainText)
        Return True
    End Function

    Public Overrides Sub Save()
        If isDirty Then
            MsgBox(StrNotSave)
            ClearDirtyFlag()
        End If
    End Sub

    ''' <summary>
    ''' mLastModifiedRow is set by the key handlers, and -1 means no edit is pending. Once the caret
    ''' is on a different row from the last edited one, that row is recoloured and a snapshot is
    ''' pushed.
    ''' </summary>
    Public Overrides Sub OnLineChanged()
        MyBase.OnLineChanged()
        mCurrentRow = GetLineFromCharIndex(SelectionStart)
        If (mLastModifiedRow <> -1) AndAlso (Not mCurrentRow = mLastModifiedRow) Then
            zeileFaerben()
            SaveUndo()
        End If
    End Sub

    ''' <summary>
    ''' highlightText runs twice. The first result sizes the second StringBuilder (plus 2) and is
    ''' passed into the second pass. If the second result is above 1000000, plain text is loaded
    ''' instead of the RTF built on mRtf.
    ''' </summary>
    Public Overrides Function highlightAll() As Boolean
        If mMDIParent.mSettings._avalonedit Then
            Text = mText
            Return True
        End If

        initializeRtf()
        Dim sb As New System.Text.StringBuilder

        If mText <> "" Then ' Sonst hoffentlich Tippfehler der Parserfunktion
            mTick = My.Computer.Clock.TickCount 'millisecs bisher seit Systemstart vergangen
            Dim posAusfilter As Integer
            posAusfilter = highlightText(mText, sb, 0)
            sb = New System.Text.StringBuilder(posAusfilter + 2)
            posAusfilter = highlightText(mText, sb, posAusfilter)

            Dim setRtfStr As String = sb.ToString
            mRtf &= setRtfStr
            If posAusfilter > 1000000 Then
                Text = mText
            Else
                SendMessage(Handle, (WM_SETREDRAW), 0, IntPtr.Zero)
                Rtf = mRtf
                SendMessage(Handle, (WM_SETREDRAW), 1, IntPtr.Zero)
            End If
            ' This clears only the control's built-in undo; the RTF snapshot stacks are kept.
            ClearUndo()
        End If
        Return True

    End Function

    ''' <summary>
    ''' Returns Nothing when the box sits in any other kind of parent.
    ''' </summary>
    Private Function getCommonTabPage() As CommonTabPage
        If TypeOf Parent Is CommonTabPage Then
            Return CType(Parent, CommonTabPage)
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Rebuilds mText from Text without the selection, re-highlights everything, and puts the caret
    ''' at the start of the removed range. The snapshot is pushed before the change.
    ''' </summary>
    Public Overrides Sub delete()
        If SelectionLength > 0 Then
            setDirtyFlag()
            SaveUndo()
            Dim pos As Integer = SelectionStart
            mText = Text.Remove(SelectionStart, SelectionLength)
            highlightAll()
            SelectionStart = pos
        End If
    End Sub

    ''' <summary>
    ''' The asterisk is added only when the flag goes from false to true, so repeated edits add one
    ''' mark. mDirtyArchiv on the main form is set as well, and ClearDirtyFlag leaves it set.
    ''' </summary>
    Public Overrides Sub setDirtyFlag()
        If Not isDirty Then
            With getCommonTabPage()
                .Text += "*"
                isDirty = True
                mMainForm.mDirtyArchiv = True
            End With
        End If
    End Sub

    ''' <summary>
    ''' Removes only a trailing asterisk, so a caption changed in the meantime is left as it is.
    ''' </summary>
    Public Overrides Sub ClearDirtyFlag()
        If isDirty Then
            With getCommonTabPage()
                If .Text.EndsWith("*") Then
                    .Text = .Text.Remove(.Text.Length - 1, 1)
                End If
                isDirty = False
            End With
        End If
    End Sub

    ''' <summary>
    ''' The cast expects the parent to be a CommonTabPage, whose margin numbers must follow the
    ''' scroll.
    ''' </summary>
    Private Sub CommonTextBox_VScroll(ByVal sender As Object, ByVal e As EventArgs) Handles Me.VScroll
        CType(Parent, CommonTabPage).drawLineNumbers()
    End Sub

    Private Sub CommonTextBox_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) _
                    Handles Me.KeyDown
        ' Delete produces no KeyPress character, so deletions are recorded here as well.
        If (e.KeyCode = Keys.Back) Or (e.KeyCode = Keys.Delete) Then
            mLastModifiedRow = GetLineFromCharIndex(SelectionStart)
            setDirtyFlag()
        End If
        Select Case e.KeyCode
            Case Keys.F2
                Commit()
            Case Keys.F3
                mMainForm.goBack()
            Case Keys.F4
                mMainForm.goForward()
            Case Else
        End Select
    End Sub

    Private Sub CommonTextBox_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) _
                    Handles Me.KeyUp
        ' Each key release, including arrow keys, checks whether the caret has left the edited
        ' row.
        OnLineChanged()
    End Sub


    Private Sub CommonTextBox_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) _
                    Handles Me.KeyPress
        mLastModifiedRow = GetLineFromCharIndex(SelectionStart)
        setDirtyFlag()
        mMDIParent.UndoToolStripMenuItem.Enabled = True
        ' Enter checks right away, so the row just finished is recoloured before KeyUp.
        If e.KeyChar = Chr(13) Then
            OnLineChanged()
        End If
    End Sub

    ''' <summary>
    ''' Pushes the previous snapshot held in mrtf, not the current Rtf, and then makes the current
    ''' Rtf the new mrtf. The stack therefore holds the state from before the last change.
    ''' </summary>
    Public Overrides Sub SaveUndo()
        mUndoBuffer.LimitedPush(mrtf)
        mrtf = Rtf
    End Sub

    Public Overrides Sub saveRedo()
        mRedoBuffer.LimitedPush(Rtf)
        mrtf = Rtf
    End Sub

    ''' <summary>
    ''' Restores the popped snapshot and puts back the scroll position and caret. The caret is
    ''' clamped to the new length, so a caret at 120 in text now 100 characters long moves to 100.
    ''' </summary>
    Public Overrides Sub LimitedUndo()
        If mUndoBuffer.Count > 0 Then
            saveRedo()
            setDirtyFlag()
            Dim yoffset As Integer = CInt(GetScrollPos(Handle, SB_VERT))
            Dim selStart As Integer = SelectionStart

            mrtf = CType(mUndoBuffer.Pop, String)
            SendMessage(Handle, (WM_SETREDRAW), 0, IntPtr.Zero)
            Rtf = mrtf
            Dim wscr As UInteger = CUInt(SB_THUMBPOSITION + &H10000L * yoffset)
            If SetScrollPos(Handle, SB_VERT, yoffset, True) <> -1 Then
                PostMessageA(Handle, WM_VSCROLL, wscr, 0)
            End If
            If selStart >= Text.Length Then
                selStart = Text.Length
            End If
            SelectionStart = selStart
            SendMessage(Handle, (WM_SETREDRAW), 1, IntPtr.Zero)
            Refresh()
        End If
    End Sub
    ''' <summary>
    ''' Mirrors LimitedUndo: SaveUndo first pushes mrtf so that the redo can itself be undone.
    ''' </summary>
    Public Overrides Sub LimitedRedo()
        If mRedoBuffer.Count > 0 Then
            SaveUndo()
            setDirtyFlag()
            mrtf = CType(mRedoBuffer.Pop, String)
            Dim yoffset As Integer = CInt(GetScrollPos(Handle, SB_VERT))
            Dim selStart As Integer = SelectionStart
            SendMessage(Handle, (WM_SETREDRAW), 0, IntPtr.Zero)
            Rtf = mrtf
            Dim wscr As UInteger = CUInt(SB_THUMBPOSITION + &H10000L * yoffset)
            If SetScrollPos(Handle, SB_VERT, yoffset, True) <> -1 Then
                PostMessageA(Handle, WM_VSCROLL, wscr, 0)
            End If
            If selStart >= Text.Length Then selStart = Text.Length
            SelectionStart = selStart
            SendMessage(Handle, (WM_SETREDRAW), 1, IntPtr.Zero)
            Refresh()
        End If
    End Sub

    ''' <summary>
    ''' An invalid pattern throws in the Regex constructor after SaveUndo has run, but before mText
    ''' changes.
    ''' </summary>
    Public Overrides Sub replaceAll(ByVal aRegExpression As String, ByVal replacetext As String)
        SaveUndo()
        Dim MyRegex As New Regex(aRegExpression)
        mText = MyRegex.Replace(Text, replacetext)
        highlightAll()
        setDirtyFlag()
    End Sub

    ''' <summary>
    ''' Point clean-up and numbering are not offered for this file type.
    ''' </summary>
    Public Overrides Sub punkteBereinigen()
        MsgBox("Command not available here")
    End Sub
    Public Overrides Sub punkteNummerieren()
        MsgBox("Command not available here")
    End Sub
End Class
