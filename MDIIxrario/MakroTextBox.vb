' Shows a macro as numbered short SPS rows and turns edited text back into SPS units. getAllText
' builds the view from mMakroUnit's source units, and MakroUebersetzen parses the lines back
' through the detached mSpsUnit before checkLabels validates labels and jumps. Key and clipboard
' handlers mark the edited row and the dirty flag, and OnLineChanged or Commit then run the
' translation. After a successful translation, a snapshot of mSrcUnit taken beforehand goes onto
' the undo stack and the view is rebuilt. Undo and redo swap whole SrcUnit copies, and saving is
' refused.
Imports System.Windows.Forms.VisualStyles.VisualStyleElement

Public Class MakroTextBox
    Inherits EditorBase

    ''' <summary>
    ''' Wraps mSrcUnit; undo and redo repoint its mSrcUnit so it always follows the editor's current
    ''' source unit.
    ''' </summary>
    Dim mMakroUnit As MakroUnit
    ''' <summary>
    ''' SprungLabel entries for every goto row, rebuilt by getSpsLabels before each label check.
    ''' </summary>
    Dim mSpsSpruenge As New ArrayList
    ''' <summary>
    ''' SprungLabel entries for every label row, filled in the same pass as mSpsSpruenge.
    ''' </summary>
    Dim mSpsLabels As New ArrayList

    Dim mShowFanuc As Boolean = False

    ''' <summary>
    ''' The file is loaded and shown as soon as the editor is built.
    ''' </summary>
    Sub New(ByVal aMainForm As MainFormExt, ByVal aFilename As String)
        MyBase.New(aMainForm, aFilename)
        loadMakroFile()
    End Sub

    Dim ziffern As String = "0123456789"
    Dim dziffern As String = "-0123456789"

    Private mTimes As New List(Of FanucVkrcTranslator.timertime)

    ''' <summary>
    ''' Builds the source unit from the file and wraps it in a MakroUnit. The SpsUnit is created
    ''' without a source and serves as the row parser; MakroUebersetzen later points it at each new
    ''' unit. On failure the error is recorded at row -1 and shown, and the status bar is updated
    ''' either way.
    ''' </summary>
    Public Function loadMakroFile() As Boolean
        isDirty = False
        Try
            mSrcUnit = New SrcUnit(mFilename, mFilename)
            mMakroUnit = New MakroUnit(mSrcUnit, mMainForm, mSrcUnit.mArchivType)
            mSpsUnit = New SpsUnit(Nothing, mMainForm, mSrcUnit.mArchivType)
            ' Same six-space indent that MakroUebersetzen puts in front of lines inside an expert
            ' fold.
            mSpsUnit.mGap1 = "      "
            UpdateView()
        Catch ex As Exception
            mErrClass = New ErrClass(-1, ex.Message)
            MsgBox(mFilename & vbCrLf & ex.Message)
        End Try
        UpdateStatus()
    End Function

    ''' <summary>
    ''' The snapshot is taken only when no error is pending and is pushed only if translation
    ''' succeeds, so a failed commit leaves the undo stack unchanged. mIsCommitting is raised on the
    ''' parent for the whole run.
    ''' </summary>
    Public Overrides Sub Commit(Optional ByVal withSaveUndo As Boolean = True)
        Dim oldcursor As System.Windows.Forms.Cursor = mMainForm.Cursor
        mMainForm.Cursor = System.Windows.Forms.Cursors.WaitCursor
        My.Forms.MDIParent1.mIsCommitting = True
        setDirtyFlag()
        Dim undobuffer As SrcUnit = Nothing
        If mErrClass Is Nothing Then
            undobuffer = mSrcUnit.copySrcUnit
        End If
        If updateAll() Then
            If undobuffer IsNot Nothing Then mUndoBuffer.LimitedPush(undobuffer)
            UpdateView()
        End If
        My.Forms.MDIParent1.mIsCommitting = False
        mMainForm.Cursor = oldcursor
    End Sub

    Public Overrides Sub OnLineChanged()
        MyBase.OnLineChanged() '.2.2.8.2

        ' Translation runs only once the caret has left the modified row and direct translation is
        ' enabled. Example: after editing row 3 and moving to row 4, 4 differs from 3 and the text
        ' is translated; while the caret stays on row 3, only the status is refreshed.
        mCurrentRow = Me.GetLineFromCharIndex(Me.SelectionStart)
        If mLastModifiedRow <> -1 AndAlso Globals.mMDIParent.mSettings.Direktuebersetzen Then '2.2.8.4
            Dim undobuffer As SrcUnit = Nothing
            If Me.mErrClass Is Nothing Then
                undobuffer = Me.mSrcUnit.copySrcUnit
            End If

            If mCurrentRow <> mLastModifiedRow AndAlso MakroUebersetzen() Then
                If undobuffer IsNot Nothing Then Me.mUndoBuffer.LimitedPush(undobuffer)
                Me.UpdateView()
                ' Cleared so the next caret move does not translate again until another edit marks
                ' a row.
                mLastModifiedRow = -1
            End If
            Me.UpdateStatus()

        End If
    End Sub

    Public Overrides Function updateAll() As Boolean
        Return MakroUebersetzen()
    End Function


    Public Overrides Function updateParaBlocks() As Boolean
        Return True '2.2.8.6
    End Function

    ''' <summary>
    ''' Rebuilds mText from the macro's source units. The counter i counts only visible rows. A
    ''' "makro anfang" row is hidden and its list index is stored in mAnfangSpsIndex, and rows whose
    ''' short form is empty are skipped. Example: units [A, makro anfang, B] give "1: A" and "2: B",
    ''' with mAnfangSpsIndex = 1.
    ''' </summary>
    Private Sub getAllText()
        mText = ""
        If mMakroUnit IsNot Nothing Then
            Dim i As Integer = 1
            mMakroUnit.mAnfangSpsIndex = 0

            For Each mu As SrcUnit In mMakroUnit.mSrcUnit.mSrcUnits
                ' An expert fold takes one number for its header; its child lines follow indented
                ' by three spaces and are closed by an ENDFOLD line.
                If mu.mStartLine.Contains("VEXPERT") Then
                    Dim su As New SpsUnit(mu, mMainForm, mSrcUnit.mArchivType)
                    Dim sStr As String = su.getShortSpsRow.Trim
                    mText &= i & ": VEXPERT " & sStr & vbNewLine
                    For Each smu As SrcUnit In mu.mSrcUnits
                        mText &= "   " & smu.mStartLine & vbNewLine
                    Next
                    mText &= "   ENDFOLD" & vbNewLine
                    i += 1
                Else
                    Dim su As New SpsUnit(mu, mMainForm, mSrcUnit.mArchivType)
                    Dim sStr As String = su.getShortSpsRow.Trim
                    If sStr.ToLower.Contains("makro anfang") Then

                        mMakroUnit.mAnfangSpsIndex = mMakroUnit.mSrcUnit.mSrcUnits.IndexOf(mu)
                    Else
                        If sStr <> "" Then
                            mText &= i & ": " & sStr & vbNewLine
                            i += 1
                        End If
                    End If

                End If
            Next

        End If
    End Sub

    Public Overrides Sub UpdateView()
        ' Scroll position and caret are saved first, because rebuilding the text resets both.
        ' Redraw stays off while the text is rebuilt and highlighted.
        Dim LineState As UInt32 = GetScrollPos(Me.Handle, SB_VERT)
        Dim oldcursor As System.Windows.Forms.Cursor = Me.Cursor
        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

        Dim pos As Integer = Me.SelectionStart

        SendMessage(Me.Handle, WM_SETREDRAW, 0, 0) 'no update
        BaseTextBox.mIsHighlighting = True
        getAllText()
        highlightAll()

        Me.Cursor = oldcursor
        ' A static local in an instance method keeps its value per instance, so the first view of
        ' each editor skips restoring the caret and scroll position.
        Static dontUpdate As Boolean = True
        If dontUpdate = False Then

            ' The saved position goes in the high word and a scroll code in the low word of the
            ' WM_VSCROLL parameter, which is posted after SetScrollPos succeeds.
            Dim wp As UInteger = 4 + (65536 * LineState)
            Me.SelectionStart = pos
            If (SetScrollPos(Me.Handle, SB_VERT, LineState, True) <> -1) Then
                PostMessageA(Me.Handle, WM_VSCROLL, wp, CType(0, UInteger))
            End If
        End If

        SendMessage(Me.Handle, WM_SETREDRAW, 1, 0) 'update
        Me.Refresh()
        dontUpdate = False
        UpdateStatus()
        refreshLangtexts()
        BaseTextBox.mIsHighlighting = False
        ' Recomputed after the rebuild because the text and its highlighting have been replaced.
        mLineHeight = getLineHeight() '2.2.9.4
    End Sub

    ''' <summary>
    ''' Saving under a new name is refused with a message and reports failure.
    ''' </summary>
    Public Overrides Function SaveAs(ByVal aFilename As String) As Boolean
        MsgBox(StrNotSave)
        Return False
    End Function


    ''' <summary>
    ''' The dirty flag is cleared even though nothing was written, which removes the tab's asterisk.
    ''' </summary>
    Public Overrides Sub saveDataModelIntoFile()
        MsgBox(StrNotSave)
        Me.ClearDirtyFlag()
    End Sub

