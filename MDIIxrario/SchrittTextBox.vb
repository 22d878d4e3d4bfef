' Editor box for a step-chain macro file that turns its source-unit tree into text and parses
' edited text back into that tree. UpdateView walks the FOLD units of mSrcUnit and writes one
' short row per unit; each step unit is followed by its own rows. updateAll runs on F2, on the
' context-menu renumbering, or when the caret leaves an edited row with direct translation on. It
' removes the step units, re-creates them from the text lines, and then validates labels and
' jumps. Commit and OnLineChanged push a snapshot of mSrcUnit onto the undo buffer only when
' parsing succeeds. Errors go into mErrClass with a 1-based row, or -1 when there is no row.
Imports System.Collections.Generic
Imports System.Text
Imports System.Text.RegularExpressions

Public Class SchrittTextBox
	Inherits EditorBase


	''' <summary>
	''' Jump rows found by getSpsLabels, as SprungLabel(target number, 1-based row); checkSpsSprung
	''' needs a matching entry in mSpsLabels.
	''' </summary>
	Dim mSpsSpruenge As New ArrayList
	Dim mSpsLabels As New ArrayList
	''' <summary>
	''' Position in mSrcUnit.mSrcUnits where updateAll inserts the next parsed step unit. clearSteps
	''' resets it to the index of the first removed step unit, or 0 if there is none.
	''' </summary>
	Dim mNextSchrittIndex As Integer = 0
	''' <summary>
	''' Counts steps while UpdateView runs; each step's own number must equal this running count.
	''' </summary>
	Dim mLastStep As Integer = 0
	''' <summary>
	''' Matches a step header such as "SCHRITT 5" or "SCHRITT ?", and the "Makro Schrittkette"
	''' header; updateAll skips the latter because it contains "Makro". A bare "SCHRITT" with no
	''' number or "?" does not match.
	''' </summary>
	Dim rxSchritt As New Regex("SCHRITT\s*(\d+|\?)|Makro Schrittkette")

	Public Sub New(ByVal aMainForm As MainFormExt, ByVal aFilename As String)
		MyBase.New(aMainForm, aFilename)
		Dim MenuItemRenumSteps As New ToolStripMenuItem
		MenuItemRenumSteps.Text = "Schritte nummerieren"
		Me.ContextMenuStrip.Items.Add(MenuItemRenumSteps)
		AddHandler MenuItemRenumSteps.Click,
		Sub()
			callRenumSteps()
		End Sub
		loadSchrittFile()
	End Sub


	''' <summary>
	''' mSpsUnit is one shared formatter/parser: UpdateView and updateAll point its mSrcUnit at each
	''' row's unit in turn before using it. A load failure is stored with row -1, so UpdateView
	''' shows it in the status but does not move the caret.
	''' </summary>
	Public Function loadSchrittFile() As Boolean


		isDirty = False
		Try
			mSrcUnit = New SrcUnit(mFilename, mFilename)

			mSpsUnit = New SpsUnit(Nothing, mMainForm, mSrcUnit.mArchivType)
			mSpsUnit.mIsMakroStep = True
			mSpsUnit.mGap1 = "      "
			mMainForm.mIoSettings.mSwitchCon = mSpsUnit.getSchwitchCon(mSrcUnit.mSrcUnits)
			mSrcUnit.mEndLine = "Dateiende"
			UpdateView()
		Catch ex As Exception
			mErrClass = New ErrClass(-1, ex.Message)
			MsgBox(mFilename + vbCrLf + ex.Message)
		End Try
		UpdateStatus()
	End Function
	Public Overrides Sub Commit(Optional ByVal withSaveUndo As Boolean = True)
		Dim curs As System.Windows.Forms.Cursor = mMainForm.Cursor

		mMainForm.Cursor = Cursors.WaitCursor
		MDIParent1.mIsCommitting = True
		setDirtyFlag()
		Dim OldSrcUnit As SrcUnit = Nothing
		' Taking the snapshot only when no error is pending keeps a state that failed to parse out
		' of the undo buffer.
		If mErrClass Is Nothing Then
			OldSrcUnit = mSrcUnit.copySrcUnit
		End If
		If updateAll() Then
			If OldSrcUnit IsNot Nothing Then
				mUndoBuffer.LimitedPush(OldSrcUnit)
			End If
			UpdateView()
		End If
		MDIParent1.mIsCommitting = False
		mMainForm.Cursor = curs

	End Sub
	Public Overrides Sub OnLineChanged()
		MyBase.OnLineChanged()
		mCurrentRow = GetLineFromCharIndex(SelectionStart)
		' mLastModifiedRow is -1 until a key marks a row as edited; updateAll resets it to -1 at
		' its start, even when it fails, so after a failed parse another edit is needed before
		' reparsing.
		If mLastModifiedRow <> -1 Then
			If mMDIParent.mSettings.Direktuebersetzen Then
				Dim OldSrcUnit As SrcUnit = Nothing
				If mErrClass Is Nothing Then
					OldSrcUnit = mSrcUnit.copySrcUnit
				End If
				' Reparse only once the caret has moved off the edited row, so a half-typed row is
				' not parsed on every key.
				If mCurrentRow <> mLastModifiedRow Then
					If updateAll() Then
						If OldSrcUnit IsNot Nothing Then
							mUndoBuffer.LimitedPush(OldSrcUnit)
						End If
						UpdateView()
						mLastModifiedRow = -1
					End If
				End If
				UpdateStatus()
			End If
		End If
	End Sub
	Public Overrides Function updateParaBlocks() As Boolean
		Return True
	End Function
	''' <summary>
	''' Rebuilds the whole text from mSrcUnit. Row 1 is the first appended line, and aRowNum always
	''' holds the 1-based row the next line will get.
	''' </summary>
	Public Overrides Sub UpdateView()


		Dim p As UInt32 = BaseTextBox.GetScrollPos(Handle, SB_VERT)
		Dim curs As System.Windows.Forms.Cursor = Cursor


		Cursor = Cursors.WaitCursor
		Dim str As StringBuilder = New StringBuilder(64000)
		If mSrcUnit Is Nothing Then
			Return
		End If
		Dim aRowNum As Integer = 1
		mLastStep = 0
		For Each srcUniT As SrcUnit In mSrcUnit.mSrcUnits
			If srcUniT.mStartLine.Contains("FOLD") Then
				mSpsUnit.mSrcUnit = srcUniT
				Dim spsRow = mSpsUnit.getShortSpsRow.Trim
				' The macro header and empty rows are not shown, so they add no row.
				If (Not spsRow.ToLower.Contains("makro schrittkette")) AndAlso spsRow <> "" Then
					str.Append(spsRow + VbCrLf)
					aRowNum += 1
				End If
				If spsRow.Contains("SCHRITT") Then
					mLastStep += 1
					Dim aSchrittUnit As New SchrittUnit(srcUniT, Me, mSrcUnit.mArchivType)
					Dim StepNum As Integer = aSchrittUnit.getSchrittNo
					' Only the first mismatch is kept. For example, with steps 1, 2, 4 the third
					' step expects 3, and the error goes to row aRowNum-1, which is that step's
					' row.
					If (mLastStep <> StepNum AndAlso mErrClass Is Nothing) Then
						mErrClass = New ErrClass(aRowNum - 1, "Schritt " & mLastStep & " erwartet")
					End If
					Dim SchrittRows As List(Of String) = aSchrittUnit.getSpsRows
					For Each schrittRow As String In SchrittRows
						str.Append(schrittRow + VbCrLf)
						aRowNum += 1
					Next

				End If


			End If
		Next
		mMainForm.mIoSettings.mMaxStep = mLastStep
		Dim curselStart As Integer = SelectionStart
		SendMessage(Handle, WM_SETREDRAW, 0, New IntPtr(0))
		mIsHighlighting = True
		' TrimEnd drops the last CrLf so the box does not end with an empty line.
		mText = str.ToString.TrimEnd
		highlightAll()
		mIsHighlighting = False

		Cursor = curs

		' WM_VSCROLL takes the scroll code in the low word and the position in the high word. For
		' p = 12, wParam = SB_THUMBPOSITION + 12 * 65536.
		Dim wParam As UInt32 = SB_THUMBPOSITION + &H10000 * p

		' A static local in an instance method lives per instance, so the first call (from the
		' constructor's load) skips restoring the caret and scroll, and every later call restores
		' them.
		Static mPending As Boolean = True
		If mPending = False Then
			SelectionStart = curselStart
			If BaseTextBox.SetScrollPos(Handle, SB_VERT, p, True) <> -1 Then
				BaseTextBox.PostMessageA(Handle, WM_VSCROLL, wParam, 0&)
			End If
		End If
		SendMessage(Handle, WM_SETREDRAW, 1, New IntPtr(0))
		Me.Refresh()
		mPending = False
		UpdateStatus()
		refreshLangtexts()
		' mRowNum is 1-based; -1 and 0 leave the caret where it is.
		If (Not mErrClass Is Nothing) AndAlso mErrClass.mRowNum > 0 Then
			SelectionStart = GetFirstCharIndexFromLine(mErrClass.mRowNum - 1)
			ScrollToCaret()
		End If
	End Sub

	Public Overrides Function highlightAll() As Boolean
		Try
			initializeRtf()
			Dim kr As New StringBuilder
			If mText = "" Then
				Return False
			End If
			' The first pass with 0 yields a count that sizes the builder for the second pass,
			' which receives that count.
			Dim blksizecount As Integer = PrinterClass.highlightVkrc(mText, kr, 0)

			kr = New StringBuilder(blksizecount + 2)
			blksizecount = PrinterClass.highlightVkrc(mText, kr, blksizecount)
			mRtf += kr.ToString()

			SendMessage(Handle, WM_SETREDRAW, 0, New IntPtr(0))
			Rtf = mRtf
			' The caret starts at the beginning: Mono leaves it at the end, and UpdateView's restoring
			' it scrolled the still narrow box sideways ("IRITT 1").
			SelectionStart = 0
			SendMessage(Handle, WM_SETREDRAW, 1, New IntPtr(0))
			' RichTextBox undo is cleared because undo here works on mSrcUnit snapshots, not on
			' text edits.
			ClearUndo()
		Catch ex As Exception
			MsgBox(ex.Message)
		End Try
	End Function
	Public Overrides Function SaveAs(ByVal aFilename As String) As Boolean
		MsgBox(StrNotSave)
		Return False

	End Function

	''' <summary>
	''' Removes every top-level unit whose start line contains VST_NR and keeps the rest in order.
	''' For example, [A, S1, S2, B] becomes [A, B] with mNextSchrittIndex = 1, so updateAll's new
	''' steps land at 1, 2, ..., back in the old place.
	''' </summary>
	Private Sub clearSteps()
		Dim rx As New Regex("VST_NR")
		mNextSchrittIndex = 0
		Dim firstFound As Boolean = False
		Dim srcUnits As New List(Of SrcUnitBase)
		Dim i As Integer = 0
		For i = 0 To mSrcUnit.mSrcUnits.Count - 1
			Dim aSrcUnit As SrcUnit = mSrcUnit.mSrcUnits(i)

			If rx.IsMatch(aSrcUnit.mStartLine) Then
				If Not firstFound Then
					mNextSchrittIndex = i
					firstFound = True
				End If
			Else
				srcUnits.Add(aSrcUnit)
			End If

		Next
		mSrcUnit.mSrcUnits = srcUnits
	End Sub
	Public Overrides Function insertSpsRow(ByVal aSpsTypeIndex As SpsUnit.SpsTypes) As Boolean
		MyBase.insertSpsRow(aSpsTypeIndex)

		If aSpsTypeIndex = SpsUnit.SpsTypes.schritt Then
			renumSteps()
			' GetFirstCharIndexFromLine returns -1 for a line past the end, which skips selecting
			' the row after the inserted one.
			Dim i As Integer = GetFirstCharIndexFromLine(mLastModifiedRow + 1)
			If i <> -1 Then
				SelectionStart = i
				SelectionLength = Lines(mLastModifiedRow + 1).Length
			End If
		End If

		Return True
	End Function

	Public Overrides Function updateAll() As Boolean
		Dim curs As System.Windows.Forms.Cursor = Cursor
		Dim newSrcUnit As SrcUnit
		Cursor = Cursors.WaitCursor
		mErrClass = Nothing
		mLastModifiedRow = -1
		Dim currSchrittUnit As SchrittUnit = Nothing
		Dim RowIndex As Integer = 0
		clearSteps()
		Dim TextLines As String() = getLines()


		Try
			For RowIndex = 0 To TextLines.Length - 1
				Dim SpsRow As String = TextLines(RowIndex)
				' Each step line starts a new step unit inserted in text order. Every other line
				' must be a known row type after some step, else parsing stops with an error.
				If rxSchritt.IsMatch(SpsRow) Then
					If Not SpsRow.Contains("Makro") Then
						currSchrittUnit = New SchrittUnit(SpsRow, mMainForm, mSrcUnit.mArchivType)
						mSrcUnit.mSrcUnits.Insert(mNextSchrittIndex, currSchrittUnit.mSrcUnit)
						mNextSchrittIndex += 1
					End If
				Else

					Dim spsType As SpsUnit.SpsTypes = mSpsUnit.getSpsTypeM(SpsRow)
					If spsType = -1 Then
						Throw New Exception(FTBUnknownSps)
					End If
					If currSchrittUnit Is Nothing Then
						Throw New Exception("Sps ohne Schritt")
					End If
					' Each row becomes a child unit of the current step, which
					' mSpsUnit.handleSpsRowS then fills from the row text.
					newSrcUnit = New SrcUnit("dummy")
					newSrcUnit.mEndLine = "      ;ENDFOLD"
					newSrcUnit.mSpsType = spsType

					currSchrittUnit.mSrcUnit.mSrcUnits.Add(newSrcUnit)
					mSpsUnit.mSrcUnit = newSrcUnit
					mSpsUnit.handleSpsRowS(SpsRow)
				End If
			Next
		Catch ex As Exception

			Cursor = curs
			' RowIndex is 0-based, so +1 gives the 1-based row used by UpdateView.
			mErrClass = New ErrClass(RowIndex + 1, ex.Message)
			If mMainForm.mSaveAll Then
				mMainForm.addTab(mFilename)
			End If
			UpdateStatus()

			Return False
		End Try
		Cursor = curs
		' The label check records its own error in mErrClass; its result does not change this
		' function's True.
		checkLabels()

		Return True

	End Function

	Public Function getSchrittTabPage() As SchrittTabPage
		If TypeOf Parent Is SchrittTabPage Then
			Return CType(Parent, SchrittTabPage)
		End If
		Return Nothing
	End Function
	''' <summary>
	''' The isDirty guard adds the title's "*" only once; this dereferences getSchrittTabPage, so
	''' the box must be hosted in a SchrittTabPage.
	''' </summary>
	Public Overrides Sub setDirtyFlag()
		If isDirty = False Then
			getSchrittTabPage.Text += "*"
			isDirty = True
		End If
	End Sub
	Public Overrides Sub ClearDirtyFlag()

		If isDirty = True Then
			Dim myparent As SchrittTabPage = getSchrittTabPage()

			If myparent.Text.EndsWith("*") Then
				myparent.Text = myparent.Text.Remove(myparent.Text.Length - 1, 1)
			End If
			isDirty = False
		End If
	End Sub
	Public Delegate Sub makroTextBoxChangedEventHandler()

	Public Event makroTextBoxChanged As makroTextBoxChangedEventHandler

	''' <summary>
	''' Finds "label" case-insensitively, skips the spaces after it, and collects the digits that
	''' follow. For example, "GOTO LABEL 12 x" gives "12"; a row without "label", or with no digits
	''' after it, gives "".
	''' </summary>
	Public Function getSpsSprungZiel(ByVal aRow As String) As String
		Dim parseString As String = "0123456789"
		Dim res As String = ""
		Dim i As Integer = aRow.ToLower.IndexOf("label")
		If (i <> -1) Then
			Dim j As Integer
			For j = i + 5 To aRow.Length - 1
				If aRow.Chars(j) <> " " Then
					Exit For
				End If
			Next
			For nn = j To aRow.Length - 1
				If parseString.Contains(aRow.Chars(nn)) = False Then
					Exit For
				End If
				res += aRow.Chars(nn)
			Next
		End If
		Return res
	End Function
	''' <summary>
	''' Same parsing as getSpsSprungZiel; aRow is not changed despite ByRef.
	''' </summary>
	Public Function getSpsLabel(ByRef aRow As String) As String
		Dim parseString As String = "0123456789"
		Dim res As String = ""
		Dim i As Integer = aRow.ToLower.IndexOf("label")
		If (i <> -1) Then
			Dim j As Integer
			For j = i + 5 To aRow.Length - 1
				If aRow.Chars(j) <> " " Then
					Exit For
				End If
			Next
			For nn = j To aRow.Length - 1
				If parseString.Contains(aRow.Chars(nn)) = False Then
					Exit For
				End If
				res += aRow.Chars(nn)
			Next
		End If
		Return res
	End Function
	''' <summary>
	''' Scans the box's lines from index 1, so the first line is never checked, and stores 1-based
	''' rows (i + 1). A label or jump row with no digits makes CInt("") throw, and checkLabels then
	''' reports the error without a row.
	''' </summary>
	Public Function getSpsLabels() As Boolean
		mSpsLabels.Clear()
		mSpsSpruenge.Clear()
		Dim x As String() = Lines

		For i As Integer = 1 To Lines.Length - 1
			Dim spstyp As SpsUnit.SpsTypes = mSpsUnit.getSpsTypeM(x(i))
			If (spstyp <> -1) Then
				If (spstyp = SpsUnit.SpsTypes.labelType) Then
					mSpsLabels.Add(New SprungLabel(CInt(getSpsLabel(x(i))), i + 1))
				Else
					If (spstyp = SpsUnit.SpsTypes.gotoType) Then
						mSpsSpruenge.Add(New SprungLabel(CInt(getSpsSprungZiel(x(i))), i + 1))
					End If

				End If
			End If
		Next

		Return True
	End Function

	Public Function checkSpsSprung(ByVal aSprung As SprungLabel) As Boolean
		Dim labelfound As Boolean = False
		For Each afoundlabel As SprungLabel In mSpsLabels
			If afoundlabel.number = aSprung.number Then
				labelfound = True
			End If
		Next
		If labelfound = False Then
			Throw New Exception(MTBJumpErr & aSprung.number)
		End If
		Return True

	End Function
	''' <summary>
	''' A label number may appear only once among the labels, and at least one jump must target it;
	''' the duplicate check runs first.
	''' </summary>
	Public Function checkSpsLabel(ByVal aLabel As SprungLabel) As Boolean
        Dim labelused As Boolean = False
        Dim labelcnt As Integer = 0
		For Each foundLabel As SprungLabel In mSpsLabels
			If aLabel.number = foundLabel.number Then
				labelcnt += 1
			End If
		Next
		If labelcnt > 1 Then
			Throw New Exception(MTBJumpOnce & aLabel.number)
		End If
		For Each spruch As SprungLabel In mSpsSpruenge
			If spruch.number = aLabel.number Then
				labelused = True
				Exit For
			End If
		Next
		If labelused = False Then
			Throw New Exception(MTBJumpUnused & aLabel.number)
		End If
		Return True
	End Function
	Private Function checkLabels() As Boolean
		' Declared outside the loops so the Catch knows which entry failed; it is still Nothing if
		' getSpsLabels itself throws.
		Dim aLabel As SprungLabel = Nothing
		Try
			getSpsLabels()
			For Each aLabel In mSpsLabels
				checkSpsLabel(aLabel)
			Next
			For Each aLabel In mSpsSpruenge
				checkSpsSprung(aLabel)
			Next
		Catch ex As Exception
			If aLabel Is Nothing Then
				mErrClass = New ErrClass(-1, ex.Message)
			Else
				mErrClass = New ErrClass(aLabel.rownum, ex.Message)
			End If
			UpdateStatus()
			Return False

		End Try

	End Function


	''' <summary>
	''' Deleting marks the caret's row as edited, so OnLineChanged reparses once the caret leaves
	''' it; F2 forces a full commit.
	''' </summary>
	Private Sub EditorBase_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
		If e.KeyCode = System.Windows.Forms.Keys.Back Or e.KeyCode = System.Windows.Forms.Keys.Delete Then
			mLastModifiedRow = GetLineFromCharIndex(SelectionStart)
			setDirtyFlag()
		End If

		If e.KeyCode = System.Windows.Forms.Keys.F2 Then
			Commit()

		End If
	End Sub

	''' <summary>
	''' Every key release, arrows included, lets OnLineChanged check whether the caret left the
	''' edited row.
	''' </summary>
	Private Sub EditorBase_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyUp
		OnLineChanged()

	End Sub

	Private Sub EditorBase_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MyBase.KeyPress
		mLastModifiedRow = GetLineFromCharIndex(SelectionStart)
		setDirtyFlag()
		mMDIParent.UndoToolStripMenuItem.Enabled = True
		If e.KeyChar = Microsoft.VisualBasic.ChrW(Keys.Return) Then
			OnLineChanged()
		End If

	End Sub

	Private Sub krlTextBox_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseDoubleClick
		handleDoubleClick()
	End Sub
	''' <summary>
	''' Uses mCurrentRow as last set by OnLineChanged. On OK it snapshots undo, replaces only that
	''' row's text with the dialog's result, and reparses the whole text.
	''' </summary>
	Private Sub userSpsDialog()
		Dim lSpsUnit As UserSpsUnit8 = Nothing
		Dim oldSelStart As Integer = SelectionStart
		Try
			lSpsUnit = New UserSpsUnit8(Lines(mCurrentRow), mMainForm, mSrcUnit.mArchivType, SpsUnit.SpsTypes.users)
		Catch ex As Exception
			MsgBox(ex.Message)
			Exit Sub
		End Try
		Dim SpsUserDlg As New vw_user_spsDialog8(mMainForm.mIoSettings.mMakroUserSIniFile8, lSpsUnit)
		If SpsUserDlg.ShowDialog() = Windows.Forms.DialogResult.OK Then
			mErrClass = Nothing
			setDirtyFlag()
			Me.SaveUndo()
			lSpsUnit.createStartLineM()
			Dim spsrow = lSpsUnit.getShortSpsRow
			Dim str As String() = Lines
			str(mCurrentRow) = spsrow
			Lines = str
			SelectionStart = oldSelStart
			If updateAll() Then
				UpdateView()
			End If

		End If

	End Sub

	Private Function handleDoubleClick() As Boolean

		' mCurrentRow can be stale after the text shrinks, so out-of-range rows are ignored.
		If mCurrentRow = -1 OrElse mCurrentRow >= Lines.Length Then
			Return True
		End If
		Dim strings As String() = Lines
		Dim spstyp As Integer = mSpsUnit.getSpsTypeM(strings(mCurrentRow))
		Select Case spstyp
			Case SpsUnit.SpsTypes.users
				userSpsDialog()
			Case SpsUnit.SpsTypes.userr
				userSpsDialog()
			Case SpsUnit.SpsTypes.makroType
				openUpMakro(strings(mCurrentRow))
			Case Else
				' For other row types an information dialog is shown until its checkbox sets
				' DoublClickDialog, after which it is skipped.
				If mMDIParent.mSettings.DoublClickDialog = False Then

					Dim dlg As DoubelClickDlg = New DoubelClickDlg(-1)
					dlg.ShowDialog()
					mMDIParent.mSettings.DoublClickDialog = dlg.CheckBox1.Checked
				End If
		End Select

		Return True


	End Function

	Public Overrides Sub SaveUndo()
		Dim udPk As SrcUnit = mSrcUnit.copySrcUnit()
		mUndoBuffer.LimitedPush(udPk)
	End Sub
	Public Overrides Sub saveRedo()
		Dim udPk As SrcUnit = mSrcUnit.copySrcUnit()
		mRedoBuffer.LimitedPush(udPk)
	End Sub
	''' <summary>
	''' Moves the current tree to the redo buffer before restoring the popped one, so LimitedRedo
	''' can return to it; empty buffers make both no-ops.
	''' </summary>
	Public Overrides Sub LimitedUndo()
		If mUndoBuffer.Count <= 0 Then
			Return
		End If
		saveRedo()
		mSrcUnit = CType(mUndoBuffer.Pop(), SrcUnitBase)
		Dim udPk As SrcUnitBase = mSrcUnit
		UpdateView()
		setDirtyFlag()

	End Sub
	Public Overrides Sub LimitedRedo()
		If mRedoBuffer.Count <= 0 Then
			Return
		End If
		SaveUndo()
		mSrcUnit = CType(mRedoBuffer.Pop(), SrcUnitBase)
		Dim udPk As SrcUnitBase = mSrcUnit
		UpdateView()
		setDirtyFlag()
	End Sub
	Public Function SaveAsSchrittMakro(ByVal aFilename As String) As Boolean
		MsgBox(StrNotSave)
		Return False

	End Function
	Private Sub callRenumSteps()
		renumSteps()
		' Commit is needed after renumbering because renumSteps changes only the text, not
		' mSrcUnit.
		Commit()
	End Sub
	''' <summary>
	''' Marks every "SCHRITT" as "SCHRITT#" and "Schritt " as "Schritt#", then renumbers the marked
	''' step rows top-down. Each renumbered row and reference loses its "#", so it is not matched
	''' again. For example, with old steps 3 then 2, references to 3 become "Schritt 1 "; then
	''' "Schritt#2" becomes "Schritt 2 ", while the references already renumbered stay untouched.
	''' </summary>
	Private Sub renumSteps()
		Dim rx As New Regex("SCHRITT#\s*(\d+|\?)")
		Dim parseString As String = "0123456789?"

		Dim newText As String = Text.Replace("SCHRITT", "SCHRITT#")
		newText = newText.Replace("Schritt ", "Schritt#")
		Text = newText
		Dim Sums As Integer = 1
		Dim p As Integer = 0
		Dim matchFound As Boolean = False
		Dim str As String() = Lines
		Do
			matchFound = False
			For p = p To str.Length - 1
				If rx.IsMatch(str(p)) Then
					matchFound = True
					Exit For
				End If
			Next

			If matchFound Then
				Dim sti As String = ""
				Dim i As Integer = 0
				' Starts at index 7, past the length of "SCHRITT", and scans to the first digit or
				' "?" to read the old number.
				For i = 7 To str(p).Length - 1
					If parseString.Contains(str(p).Chars(i)) Then
						Exit For
					End If
				Next

				For s = i To str(p).Length - 1
					If parseString.Contains(str(p).Chars(s)) = False Then
						Exit For
					End If
					sti += str(p).Chars(s)
				Next
				If sti = "?" Then
					' "?" is a regex metacharacter, so it is escaped before the number is built
					' into rxcp and rxcp1.
					sti = "\?"
				End If
				Dim rxcp As New Regex("SCHRITT#\s*" + sti + "(\s|$)")
				Dim rxcp1 As New Regex("Schritt#\s*" + sti + "(\s|$)")


				If rxcp.IsMatch(str(p)) Then
					' The pattern consumes the whitespace after the number, and the replacement
					' adds one space back, so the following text keeps its spacing.
					str(p) = rxcp.Replace(str(p), "SCHRITT " + Sums.ToString + " ")
				End If


				' Every reference to the old number anywhere in the text takes the new number.
				For r As Integer = 0 To str.Length - 1
					If rxcp1.IsMatch(str(r)) Then
						str(r) = rxcp1.Replace(str(r), "Schritt " + Sums.ToString + " ")
					End If
				Next
				Sums += 1

			End If
		Loop While matchFound

		Lines = str
		mMainForm.mIoSettings.mMaxStep = Sums - 1

		' Removes the markers left on rows that were not renumbered.
		Text = Text.Replace("SCHRITT#", "SCHRITT").Replace("Schritt#", "Schritt ")

	End Sub

	Public Overrides Sub punkteBereinigen()
		MsgBox("Command not available here")
	End Sub

	Public Overrides Sub punkteNummerieren()
		MsgBox("Command not available here")
	End Sub
End Class
