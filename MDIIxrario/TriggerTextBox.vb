' Edits a trigger file as short one-line rows while keeping a SrcUnit tree as the real model. The
' constructor loads the file into mSrcUnit. UpdateView renders each child unit through a temporary
' SpsUnit into plain text, then into highlighted RTF. When the user leaves an edited row, commits
' or confirms a dialog, updateAll rebuilds the tree from the editor lines. clearSps first removes
' the rebuildable units, then trigger rows are mapped onto existing trigger units and other rows
' are inserted as new units. Undo and redo keep copySrcUnit snapshots of the tree rather than
' text, and saving is refused.
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Runtime.InteropServices
Imports System.IO


Public Class TriggerTextBox
    Inherits EditorBase

    Sub New(ByVal aMainForm As MainFormExt, ByVal aFilename As String)
        MyBase.New(aMainForm, aFilename)
        loadTriggerFile()
    End Sub

    Private Function loadTriggerFile() As Boolean
        ' The flag is reset before loading so the freshly read file does not count as modified;
        ' UpdateStatus runs even when loading failed.
        isDirty = False
        Try
            mSrcUnit = New SrcUnit(Me.mFilename, mFilename)
            ' This unit has no source of its own; it only classifies and translates rows, flagged
            ' as a macro trigger.
            mSpsUnit = New SpsUnit(Nothing, mMainForm, mSrcUnit.mArchivType)
            mSpsUnit.mIsMakroTrigger = True
            UpdateView()
        Catch ex As Exception
            MsgBox(mFilename + vbCrLf + ex.Message)
        End Try

        UpdateStatus()

    End Function
    Overrides Sub UpdateView()
        Dim firstVisibleIndex As UInt32 = GetScrollPos(Me.Handle, SB_VERT)
        Dim oldCursor As Cursor = Me.Cursor
        Me.Cursor = Cursors.WaitCursor
        Dim newtext As New StringBuilder(64000)
        If mSrcUnit IsNot Nothing Then
            Dim rownum As Integer = 1
            ' rownum counts only the rows that are shown, so each displayed unit's mRowNum matches
            ' its 1-based editor line. "makro anfang" rows and empty rows are hidden and keep
            ' their old mRowNum.
            For Each aSrcUnit As SrcUnit In mSrcUnit.mSrcUnits
                Dim aSpsUnit As New SpsUnit(aSrcUnit, mMainForm, mSrcUnit.mArchivType)
                Dim textrow As String = aSpsUnit.getShortSpsRow.Trim()
                If Not textrow.ToLower.Contains("makro anfang") AndAlso textrow <> "" Then
                    aSrcUnit.mRowNum = rownum
                    newtext.Append(textrow + vbCrLf)
                    rownum += 1
                End If
            Next
            Dim selectionStart As Integer = Me.SelectionStart
            SendMessage(Me.Handle, WM_SETREDRAW, 0, IntPtr.Zero)
            mIsHighlighting = True
            mText = newtext.ToString
            highlightAll()
            BaseTextBox.mIsHighlighting = False
            Me.Cursor = oldCursor
            ' Static locals in an instance method live per instance, so the first UpdateView of
            ' each box, the one called during loading, skips restoring the scroll position.
            Static noScroll As Boolean = True
            If Not noScroll Then
                ' The high word carries the old scroll position and the low word the scroll code,
                ' so position 5 yields 5 * &H10000 + SB_THUMBPOSITION.
                Dim wParam As UInt32 = (SB_THUMBPOSITION + &H10000 * firstVisibleIndex)

                Me.SelectionStart = selectionStart
                If SetScrollPos(Me.Handle, SB_VERT, firstVisibleIndex, True) <> -1 Then
                    BaseTextBox.PostMessageA(Me.Handle, WM_VSCROLL, wParam, 0)
                End If

            End If
            ' Redraw is switched back on only after text, caret and scroll are restored, so the
            ' intermediate states are not painted.
            BaseTextBox.SendMessage(Me.Handle, WM_SETREDRAW, 1, IntPtr.Zero)

            Me.Refresh()
            noScroll = False
            UpdateStatus()
            refreshLangtexts()
        End If
    End Sub

    Overrides Function highlightAll() As Boolean
        Try
            initializeRtf()
            Dim myStringBuilder As New StringBuilder
            If mText <> "" Then
                ' Two passes: with capacity 0 the call only returns the needed length, then a
                ' buffer of aLen + 2 is allocated and filled on the second call.
                Dim aLen As Integer = PrinterClass.highlightVkrc(mText, myStringBuilder, 0)
                myStringBuilder = New StringBuilder(aLen + 2)
                aLen = PrinterClass.highlightVkrc(mText, myStringBuilder, aLen)

                mRtf += myStringBuilder.ToString()

                BaseTextBox.SendMessage(Me.Handle, WM_SETREDRAW, 0, IntPtr.Zero)
                Me.Rtf = mRtf
                BaseTextBox.SendMessage(Me.Handle, WM_SETREDRAW, 1, IntPtr.Zero)
                ' The control's own undo is cleared because programmatic reloads must not be
                ' undoable there; undo works on tree snapshots instead.
                Me.ClearUndo()
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Keeps only unclassified units (-1), exports and comments. Every other unit is dropped,
    ''' because updateAll recreates it from the editor lines.
    ''' </summary>
    Function clearSps() As Boolean
        Dim keepList As New List(Of SrcUnitBase)
        For Each aSrcUnit As SrcUnit In mSrcUnit.mSrcUnits
            Dim aTyp As Integer = mSpsUnit.getSpsType(aSrcUnit.mStartLine)
            If aTyp = -1 Or aTyp = SpsUnit.SpsTypes.exports Or aTyp = SpsUnit.SpsTypes.commentType Then
                keepList.Add(aSrcUnit)
            End If
        Next
        mSrcUnit.mSrcUnits = keepList
    End Function

    Function setComment(ByVal aComment As String) As Boolean
        ' The new text must begin with "&COMMENT "; the first unit whose trimmed start line begins
        ' with "&COMMENT" is overwritten in place.
        If Not aComment.StartsWith("&COMMENT ") Then
            Throw New Exception("'&&COMMENT ' erwartet")
        End If
        Dim commentExists As Boolean = False
        For Each aSrcUnit As SrcUnit In mSrcUnit.mSrcUnits
            If aSrcUnit.mStartLine.Trim.StartsWith("&COMMENT") Then
                aSrcUnit.mStartLine = aComment
                commentExists = True
                Exit For
            End If
        Next
        If Not commentExists Then
            Dim aSrcUnit As New SrcUnit(aComment)
            ' Without an existing comment unit, the new one goes at index 2, so the list needs at
            ' least two units.
            mSrcUnit.mSrcUnits.Insert(2, aSrcUnit)
        End If
    End Function

    Overrides Sub Commit(Optional ByVal withSaveUndo As Boolean = True)
        MDIParent1.mIsCommitting = True

        setDirtyFlag()

        Dim aSrcUnit As SrcUnit = Nothing
        ' A snapshot is taken only when the last rebuild succeeded, and it is pushed only if this
        ' rebuild succeeds, so failed states never enter the undo buffer.
        If mErrClass Is Nothing Then
            aSrcUnit = mSrcUnit.copySrcUnit
        End If
        If updateAll() Then
            If aSrcUnit IsNot Nothing Then
                mUndoBuffer.LimitedPush(aSrcUnit)
            End If


            UpdateView()
        End If
        MDIParent1.mIsCommitting = False
    End Sub

    ''' <summary>
    ''' The For variable ends at Count when no unit matches, so with three units and no match the
    ''' result is 3, the append position.
    ''' </summary>
    Private Function getInsertIndex(ByVal rownum As Integer) As Integer
        Dim i As Integer = 0
        For i = 0 To mSrcUnit.mSrcUnits.Count - 1
            Dim aSrcUnit As SrcUnit = mSrcUnit.mSrcUnits(i)
            If aSrcUnit.mRowNum = rownum Then
                Exit For
            End If
        Next
        Return i
    End Function

    Private Function getTrigSrcUnit(ByVal trigNo As String, ByRef trigUnitIndex As Integer) As SrcUnit
        trigUnitIndex = -1
        Dim aSrcUnit As SrcUnit = Nothing
        ' Trigger rows are matched to existing trigger units by their number in the start line.
        Dim regex As New Regex("Trigger " & trigNo & ".*%VTRIGGER")
        For i As Integer = 0 To mSrcUnit.mSrcUnits.Count - 1
            If regex.IsMatch(mSrcUnit.mSrcUnits(i).mStartLine) Then
                aSrcUnit = mSrcUnit.mSrcUnits(i)
                ' The returned index points just past the trigger unit, so the rows that follow
                ' are inserted after it.
                trigUnitIndex = i + 1
                Exit For
            End If
        Next
        Return aSrcUnit
    End Function

    Private Function getAnfangIndex() As Integer
        Dim regex As New Regex("makro anfang")
        For i As Integer = 0 To mSrcUnit.mSrcUnits.Count - 1
            Dim aSrcUnit As SrcUnit = mSrcUnit.mSrcUnits(i)
            If regex.IsMatch(aSrcUnit.mStartLine.ToLower()) Then
                Return i
            End If
        Next
        ' With -1, updateAll starts inserting at index 0.
        Return -1
    End Function

    ''' <summary>
    ''' Rebuilds mSrcUnit from the editor lines, in editor order; trigNo counts trigger rows so the
    ''' nth row maps to trigger unit n.
    ''' </summary>
    Overrides Function updateAll() As Boolean
        mErrClass = Nothing
        ' Cleared here, so after any rebuild attempt, successful or not, OnLineChanged waits for
        ' the next key press before retrying.
        mLastModifiedRow = -1

        Dim trigNo As Integer = 1
        clearSps()
        Dim currentRow As Integer = 0
        Dim lines As String() = getLines()
        Try
            Dim insertIndex As Integer = getAnfangIndex() + 1
            For currentRow = 0 To lines.Length - 1
                Dim sptype As SpsUnit.SpsTypes = mSpsUnit.getSpsTypeM(lines(currentRow))
                ' Any unrecognised row aborts the whole rebuild, leaving the list already cleared
                ' and partly rebuilt; callers keep a snapshot taken beforehand.
                If sptype = -1 Then
                    Throw New Exception(FTBUnknownSps)
                End If
                If sptype = SpsUnit.SpsTypes.trigger Then
                    Dim aSrcUnit As SrcUnit = getTrigSrcUnit(trigNo, insertIndex)
                    If aSrcUnit Is Nothing Then
                        Throw New Exception(FTBUnknownSps)
                    End If
                    mSpsUnit.mSrcUnit = aSrcUnit
                    mSpsUnit.handleTriggerRow(lines(currentRow), trigNo)
                    trigNo += 1
                Else
                    If sptype = SpsUnit.SpsTypes.makroanfang Then
                        Continue For
                    End If
                    ' Empty rows produce no unit; each other row gets a fresh unit that
                    ' handleSpsRowS fills, placed after the previous insertion.
                    If sptype >= 0 And sptype <> SpsUnit.SpsTypes.leerType Then
                        Dim aSrcUnit As New SrcUnit("dummy")
                        aSrcUnit.mEndLine = "      ;ENDFOLD"
                        aSrcUnit.mSpsType = sptype
                        mSrcUnit.mSrcUnits.Insert(insertIndex, aSrcUnit)
                        mSpsUnit.mSrcUnit = aSrcUnit
                        mSpsUnit.handleSpsRowS(lines(currentRow))
                        insertIndex += 1
                    End If
                End If
            Next
        Catch ex As Exception
            ' currentRow is 0-based, so an error on the first editor line is reported as row 1.
            mErrClass = New ErrClass(currentRow + 1, ex.Message)
            If mMainForm.mSaveAll Then
                mMainForm.addTab(mFilename)
            End If
            UpdateStatus()
            Return False
        End Try
        Return True
    End Function

    Overrides Sub OnLineChanged()
        MyBase.OnLineChanged()
        mCurrentRow = GetLineFromCharIndex(Me.SelectionStart)

        ' Rebuilding only happens with the direct-translation setting on and after a key press has
        ' recorded a modified row.
        If mLastModifiedRow <> -1 AndAlso Globals.mMDIParent.mSettings.Direktuebersetzen Then
            Dim aSrcUnit As SrcUnit = Nothing
            If mErrClass Is Nothing Then
                aSrcUnit = mSrcUnit.copySrcUnit
            End If


            ' The caret must have left the modified row, so typing within one row does not rebuild
            ' on every key.
            If mCurrentRow <> mLastModifiedRow AndAlso updateAll() Then
                If aSrcUnit IsNot Nothing Then
                    mUndoBuffer.LimitedPush(aSrcUnit)
                End If


                UpdateView()
                mLastModifiedRow = -1
            End If
            UpdateStatus()
        End If

    End Sub

    Private Sub EditorBase_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        OnLineChanged()
    End Sub

    Private Sub EditorBase_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        ' Marks the row as modified for the next OnLineChanged; Enter triggers that check at once
        ' instead of waiting for KeyUp.
        mLastModifiedRow = GetLineFromCharIndex(Me.SelectionStart)
        setDirtyFlag()
        Globals.mMDIParent.UndoToolStripMenuItem.Enabled = True

        If (e.KeyChar = Chr(13)) Then
            OnLineChanged()

        End If
    End Sub

    Private Sub userSpsDialog()

        Dim aUserSpsUnit8 As UserSpsUnit8 = Nothing
        Dim savePos As Integer = Me.SelectionStart
        Try
            ' The current line is parsed into the dialog's unit; if parsing throws, the message is
            ' shown and nothing changes.
            aUserSpsUnit8 = New UserSpsUnit8(Me.Lines(mCurrentRow), mMainForm, mSrcUnit.mArchivType, SpsUnit.SpsTypes.users)
        Catch ex As Exception
            MsgBox(ex.Message)
            Exit Sub
        End Try
        Dim aUserSpsDialog8 As New vw_user_spsDialog8(mMainForm.mIoSettings.mMakroUserSIniFile8, aUserSpsUnit8)

        If aUserSpsDialog8.ShowDialog = DialogResult.OK Then
            mErrClass = Nothing
            setDirtyFlag()
            ' The snapshot is pushed before the line is replaced, so undo restores the tree as it
            ' was before the dialog.
            SaveUndo()
            aUserSpsUnit8.createStartLineM()
            Dim newText As String = aUserSpsUnit8.getShortSpsRow
            Dim lines As String() = Me.Lines
            ' Only the caret's line is replaced, then the whole tree is rebuilt from all lines and
            ' redrawn if that succeeds.
            lines(mCurrentRow) = newText
            Me.Lines = lines
            Me.SelectionStart = savePos
            If updateAll() Then
                UpdateView()
            End If
        End If


    End Sub


    Private Function handleDoubleClick() As Boolean
        ' mCurrentRow comes from the last line change and may be stale, so it is checked against
        ' the current line count.
        If mCurrentRow <> -1 AndAlso mCurrentRow < Lines.Length Then
            Dim lines As String() = Me.Lines
            Select Case mSpsUnit.getSpsTypeM(lines(mCurrentRow))
                Case SpsUnit.SpsTypes.users
                    userSpsDialog()
                Case SpsUnit.SpsTypes.userr
                    userSpsDialog()
                Case SpsUnit.SpsTypes.makroType
                    openUpMakro(lines(mCurrentRow))
                Case Else
                    ' Other row types have no dialog; a hint is shown until its checkbox is
                    ' ticked, and that choice is stored in the settings.
                    If Not Globals.mMDIParent.mSettings.DoublClickDialog Then
                        Dim aDoublClickDlg As New DoubelClickDlg(-1)
                        aDoublClickDlg.ShowDialog()
                        Globals.mMDIParent.mSettings.DoublClickDialog = aDoublClickDlg.CheckBox1.Checked
                    End If
            End Select
        End If

        Return True
    End Function


    Private Sub TriggerTextBox_MouseDblclick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDoubleClick
        handleDoubleClick()
    End Sub

    Overrides Sub SaveUndo()
        Dim aSrcUnit As SrcUnit = mSrcUnit.copySrcUnit
        mUndoBuffer.LimitedPush(aSrcUnit)
    End Sub

    Overrides Sub saveRedo()
        Dim aSrcUnit As SrcUnit = mSrcUnit.copySrcUnit
        mRedoBuffer.LimitedPush(aSrcUnit)
    End Sub


    Overrides Sub LimitedUndo()
        If mUndoBuffer.Count > 0 Then
            ' The current tree goes to the redo buffer before the undo snapshot replaces it;
            ' LimitedRedo mirrors this, so the two buffers swap states.
            saveRedo()
            mSrcUnit = mUndoBuffer.Pop
            UpdateView()
            setDirtyFlag()
        End If
    End Sub

    Overrides Sub LimitedRedo()
        If mRedoBuffer.Count > 0 Then
            SaveUndo()
            mSrcUnit = mRedoBuffer.Pop
            UpdateView()
            setDirtyFlag()
        End If
    End Sub

    Function getTriggerTabPage() As TriggerTabPage
        Dim aTabPage As TriggerTabPage
        ' Returns Nothing when the box is not hosted directly in a TriggerTabPage.
        If TypeOf (Me.Parent) Is TriggerTabPage Then
            aTabPage = CType(Me.Parent, TriggerTabPage)
        Else
            aTabPage = Nothing
        End If
        Return aTabPage
    End Function

    Overrides Sub setDirtyFlag()

        ' The "*" is appended only on the transition to dirty, so repeated edits add one marker at
        ' most.
        If Not isDirty Then
            getTriggerTabPage().Text += "*"

            isDirty = True
        End If
    End Sub

    Overrides Sub ClearDirtyFlag()
        If isDirty Then
            Dim aTabPage As TriggerTabPage = getTriggerTabPage()
            ' Only a trailing "*" is removed, leaving a title without one unchanged.
            If aTabPage.Text.EndsWith("*") Then
                aTabPage.Text = aTabPage.Text.Remove(aTabPage.Text.Length - 1, 1)
            End If
            isDirty = False
        End If
    End Sub

    Overrides Function SaveAs(ByVal aFilename As String) As Boolean

        Dim aSrcUnit As SrcUnit = mSrcUnit.copySrcUnit

        Dim aCodeLines As New ArrayList
        Dim file As System.IO.StreamWriter = Nothing

        ' Nothing is written to disk; the message is shown and False tells callers that the save
        ' did not happen.
        MsgBox(StrNotSave)
        Return False
    End Function

    ''' <summary>
    ''' Point cleanup and numbering only show a not-available message in this editor.
    ''' </summary>
    Public Overrides Sub punkteBereinigen()
        MsgBox("Command not available here")
    End Sub

    Public Overrides Sub punkteNummerieren()
        MsgBox("Command not available here")
    End Sub



End Class