#Region "Makro übersetzen"
    ''' <summary>
    ''' Clears the macro's SPS units and rebuilds them line by line, with PSU counting inserted
    ''' units and acting as the next insert position. Lines between an expertfold row and an endfold
    ''' row become raw child units of the fold. Returns False when mShowFanuc is set, no macro or
    ''' text exists, or any line fails. A failure on line index 2 is stored as error row 3.
    ''' </summary>
    Private Function MakroUebersetzen() As Boolean
        If mShowFanuc OrElse mMakroUnit Is Nothing Then Return False
        Dim oldcursor As System.Windows.Forms.Cursor = Me.Cursor
        Me.mErrClass = Nothing
        Me.mLastModifiedRow = -1
        Dim ExpertFoldFlag As Boolean = False

        Dim i As Integer = 0
        mMakroUnit.clearSps()
        Dim lMakroSrcUnit As SrcUnit = Nothing

        Try
            Dim Lines As String() = Me.getLines
            If Lines Is Nothing Then Return False
            Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

            Dim PSU As Integer = 0
            For i = 0 To Lines.Length - 1
                Dim SpsType As SpsUnit.SpsTypes = mSpsUnit.getSpsTypeM(Lines(i))

                ' Endfold is checked before the fold branch and expertfold after it, so both fold
                ' markers are translated as normal rows and only the lines between them are stored
                ' raw.
                If SpsType = SpsUnit.SpsTypes.endfold Then
                    ExpertFoldFlag = False
                End If

                If ExpertFoldFlag Then
                    lMakroSrcUnit.mSrcUnits.Add(New SrcUnit("      " & Lines(i).Trim))
                Else
                    ' Outside folds every line must resolve to a known SPS type, otherwise
                    ' translation stops at this row.
                    If SpsType = SpsUnit.SpsTypes.Undefined Then Throw New Exception(FTBUnknownSps)
                    lMakroSrcUnit = mMakroUnit.insertSpsUnit(SpsType, PSU)
                    ' PSU advances only when a unit was inserted. Repointing mSpsUnit makes
                    ' handleSpsRowM fill that new unit with the row's values.
                    If TypeOf lMakroSrcUnit Is SrcUnit Then
                        PSU += 1
                        mSpsUnit.mSrcUnit = lMakroSrcUnit

                        mSpsUnit.handleSpsRowM(Lines(i))
                    End If
                End If

                If SpsType = SpsUnit.SpsTypes.expertfold Then
                    ExpertFoldFlag = True
                End If
            Next

        Catch ex As Exception
            Me.Cursor = oldcursor
            Me.mErrClass = New ErrClass(i + 1, ex.Message)
            ' With mSaveAll set, the file's tab is opened so the error becomes visible.
            If Me.mMainForm.mSaveAll Then mMainForm.addTab(Me.mFilename)
            Me.UpdateStatus()
            Return False
        End Try
        Me.Cursor = oldcursor
        ' Labels are checked only after every line parsed; a label error sets mErrClass but does
        ' not change this function's result.
        checkLabels()
        Return True
    End Function

    ''' <summary>
    ''' Maps a visible row number to a unit index by adding the hidden "makro anfang" offset.
    ''' Example: rowNum 2 with mAnfangSpsIndex 1 gives 3.
    ''' </summary>
    Public Function getIndexofSps(ByVal rowNum As Integer) As Integer
        Return rowNum + mMakroUnit.mAnfangSpsIndex
    End Function

