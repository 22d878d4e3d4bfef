' Keeps a line-numbered motion program in an editable rich text box in step with the parsed model
' in mProgUnit. That model holds a list of program units (mMovSrcUnit) and a list of point records
' (mPosSrcUnit). updateAll re-parses the visible lines into the model, and UpdateView rebuilds the
' visible text from the model and re-highlights it, so after each commit the text is regenerated
' from the units. Copy, cut, paste, delete, insert and reverse all work on units, and they add,
' renumber or remove the point records that movement lines refer to. Undo and redo store snapshots
' of header, units and points and swap them back into the model. Copied units are kept on the MDI
' parent, so any editor of this kind can paste them.
Imports System.Text
Imports System.Text.RegularExpressions

Public Class FolgeTextBoxF
    Inherits EditorBase


    ''' <summary>
    ''' Parsed model of the file, created in the constructor before the first UpdateView.
    ''' handleDoubleClick and OnLineChanged test it for Nothing, because they can run before it
    ''' exists.
    ''' </summary>
    Public mProgUnit As ProgUnit

    ''' <summary>
    ''' Identifies movement lines: a colon, optional blanks, any number of "//", then J, L or C
    ''' followed by a space. For example "  3:J P[4] 100% FINE ;" matches through ":J ", and so does
    ''' a line commented with "//" after the colon.
    ''' </summary>
    Private rxMov As New Regex(":\s*(//)*J |:\s*(//)*L |:\s*(//)*C ")
    ''' <summary>
    ''' Matches a line that begins, after optional blanks, with six dashes. Such a line closes the
    ''' nested block opened by a movement line containing "P-SPS" (see intoProgUnit).
    ''' </summary>
    Private rxEndSps As New Regex("^\s*------")
    ''' <summary>
    ''' Letters that can start an IO reference. getTextAtPos and getNextIO use them to find the type
    ''' name before a number.
    ''' </summary>
    Const mEngIoChars As String = "ADFGIMKROUP"
    Const mGerIoChars As String = "ABEFIMKRONUPabefimn"
    Const containerlabel As String = "container"
    ''' <summary>
    ''' The active letter set. The constructor switches it to mGerIoChars only when mShowVkrc is
    ''' set.
    ''' </summary>
    Dim mIoChars As String = mEngIoChars
    ''' <summary>
    ''' insertFanucRow sets this right after its own SaveUndo. The next successful re-parse in
    ''' OnLineChanged then skips its snapshot, so one insert gives one undo entry, and the flag is
    ''' cleared there.
    ''' </summary>
    Dim mUndone As Boolean = False
    ''' <summary>
    ''' When set, the constructor uses the other letter set and long-text regex, updateAll returns
    ''' at once without parsing, and getLangtext skips its name mapping.
    ''' </summary>
    Dim mShowVkrc As Boolean = False

    ''' <summary>
    ''' Loads the file into a new ProgUnit and renders it. When the UebersetzenLang setting is on,
    ''' it also re-parses the rendered lines and renders again.
    ''' </summary>
    Sub New(ByVal aMainForm As MainFormExt, ByVal aFilename As String)
        MyBase.New(aMainForm, aFilename)

        ' Context menu entry that runs the same action as a double click on the current row.
        Dim menuItem As New ToolStripMenuItem
        menuItem.Text = MyLocals.FTBAendern
        ContextMenuStrip.Items.Add(menuItem)
        AddHandler menuItem.Click, Sub(sender As Object, e As EventArgs) handleDoubleClick()

        ' Must come before UpdateView, which reads mProgUnit.mMovSrcUnit to build the text.
        mProgUnit = New ProgUnit(aFilename, Me)
        ' Pattern of IO type names for the long-text handling in the base class; it is replaced
        ' below in mShowVkrc mode.
        mrxLangtextZeichen = New Regex("(DO|DI|M|F|AI|AO|GO|GI|MAKRO|UP)")
        If (mShowVkrc) Then
            mIoChars = mGerIoChars
            mrxLangtextZeichen = New Regex("(A|E|M|F|T|i|t|anain|ana|p|bin|binin|SPSMAKRO|UP)")
        End If
        UpdateView()
        ' A second pass through updateAll and UpdateView normalizes the text that was just loaded.
        If Globals.mMDIParent.mSettings.UebersetzenLang Then
            updateAll()
            UpdateView()
        End If
    End Sub

    ''' <summary>
    ''' Does nothing while a parse error is recorded, so text containing an error stays as typed.
    ''' Otherwise it replaces the text with the model's rendering and restores the caret and scroll
    ''' position.
    ''' </summary>
    Overrides Sub UpdateView()
        ' A Static local in an instance method is kept per editor. It is True only on the first
        ' call, so the scroll restore is skipped when the file is first displayed.
        Static doProcessMsgs As Boolean = True

        If mErrClass Is Nothing Then
            BaseTextBox.mIsHighlighting = True

            ' Scroll position and caret are read before the text is replaced, because assigning
            ' new RTF resets both.
            Dim pos As UInt32 = GetScrollPos(Handle, SB_VERT)
            Dim selStart As Integer = SelectionStart

            ' The model is the source here: getAllText renders every unit, including the line
            ' numbers kept by renumAllMain.
            mText = mProgUnit.mMovSrcUnit.getAllText()

            BaseTextBox.mIsHighlighting = True
            highlightAll()

            If Not doProcessMsgs Then
                ' WM_VSCROLL takes the scroll code in the low word and the position in the high
                ' word. Code 4 is SB_THUMBPOSITION, so for pos 10 this gives 4 + 655360 = 655364.
                Dim lngPos As UInt32 = CType(4 + 65536 * pos, UInt32)
                If SetScrollPos(Handle, SB_VERT, CType(pos, Integer), True) <> -1 Then
                    PostMessageA(Handle, CType(WM_VSCROLL, UInt32), lngPos, 0)
                End If
            End If
            ' Restores the caret as a character offset. If the regenerated text is shorter, the
            ' offset can land on a different line.
            SelectionStart = selStart
            Refresh()
            BaseTextBox.mIsHighlighting = False
            doProcessMsgs = False

            ' After the redraw, the long-text list, the status display and the cached line height
            ' are refreshed from the new text.
            refreshLangtexts()
            UpdateStatus()
            mLineHeight = getLineHeight()
        End If
    End Sub

    ''' <summary>
    ''' Builds the control's RTF from mText. initializeRtf prepares mRtf, the highlighter output is
    ''' appended, and the result is assigned with redrawing switched off. Exceptions are shown in a
    ''' message box, and the function then returns False.
    ''' </summary>
    Public Overrides Function highlightAll() As Boolean

        Try

            initializeRtf()
            Dim sb As New StringBuilder

            ' With empty text it leaves after initializeRtf without assigning Rtf, so the control
            ' keeps its old content.
            If mText = "" Then
                Exit Function
            End If
            ' First pass with capacity 0 only measures: it returns the length the highlighted
            ' output needs.
            Dim len As Integer = PrinterClass.highlightFanuc(mText, sb, 0)

            ' Second pass writes into a builder sized for the measured length plus two.
            sb = New StringBuilder(len + 2)
            len = PrinterClass.highlightFanuc(mText, sb, len)


            mRtf += sb.ToString()

            ' WM_SETREDRAW 0 and 1 suppress painting while the whole RTF is swapped, so the
            ' control repaints once instead of during the load.
            SendMessage(Handle, WM_SETREDRAW, 0, 0)
            Rtf = mRtf
            SendMessage(Handle, WM_SETREDRAW, 1, 0)

            ClearUndo() 'hier verschwinden die Errorunderlines
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Finds the IO reference under a character position. It returns the type letters and appends
    ''' the digits that follow (after an optional "[") to nummern. Because nummern is appended to,
    ''' the caller should pass it in empty. Example: in "DO[12]=ON" with the index on "1", the
    ''' result is "DO" and nummern becomes "12".
    ''' </summary>
    Public Overrides Function getTextAtPos(ByVal aCharIndex As Integer, ByRef nummern As String) As String
        Dim ioText As String = ""
        If Me.Text.Length = 0 Then
            Return True
        End If


        Dim chars As String = "[]" & mIoChars & "0123456789"
        Dim nums As String = "0123456789"
        Dim line As Integer = GetLineFromCharIndex(aCharIndex)
        Dim startPos As Integer
        ' Walks left over letters, brackets and digits to find where the reference starts. If it
        ' runs past index 0, the loop ends at -1 and the +1 below gives 0.
        For startPos = aCharIndex To 0 Step -1
            If Not chars.Contains(Me.Text(startPos)) Then Exit For
        Next
        startPos = startPos + 1

        ' Collects the run of IO letters, staying on the line of the original index.
        For startPos = startPos To Text.Length - 1
            If Not (mIoChars.Contains(Text(startPos)) And line = GetLineFromCharIndex(startPos)) Then Exit For
            ioText = ioText & Text.Chars(startPos)
        Next

        ' The letters ran to the end of the text, so no number can follow.
        If startPos > Text.Length - 1 Then Return ""
        ' Skips one opening bracket, so "DO[12]" and "DO12" both give the digits 12.
        If Text.Chars(startPos) = "[" Then startPos = startPos + 1
        For startPos = startPos To Text.Length - 1
            If Not nums.Contains(Text.Chars(startPos)) Then Exit For
            nummern = nummern & Text.Chars(startPos)
        Next
        Return ioText
    End Function

    ''' <summary>
    ''' Returns the mGerIo entry at the index where chars equals an mEngIo entry, or chars unchanged
    ''' when there is no match. It reads both arrays with the same index, so they must be parallel
    ''' and at least as long as mGerIo.
    ''' </summary>
    Private Function mapEngIoToGer(ByVal chars As String) As String
        mapEngIoToGer = chars
        For i As Integer = 0 To Globals.mGerIo.Length - 1
            If chars = Globals.mEngIo(i) Then
                mapEngIoToGer = Globals.mGerIo(i)
                Exit For
            End If
        Next
    End Function

    ''' <summary>
    ''' Reverse of mapEngIoToGer: an mGerIo entry maps to the mEngIo entry at the same index, and
    ''' unknown input comes back unchanged.
    ''' </summary>
    Private Function mapIoChars(ByVal chars As String) As String
        mapIoChars = chars
        For i As Integer = 0 To Globals.mGerIo.Length - 1
            If chars = Globals.mGerIo(i) Then
                mapIoChars = Globals.mEngIo(i)
                Exit For
            End If
        Next
    End Function

    ''' <summary>
    ''' Outside mShowVkrc mode the name is first mapped through mapEngIoToGer, so that
    ''' AllScanner.getIoType can classify it before the tree lookup.
    ''' </summary>
    Public Function getLangtext(ByVal chars As String, ByVal n As Integer) As String
        If Not mShowVkrc Then chars = mapEngIoToGer(chars)
        Dim ioType As IoTypes = AllScanner.getIoType(chars)
        Return mMainForm.mLangTexteTree.getLangtext(ioType, n, -1)
    End Function

    ''' <summary>
    ''' Marks number n of an IO type as used, so that fillCurrentLangtexts later lists its long
    ''' text. Types not named in the Select and numbers outside 0..maxIo are ignored.
    ''' </summary>
    Public Overrides Sub addToCurrentLangtextList(ByVal aLangtext As AllScanner.IoType)
        If aLangtext.n < 0 Or aLangtext.n > maxIo Then Exit Sub

        Select Case aLangtext.typ
            Case "DO"
                mLTDigitAusgaenge(aLangtext.n) = True
            Case "DI"
                mLTDigitEingaenge(aLangtext.n) = True
            Case "M"
                mLTDigitMerker(aLangtext.n) = True
            Case "F"
                mLTDigitFlags(aLangtext.n) = True
            Case "AI"
                mLTAnalogEingaenge(aLangtext.n) = True
            Case "AO"
                mLTAnalogAusgaenge(aLangtext.n) = True
            Case "GO"
                mLTBinAusgaenge(aLangtext.n) = True
            Case "GI"
                mLTBinEingaenge(aLangtext.n) = True
            Case "MAKRO"
                mLTMakros(aLangtext.n) = True
            Case "UP"
                mLTUps(aLangtext.n) = True
        End Select
    End Sub

    ''' <summary>
    ''' Reads the next IO reference in aLine from pos onward and leaves pos after it, so repeated
    ''' calls walk through one line. For "  5: DO[3]=ON" from pos 0 it returns typ "DO" and n 3,
    ''' with pos on "]". When no digits follow, n is -1; when no IO letter is found, typ stays
    ''' unset.
    ''' </summary>
    Overrides Function getNextIO(ByVal aLine As String, ByRef pos As Integer) As AllScanner.IoType
        Dim nums As String = "0123456789"
        Dim n As Integer

        ' Skips to the first IO letter; if there is none, pos ends at aLine.Length and the later
        ' loops do not run.
        For pos = pos To aLine.Length - 1
            If mIoChars.Contains(aLine(pos)) Then
                Exit For
            End If
        Next

        ' The type is the whole run of IO letters, for example "AI" or "MAKRO".
        For pos = pos To aLine.Length - 1
            If Not mIoChars.Contains(aLine(pos)) Then
                Exit For
            End If
            getNextIO.typ = getNextIO.typ & aLine(pos)
        Next

        If pos < aLine.Length Then
            If aLine(pos) = "[" Then
                pos = pos + 1
            End If
        End If

        Dim sn As String = ""
        For pos = pos To aLine.Length - 1
            If Not nums.Contains(aLine(pos)) Then Exit For
            sn = sn & aLine(pos)
        Next

        ' -1 marks a reference without a number, which addToCurrentLangtextList rejects through
        ' its range check.
        If sn <> "" Then
            n = Integer.Parse(sn)
            getNextIO.n = n
        Else
            getNextIO.n = -1
        End If
    End Function

    ''' <summary>
    ''' Builds one list entry as name, number, tab and long text, for example "DO7&lt;tab&gt;text".
    ''' The name is mapped with mapIoChars first when mProgUnit.mEnglish is False, so the Select
    ''' sees mEngIo names. Unknown names give an empty text.
    ''' </summary>
    Private Function getLangtextForList(ByVal chars As String, ByVal n As Integer) As String
        Dim s As String = chars
        Dim value As String = "kein Eintrag"
        If Not mProgUnit.mEnglish Then
            s = mapIoChars(chars)
        End If
        Select Case s
            Case "DO" : value = mMainForm.mLangTexteTree.mLTDigitAusgaenge(n)
            Case "DI" : value = mMainForm.mLangTexteTree.mLTDigitEingaenge(n)
            Case "M" : value = mMainForm.mLangTexteTree.mLTDigitMerker(n)
            Case "F" : value = mMainForm.mLangTexteTree.mLTDigitFlags(n)
            ' "i", "t" and "p" keep the "kein Eintrag" text, because there is no array for them.
            Case "i", "t"
            Case "AI" : value = mMainForm.mLangTexteTree.mLTAnalogEingaenge(n)
            Case "AO" : value = mMainForm.mLangTexteTree.mLTAnalogAusgaenge(n)
            Case "p"
            Case "GO" : value = mMainForm.mLangTexteTree.mLTBinAusgaenge(n)
            Case "GI" : value = mMainForm.mLangTexteTree.mLTBinEingaenge(n)
            Case "MAKRO" : value = mMainForm.mLangTexteTree.mLTMakros(n)
            Case "UP" : value = mMainForm.mLangTexteTree.mLTUps(n)
            Case Else
                value = ""
        End Select
        ' The returned entry uses the name as passed in, not the mapped one.
        Return chars & n & vbTab & value
    End Function

    ''' <summary>
    ''' Pads a number to three digits: 0 gives "000", 5 gives "005", 42 gives "042" and 123 gives
    ''' "123". Numbers of three or more digits are not padded.
    ''' </summary>
    Public Function itostring(ByVal i As Integer) As String
        itostring = ""
        If i = 0 Then Return "000"
        If i < 100 Then itostring = "0"
        If i < 10 Then itostring = "00"
        itostring = itostring & i
    End Function

    ''' <summary>
    ''' Adds one entry per flagged macro number, for example "MAKRO007&lt;tab&gt;text" for number 7.
    ''' The long text comes through getLangtext.
    ''' </summary>
    Overrides Sub fillLTMakros()
        Dim value As String = ""
        Dim s As String = ""
        For n As Integer = 0 To maxIo
            If mLTMakros(n) Then
                value = getLangtext("MAKRO", n)
                s = "MAKRO" & itostring(n) & vbTab & value
                mMainForm.mLangTexteList.Items.Add(s)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Refills the long-text list group by group. The k-th loop takes Globals.mEngIo(k) as the name
    ''' for the flag array it reads, so the order of that array must match this sequence of arrays.
    ''' Macros and UPs come last.
    ''' </summary>
    Private Sub fillCurrentLangtexts()
        mMainForm.mLangTexteList.Items.Clear()
        Dim n As Integer = 0
        For n = 0 To maxIo
            If mLTDigitAusgaenge(n) Then mMainForm.mLangTexteList.Items.Add(getLangtextForList(Globals.mEngIo(0), n))
        Next
        For n = 0 To maxIo
            If mLTDigitEingaenge(n) Then mMainForm.mLangTexteList.Items.Add(getLangtextForList(Globals.mEngIo(1), n))
        Next
        For n = 0 To maxIo
            If mLTDigitMerker(n) Then mMainForm.mLangTexteList.Items.Add(getLangtextForList(Globals.mEngIo(2), n))
        Next
        For n = 0 To maxIo
            If mLTDigitFlags(n) Then mMainForm.mLangTexteList.Items.Add(getLangtextForList(Globals.mEngIo(3), n))
        Next
        For n = 0 To maxIo
            If mLTAnalogEingaenge(n) Then mMainForm.mLangTexteList.Items.Add(getLangtextForList(Globals.mEngIo(4), n))
        Next
        For n = 0 To maxIo
            If mLTAnalogAusgaenge(n) Then mMainForm.mLangTexteList.Items.Add(getLangtextForList(Globals.mEngIo(5), n))
        Next
        For n = 0 To maxIo
            If mLTBinAusgaenge(n) Then mMainForm.mLangTexteList.Items.Add(getLangtextForList(Globals.mEngIo(6), n))
        Next
        For n = 0 To maxIo
            If mLTBinEingaenge(n) Then mMainForm.mLangTexteList.Items.Add(getLangtextForList(Globals.mEngIo(7), n))
        Next
        fillLTMakros()
        fillLTUps()
    End Sub

    ''' <summary>
    ''' Shows the parsed header lines of the program in the info list, replacing earlier content.
    ''' </summary>
    Private Sub fillCurrentFileInfo()
        mMainForm.mInfoList.Items.Clear()
        For Each s As String In mProgUnit.mHeader
            mMainForm.mInfoList.Items.Add(s)
        Next
    End Sub

    ''' <summary>
    ''' Refreshes both side lists when this editor becomes the current one.
    ''' </summary>
    Overrides Sub fillCurrentInfo()
        fillCurrentLangtexts()
        fillCurrentFileInfo()
    End Sub

    ''' <summary>
    ''' Tries a copy of whole units first. If copyUnits accepts the selection, deleteUnits removes
    ''' those units; otherwise the selection is treated as text and cut. Exceptions are swallowed,
    ''' and the result is always True.
    ''' </summary>
    Public Overrides Function cutUnits() As Boolean
        Try
            If copyUnits() Then
                deleteUnits()
            Else
                ' A plain text cut changes the line, so the row is marked for re-parsing when the
                ' caret leaves it.
                Cut()
                mLastModifiedRow = GetLineFromCharIndex(SelectionStart)
            End If
        Catch ex As Exception
        End Try
        Return True
    End Function

    ''' <summary>
    ''' True when no line in the range is a movement line, including an empty range where firstRow
    ''' &gt; lastRow. A selection like that is handled as plain text.
    ''' </summary>
    Private Function isOnlySps(ByVal firstRow As Integer, ByVal lastRow As Integer) As Boolean
        If firstRow <= lastRow Then
            For i As Integer = firstRow To lastRow
                If rxMov.IsMatch(Lines(i)) Then
                    Return False
                End If
            Next
        End If
        Return True
    End Function


    ''' <summary>
    ''' Copies the selected lines as units. Returns False for a partial single-line selection, so
    ''' callers fall back to text handling. Returns True with empty copy lists when no movement line
    ''' is selected. Otherwise it collects the movement units with their point records, lets the
    ''' user drop coordinates in CopyDlgF, and stores both lists on the MDI parent.
    ''' </summary>
    Overrides Function copyUnits() As Boolean
        Try
            ' The plain text copy always happens first, so the clipboard holds the selected text
            ' even when the unit copy fails.
            Copy()
            clearCopyMovs()
            Dim row As Integer = GetLineFromCharIndex(SelectionStart)
            ' With an empty selection the end offset is the character before the caret, which can
            ' lie on the line above, so it is clamped to the start row.
            Dim lastRow As Integer = GetLineFromCharIndex(SelectionStart + SelectionLength - 1)
            If lastRow < row Then lastRow = row
            If row = lastRow Then
                ' Part of one line selected: text copy only.
                If SelectionLength < Lines(row).Length And SelectionLength > 0 Then Return False
            End If

            ' No movement lines: the text copy is enough, and the copy lists stay empty after
            ' clearCopyMovs.
            If isOnlySps(row, lastRow) Then Return True

            ' Units cannot be resolved while the text does not parse.
            If mErrClass IsNot Nothing Then
                MsgBox("Objekte kopieren wegen Fehler nicht möglich")
                Return False
            End If

            Dim f As New CopyDlgF
            f.CbCoordinates.Checked = True

            Dim copyMovs As New List(Of SrcUnitBase)

            Dim copyPoints As New List(Of SrcUnitBase)
            Dim beginMov As Integer = 0
            Dim beginSps As Integer = 0
            ' Finds the first block-end line and the first movement line in the selection.
            For i As Integer = row To lastRow
                If mProgUnit.rxEndSps.IsMatch(Lines(i)) And beginSps = 0 Then beginSps = i
                If mProgUnit.rxMov.IsMatch(Lines(i)) And beginMov = 0 Then beginMov = i
            Next


            ' An end marker before the first movement means the selection starts inside a nested
            ' block. Copying then starts after that marker, because the partial block belongs to a
            ' unit outside the selection.
            If beginSps < beginMov And beginSps > 0 Then row = beginSps + 1
            Dim isUpMa As Boolean = False
            For i As Integer = row To lastRow
                Dim s As String = Lines(i)
                ' Lines inside a P-SPS block are skipped here, because the movement unit that
                ' opens the block holds them as children. The closing dash line is skipped as
                ' well, since the flag is reset only after this test.
                If Not isUpMa Then
                    f.ListBox1.Items.Add(s)
                    Dim movUnit As SrcUnitF = getMovUnit(s)
                    copyMovs.Add(movUnit)
                    If mProgUnit.rxMov.IsMatch(s) Then
                        ' This movement opens a block; the following lines up to the dash line are
                        ' its children.
                        If s.Contains("P-SPS") Then
                            isUpMa = True
                        End If
                        Dim points As String = ""
                        ' getPointNo returns the main point number and fills points with a second
                        ' number when the line has one. Both point records are copied.
                        Dim pointNo As String = mProgUnit.getPointNo(s, points)
                        Dim pointUnit As SrcUnitF = mProgUnit.getPointUnit(pointNo)
                        If pointUnit IsNot Nothing Then
                            copyPoints.Add(pointUnit)
                        End If
                        If points <> "" Then
                            pointUnit = mProgUnit.getPointUnit(points)
                            If pointUnit IsNot Nothing Then
                                copyPoints.Add(pointUnit)
                            End If
                        End If
                    End If
                End If
                If mProgUnit.rxEndSps.IsMatch(s) Then isUpMa = False
            Next
            ' The dialog only appears when at least one line was listed. Unchecking the
            ' coordinates box pastes the movements without their point records.
            If f.ListBox1.Items.Count > 0 Then
                f.ShowDialog()
                If Not f.CbCoordinates.Checked Then copyPoints.Clear()
            End If

            ' With no text selected, the plain copy above copied nothing. The clipboard text is
            ' therefore rebuilt from the units: each start line, followed by its children's start
            ' lines.
            If SelectionLength = 0 Then
                Dim str As String = ""
                For Each u As SrcUnitF In copyMovs
                    str = str & u.mStartLine & vbCrLf
                    For Each v As SrcUnitF In u.mSrcUnits
                        str = str & v.mStartLine & vbCrLf
                    Next
                Next
                Clipboard.SetText(str)
            End If

            ' Stored on the MDI parent, so pasteUnits in any editor can read them through
            ' getCopyMovs.
            setCopyMovs(copyMovs, copyPoints)
            Return True
        Catch ex As Exception
            MsgBox(ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Rewrites the clipboard text so that each statement ends on one line. A line not ending in
    ''' ";" absorbs the text after the first colon of each following line until one ends in ";". For
    ''' example "  3: IF R[1]=1" followed by "    :  JMP LBL[2] ;" becomes "3: IF R[1]=1 JMP LBL[2]
    ''' ;".
    ''' </summary>
    Private Sub prepareClipboard()
        Dim clpList As New List(Of String)
        Dim st As String
        Dim clp As String = Clipboard.GetText
        Dim arow() As String = clp.Split(vbCr)
        For i As Integer = 0 To arow.Length - 1
            st = arow(i).Trim
            ' The loop index is advanced inside, so the absorbed lines are not added again as
            ' entries of their own.
            While Not st.EndsWith(";") And i < arow.Length - 1
                i = i + 1
                Dim progZeile As Object = arow(i)
                Dim ipos As Integer = progZeile.IndexOf(":")
                If ipos > 0 Then
                    Dim rest As String = progZeile.Substring(ipos + 1)
                    st = st.TrimEnd + " " + rest.Trim()
                End If
            End While
            clpList.Add(st)
        Next
        clp = ""
        For Each s As String In clpList
            clp = clp & s & vbCrLf
        Next
        Clipboard.SetText(clp)
    End Sub
    ''' <summary>
    ''' Decides from the current row whether new position data goes after existing data.
    ''' beforMovExist also counts the current row itself.
    ''' </summary>
    Private Function mustAppendDat() As Boolean
        Dim beforMovExist As Boolean = False
        Dim aktLineIsMov As Boolean = rxMov.IsMatch(Lines(mCurrentRow))

        ' Scans from the first line down to the current row for any movement line.
        For i As Integer = 0 To mCurrentRow
            If rxMov.IsMatch(Lines(i)) Then
                beforMovExist = True
            End If
        Next
        ' With InsertUnits the answer is True only when the current row is not a movement line and
        ' a movement exists above it. Without InsertUnits, either condition is enough.
        If MDIParent1.mSettings.InsertUnits Then

            If aktLineIsMov Then
                Return False
            ElseIf beforMovExist Then
                Return True
            End If
            Return False
        End If
        If aktLineIsMov Then
            Return True
        ElseIf beforMovExist Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Pastes the units stored by copyUnits at the caret: the movements get fresh point numbers and
    ''' go into mMovSrcUnit, and the copied point records are renumbered and appended to
    ''' mPosSrcUnit. Without stored units, or when the user picks text in PasteMovOrTextDlg, it
    ''' pastes the clipboard as text instead.
    ''' </summary>
    Overrides Function pasteUnits() As Boolean
        mLastModifiedRow = GetLineFromCharIndex(SelectionStart)
        setDirtyFlag()

        Dim copyPoints As List(Of SrcUnitBase) = Nothing
        Dim copyMovs As New List(Of SrcUnitBase)
        copyMovs = getCopyMovs(copyPoints)

        ' Nothing copied as units: the clipboard is joined by prepareClipboard and pasted as text.
        If copyMovs.Count = 0 Then
            prepareClipboard()
            MyBase.Paste()
            Exit Function
        ElseIf copyMovs.Count > 0 Then
            ' Both units and text are available. No pastes text and discards the stored units; any
            ' answer other than Yes or No cancels the paste.
            If Clipboard.ContainsText Then
                Dim dlg As New PasteMovOrTextDlg
                Dim result = dlg.ShowDialog()
                If result = Windows.Forms.DialogResult.No Then
                    Globals.clearCopyMovs()
                    prepareClipboard()
                    MyBase.Paste()
                    Return True
                ElseIf result <> Windows.Forms.DialogResult.Yes Then
                    Return False
                End If
            End If
        End If

        ' Unit positions come from the parsed model, which is not valid while an error is
        ' recorded.
        If mErrClass IsNot Nothing Then
            MsgBox(MyLocals.FTBPasteNoErr)
            Return False
        End If
        SaveUndo()

        Dim row As Integer = GetLineFromCharIndex(SelectionStart)

        ' A selection of whole lines is replaced: its units are deleted first, and the row moves
        ' up by one so the paste lands where the selection was.
        If SelectionLength > 0 Then
            Dim lastRow As Integer = GetLineFromCharIndex(SelectionStart + SelectionLength - 1)
            If row = lastRow Then
                If SelectionLength >= Lines(row).Length Then
                    deleteUnits()
                    row = row - 1
                End If
            Else
                deleteUnits()
                row = row - 1
            End If
        End If


        Dim emptyRow As Boolean = False
        Dim beginMov As Boolean = False
        ' Returns the number of the nearest numbered line at or above the row, for example "12"
        ' for a row under "  12:". It also reports whether the row is empty.
        Dim num As String = getCurMovNum(row, emptyRow, beginMov)   'hole aktuelle Movement Nummer

        'kopiere Punkte und Bewegungen an neuer Stelle
        Dim copyPoints2 As New List(Of SrcUnitBase)
        Dim newMovs As New List(Of SrcUnitBase)
        ' New point numbers start at the first free one. A circular move (rxMovC) takes two
        ' consecutive numbers. Example with 20 free: linear, circular, linear get 20, 21/22 and
        ' 23, and nextFreePoint ends at 24.
        Dim nextFreePoint As Integer = mProgUnit.getNextFreePoint
        Dim j As Integer = nextFreePoint

        For Each su As SrcUnitBase In copyMovs
            Dim newMov As SrcUnitF = CType(su.copySrcUnit, SrcUnitF)
            If mProgUnit.rxMov.IsMatch(newMov.mStartLine) Then
                ' The line of a circular movement gets both point numbers; other movement lines
                ' get a single number, passed with -1 as the second.
                If mProgUnit.rxMovC.IsMatch(newMov.mStartLine) Then
                    mProgUnit.setPointNo(newMov.mStartLine, nextFreePoint, nextFreePoint + 1)
                    nextFreePoint = nextFreePoint + 2
                Else
                    mProgUnit.setPointNo(newMov.mStartLine, nextFreePoint, -1)
                    nextFreePoint = nextFreePoint + 1
                End If
            End If
            newMovs.Add(newMov)
        Next

        ' Copied point records are renumbered from the same start value in list order. This only
        ' matches the movement numbering when copyMovs and copyPoints list the points in the same
        ' order. Nothing entries are kept as placeholders.
        For Each su As SrcUnitBase In copyPoints
            If su IsNot Nothing Then
                Dim dat As SrcUnitF = CType(su.copySrcUnit, SrcUnitF)
                mProgUnit.setPointNo(dat.mStartLine, j, -1)
                j = j + 1
                copyPoints2.Add(dat)
            Else
                copyPoints2.Add(Nothing)
            End If
        Next

        ' When more records than point numbers were handed out, or fewer, the two lists disagree
        ' and the user is warned.
        If j <> nextFreePoint Then
            MsgBox("Achtung: Anzahl Bewegungen und Koordinaten passen nicht zusammen")
        End If
        ' numx is the index used by InsertRange. Inserting at index n places the units after the
        ' unit numbered n, because numbering is 1-based. With no numbered line found, they go
        ' after the first unit.
        Dim numx As Integer = 1
        If num <> "" Then numx = CInt(num)
        ' With the InsertUnits setting on a non-empty row, the units go before the current unit
        ' instead of after it.
        If emptyRow = False And MDIParent1.mSettings.InsertUnits Then
            numx = numx - 1

        End If
        mProgUnit.mMovSrcUnit.mSrcUnits.InsertRange(numx, newMovs)

        ' Point records are appended at the end of the point list, whatever their numbers.
        mProgUnit.mPosSrcUnit.mSrcUnits.AddRange(copyPoints2)

        ' setFrameNumRows and renumAllMain renumber the program before UpdateView renders it, so
        ' the line numbers match the new unit positions again.
        mProgUnit.setFrameNumRows()
        mProgUnit.renumAllMain()
        UpdateView()
        mDatListCtrl.updateView()
    End Function

    ''' <summary>
    ''' Returns the copy lists stored on the MDI parent by setCopyMovs, with the points through the
    ''' ByRef argument.
    ''' </summary>
    Public Function getCopyMovs(ByRef copyPoints As List(Of SrcUnitBase)) As List(Of SrcUnitBase)
        copyPoints = Globals.mMDIParent._CopyPointsF
        Return Globals.mMDIParent.mCopyMovsF
    End Function

    ''' <summary>
    ''' Handles Delete or Backspace without a selection. Only a movement line shorter than 15
    ''' characters is deleted as a unit; any other case returns the default False, so the key acts
    ''' on the text.
    ''' </summary>
    Overrides Function deleteUnit() As Boolean
        If SelectionLength > 0 Then
            Return deleteUnits()
        ElseIf mCurrentRow = -1 Then
            Return False
        ElseIf mCurrentRow < Lines.Length Then
            Dim s As String = Lines(mCurrentRow)
            If rxMov.IsMatch(s) AndAlso s.Length < 15 Then 'falls in Motion PTP außerhalb SPS
                Return deleteUnits()
            End If
        End If

    End Function

    ''' <summary>
    ''' Deletes the selected lines. A partial single-line selection returns False for a normal text
    ''' edit. Plain text, or any text while a parse error is recorded, is removed directly and
    ''' re-parsed by Commit. A single movement line under the caret loses its unit and points. For a
    ''' larger range, it removes the points of every movement line, then the units of the selected
    ''' numbered lines.
    ''' </summary>
    Overrides Function deleteUnits() As Boolean
        Dim row As Integer = GetLineFromCharIndex(SelectionStart)
        Dim lastRow As Integer = GetLineFromCharIndex(SelectionStart + SelectionLength - 1)
        ' An empty selection ends one character before the caret, which can lie on the line above,
        ' so the range is clamped to one row.
        If lastRow < row Then lastRow = row

        setDirtyFlag()

        Dim selStart As Integer = SelectionStart
        If row = lastRow AndAlso (SelectionLength > 0 And SelectionLength < Lines(row).Length) Then
            mLastModifiedRow = row
            Return False

        ElseIf isOnlySps(row, lastRow) Or mErrClass IsNot Nothing Then
            ' Commit snapshots the model before re-parsing, so undo returns to the state before
            ' this deletion.
            Me.Text = Me.Text.Remove(SelectionStart, SelectionLength)
            Commit()
            SelectionStart = selStart
            Return True
        ElseIf SelectionLength = 0 AndAlso mProgUnit.rxMov.IsMatch(Lines(row)) Then
            SaveUndo()
            Dim prevPoint As String = ""
            Dim pointNo As String = mProgUnit.getPointNo(Lines(row), prevPoint)
            Dim pointUnit As SrcUnitF = mProgUnit.getPointUnit(pointNo)
            If pointUnit IsNot Nothing Then
                mProgUnit.mPosSrcUnit.mSrcUnits.Remove(pointUnit)
            End If
            If prevPoint <> "" Then
                pointUnit = mProgUnit.getPointUnit(prevPoint)
                If pointUnit IsNot Nothing Then
                    mProgUnit.mPosSrcUnit.mSrcUnits.Remove(pointUnit)
                End If
            End If
            Dim movUnit As SrcUnitF = getMovUnit(Lines(row))
            mProgUnit.mMovSrcUnit.mSrcUnits.Remove(movUnit)
            mProgUnit.setFrameNumRows()
            mProgUnit.renumAllMain()
            UpdateView()
            mDatListCtrl.updateView()
            Return True
        End If

        ' A range delete first removes the point records of all selected movement lines, while the
        ' lines still show their point numbers.
        SaveUndo()
        For i As Integer = row To lastRow
            If mProgUnit.rxMov.IsMatch(Lines(i)) Then
                removePoints(Lines(i))
            End If
        Next

        ' Same start adjustment as in copyUnits: a selection that begins inside a P-SPS block
        ' starts after its closing dash line.
        Dim beginMov As Integer = 0, beginSps As Integer = 0
        For i As Integer = row To lastRow
            If mProgUnit.rxEndSps.IsMatch(Lines(i)) And beginSps = 0 Then beginSps = i
            If mProgUnit.rxMov.IsMatch(Lines(i)) And beginMov = 0 Then beginMov = i
        Next

        ' Lines after the block end are removed; the partial block above stays with its opening
        ' movement.
        If beginSps < beginMov And beginSps > 0 Then row = beginSps + 1

        Dim isMov As Object

        ' Runs from the bottom up. getMovUnit finds a unit by its line number used as a list
        ' index, and removing higher indices first leaves the lower ones valid.
        For i As Integer = lastRow To row Step -1
            Dim s As String = Lines(i)
            ' Lines whose first colon is before index 5 (numbered rows such as "  12:", and lines
            ' without a colon) are removed as units. Lines with the colon further right are not.
            If s.IndexOf(":") < 5 Then
                isMov = False
            Else
                isMov = True
            End If
            If isMov = False Then
                Dim movUnit As SrcUnitF = getMovUnit(s)
                mProgUnit.mMovSrcUnit.mSrcUnits.Remove(movUnit)
            End If
        Next
        ' Renumbers and redraws, then puts the caret back at the old offset.
        mProgUnit.setFrameNumRows()
        mProgUnit.renumAllMain()
        UpdateView()
        mDatListCtrl.updateView()
        SelectionStart = selStart
        Return True
    End Function

    ''' <summary>
    ''' Empties the stored copy lists in place, so any reference to these lists sees them empty.
    ''' </summary>
    Sub clearCopyMovs()
        Globals.mMDIParent.mCopyMovsF.Clear()
        Globals.mMDIParent._CopyPointsF.Clear()
    End Sub

    ''' <summary>
    ''' Stores the lists on the parent reached through mMainForm.MdiParent, while getCopyMovs reads
    ''' Globals.mMDIParent. Pasting finds them only when both refer to the same form.
    ''' </summary>
    Sub setCopyMovs(ByVal copyMovs As List(Of SrcUnitBase), ByVal copyPoints As List(Of SrcUnitBase))
        CType(mMainForm.MdiParent, MDIParent1).mCopyMovsF = copyMovs
        CType(mMainForm.MdiParent, MDIParent1)._CopyPointsF = copyPoints
    End Sub

    Private Sub TextBox_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDoubleClick

        handleDoubleClick()

    End Sub

    ''' <summary>
    ''' Replaces the current row's text through SelectedText, so only that row changes and the line
    ''' break stays. The caret ends at the start of the row. Nothing is re-parsed here.
    ''' </summary>
    Private Sub replaceCurRow(ByVal aRow As String)
        Dim nIndex = GetFirstCharIndexFromLine(mCurrentRow)
        SelectionLength = 0
        SelectionStart = nIndex
        ' Selects the row without its line break, so the replacement cannot join it with the next
        ' line.
        SelectionLength = Lines(mCurrentRow).Length

        MyBase.Select()
        Me.SelectedText = aRow
        SelectionLength = 0
        SelectionStart = nIndex
    End Sub

    ''' <summary>
    ''' Opens the program called on the line. The word after "CALL " up to the next blank is taken
    ''' as a file name with ".ls" appended, so "  4: CALL UP123 ;" opens "UP123.ls". Nothing happens
    ''' when "CALL" is missing or is the first character.
    ''' </summary>
    Public Overrides Sub openUpMakro(ByVal aLine As String)
        Dim filename As String = ""
        ' Start index of the name: the position of "CALL" plus four letters and one blank.
        Dim i As Integer = aLine.IndexOf("CALL")
        If i > 0 Then
            i = i + 5
            For i = i To aLine.Length - 1
                If aLine(i) = " " Then Exit For
                filename = filename & aLine(i)
            Next
            filename = filename & ".ls"
            Dim path As String = mMainForm.mUnzippedPath
            ' An "ENGLISH" subfolder of the unpacked directory is searched instead of the
            ' directory itself when it exists.
            If IO.Directory.Exists(mMainForm.mUnzippedPath & "\ENGLISH") Then
                path = IO.Path.Combine(path, "ENGLISH")
            End If
            path = IO.Path.Combine(path, filename)
            If IO.File.Exists(path) Then
                mMainForm.addTab(path)
            Else
                MsgBox("Not existing: " & filename)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Runs the edit action for the row under the caret. The row type from mProgUnit.getRowType
    ''' decides: types 0 and 1 open the movement dialog, and type 11 opens the user dialog for
    ''' "VW_USER" calls. Separately, a CALL UP or CALL MAKRO line opens the called program in a new
    ''' tab.
    ''' </summary>
    Function handleDoubleClick() As Boolean
        If mProgUnit Is Nothing Then
            Return True
        End If
        If mCurrentRow = -1 Then
            Return False
        End If
        Dim iRowType As Integer = mProgUnit.getRowType(Lines(mCurrentRow))
        Dim aLine As String = ""
        aLine = Lines(mCurrentRow)
        Select Case iRowType
            Case 0
                movDialog(Lines(mCurrentRow))

            Case 1
                movDialog(Lines(mCurrentRow))

            ' After the dialog is confirmed, the edited line replaces the row and marks the file
            ' changed. It is parsed when the caret leaves the row.
            Case 11
                If aLine.Contains("VW_USER") Then
                    If userSpsDialog(aLine) Then
                        replaceCurRow(aLine)
                        setDirtyFlag()
                    End If
                End If
        End Select
        ' This check runs after the row-type dispatch, so a row can first get a dialog and then
        ' also open a call.
        If Lines(mCurrentRow).Contains("CALL UP") Then
            openUpMakro(Lines(mCurrentRow))
        ElseIf Lines(mCurrentRow).Contains("CALL MAKRO") Then
            openUpMakro(Lines(mCurrentRow))
        End If

    End Function

    ''' <summary>
    ''' Inserts a new program row built by insertFanucRow, with an end-marker line after it. When
    ''' the row refers to a point ("P["), it also creates a point record: a copy of the nearest
    ''' point above, or else the next one below, or else the default point. The record is numbered
    ''' with the next free number, and the row is set to refer to it.
    ''' </summary>
    Private Sub insertMovRow(ByVal arow As String)
        Dim rowNumberCurrentMov As Integer = 0
        ' Looks for the point of the nearest movement line above the modified row. With
        ' mLastModifiedRow at 0 the start is -1, so nothing is found.
        Dim oldprevPoint As String = getPrevPoint(mLastModifiedRow - 1)
        If arow.Contains(" P[") Then
            If oldprevPoint = "" Then
                oldprevPoint = getNextPoint(mLastModifiedRow)
            End If

            ' The next free number goes to the new point. For a circular move, the following
            ' number (j) is used as well.
            Dim nextFreePoint As Integer = mProgUnit.getNextFreePoint
            Dim j As Integer = nextFreePoint + 1
            Dim p As SrcUnitF
            ' No neighboring point exists, so the new point starts from mProgUnit.getDefaultPoint.
            If oldprevPoint = "" Then
                p = mProgUnit.getDefaultPoint
            Else
                Dim aTempP As SrcUnitF = mProgUnit.getPointUnit(oldprevPoint)
                If aTempP IsNot Nothing Then
                    p = CType(aTempP.copySrcUnit, SrcUnitF)
                    Dim pointnum = Integer.Parse(oldprevPoint)

                Else
                    p = mProgUnit.getDefaultPoint()
                End If
            End If
            mProgUnit.setPointNo(p.mStartLine, nextFreePoint, -1)
            mProgUnit.mPosSrcUnit.mSrcUnits.Add(p)

            ' A circular move needs a second record. Both records are added, and the row gets both
            ' numbers, nextFreePoint and j.
            If mProgUnit.rxMovC.IsMatch(arow) Then
                Dim p2 As SrcUnitF = CType(p.copySrcUnit, SrcUnitF)
                mProgUnit.setPointNo(p.mStartLine, j, -1)
                mProgUnit.mPosSrcUnit.mSrcUnits.Add(p2)
                mProgUnit.setPointNo(arow, nextFreePoint, j)
            Else
                mProgUnit.setPointNo(arow, nextFreePoint, -1)
            End If
        End If
        ' arow already ends with a line break, so this adds a separate "------" line that rxEndSps
        ' matches.
        arow = arow & "   ------  ;" & vbCrLf

        ' A row at the very end of the text is simply appended, with a line break added first when
        ' the last line is not empty.
        If mLastModifiedRow + 1 < Lines.Length Then
            ' Without InsertUnits, the row goes before the next line that does not start with five
            ' blanks, so it does not split an indented block. With no such line, it is appended.
            If Not MDIParent1.mSettings.InsertUnits Then
                Dim nextMovRowNum As Integer = getNextMovRowNum(mLastModifiedRow)
                If nextMovRowNum = -1 Then
                    If Lines(Lines.Length - 1) = "" Then
                        Text = Text & arow
                    Else
                        Text = Text & vbCrLf & arow
                    End If

                Else
                    mLastModifiedRow = nextMovRowNum - 1
                    Me.Text = Me.Text.Insert(GetFirstCharIndexFromLine(nextMovRowNum), arow)
                End If

            Else
                ' With InsertUnits, the row goes before the nearest line at or above the modified
                ' row that does not start with five blanks. It therefore takes the place of the
                ' current unit.
                rowNumberCurrentMov = getPrevMovRowNum(mLastModifiedRow)
                mLastModifiedRow = rowNumberCurrentMov - 1
                Me.Text = Me.Text.Insert(GetFirstCharIndexFromLine(rowNumberCurrentMov), arow)
            End If
        Else
            If Lines(Lines.Length - 1) = "" Then
                Text = Text & arow
            Else
                Text = Text & vbCrLf & arow
            End If
        End If
        mProgUnit.setFrameNumRows()
    End Sub

    ''' <summary>
    ''' Inserts a statement line with the given text at the caret, then re-parses. It then selects
    ''' the inserted line and restores the scroll position. Movement statements go through
    ''' insertMovRow so that they get a point record.
    ''' </summary>
    Sub insertFanucRow(ByVal spsText As String)
        Dim pos As Integer = GetScrollPos(Handle, SB_VERT)
        If mErrClass IsNot Nothing Then
            MsgBox("Funktion nur möglich wenn Bereit")
            Exit Sub
        End If

        ' When mFanucTyp2 is set on the main form, the empty "CALL VW_USER(...)" call is replaced
        ' by one with nine named parameters that default to 1.
        If mMainForm.mFanucTyp2 AndAlso spsText = "CALL VW_USER(,,,,,,,,)" Then
            spsText = "CALL VW_USER(""NA""=1,""NA""=1,""NA""=1,""NA""=1,""NA""=1,""NA""=1,""NA""=1,""NA""=1,""NA""=1)"
        End If

        ' The flag keeps OnLineChanged from pushing a second undo entry for this insert.
        mUndone = True
        SaveUndo()
        mLastModifiedRow = GetLineFromCharIndex(SelectionStart)

        ' The number "1" is a placeholder; the parse and rendering renumber it.
        Dim arow As String = "  1: " + spsText + "  ;" & vbCrLf

        ' rxMov matches only movement statements, so other statements are inserted directly below.
        If rxMov.IsMatch(arow) Then
            insertMovRow(arow)

        Else
            ' Without InsertUnits the line goes below the caret row; with it, the row index is
            ' lowered by one, so the line goes in at the caret row, above the current line.
            If Not MDIParent1.mSettings.InsertUnits Then
                If mLastModifiedRow + 1 < Lines.Length Then
                    Me.Text = Me.Text.Insert(GetFirstCharIndexFromLine(mLastModifiedRow + 1), arow)
                Else
                    If Lines(Lines.Length - 1) = "" Then
                        Text = Text & arow
                    Else
                        Text = Text & vbCrLf & arow
                    End If
                End If
            Else
                mLastModifiedRow -= 1
                If mLastModifiedRow < Lines.Length Then
                    Me.Text = Me.Text.Insert(GetFirstCharIndexFromLine(mLastModifiedRow + 1), arow)
                Else
                    If Lines(Lines.Length - 1) = "" Then
                        Text = Text & arow
                    Else
                        Text = Text & vbCrLf & arow
                    End If
                End If
            End If
        End If

        setDirtyFlag()
        ' Re-parses at once; if that fails, the error is kept and the text is not regenerated.
        If updateAll() Then
            UpdateView()
            mDatListCtrl.updateView()
        End If

        ' mLastModifiedRow + 1 is the inserted line in both placements. GetFirstCharIndexFromLine
        ' returns -1 when that line does not exist.
        Dim i As Integer = GetFirstCharIndexFromLine(mLastModifiedRow + 1)
        If i <> -1 Then
            SelectionStart = i
            SelectionLength = Lines(mLastModifiedRow + 1).Length
        End If
        If SetScrollPos(Handle, SB_VERT, pos, True) <> -1 Then
            ' The Long literal keeps 65536 * pos from overflowing Integer for large positions
            ' before the conversion to UInt32.
            PostMessageA(Handle, CType(WM_VSCROLL, UInt32), CType(4 + 65536L * pos, UInt32), 0)
        End If

    End Sub

    ''' <summary>
    ''' Inserts the start lines of the children of aSrcUnit below the current row, as text. It then
    ''' snapshots for undo, re-parses, selects the first inserted line and restores the scroll
    ''' position. Exceptions are shown in a message box.
    ''' </summary>
    Public Sub insertSpsBst(ByVal aSrcUnit As SrcUnit)
        Dim pos As Integer = GetScrollPos(Handle, SB_VERT)
        Try

            Dim alines() As String = Lines
            Dim row As Integer = mCurrentRow
            Dim now As Integer
            For now = row To 0 Step -1
                If alines(now).Trim <> "" Then
                    Exit For
                End If
            Next
            Dim spsText = ""
            ' Each child's start line becomes one line of the inserted text, in list order.
            For Each sp As SrcUnit In aSrcUnit.mSrcUnits
                spsText = spsText & sp.mStartLine + vbCrLf
            Next
            ' When the current row is the last line, the text is appended instead, with a line
            ' break first unless the last line is empty.
            If mCurrentRow + 1 < Lines.Length Then
                Text = Text.Insert(GetFirstCharIndexFromLine(mCurrentRow + 1), spsText)

            Else
                If Lines(Lines.Length - 1) = "" Then
                    Text = Text + spsText
                Else
                    Text = Text + vbCrLf + spsText
                End If
            End If
            Me.Update()
            Dim newRow As Integer = mCurrentRow + 1
            SaveUndo()

            ' The view is rebuilt only when the re-parse succeeds; otherwise the inserted text
            ' stays as typed, with the error recorded.
            If updateAll() Then
                UpdateView()
            End If
            ' newRow is the first inserted line, one below the row that had the caret.
            Dim i As Integer = GetFirstCharIndexFromLine(newRow)
            If i <> -1 Then
                SelectionStart = i
                SelectionLength = Lines(newRow).Length
            End If

            mDatListCtrl.updateView()
            setDirtyFlag()
            If SetScrollPos(Handle, SB_VERT, pos, True) <> -1 Then
                PostMessageA(Handle, CType(WM_VSCROLL, UInt32), CType(4 + 65536L * pos, UInt32), 0)
            End If
            MyBase.Select()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Opens MovEditDlgF for the line. On OK it rebuilds the line from the dialog fields as "
    ''' number type Ppoint speed fine/cnt options  ;" and replaces the current row. It always
    ''' returns False.
    ''' </summary>
    Private Function movDialog(ByVal aLine As String) As Boolean
        Dim movEditD As New MovEditDlgF(aLine)
        If movEditD.ShowDialog = Windows.Forms.DialogResult.OK Then
            ' CoPoint is placed right after "P" with no blank, so its text must carry its own
            ' bracket form.
            aLine = " " + movEditD.LbNo.Text + " " + movEditD.CoMovType.Text + " P" + movEditD.CoPoint.Text + " " + _
               movEditD.CoSpeed.Text + " " + movEditD.CoFineCnt.Text + movEditD.TbOptions.Text + "  ;"
            replaceCurRow(aLine)
            setDirtyFlag()
        End If
        Return False
    End Function

    ''' <summary>
    ''' Lets the user edit a user call line in UserSpsDlgF and returns the new line through aLine.
    ''' Returns True only on OK, after an undo snapshot.
    ''' </summary>
    Private Function userSpsDialog(ByRef aLine As String) As Boolean
        ' Without a configured user ini file, the user is asked whether to choose one. The dialog
        ' opens either way.
        If mMainForm.mIoSettings.mUserIniFileF Is Nothing Then
            Dim result As Integer = MsgBox(MyLocals.FTBNoUserEdit1 + vbCrLf + MyLocals.FTBNoUserEdit2, MsgBoxStyle.YesNo)
            If result = vbYes Then
                mMainForm.selectUserIniFileF()
            End If
        End If
        Dim userSpsDlg As New UserSpsDlgF(mMainForm, aLine)
        If userSpsDlg.ShowDialog = Windows.Forms.DialogResult.OK Then
            SaveUndo()
            aLine = userSpsDlg.mLine
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Places one parsed line into the model and tracks whether a nested block is open. isMain is
    ''' True outside a block. A movement containing "P-SPS" opens a block, and the lines after it
    ''' become its children up to the dash line, which is added as the last child and closes the
    ''' block. A movement inside an open block, or a dash line outside one, raises the error that
    ''' updateAll reports.
    ''' </summary>
    Private Sub intoProgUnit(ByVal aLine As String, ByRef isMain As Boolean, ByRef iMain As Integer, ByRef iSub As Integer)
        ' Static, so the open block survives between calls and between updateAll runs of this
        ' editor.
        Static currentSps As SrcUnitF = Nothing
        ' Every movement line counts as a main line, including the one that opens a block.
        If rxMov.IsMatch(aLine) Then
            If Not isMain Then Throw New Exception(MyLocals.FTBFNoEnd)
            iMain = iMain + 1
            ' The block-opening unit is added directly to mSrcUnits rather than through
            ' addSrcUnit, and it is kept as the parent for the following lines.
            If aLine.Contains("P-SPS") Then
                isMain = False
                iSub = 1
                currentSps = New SrcUnitF(aLine)
                mProgUnit.mMovSrcUnit.mSrcUnits.Add(currentSps)
            Else
                mProgUnit.mMovSrcUnit.addSrcUnit(New SrcUnitF(aLine))
            End If
        ElseIf rxEndSps.IsMatch(aLine) Then
            ' The closing line is stored as a child of the open block; iSub is reset and main-line
            ' counting continues.
            If isMain Then Throw New Exception(MyLocals.FTBFNoSps)
            currentSps.mSrcUnits.Add(New SrcUnitF(aLine))
            iSub = -1
            isMain = True
        ElseIf isMain Then
            iMain = iMain + 1
            mProgUnit.mMovSrcUnit.addSrcUnit(New SrcUnitF(aLine))
        ElseIf currentSps IsNot Nothing Then
            iSub = iSub + 1
            currentSps.addSrcUnit(New SrcUnitF(aLine))
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the unit list from the visible lines. It clears the units, labels and IF counters;
    ''' sends each non-blank line to handleRow and then to intoProgUnit; and checks that IF-THEN and
    ''' ENDIF balance. Point records in mPosSrcUnit are left as they are. Returns False after
    ''' recording the error in mErrClass.
    ''' </summary>
    Public Overrides Function updateAll() As Boolean
        Dim isMain As Boolean = True
        Dim iMain As Integer = 1
        Dim iSub As Integer = -1
        ' In mShowVkrc mode nothing is parsed and success is reported.
        If mShowVkrc Then
            Return True
        End If
        ' Clearing the error first lets a successful run re-enable UpdateView, SaveUndo and unit
        ' operations.
        mErrClass = Nothing
        mProgUnit.mRowNum = 0
        mProgUnit.mIfThenCount = 0
        Dim i As Integer = 0
        mProgUnit.mMovSrcUnit.mSrcUnits.Clear()
        mProgUnit.mLabels.Clear()
        mProgUnit.mSpsLabels.Clear()
        Dim alines() As String = Lines
        Try
            For i = 0 To alines.Length - 1
                Dim aline As String = alines(i)
                ' Blank lines are skipped and do not create units.
                If aline.Trim.Length = 0 Then Continue For
                ' handleRow must run before intoProgUnit, because both advance the same iMain and
                ' iSub counters.
                mProgUnit.handleRow(aline, iMain, iSub)
                intoProgUnit(aline, isMain, iMain, iSub)
            Next
            ' A positive count means more IF-THEN than ENDIF, and a negative count the reverse.
            ' Both are reported with the row number stored by the model.
            If mProgUnit.mIfThenCount > 0 Then Throw New Exception("'IF-THEN' from Line " + CStr(mProgUnit.mIfThenRowNum) + " without 'ENDIF'")
            If mProgUnit.mIfThenCount < 0 Then Throw New Exception("'ENDIF' from Line " + CStr(mProgUnit.mEndIfRowNum) + " without 'IF-THEN'")
        Catch ex As Exception
            ' i + 1 gives the 1-based line where parsing stopped. For the IF balance errors, i
            ' equals the line count.
            mErrClass = New ErrClass(i + 1, ex.Message)
            If mMainForm.mSaveAll Then mMainForm.addTab(mFilename)
            UpdateStatus()
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Snapshots the model for undo, then re-parses and redraws. The snapshot is taken before
    ''' updateAll, so it holds the state before the edit being committed. mIsCommitting on the MDI
    ''' parent is True during the whole call.
    ''' </summary>
    Public Overrides Sub Commit(Optional ByVal withSaveUndo As Boolean = True)
        MDIParent1.mIsCommitting = True
        setDirtyFlag()
        ' No snapshot while a parse error is recorded, because the model then does not match the
        ' text.
        If mErrClass Is Nothing Then
            Dim folgeUnit As SrcUnitF = CType(mProgUnit.mMovSrcUnit.copySrcUnit, SrcUnitF)
            Dim datUnit As SrcUnitF = CType(mProgUnit.mPosSrcUnit.copySrcUnit, SrcUnitF)
            Dim header As List(Of String) = copyHeader()
            Dim aUndoUnit As New UndoUnitF(header, folgeUnit, datUnit)
            mUndoBuffer.LimitedPush(aUndoUnit)
        End If
        ' The editor and the point list are redrawn only when the new text parses.
        If updateAll() Then
            UpdateView()
            mDatListCtrl.updateView()
        End If
        MDIParent1.mIsCommitting = False
    End Sub

    ''' <summary>
    ''' Takes the first run of digits in the line as a 1-based index into mMovSrcUnit.mSrcUnits, so
    ''' "  12:J P[5] ..." gives the unit at index 11. This relies on the line numbers matching unit
    ''' positions, as renumAllMain keeps them. Returns Nothing when there are no digits or the index
    ''' is out of range.
    ''' </summary>
    Private Function getMovUnit(ByVal aLine As String) As SrcUnitF
        Dim nums As String = "0123456789"
        Dim sn As String = ""
        Dim n As Integer = 0

        'Hole die Zeilen Nummer
        For n = 0 To aLine.Length - 1
            If nums.Contains(aLine(n)) Then
                Exit For
            End If
        Next

        ' Collects the whole digit run, so "  12:" gives 12 and not 1.
        For n = n To aLine.Length - 1
            If Not nums.Contains(aLine(n)) Then Exit For
            sn = sn + aLine(n)
        Next
        Try

            ' An empty digit string makes Parse throw, and the Catch turns that into Nothing.
            Dim i As Integer = Integer.Parse(sn)
            Return CType(mProgUnit.mMovSrcUnit.mSrcUnits(i - 1), SrcUnitF)

        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Removes the main point record of a movement line and, when the line names one, its second
    ''' point record. Numbers without a matching record are skipped.
    ''' </summary>
    Private Sub removePoints(ByVal aLine As String)
        Dim prevPoint As String = ""
        Dim pointNo As String = mProgUnit.getPointNo(aLine, prevPoint)
        Dim pointUnit As SrcUnitF = mProgUnit.getPointUnit(pointNo)
        If pointUnit IsNot Nothing Then
            mProgUnit.mPosSrcUnit.mSrcUnits.Remove(pointUnit)
        End If
        If prevPoint <> "" Then
            pointUnit = mProgUnit.getPointUnit(prevPoint)
            If pointUnit IsNot Nothing Then
                mProgUnit.mPosSrcUnit.mSrcUnits.Remove(pointUnit)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns the number of the nearest numbered line at or above rownum, or "" when there is
    ''' none. It also reports whether that row is blank, and whether it is a movement line.
    ''' isBewegung is left unchanged when the row is neither a movement line nor has its colon at
    ''' index 4.
    ''' </summary>
    Private Function getCurMovNum(ByVal rownum As Integer, ByRef isLeerzeile As Boolean, ByRef isBewegung As Boolean) As String

        Dim nums As String = "0123456789"
        Dim alines() As String = Lines
        Dim n As String = ""
        If alines(rownum).Trim().Length = 0 Then
            isLeerzeile = True
        Else
            isLeerzeile = False
        End If

        ' A movement line sets the flag; a numbered non-movement line clears it.
        If rxMov.IsMatch(alines(rownum)) Then
            isBewegung = True
        ElseIf alines(rownum).IndexOf(":") = 4 Then
            isBewegung = False
        End If

        ' Numbered rows have their colon at index 4, as in "  12:" or "1234:", so only lines
        ' longer than five characters with that layout count.
        For rownum = rownum To 0 Step -1
            n = ""
            ' The first digit run on such a line is its number, for example "12" from "  12:L
            ' P[3]".
            If alines(rownum).Length > 5 AndAlso alines(rownum)(4) = ":" Then
                Dim i As Integer

                For i = 0 To alines(rownum).Length - 1
                    If nums.Contains(alines(rownum)(i)) Then
                        Exit For
                    End If
                Next

                For i = i To alines(rownum).Length - 1
                    If Not nums.Contains(alines(rownum)(i)) Then Exit For
                    n = n + alines(rownum)(i)
                Next
                Return n
            End If
        Next

        Return n

    End Function

    ''' <summary>
    ''' Returns the digits after "P[" on the first movement line at or below rowNum, for example
    ''' "17" from "P[17]". A negative row starts at 0. Returns "" when no movement line with "P["
    ''' follows, or when no digits follow the bracket.
    ''' </summary>
    Private Function getNextPoint(ByVal rowNum As Integer) As String
        Dim nums As String = "0123456789"
        If rowNum < 0 Then rowNum = 0
        Dim alines() As String = Lines

        For rowNum = rowNum To alines.Length - 1
            If rxMov.IsMatch(alines(rowNum)) Then
                ' "P[" at index 0 is not accepted; on a numbered line it can only appear further
                ' right.
                Dim ipos As Integer = alines(rowNum).IndexOf("P[")
                If ipos > 0 Then
                    ipos = ipos + 2
                    Dim sb As New StringBuilder(10)
                    For ipos = ipos To alines(rowNum).Length - 1
                        If Not nums.Contains(alines(rowNum)(ipos)) Then Exit For
                        sb.Append(alines(rowNum)(ipos))
                    Next
                    Return sb.ToString
                End If
            End If
        Next
        Return ""
    End Function

    ''' <summary>
    ''' Returns the nearest movement line at or above rowNum, or "" when there is none.
    ''' </summary>
    Private Function getCurMovRow(ByVal rowNum As Integer) As String
        Dim alines() As String = Lines
        Dim i As Integer
        If alines.Length = 0 Then
            Return ""
        End If
        For i = rowNum To 0 Step -1
            If rxMov.IsMatch(alines(i)) Then
                Return alines(i)
            End If
        Next
        Return ""
    End Function

    ''' <summary>
    ''' Walks up from aRowNum to the first line that does not start with five blanks. Indented lines
    ''' belong to the unit above them. Returns -1 when every line up to the top is indented.
    ''' </summary>
    Private Function getPrevMovRowNum(ByVal aRowNum As Integer) As Integer
        Dim lastMovRow As Integer = aRowNum
        For lastMovRow = lastMovRow To 0 Step -1
            ' Starts at aRowNum itself, so a row without that indentation returns its own index.
            If Not Lines(lastMovRow).StartsWith("     ") Then
                Exit For
            End If
        Next
        Return lastMovRow
    End Function

    ''' <summary>
    ''' Returns the first line below aRowNum that does not start with five blanks, or -1 when there
    ''' is none.
    ''' </summary>
    Private Function getNextMovRowNum(ByVal aRowNum As Integer) As Integer
        Dim nextMovRow As Integer = -1

        For i As Integer = aRowNum + 1 To Lines.Length - 1
            If Not Lines(i).StartsWith("     ") Then
                nextMovRow = i
                Exit For
            End If
        Next
        Return nextMovRow
    End Function
    ''' <summary>
    ''' Same search as getNextPoint, but upward from rowNum. A row of -1 finds nothing and returns
    ''' "".
    ''' </summary>
    Private Function getPrevPoint(ByVal rowNum As Integer) As String
        Dim nums As String = "0123456789"
        Dim alines() As String = Lines
        Dim row As Integer = rowNum

        For row = row To 0 Step -1
            If rxMov.IsMatch(alines(row)) Then
                Dim ipos As Integer = alines(row).IndexOf("P[")
                If ipos > 0 Then
                    ipos = ipos + 2
                    Dim sb As New StringBuilder(10)
                    For ipos = ipos To alines(row).Length - 1
                        If Not nums.Contains(alines(row)(ipos)) Then Exit For
                        sb.Append(alines(row)(ipos))
                    Next
                    Return sb.ToString
                End If
            End If
        Next

        Return ""

    End Function
    ''' <summary>
    ''' Runs after key and caret changes. When the caret moves to another row, the point of the
    ''' movement at or above it is selected in the external view and in the point list. When a
    ''' modified row has been left and Direktuebersetzen is on, the text is re-parsed and, if it
    ''' parses, rendered again.
    ''' </summary>
    Overrides Sub OnLineChanged()
        MyBase.OnLineChanged()

        Dim rownum As Integer = GetLineFromCharIndex(SelectionStart)

        ' The point selection only follows real row changes, not every key on the same row.
        If rownum <> mCurrentRow Then
            mCurrentRow = rownum
            If mProgUnit Is Nothing Then
                Return
            End If
            ' For a row inside a block, this is the movement line that opened it, so the block's
            ' point is shown.
            Dim s As String = getCurMovRow(rownum)
            Dim prevPoint As String = ""
            Dim pointNo As String = mProgUnit.getPointNo(s, prevPoint)
            selViewPoint(pointNo)
            mDatListCtrl.selectItem("P[" + pointNo + "]", "P[" + prevPoint + "]")
        End If

        ' -1 means no row is waiting to be parsed.
        If mLastModifiedRow <> -1 Then
            ' Lines may have been deleted since the row was marked, so the index is kept within
            ' the text.
            If mLastModifiedRow >= Lines.Length Then mLastModifiedRow = Lines.Length - 1
            ' Parsing waits until the caret has left the edited row, so a half-typed line is not
            ' reported as an error.
            If Globals.mMDIParent.mSettings.Direktuebersetzen AndAlso mCurrentRow <> mLastModifiedRow Then

                ' The snapshot is built before updateAll replaces the units, so undo returns to
                ' the state before the edit.
                Dim folgeUnit As SrcUnitF = CType(mProgUnit.mMovSrcUnit.copySrcUnit, SrcUnitF)
                Dim datUnit As SrcUnitF = CType(mProgUnit.mPosSrcUnit.copySrcUnit, SrcUnitF)
                Dim header As List(Of String) = copyHeader()
                Dim aUndoUnit As New UndoUnitF(header, folgeUnit, datUnit)

                If updateAll() Then

                    ' After insertFanucRow the snapshot was already saved, so this one is dropped.
                    ' The flag is cleared only after a successful parse, and a failed parse leaves
                    ' mLastModifiedRow set so the next row change tries again.
                    If Not mUndone Then
                        mUndoBuffer.LimitedPush(aUndoUnit)
                    End If
                    mUndone = False
                    UpdateView()
                    mDatListCtrl.updateView()
                    mLastModifiedRow = -1
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Every key release re-checks the caret row, so arrow keys also trigger the point selection
    ''' and the pending parse.
    ''' </summary>
    Private Sub EditorBase_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyUp
        OnLineChanged()
    End Sub

    ''' <summary>
    ''' Turns Delete and Backspace into unit deletion and maps the function keys. showDlg is True
    ''' with no selection or a partial single-line selection; these go to deleteUnit, and larger
    ''' selections go to deleteUnits. e.Handled is set only when a unit deletion happened, which
    ''' suppresses the control's own text deletion.
    ''' </summary>
    Private Sub FolgeTextBoxF_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Dim showDlg As Boolean = False
        ' Only a selection that stays within one line and does not cover all of it counts as
        ' partial here.
        If SelectionLength > 0 Then
            Dim row As Integer = GetLineFromCharIndex(SelectionStart)
            Dim lastRow As Integer = GetLineFromCharIndex(SelectionStart + SelectionLength - 1)
            If row = lastRow AndAlso SelectionLength < Lines(row).Length Then
                showDlg = True
            End If
        Else
            showDlg = True
        End If
        ' The row is marked as modified before deletion, so a plain text deletion is parsed when
        ' the caret leaves the row.
        If e.KeyCode = Keys.Back Or e.KeyCode = Keys.Delete Then

            setDirtyFlag()
            mLastModifiedRow = GetLineFromCharIndex(SelectionStart)

            If showDlg Then
                If deleteUnit() Then
                    e.Handled = True
                End If

            ElseIf deleteUnits() Then
                e.Handled = True
            End If
        End If

        ' F2 and F5 switch the UebersetzenLang setting off or on and then commit; F3 and F4 move
        ' back and forward through the main form.
        Select Case e.KeyCode
            Case Keys.F2
                Globals.mMDIParent.mSettings.UebersetzenLang = False
                Commit()

            Case Keys.F3
                mMainForm.goBack()

            Case Keys.F4
                mMainForm.goForward()

            Case Keys.F5
                Globals.mMDIParent.mSettings.UebersetzenLang = True
                Commit()
        End Select
    End Sub

    ''' <summary>
    ''' Each typed character marks the caret row as modified and enables Undo in the main menu.
    ''' </summary>
    Private Sub EditorBase_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MyBase.KeyPress
        mLastModifiedRow = GetLineFromCharIndex(SelectionStart)
        setDirtyFlag()
        Globals.mMDIParent.UndoToolStripMenuItem.Enabled = True
        ' Enter runs the row-change handling at once, without waiting for KeyUp.
        If e.KeyChar = Microsoft.VisualBasic.ChrW(13) Then
            OnLineChanged()
        End If
    End Sub


    ''' <summary>
    ''' Removes the trailing "*" that marks the tab title as modified.
    ''' </summary>
    Overrides Sub ClearDirtyFlag()
        If isDirty Then
            Dim tabPage As BaseTabPage = getFolgeTabPage()
            If tabPage.Text.EndsWith("*") Then
                tabPage.Text = tabPage.Text.Remove(tabPage.Text.Length - 1, 1)
            End If
            isDirty = False
        End If
    End Sub

    ''' <summary>
    ''' Restores the previous snapshot. The current state is first pushed onto the redo stack, then
    ''' the popped header, unit and point lists replace the model's fields, and UpdateView
    ''' regenerates the text from them. While a parse error is recorded, no redo entry is stored.
    ''' </summary>
    Overrides Sub LimitedUndo()
        If mUndoBuffer.Count > 0 Then
            ' saveRedo must run before the pop, while the model still holds the state being
            ' undone.
            saveRedo()

            ' The snapshot lists are put into the model directly.
            Dim u As UndoUnitF = CType(mUndoBuffer.Pop(), UndoUnitF)
            mProgUnit.mHeader = CType(u.mHeader, List(Of String))
            mProgUnit.mMovSrcUnit = CType(u.mFolgeUnit, SrcUnitF)
            mProgUnit.mPosSrcUnit = CType(u.mDatUnit, SrcUnitF)

            UpdateView()
            setDirtyFlag()
            mDatListCtrl.updateView()
        End If
    End Sub

    ''' <summary>
    ''' Mirror of LimitedUndo: the current state goes to the undo stack, and the popped redo
    ''' snapshot replaces the model.
    ''' </summary>
    Overrides Sub LimitedRedo()
        If mRedoBuffer.Count > 0 Then
            SaveUndo()

            Dim u As UndoUnitF = CType(mRedoBuffer.Pop(), UndoUnitF)
            mProgUnit.mHeader = CType(u.mHeader, List(Of String))
            mProgUnit.mMovSrcUnit = CType(u.mFolgeUnit, SrcUnitF)
            mProgUnit.mPosSrcUnit = CType(u.mDatUnit, SrcUnitF)

            UpdateView()
            mDatListCtrl.updateView()
            setDirtyFlag()
        End If
    End Sub

    ''' <summary>
    ''' Pushes a copy of header, units and points onto the undo stack. While a parse error is
    ''' recorded, nothing is stored.
    ''' </summary>
    Overrides Sub SaveUndo()
        If mErrClass Is Nothing Then
            Dim folgeUnit As SrcUnitF = CType(mProgUnit.mMovSrcUnit.copySrcUnit, SrcUnitF)
            Dim datUnit As SrcUnitF = CType(mProgUnit.mPosSrcUnit.copySrcUnit, SrcUnitF)
            Dim header As List(Of String) = copyHeader()
            Dim aUndoUnit As New UndoUnitF(header, folgeUnit, datUnit)
            mUndoBuffer.LimitedPush(aUndoUnit)
        End If
    End Sub

    ''' <summary>
    ''' Same as SaveUndo, but pushes onto the redo stack; LimitedUndo calls it.
    ''' </summary>
    Overrides Sub saveRedo()
        If mErrClass Is Nothing Then
            Dim folgeUnit As SrcUnitF = CType(mProgUnit.mMovSrcUnit.copySrcUnit, SrcUnitF)
            Dim datUnit As SrcUnitF = CType(mProgUnit.mPosSrcUnit.copySrcUnit, SrcUnitF)
            Dim header As List(Of String) = copyHeader()
            Dim aUndoUnit As New UndoUnitF(header, folgeUnit, datUnit)
            mRedoBuffer.LimitedPush(aUndoUnit)
        End If
    End Sub
    ''' <summary>
    ''' New list with the same strings, so later changes to the header list do not alter a stored
    ''' snapshot.
    ''' </summary>
    Function copyHeader() As List(Of String)
        Dim header As New List(Of String)
        For Each s As String In mProgUnit.mHeader
            header.Add(s)
        Next
        Return header
    End Function

    ''' <summary>
    ''' Runs mProgUnit.calValues with an undo snapshot first. This happens only when the upper-cased
    ''' file name contains FOLGE or UP followed by digits; "folge12.ls" qualifies, "main.ls" does
    ''' not.
    ''' </summary>
    Public Sub calValues()

        ' The pattern needs at least one digit after FOLGE or UP.
        Dim rxFol As New Regex("FOLGE\d+|UP\d+")
        If rxFol.IsMatch(mFilename.ToUpper()) Then
            SaveUndo()
            mProgUnit.calValues()
            mDatListCtrl.updateView()
            setDirtyFlag()
        End If
    End Sub

    ''' <summary>
    ''' Builds tab-separated point rows for the clipboard. A line containing the configured comment
    ''' part yields one row: the text between its first "!" and its first ";", the robot name, and
    ''' the X, Y and Z values of the point of the next movement line. The dialog's choices are saved
    ''' to the settings, and Cancel exits without copying.
    ''' </summary>
    Public Sub copyProcessPoints()
        Dim pDlg As New PunktExportDlg
        ' The dialog starts from the stored decimal separator choice.
        If Not Globals.mMDIParent.mSettings.ExportKomma Then
            pDlg.RbPunkt.Checked = True
        Else
            pDlg.RbKomma.Checked = True
        End If
        pDlg.TbTextPart.Text = Globals.mMDIParent.mSettings.ExportKommentarTeil
        Dim aMaDa As New MadaClassF(mMainForm.mUnzippedPath)
        pDlg.TbRobName.Text = aMaDa.getRobName

        If pDlg.ShowDialog = Windows.Forms.DialogResult.OK Then
            If pDlg.RbPunkt.Checked Then
                Globals.mMDIParent.mSettings.ExportKomma = False
            Else
                Globals.mMDIParent.mSettings.ExportKomma = True
            End If
        Else
            Exit Sub
        End If
        Globals.mMDIParent.mSettings.ExportKommentarTeil = pDlg.TbTextPart.Text
        Globals.mMDIParent.mSettings.ExprotRobname = pDlg.TbRobName.Text

        ' Example row: "Name<tab>rob1<tab>100.5<tab>20.0<tab>30.0" followed by CRLF.
        Dim clipText As String = ""
        Dim alines() As String = Lines
        For i As Integer = 0 To alines.Length - 1
            ' A line without "!" or ";" still adds the robot name, but no name.
            If alines(i).Contains(Globals.mMDIParent.mSettings.ExportKommentarTeil) Then
                Dim iPos As Integer = alines(i).IndexOf("!")
                If iPos > 0 Then
                    Dim ipos2 As Integer = alines(i).IndexOf(";")
                    If ipos2 > 0 Then
                        clipText = clipText & alines(i).Substring(iPos + 1, ipos2 - iPos - 1)
                    End If
                End If
                clipText = clipText & vbTab & Globals.mMDIParent.mSettings.ExprotRobname & vbTab
                ' The search starts at the comment line itself. When no movement follows, the row
                ' gets no coordinates and no line break.
                For j As Integer = i To alines.Length - 1
                    If rxMov.IsMatch(alines(j)) Then
                        ' getPrevPoint starting on the movement line j returns that line's own
                        ' point number.
                        Dim prevPoint As String = getPrevPoint(j)
                        Dim PD As SrcUnitF = mProgUnit.getPointUnit(prevPoint)
                        Dim ip0 As PDat = mProgUnit.getPDat(PD)
                        clipText = clipText & mProgUnit.getValue(ip0.XJ1) & vbTab & mProgUnit.getValue(ip0.YJ2) & vbTab & mProgUnit.getValue(ip0.ZJ3) & vbCrLf
                        Exit For
                    End If
                Next
            End If
        Next
        ' With decimal comma output, every "." in the text is replaced, names included.
        If Globals.mMDIParent.mSettings.ExportKomma Then
            clipText = clipText.Replace(".", ",")
        End If
        If clipText = "" Then clipText = "keine Punkte kopiert"
        Clipboard.SetText(clipText)
    End Sub

    ''' <summary>
    ''' Snapshot, then mProgUnit.makeRegularPoints, then both views are redrawn from the model.
    ''' </summary>
    Overrides Sub punkteBereinigen()
        SaveUndo()
        mProgUnit.makeRegularPoints()
        UpdateView()
        mDatListCtrl.updateView()
    End Sub

    ''' <summary>
    ''' Saves only when the current text parses. The model then takes the new file name, writes the
    ''' file and marks the archive as changed on the main form. Otherwise it shows an error message
    ''' and returns False.
    ''' </summary>
    Public Overrides Function SaveAs(ByVal aFilename As String) As Boolean
        Dim oFilename As String = IO.Path.GetFileNameWithoutExtension(aFilename)

        If updateAll() Then
            UpdateView()
            mMainForm.mDirtyArchiv = True
            mProgUnit.setFilename(aFilename)
            mProgUnit.saveFile(aFilename)
            Return True
        End If
        MsgBox(MyLocals.FTBErrNoSave)
        Return False
    End Function

    ''' <summary>
    ''' Only shows the not-saved message; the dirty flag is not cleared here.
    ''' </summary>
    Public Overrides Sub saveDataModelIntoFile()
        Dim act As Integer = 0
        MsgBox(MyLocals.StrNotSave)


        If act <> 0 Then
            ClearDirtyFlag()
        End If
    End Sub


    ''' <summary>
    ''' Snapshot, then mProgUnit.renumAllPoints, then both views are redrawn from the model.
    ''' </summary>
    Overrides Sub punkteNummerieren()
        SaveUndo()
        mProgUnit.renumAllPoints()
        UpdateView()
        mDatListCtrl.updateView()
    End Sub
    ''' <summary>
    ''' Reports the point range of the selected movement lines: first is the main point of the first
    ''' one, and last is the second point of the last one or, if it has none, its main point. Both
    ''' stay -1 on refusal. Example: P[3], P[4], then a circular move with P[5] and P[6] gives 3 and
    ''' 6.
    ''' </summary>
    Private Function getSelectedPoints(ByRef first As Integer, ByRef last As Integer) As Boolean
        first = -1
        last = -1
        Dim row As Integer = GetLineFromCharIndex(SelectionStart)
        Dim lastRow As Integer = GetLineFromCharIndex(SelectionStart + SelectionLength - 1)
        If lastRow < row Then lastRow = row
        ' A partial single line is refused. A single full line, or no selection at all, covers the
        ' whole program.
        If row = lastRow Then
            If SelectionLength < Lines(row).Length And SelectionLength > 0 Then
                Return False
            End If
            row = 0
            lastRow = Lines.Length - 1
        End If

        ' An edit that has not been parsed yet would give stale point numbers, so the user is told
        ' and nothing is returned.
        If mLastModifiedRow <> -1 Then
            MsgBox(MyLocals.StrUebersKopieren)
            Return False
        End If
        Dim s As String = ""
        Dim n As String = ""
        For i As Integer = row To lastRow
            If mProgUnit.rxMov.IsMatch(Lines(i)) Then

                ' getPointNo returns the main point and puts a second point, if any, in n.
                s = mProgUnit.getPointNo(Lines(i), n)
                If first = -1 Then
                    first = CInt(s)
                Else
                    If n = "" Then
                        last = CInt(s)
                    Else
                        last = CInt(n)
                    End If
                End If
            End If

        Next
    End Function

    ''' <summary>
    ''' Reverses a run of movement units. Each unit carries, as its last child, a unit labeled
    ''' containerlabel that holds the non-movement units that stood before it. In the output these
    ''' come right before their movement, so each movement keeps the lines that preceded it. The
    ''' container child is removed from each unit.
    ''' </summary>
    Private Function drehen(ByVal movSrcUnits As List(Of SrcUnitBase)) As List(Of SrcUnitBase)

        Dim newUnits As New List(Of SrcUnitBase)
        Dim reverseSrcUnits As New List(Of SrcUnitBase)

        ' Builds the reversed order first, so the run can be walked from its last movement back to
        ' its first.
        For i As Integer = movSrcUnits.Count - 1 To 0 Step -1
            reverseSrcUnits.Add(movSrcUnits(i))
        Next
        ' Every unit passed in by BewegungUmdrehen has the container child, so the label check
        ' matches for each of them.
        For Each su As SrcUnitF In reverseSrcUnits
            If su.mSrcUnits(su.mSrcUnits.Count - 1).mStartLine = containerlabel Then
                Dim suContainer As SrcUnitF = CType(su.mSrcUnits(su.mSrcUnits.Count - 1), SrcUnitF)

                For Each suSps As SrcUnitF In suContainer.mSrcUnits
                    newUnits.Add(suSps)
                Next
                su.mSrcUnits.Remove(suContainer)
            End If
            newUnits.Add(su)
        Next

        Return newUnits

    End Function
    ''' <summary>
    ''' Reverses the order of movements numbered von to bis, counting only movement units from 1.
    ''' The dialog is prefilled from getSelectedPoints. Non-movement units between movements travel
    ''' with the movement after them. An undo snapshot is taken before the check that bis is greater
    ''' than von.
    ''' </summary>
    Overrides Sub BewegungUmdrehen()

        Dim von As Integer = -1, bis As Integer = -1
        getSelectedPoints(von, bis)
        Dim sDlg As New UmdrehDlg
        sDlg.TbVon.Text = von
        sDlg.TbBis.Text = bis
        ' On OK any recorded parse error is cleared, so SaveUndo and UpdateView run.
        If sDlg.ShowDialog = Windows.Forms.DialogResult.OK Then
            mErrClass = Nothing
            setDirtyFlag()
            SaveUndo()
            von = sDlg.TbVon.Text
            bis = sDlg.TbBis.Text
            ' The dialog values are converted implicitly; an empty or single-element range gives
            ' only the message.
            If bis <= von Then
                MsgBox("von-bis nichts zu drehen")
                Exit Sub
            End If
            Dim reverseMovs As New List(Of SrcUnitBase)
            Dim reverseNonMovs As New List(Of SrcUnitBase)
            Dim newUnits As New List(Of SrcUnitBase)
            Dim container As New List(Of SrcUnitBase)
            ' iSrc is the 1-based position of the current movement among movements only.
            Dim iSrc As Integer = 1
            ' Example with movements M1 to M4 and range 2 to 3: [M1, x, M2, y, M3, M4] becomes
            ' [M1, y, M3, x, M2, M4].
            For Each su As SrcUnitF In mProgUnit.mMovSrcUnit.mSrcUnits
                If mProgUnit.rxMov.IsMatch(su.mStartLine) Then
                    ' An in-range movement takes the units collected since the previous movement
                    ' as its container child.
                    If iSrc >= von And iSrc <= bis Then
                        Dim containerUnit As New SrcUnitF(containerlabel)
                        containerUnit.mSrcUnits = container
                        su.mSrcUnits.Add(containerUnit)

                        container = New List(Of SrcUnitBase)
                        reverseMovs.Add(su)
                    Else
                        ' The first movement after the range flushes the reversed run, then the
                        ' units collected before it, then itself.
                        If reverseMovs.Count > 0 Then
                            newUnits.AddRange(drehen(reverseMovs))
                            reverseMovs.Clear()
                        End If
                        newUnits.AddRange(container)
                        container = New List(Of SrcUnitBase)
                        newUnits.Add(su)
                    End If
                    iSrc = iSrc + 1
                Else
                    ' Non-movement units are held back until the next movement decides where they
                    ' go.
                    container.Add(su)
                End If
            Next
            ' A range reaching the last movement is flushed here, and trailing non-movement units
            ' stay at the end.
            If reverseMovs.Count > 0 Then
                newUnits.AddRange(drehen(reverseMovs))
            End If
            If container.Count > 0 Then
                newUnits.AddRange(container)
            End If
            ' The new list replaces the model's units; UpdateView then renders the new order.
            mProgUnit.mMovSrcUnit.mSrcUnits = newUnits
            UpdateView()
        End If

    End Sub

    ''' <summary>
    ''' Tells an external viewer window to show a point. The window is found by a title built from
    ''' this file's name, and the point number is sent as wParam of WM_USER + 1. An empty point
    ''' number sends nothing.
    ''' </summary>
    Sub selViewPoint(ByVal apoint As String)
        If apoint = "" Then Exit Sub
        Dim Filename As String = IO.Path.GetFileNameWithoutExtension(mFilename)
        Dim winText As String = "Ixrario Visual [" + Filename + ".ls]"

        ' FindWindow with a null class name matches on the exact title only.
        Dim hWnd As IntPtr = FindWindow(vbNullString, winText)
        Dim iPoint As Integer = apoint
        SendMessage(hWnd, WM_USER + 1, iPoint, 0)

    End Sub

    ''' <summary>
    ''' Lists the point numbers of all movement units in program order: the main point first, then
    ''' the second point when there is one. Example: P[3], then a circular move with P[5] and P[6],
    ''' gives 3, 5, 6.
    ''' </summary>
    Function getPointList() As List(Of String)
        Dim list As New List(Of String)
        For Each s As SrcUnitF In mProgUnit.mMovSrcUnit.mSrcUnits
            If mProgUnit.rxMov.IsMatch(s.mStartLine) Then
                Dim point As String = ""
                Dim secPoint As String = ""
                point = mProgUnit.getPointNo(s.mStartLine, secPoint)
                list.Add(point)
                If secPoint <> "" Then list.Add(secPoint)
            End If
        Next
        Return list
    End Function
End Class