#End Region

#Region "Kommandos"

    Public Overrides Function insertNewExpertRow() As Boolean
        insertSpsRow(SpsUnit.SpsTypes.expertfold)
        Return Nothing
    End Function

    ''' <summary>
    ''' Records the command as the last SPS command, and below ArchivTypes.VKRC81 the wait type is
    ''' swapped for warteZeit3Type. The new row goes right after the last non-blank row at or above
    ''' the caret. Example: caret on row 5, rows 4 and 5 blank, row 3 filled gives PSU 4; if every
    ''' row above is blank, the walk ends at -1 and PSU is 0.
    ''' </summary>
    Public Overrides Function insertSpsRow(ByVal aSpsType As SpsUnit.SpsTypes) As Boolean '2.3.9.16
        mMainForm.mLastVkrcMovCommand = -1 '28.10.15
        mMainForm.mLastVkrcSpsCommand = aSpsType

        If aSpsType = SpsUnit.SpsTypes.warteZeitType AndAlso mSrcUnit.mArchivType < ArchivTypes.VKRC81 Then
            aSpsType = SpsUnit.SpsTypes.warteZeit3Type
        End If


        Try
            Dim lCurrentRow As Integer = mCurrentRow
            Dim PSU As Integer = 0
            If Me.Lines.Length > 0 Then

                While lCurrentRow >= 0 AndAlso Me.Lines(lCurrentRow).Trim = ""
                    lCurrentRow -= 1
                End While

                PSU = lCurrentRow + 1
            End If
            If PSU = -1 Then PSU = 0

            ' The snapshot is taken before the insert so undo removes the new row.
            Me.SaveUndo()
            mMakroUnit.insertSpsUnit(aSpsType, PSU)
            UpdateView()
            ' After the rebuild, the new row is selected and becomes the current row.
            Me.SelectionStart = Me.GetFirstCharIndexFromLine(PSU)
            Me.SelectionLength = Me.Lines(PSU).Length
            mCurrentRow = PSU
            Me.setDirtyFlag()
        Catch ex As Exception
            MsgBox(ex.Message)
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Copies the selection to the clipboard. The shared point and movement copy lists are cleared
    ''' only when the box holds text.
    ''' </summary>
    Public Overrides Function copyUnits() As Boolean
        Me.Copy()
        If Me.TextLength = 0 Then
            Return True
        End If

        Globals.mMDIParent.mCopyPoints.Clear()
        Globals.mMDIParent.mCopyMovs.Clear()

        Return True
    End Function

    Public Overrides Function cutUnits() As Boolean
        ' The row where the cut starts is marked, so the next caret move retranslates.
        mLastModifiedRow = Me.GetLineFromCharIndex(Me.SelectionStart) '2.2.5.13
        Me.setDirtyFlag()

        Globals.mMDIParent.mCopyPoints.Clear()
        Globals.mMDIParent.mCopyMovs.Clear()
        Me.Cut()

        Return True
    End Function

    Public Overrides Function pasteUnits() As Boolean
        Me.setDirtyFlag()
        ' Marks the row where the paste starts, for the same deferred translation.
        Dim start As Integer = Me.GetLineFromCharIndex(Me.SelectionStart) '2.2.5.13
        mLastModifiedRow = start
        MyBase.Paste()

        Return True
    End Function


#End Region

#Region "Tabname*"
    Public Function getMakroTabPage() As MakroTabPage
        ' Returns Nothing when the editor is hosted in anything other than a MakroTabPage.
        If TypeOf Me.Parent Is MakroTabPage Then
            Return CType(Me.Parent, MakroTabPage)
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' Appends one asterisk to the tab title; the isDirty guard keeps repeated calls from adding
    ''' more.
    ''' </summary>
    Public Overrides Sub setDirtyFlag()
        If isDirty Then Return
        Dim TP As MakroTabPage = Me.getMakroTabPage
        With TP
            TP.Text &= "*"
            isDirty = True
        End With
    End Sub

    Public Overrides Sub ClearDirtyFlag()
        If Not isDirty Then Return
        Dim TP As MakroTabPage = Me.getMakroTabPage
        With TP
            ' Only a trailing asterisk is removed, so a title without one stays as it is.
            If .Text.EndsWith("*") Then .Text = .Text.Remove(.Text.Length - 1, 1)
            isDirty = False
        End With
    End Sub
#End Region

#Region "Sets und Resets und AUFs"
    ''' <summary>
    ''' Finds the first "label" in any case, skips spaces, then collects the digits that follow.
    ''' Example: "GOTO LABEL  12 x" gives "12"; a row without "label" or without digits gives "".
    ''' </summary>
    Public Function getSpsSprungZiel(ByVal aRow As String) As String
        Dim ziffern = "0123456789"
        Dim Ziffernname As String = ""

        Dim pos As Integer = aRow.ToLower.IndexOf("label")
        If pos <> -1 Then
            Dim j As Integer = pos + 5
            For j = j To aRow.Length - 1
                If aRow.Chars(j) <> " " Then Exit For
            Next
            For j = j To aRow.Length - 1
                If Not ziffern.Contains(aRow.Chars(j)) Then Exit For
                Ziffernname &= aRow.Chars(j)
            Next
        End If

        Return Ziffernname


    End Function

    ''' <summary>
    ''' Same scan as getSpsSprungZiel; the row is taken ByRef but never changed.
    ''' </summary>
    Public Function getSpsLabel(ByRef aRow As String) As String
        Dim ziffern = "0123456789"
        Dim Ziffernname As String = ""

        Dim pos As Integer = aRow.ToLower.IndexOf("label")
        If pos <> -1 Then
            Dim j As Integer = pos + 5
            For j = j To aRow.Length - 1
                If aRow.Chars(j) <> " " Then Exit For
            Next
            For j = j To aRow.Length - 1
                If Not ziffern.Contains(aRow.Chars(j)) Then Exit For
                Ziffernname &= aRow.Chars(j)
            Next
        End If

        Return Ziffernname

    End Function

    ''' <summary>
    ''' Scans the current text and records label and goto rows with 1-based row numbers, which
    ''' checkLabels uses for error positions.
    ''' </summary>
    Public Function getSpsLabels() As Boolean
        mSpsLabels.Clear()
        mSpsSpruenge.Clear()
        Dim lines As String() = Me.Lines
        For i As Integer = 0 To Me.Lines.Length - 1
            Dim type As Integer = mSpsUnit.getSpsTypeM(lines(i))
            If type <> -1 Then

                If type = SpsUnit.SpsTypes.labelType Then
                    Dim settor As Integer = getSpsLabel(lines(i))
                    mSpsLabels.Add(New SprungLabel(settor, i + 1))
                ElseIf type = SpsUnit.SpsTypes.gotoType Then
                    Dim savesub As String = getSpsSprungZiel(lines(i))
                    mSpsSpruenge.Add(New SprungLabel(savesub, i + 1))
                End If

            End If
        Next

        Return True
    End Function

    ''' <summary>
    ''' Fails with the jump number when no label carries that number.
    ''' </summary>
    Public Function checkSpsSprung(ByVal aSprung As SprungLabel) As Boolean
        Dim functionReturnValue As Boolean = False
        For Each sprung As SprungLabel In mSpsLabels
            If sprung.number = aSprung.number Then
                functionReturnValue = True
            End If
        Next
        If functionReturnValue = False Then Throw New Exception(MTBJumpErr & aSprung.number)
        Return functionReturnValue
    End Function

    ''' <summary>
    ''' Fails when the number is defined as a label more than once, or when no goto targets it.
    ''' Example: labels 5 and 5 make the first one fail with MTBJumpOnce.
    ''' </summary>
    Public Function checkSpsLabel(ByVal aLabel As SprungLabel) As Boolean
        Dim functionReturnValue As Boolean = False
        Dim count As Integer = 0
        For Each sprung As SprungLabel In mSpsLabels
            If aLabel.number = sprung.number Then count += 1
        Next

        If count > 1 Then Throw New Exception(MTBJumpOnce & aLabel.number)

        For Each sprung As SprungLabel In mSpsSpruenge
            If sprung.number = aLabel.number Then
                functionReturnValue = True
                Exit For
            End If
        Next
        If functionReturnValue = False Then Throw New Exception(MTBJumpUnused & aLabel.number)
        Return True
    End Function

    ''' <summary>
    ''' Every label is checked first, then every jump. An error is placed on the row of the entry
    ''' being checked; if it happens before any entry is reached, the error goes to row -1.
    ''' </summary>
    Private Function checkLabels() As Boolean
        Dim lSprung As SprungLabel = Nothing
        Try
            Me.getSpsLabels()
            For Each lSprung In mSpsLabels
                checkSpsLabel(lSprung)
            Next

            For Each lSprung In mSpsSpruenge
                checkSpsSprung(lSprung)
            Next
        Catch ex As Exception
            If lSprung Is Nothing Then
                Me.mErrClass = New ErrClass(-1, ex.Message)
            Else
                Me.mErrClass = New ErrClass(lSprung.rownum, ex.Message)
            End If
            Me.UpdateStatus()
            Return False
        End Try
    End Function

#End Region

#Region "Key and Mouse"
    ''' <summary>
    ''' Backspace and Delete mark the row for translation. F2 and F5 commit with the
    ''' long-translation setting off or on, while F3 and F4 navigate back and forward.
    ''' </summary>
    Private Sub MakroTextBox_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If (e.KeyCode = System.Windows.Forms.Keys.Back Or e.KeyCode = System.Windows.Forms.Keys.Delete) Then
            mLastModifiedRow = Me.GetLineFromCharIndex(Me.SelectionStart)
            setDirtyFlag()
        End If

        Select Case e.KeyCode
            Case Keys.F2
                Globals.mMDIParent.mSettings.UebersetzenLang = False
                Me.Commit()
            Case Keys.F3
                Me.mMainForm.goBack()
            Case Keys.F4
                Me.mMainForm.goForward()
            Case Keys.F5
                Globals.mMDIParent.mSettings.UebersetzenLang = True
                Me.Commit()
        End Select
    End Sub

    ''' <summary>
    ''' Runs after every key, so arrow moves that leave an edited row trigger translation.
    ''' </summary>
    Private Sub EditorBase_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        Me.OnLineChanged()
    End Sub

    ''' <summary>
    ''' Typing marks the row and enables Undo; Enter runs the line-change check at once instead of
    ''' waiting for the key release.
    ''' </summary>
    Private Sub EditorBase_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        mLastModifiedRow = Me.GetLineFromCharIndex(Me.SelectionStart)
        setDirtyFlag()
        Globals.mMDIParent.UndoToolStripMenuItem.Enabled = True
        If e.KeyChar = Microsoft.VisualBasic.ChrW(13) Then
            Me.OnLineChanged()
        End If
    End Sub

    Private Sub krlTextBox_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDoubleClick
        Me.handleDoubleClick()
    End Sub

    ''' <summary>
    ''' User SPS rows open their dialog and macro rows open the macro. Any other row shows a hint
    ''' dialog until its checkbox is ticked, which is stored in DoublClickDialog.
    ''' </summary>
    Function handleDoubleClick() As Boolean
        If mMakroUnit Is Nothing Then Return True
        If Me.mCurrentRow <> -1 AndAlso Me.mCurrentRow < Me.Lines.Length Then
            Dim Lines As String() = Me.Lines
            Select Case mSpsUnit.getSpsTypeM(Lines(Me.mCurrentRow))
                Case SpsUnit.SpsTypes.users
                    Me.userSpsDialog()
                Case SpsUnit.SpsTypes.userr
                    Me.userSpsDialog()
                Case SpsUnit.SpsTypes.makroType
                    openUpMakro(Lines(Me.mCurrentRow))
                Case Else
                    If Not Globals.mMDIParent.mSettings.DoublClickDialog Then
                        Dim dlg As New DoubelClickDlg(-1)
                        dlg.ShowDialog()
                        Globals.mMDIParent.mSettings.DoublClickDialog = dlg.CheckBox1.Checked
                    End If
            End Select
        End If
        Return True
    End Function

    ''' <summary>
    ''' Parses the current row as a user SPS unit and stops with a message if that fails. On OK, a
    ''' snapshot is pushed before the row is replaced by the rebuilt short form.
    ''' </summary>
    Private Sub userSpsDialog10()
        Dim pos = Me.SelectionStart
        Dim lUserSpsUnit As UserSpsUnit83 = Nothing
        Try
            lUserSpsUnit = New UserSpsUnit83(Me.Lines(Me.mCurrentRow), Me.mMainForm, ArchivTypes.VKRC83, SpsUnit.SpsTypes.userr)
        Catch ex As Exception
            MsgBox(ex.Message)
            Return
        End Try
        Dim Dlg As New vw_user_spsDialog83(Me.mMainForm.mIoSettings.mMakroUserRIniFile83, lUserSpsUnit)

        If Dlg.ShowDialog() = Windows.Forms.DialogResult.OK Then
            mErrClass = Nothing
            Me.setDirtyFlag()
            Me.SaveUndo()
            lUserSpsUnit.createStartLineM()
            Dim newrow As String = lUserSpsUnit.getShortSpsRow
            Dim Lines As String() = Me.Lines
            ' The whole text is reassigned with the rebuilt row, then translated, and redrawn only if
            ' that succeeds.
            Lines(Me.mCurrentRow) = newrow
            Me.Lines = Lines
            Me.SelectionStart = pos
            If MakroUebersetzen() Then
                UpdateView()
            End If

        End If
    End Sub

    ''' <summary>
    ''' Rows from ArchivTypes.VKRC83 upward use the newer dialog; the rest follow the same flow with
    ''' the older unit and ini file.
    ''' </summary>
    Private Sub userSpsDialog()
        If Me.mSrcUnit.mArchivType >= ArchivTypes.VKRC83 Then
            userSpsDialog10()
            Return
        End If
        Dim pos = Me.SelectionStart
        Dim lUserSpsUnit As UserSpsUnit8 = Nothing
        Try
            lUserSpsUnit = New UserSpsUnit8(Me.Lines(Me.mCurrentRow), Me.mMainForm, ArchivTypes.VKRC8, SpsUnit.SpsTypes.userr)
        Catch ex As Exception
            MsgBox(ex.Message)
            Return
        End Try
        Dim Dlg As New vw_user_spsDialog8(Me.mMainForm.mIoSettings.mMakroUserRIniFile8, lUserSpsUnit)

        If Dlg.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            mErrClass = Nothing
            Me.setDirtyFlag()
            Me.SaveUndo()
            lUserSpsUnit.createStartLineM()
            Dim newrow As String = lUserSpsUnit.getShortSpsRow
            Dim Lines As String() = Me.Lines
            Lines(Me.mCurrentRow) = newrow
            Me.Lines = Lines
            Me.SelectionStart = pos
            If MakroUebersetzen() Then
                UpdateView()
            End If

        End If
    End Sub
#End Region

    ''' <summary>
    ''' The whole source unit is copied, so one undo step restores the complete macro.
    ''' </summary>
    Public Overrides Sub SaveUndo()
        Dim undo As SrcUnit = Me.mSrcUnit.copySrcUnit
        mUndoBuffer.LimitedPush(undo)
    End Sub

    Public Overrides Sub saveRedo()
        Dim undo As SrcUnit = Me.mSrcUnit.copySrcUnit
        mRedoBuffer.LimitedPush(undo)
    End Sub

    ''' <summary>
    ''' The current state moves to redo before the pop. mMakroUnit is rewired to the restored unit
    ''' so that getAllText and the next translation see it.
    ''' </summary>
    Public Overrides Sub LimitedUndo()
        If mUndoBuffer.Count > 0 Then
            Me.saveRedo()
            mSrcUnit = mUndoBuffer.Pop
            Me.mMakroUnit.mSrcUnit = mSrcUnit
            Me.UpdateView()
            Me.setDirtyFlag()
        End If
    End Sub

    ''' <summary>
    ''' Mirror of LimitedUndo: the current state goes to undo and the redo snapshot is restored and
    ''' rewired.
    ''' </summary>
    Public Overrides Sub LimitedRedo()
        If mRedoBuffer.Count > 0 Then
            Me.SaveUndo()
            mSrcUnit = mRedoBuffer.Pop
            Me.mMakroUnit.mSrcUnit = mSrcUnit
            Me.UpdateView()
            Me.setDirtyFlag()
        End If
    End Sub


    ''' <summary>
    ''' Point cleanup and numbering do not apply to this editor and only show a message.
    ''' </summary>
    Public Overrides Sub punkteBereinigen()
        MsgBox("Command not available here")
    End Sub

    Public Overrides Sub punkteNummerieren()
        MsgBox("Command not available here")
    End Sub
End Class
