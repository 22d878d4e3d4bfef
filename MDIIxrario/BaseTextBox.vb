Imports System.Text.RegularExpressions
Imports System.Runtime.InteropServices
Imports System.Windows.Forms

''' <summary>
''' Die Basisklasse für Editoren
''' </summary>
Public MustInherit Class BaseTextBox
    Inherits RichTextBox

    Public mSrcUnit As SrcUnitBase = Nothing
    Public mMainForm As MainFormExt
    Public mFilename As String
    ''' <summary>
    ''' Cached row height in pixels, refreshed by SetFont through getLineHeight; the scroll
    ''' synchronisation multiplies it by the line count to estimate the document height.
    ''' </summary>
    Public mLineHeight As Single
    Public mText As String
    Public mLines As String()
    Public isDirty As Boolean = False
    Public mMustCommit As Boolean = False
    Public isNewFile As Boolean = False
    Public mStatusText As String = MyLocals.EBReady
    Public mDatListCtrl As BaseListView
    Public mCleared As Boolean = False
    Public mLastModifiedRow As Integer = -1
    Public mDatFile As DatFile
    ''' <summary>
    ''' Each editor instance gets its own undo and redo LimitedStack, both constructed with 5.
    ''' </summary>
    Public mUndoBuffer As LimitedStack = New LimitedStack(5)
    Public mRedoBuffer As LimitedStack = New LimitedStack(5)

    ''' <summary>
    ''' Win32 message and scrollbar codes passed to SendMessage, PostMessageA, SetScrollPos and
    ''' GetScrollInfo below.
    ''' </summary>
    Public Const WM_VSCROLL As Integer = &H115
    Public Const WM_HSCROLL As Integer = &H114
    Public Const SB_THUMBPOSITION As Integer = 4
    Public Const SB_HORZ As Integer = &H0
    Public Const SB_VERT As Integer = &H1
    Public Const SB_CTL As Integer = &H2
    Public Const SB_BOTH As Integer = &H3


    Public Const SIF_RANGE As Integer = &H1
    Public Const SIF_PAGE As Integer = &H2
    Public Const SIF_POS As Integer = &H4
    Public Const SIF_DISABLENOSCROLL As Integer = &H8
    Public Const SIF_TRACKPOS As Integer = &H10
    ''' <summary>
    ''' Combines range, page, position and track position (1 Or 2 Or 4 Or 16 = 23), leaving out
    ''' SIF_DISABLENOSCROLL.
    ''' </summary>
    Public Const SIF_ALL As Integer = (SIF_RANGE Or SIF_PAGE Or SIF_POS Or SIF_TRACKPOS)

    ''' <summary>
    ''' Mirrors the Win32 SCROLLINFO layout, so field order and types must not change; cbSize has to
    ''' be set to the marshalled size before GetScrollInfo is called.
    ''' </summary>
    Public Structure ScrollInfo
        Public cbSize As UInt32
        Public fMask As UInt32
        Public nMin As Int32
        Public nMax As Int32
        Public nPage As UInt32
        Public nPos As Int32
        Public nTrackPos As Int32
    End Structure

    ''' <summary>
    ''' Passed to saveOrSaveAs to tell the implementation whether a single editor or all editors are
    ''' being saved or closed.
    ''' </summary>
    Public Enum saveTypes
        closeAll = 0
        saveAll = 1
        saveSingle = 2
        closeSingle = 4
    End Enum

    ''' <summary>
    ''' Posts the message to the window's queue and returns at once; the scroll sync uses this so
    ''' the partner editor scrolls after the current VScroll handler has returned.
    ''' </summary>
    Public Declare Function PostMessageA Lib "user32.dll" (ByVal hwnd As IntPtr, ByVal wMsg As UInt32, ByVal wParam As UInt32, ByVal lParam As UInt32) As Boolean

    ''' <summary>
    ''' Synchronous counterpart used by SetViewPos and FormatRangeDone; the message is processed
    ''' before the call returns.
    ''' </summary>
    <DllImport("user32.dll", EntryPoint:="SendMessage")> _
    Public Shared Function SendMessage(ByVal hWnd As IntPtr, _
                                       ByVal msg As Integer, _
                                       ByVal wParam As Integer, _
                                       ByVal lParam As IntPtr) As Integer
    End Function

    Public Declare Function FindWindow Lib "user32" Alias "FindWindowA" (<MarshalAs(UnmanagedType.LPStr)> ByVal lpClassName As String, <MarshalAs(UnmanagedType.LPStr)> ByVal lpWindowName As String) As IntPtr
    Public Declare Function IsWindow Lib "user32.dll" (ByVal hWnd As IntPtr) As Boolean

    Public Declare Function GetScrollPos Lib "user32.dll" (ByVal hWnd As IntPtr, ByVal nBar As Int32) As UInt32
    Public Declare Function SetScrollPos Lib "user32.dll" (ByVal hWnd As IntPtr, ByVal nBar As Int32, ByVal nPos As Int32, ByVal bRedraw As Boolean) As Int32
    Public Declare Function GetScrollInfo Lib "user32.dll" (ByVal hWnd As IntPtr, ByVal nBar As Int32, ByRef aScrollInfo As ScrollInfo) As Boolean
    Public Declare Function SetScrollInfo Lib "user32.dll" (ByVal HWND As IntPtr, ByVal fnBar As Int32, ByRef aScrollInfo As ScrollInfo, ByVal fRedraw As Boolean) As Int32

    Private Const EM_FORMATRANGE As Int32 = &H439
    Private Const EM_GETCHARFORMAT As Int32 = &H43A
    Private Const EM_SETCHARFORMAT As Int32 = &H444
    Public Const WM_USER As Int32 = &H400

    ''' <summary>
    ''' Shared by all editors; while it is True the VScroll handler does not mirror scrolling to the
    ''' partner editor.
    ''' </summary>
    Public Shared mIsHighlighting As Boolean = False

    ''' <summary>
    ''' Takes its font from the main form, so aMainForm must already have mFont set.
    ''' </summary>
    Public Sub New(ByVal aMainForm As MainFormExt, ByVal aFilename As String)
        Me.BorderStyle = BorderStyle.None
        mMainForm = aMainForm
        Me.Font = mMainForm.mFont
        mFilename = aFilename
    End Sub

    Public MustOverride Sub LimitedUndo()
    Public MustOverride Sub LimitedRedo()
    Public MustOverride Sub delete()
    Public MustOverride Sub setDirtyFlag()
    Public MustOverride Function highlightAll() As Boolean
    Public MustOverride Sub Commit(Optional ByVal withSaveUndo As Boolean = True)
    Public MustOverride Sub UpdateView()
    Public MustOverride Sub Save()
    Public MustOverride Function SaveAs(ByVal aFilename As String) As Boolean
    Public MustOverride Function saveOrSaveAs(ByVal closeType As saveTypes) As Boolean
    Public MustOverride Sub UpdateFileVersion()
    Public MustOverride Sub SaveUndo()
    Public MustOverride Sub saveRedo()

    Private Sub InitializeComponent()
        Me.SuspendLayout()
        '
        'BaseTextBox
        '
        Me.ResumeLayout(False)

    End Sub

    Public Function getFirstCharPos() As Integer
        Dim pointAtChar As New Point

        Dim charIndex As Integer = Me.GetFirstCharIndexFromLine(0)
        pointAtChar = Me.GetPositionFromCharIndex(charIndex)
        Return pointAtChar.Y
    End Function

    ''' <summary>
    ''' Averages the row height over the whole text: the pixel distance from the first line to the
    ''' last, plus one font height for the last line itself, divided by the line count. Example: 10
    ''' lines, font height 16, first line at Y 0 and last at Y 144 give (16 + 144) / 10 = 16. An
    ''' empty text or a computed 0 falls back to the font height.
    ''' </summary>
    Public Function getLineHeight() As Single
        Dim result As Single
        If Me.Lines.Length = 0 Then
            result = Me.Font.Height
        Else

            Dim lineHeight As Single = 0
            Dim charIndex As Integer = Me.GetFirstCharIndexFromLine(0)
            Dim charIndexLast As Integer = Me.GetFirstCharIndexFromLine(Me.Lines.Length - 1)
            Dim pointAtChar As Point = Me.GetPositionFromCharIndex(charIndex)
            Dim posLast As Point = Me.GetPositionFromCharIndex(charIndexLast)

            lineHeight = (Me.Font.Height + posLast.Y - pointAtChar.Y) / Me.Lines.Length
            If lineHeight = 0 Then lineHeight = Me.Font.Height
            result = lineHeight

        End If
        Return result
    End Function

    ''' <summary>
    ''' Replaces the row through the selection instead of reassigning Text, so only that row
    ''' changes; Lines elements exclude the line break, so the break is kept. aRowNum must be a
    ''' valid index into Lines.
    ''' </summary>
    Public Sub replaceLine(ByVal aRowNum As Integer, ByVal aLine As String)
        Dim charIndex As Integer = Me.GetFirstCharIndexFromLine(aRowNum)
        Dim lineLength As Integer = Me.Lines(aRowNum).Length

        Me.SelectionStart = charIndex
        Me.SelectionLength = lineLength
        Me.SelectedText = aLine
        Me.SelectionLength = 0

    End Sub


    ''' <summary>
    ''' mText is refreshed before highlightAll, and the row height is measured only after
    ''' rehighlighting so it reflects the new font.
    ''' </summary>
    Public Sub SetFont(ByVal aFont As Font)
        Me.Font = aFont
        Me.mText = Me.Text
        Me.highlightAll()
        Me.mLineHeight = Me.getLineHeight
    End Sub

    ''' <summary>
    ''' Zero-based row of the caret.
    ''' </summary>
    Public Function getCurLineNo() As Integer
        Dim lfd As Integer = Me.GetLineFromCharIndex(Me.SelectionStart)

        Return lfd
    End Function

    ''' <summary>
    ''' Selects the whole row under the given client point, without its line break, and gives the
    ''' control focus.
    ''' </summary>
    Public Sub selectFullRow(ByVal loc As Point)
        Dim charIndex As Integer = Me.GetCharIndexFromPosition(loc)
        Dim lfd As Integer = Me.GetLineFromCharIndex(charIndex)
        Dim selStart As Integer = Me.GetFirstCharIndexFromLine(lfd)

        SelectionLength = 0
        Me.SelectionStart = selStart
        SelectionLength = Me.Lines(lfd).Length
        Me.Select()
    End Sub

    ''' <summary>
    ''' Finds the word around aCharIndex: scans left until a character in specials or a line feed,
    ''' steps forward one, then collects characters to the right until the next separator. Example:
    ''' in "MoveL p10,v100" index 8 scans back to the space at 5 and returns "p10"; on the comma at
    ''' 9 it returns "v100". An index past the end is clamped to the last character.
    ''' </summary>
    Public Overridable Function getTextAtPos(ByVal aCharIndex As Integer) As String
        Dim result As String = ""

        Dim specials As String = ":.,;()=+-*{}\/<>#&!$' "
        Dim index As Integer = 0

        If aCharIndex >= Me.Text.Length Then
            aCharIndex = Me.Text.Length - 1
        End If
        'zu Beginn des Wortes gehen
        index = aCharIndex
        While index >= 0
            If specials.Contains(Me.Text(index)) _
             Or Me.Text(index) = vbLf Then
                Exit While
            End If
            index -= 1
        End While
        ' Step forward over the separator where the left scan stopped, or from -1 to 0 at the
        ' start of the text.
        index += 1

        While index <= Me.Text.Length - 1
            If specials.Contains(Me.Text(index)) _
             Or Me.Text(index) = vbLf Then
                Exit While
            End If
            result &= Me.Text(index)
            index += 1
        End While
        Return result
    End Function

    ''' <summary>
    ''' Same scan as the one-argument overload; here the result is additionally trimmed.
    ''' </summary>
    Public Overridable Function getTextAtPos(ByVal aCharIndex As Integer, ByRef num As String) As String
        Dim result As String = ""

        Dim specials As String = ":.,;()=+-*{}\/<>#&!$' "
        Dim index As Integer = 0
        If aCharIndex >= Me.Text.Length Then
            aCharIndex = Me.Text.Length - 1
        End If
        'zu Beginn des Wortes gehen
        index = aCharIndex
        While index >= 0
            If specials.Contains(Me.Text(index)) _
             Or Me.Text(index) = vbLf Then
                Exit While
            End If
            index -= 1
        End While
        index += 1

        While index <= Me.Text.Length - 1
            If specials.Contains(Me.Text(index)) _
             Or Me.Text(index) = vbLf Then
                Exit While
            End If
            result &= Me.Text(index)
            index += 1
        End While
        Return result.Trim
    End Function


    ''' <summary>
    ''' Uses the selected text, or the word at the caret when nothing is selected, as the shared
    ''' search text. A non-empty word starts the context search directly; an empty one opens the
    ''' normal search instead.
    ''' </summary>
    Public Overridable Function suchen() As Boolean
        Dim aSuchtext As String = ""

        If SelectionLength = 0 Then
            aSuchtext = getTextAtPos(SelectionStart)
        Else
            aSuchtext = SelectedText
        End If

        mMDIParent.mSettings.Suchtext = aSuchtext
        If mMDIParent.mSettings.Suchtext.Length > 0 Then
            mMainForm.ContextSearch()
        Else
            mMainForm.Suchen()
        End If

    End Function

    ''' <summary>
    ''' Textteil als regExp sichern
    ''' </summary>
    Private Function createSelectRx(ByVal aText As String) As Regex

        ' Prefixes each character found in mSatzzeichen with a backslash so the regex treats it
        ' literally.
        Dim tmpText As String = ""
        For i As Integer = 0 To aText.Length - 1
            If mSatzzeichen.Contains(aText(i)) Then tmpText &= "\"
            tmpText &= aText(i)
        Next

        ' Exact search only matches the text as a whole token bounded by whitespace or the start
        ' and end of the line.
        If Me.mMainForm.mSuchDlg IsNot Nothing _
            AndAlso Me.mMainForm.mSuchDlg.CheckBoxExactSearch.Checked Then
            tmpText = "(^|\s)" & tmpText & "(\s|$)"
        End If

        ' When an escaped "]" or ":" occurs after the first character, everything from there on is
        ' cut and replaced by a group matching either character, e.g. "abc\]x" becomes
        ' "abc(\:|\])". A hit at position 0 is left untouched.
        Dim pos As Integer
        pos = tmpText.IndexOf("\]")
        If pos > 0 Then
            tmpText = tmpText.Substring(0, pos) & "(\:|\])"
        Else
            pos = tmpText.IndexOf("\:")
            If pos > 0 Then
                tmpText = tmpText.Substring(0, pos) & "(\:|\])"
            End If
        End If
        Dim aRegExp As Regex = New Regex(tmpText)
        Return aRegExp
    End Function

    ''' <summary>
    ''' SetScrollPos alone only moves the thumb, so WM_VSCROLL is sent as well to scroll the
    ''' content. The new file, scroll position and caret are then stored in mLastFilename,
    ''' mScrollPosAlt and mEditPosAlt, which selectText and the mouse-click handler push onto the
    ''' go-back stack before overwriting them.
    ''' </summary>
    Public Sub SetViewPos(ByVal aScrollPos As UInt32, ByVal aSelectionStart As Integer)
        SetScrollPos(Me.Handle, SB_VERT, CInt(aScrollPos), True)
        ' wParam carries SB_THUMBPOSITION in the low word and the position in the high word, e.g.
        ' position 120 gives 4 + 120 * 65536 = 7864324; only 16 bits of position fit.
        SendMessage(Me.Handle, WM_VSCROLL, SB_THUMBPOSITION Or (CInt(aScrollPos) << 16), IntPtr.Zero)
        Me.SelectionLength = 0
        Me.SelectionStart = aSelectionStart
        mLastFilename = mFilename
        mScrollPosAlt = aScrollPos
        mEditPosAlt = aSelectionStart
        Me.Focus()
    End Sub

    ''' <summary>
    ''' Textteil selektieren 
    ''' </summary>
    Public Function selectText(ByVal atext As String, ByVal counter As Integer, Optional ByVal lineNo As Integer = -1) As Boolean
        ' Computes the absolute character offset tq of the target by summing the lengths of the
        ' rows before it. With lineNo given, it selects the first plain occurrence of atext in
        ' that row. Otherwise it selects the counter-th regex match counted across the whole text.
        Dim rowCount As Integer
        Dim tq As Integer
        Dim aRegExp As Regex = Me.createSelectRx(atext)

        tq = 0
        Dim mlines As String() = Me.Lines

        Dim currentLine As String = ""
        Dim occurence As Integer = 0
        Dim tpos As Integer = 0
        Dim startIndex As Integer = 0
        Dim matchLength As Integer = 0

        If lineNo <> -1 Then
            For rowCount = 0 To mlines.Length - 1
                If rowCount = lineNo Then
                    Dim pos1 As Integer = mlines(rowCount).IndexOf(atext)
                    ' If atext is not in the row, the selection lands at the row start with length
                    ' 0.
                    If pos1 <> -1 Then
                        tq += pos1
                        matchLength = atext.Length
                    End If
                    Exit For
                Else
                    ' The +1 counts the single line-feed character RichTextBox keeps between rows.
                    tq += mlines(rowCount).Length + 1
                End If
            Next
        Else
            For rowCount = 0 To mlines.Length - 1
                currentLine = mlines(rowCount)
                startIndex = 0
                tpos = 0
                ' occurence is not reset per row, so counter counts matches across all rows; e.g.
                ' counter 3 with two hits in row 0 and one in row 2 selects the hit in row 2.
                While startIndex <= currentLine.Length - 1 And occurence <> counter
                    Dim match As Match = aRegExp.Match(currentLine, startIndex)
                    If match.Success Then
                        startIndex = match.Index + match.Value.Length
                        tpos = currentLine.IndexOf(match.Value, match.Index)
                        occurence += 1
                        matchLength = match.Length
                    Else
                        startIndex = currentLine.Length
                    End If
                End While
                If occurence = counter Then
                    tq += tpos
                    Exit For
                Else
                    ' The +1 counts the line feed after each row that did not contain the wanted
                    ' match.
                    tq += mlines(rowCount).Length + 1
                End If
            Next
        End If

        ' If counter is never reached, tq ends one past the text length because every row adds its
        ' own break, so the selection stays unchanged.
        If tq < Me.Text.Length Then
            Me.SelectionStart = tq
            Me.SelectionLength = matchLength
            Me.Select()
        End If

        ' The previous location is pushed for go-back even when nothing was selected; the current
        ' location then replaces it.
        mMainForm.mGoBackStack.LimitedPush(New EditLocation(mLastFilename, mScrollPosAlt, mEditPosAlt))
        mLastFilename = mFilename
        mScrollPosAlt = GetScrollPos(Me.Handle, SB_VERT)
        mEditPosAlt = SelectionStart
    End Function

    ''' <summary>
    ''' EM_FORMATRANGE with a zero lParam makes the control release the format data it cached while
    ''' rendering ranges.
    ''' </summary>
    Public Sub FormatRangeDone()
        Dim lParam As New System.IntPtr(0)
        SendMessage(Me.Handle, EM_FORMATRANGE, 0, lParam)
    End Sub

    Public MustOverride Sub replaceAll(ByVal aRegExpression As String, ByVal replacetext As String)
    Public MustOverride Sub punkteBereinigen()
    Public MustOverride Sub punkteNummerieren()

    ''' <summary>
    ''' Empty hook for derived editors, called after every mouse click.
    ''' </summary>
    Public Overridable Sub OnLineChanged()
    End Sub

    Public Overridable Sub translateVkrcFanuc()
    End Sub

    ''' <summary>
    ''' Tracks the two most recently entered editors for synchronised scrolling: the former first
    ''' editor becomes second and this one becomes first. Entering an editor that is already one of
    ''' the two leaves both unchanged. The owning BaseTabPage is then searched up to three parent
    ''' levels and reported to the main form.
    ''' </summary>
    Public Sub OnEnterTextBox()
        If MDIParent1.mFirstActiveEditor Is Me _
            Or MDIParent1.mSecondActiveEditor Is Me Then
        Else
            If MDIParent1.mFirstActiveEditor IsNot Me _
                AndAlso MDIParent1.mFirstActiveEditor IsNot Nothing Then
                MDIParent1.mSecondActiveEditor = MDIParent1.mFirstActiveEditor
            End If
            MDIParent1.mFirstActiveEditor = Me
        End If
        If TypeOf Me.Parent Is BaseTabPage Then
            mMainForm.activeTabChanged(Me.Parent)
        Else
            Dim ctrl As Control
            ctrl = Me.Parent
            If TypeOf ctrl.Parent Is BaseTabPage Then
                mMainForm.activeTabChanged(ctrl.Parent)
            Else
                Dim c2 As Control = ctrl.Parent
                If TypeOf c2.Parent Is BaseTabPage Then mMainForm.activeTabChanged(c2.Parent)
            End If
        End If
        mMainForm.updatePathInfo()
        Me.UpdateFileVersion()
    End Sub

    ''' <summary>
    ''' Each click pushes the previous location onto the go-back stack, then records this editor's
    ''' file, scroll position and caret as the current location.
    ''' </summary>
    Private Sub BaseTextBox_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseClick
        mMainForm.mGoBackStack.LimitedPush(New EditLocation(mLastFilename, mScrollPosAlt, mEditPosAlt))
        mLastFilename = mFilename
        mScrollPosAlt = GetScrollPos(Me.Handle, SB_VERT)
        mEditPosAlt = Me.SelectionStart
        OnLineChanged()
    End Sub

    ''' <summary>
    ''' Drops the editor from the active pair once its window is gone, so scroll sync never posts to
    ''' a destroyed handle.
    ''' </summary>
    Private Sub BaseTextBox_Close(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.HandleDestroyed
        If Me Is MDIParent1.mFirstActiveEditor Then MDIParent1.mFirstActiveEditor = Nothing
        If Me Is MDIParent1.mSecondActiveEditor Then MDIParent1.mSecondActiveEditor = Nothing
    End Sub

    ''' <summary>
    ''' Scroll positions travel in the 16-bit high word, so a document taller than 65535 pixels is
    ''' scaled down. Example: 5000 rows of 16 pixels give 80000, factor 65535 / 80000 ≈ 0.819, so
    ''' position 10000 becomes about 8192.
    ''' </summary>
    Private Function calcTargetScrollpos(ByVal aBaseEditor As BaseTextBox, ByVal trueScrollPos As Single) As Single
        Dim targetHeight As Single = 65535
        Dim abaseTextBoxHeigth As Single = aBaseEditor.mLineHeight * aBaseEditor.Lines.Length
        If abaseTextBoxHeigth > targetHeight Then
            Dim faktor As Single = targetHeight / abaseTextBoxHeigth
            Return trueScrollPos * faktor
        Else
            Return trueScrollPos
        End If
    End Function

    ''' <summary>
    ''' Mirrors this editor's vertical scroll to the other editor of the active pair, only when the
    ''' setting is on and no highlighting is running. The shared missyncscroll flag stops echoing:
    ''' the editor that posts sets it, and the partner's VScroll sees it, clears it and returns
    ''' without scrolling back.
    ''' </summary>
    Private Sub BaseTextBox_VScroll(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VScroll
        Dim aScrollInfo As ScrollInfo
        ' GetScrollInfo requires cbSize to be filled before the call.
        aScrollInfo.cbSize = System.Runtime.InteropServices.Marshal.SizeOf(aScrollInfo)
        aScrollInfo.fMask = SIF_ALL
        Dim trueScrollPos As Single = 0
        Dim targetHeight As Single = 65535

        If mMDIParent.mSettings.SyncScrolling = True And Not mIsHighlighting Then
            If MDIParent1.mFirstActiveEditor IsNot Nothing AndAlso MDIParent1.mSecondActiveEditor IsNot Nothing Then
                If MDIParent1.missyncscroll Then
                    MDIParent1.missyncscroll = False
                    Exit Sub
                End If

                Try
                    MDIParent1.missyncscroll = True
                    GetScrollInfo(Me.Handle, SB_VERT, aScrollInfo)
                    ' The own position is scaled by this editor's height first;
                    ' calcTargetScrollpos then applies the partner's factor to that value.
                    Dim abaseTextBoxHeigth As Single = mLineHeight * Me.Lines.Length
                    If abaseTextBoxHeigth > targetHeight Then
                        Dim faktor As Single = targetHeight / abaseTextBoxHeigth
                        trueScrollPos = aScrollInfo.nPos * faktor
                    Else
                        trueScrollPos = aScrollInfo.nPos
                    End If

                    Dim targetPos As Int32 = 0
                    ' Scroll messages go in either direction between the two active editors; an
                    ' editor outside the pair posts nothing.
                    If Me Is MDIParent1.mSecondActiveEditor Then
                        targetPos = calcTargetScrollpos(MDIParent1.mFirstActiveEditor, trueScrollPos)
                        PostMessageA(MDIParent1.mFirstActiveEditor.Handle, WM_VSCROLL, CUInt(SB_THUMBPOSITION) Or (CUInt(targetPos) << 16), 0)
                    ElseIf Me Is MDIParent1.mFirstActiveEditor Then
                        targetPos = calcTargetScrollpos(MDIParent1.mSecondActiveEditor, trueScrollPos)
                        PostMessageA(MDIParent1.mSecondActiveEditor.Handle, WM_VSCROLL, CUInt(SB_THUMBPOSITION) Or (CUInt(targetPos) << 16), 0)
                    End If
                Catch ex As Exception
                    MDIParent1.missyncscroll = False
                End Try
            End If
        End If
    End Sub
    ''' <summary>
    ''' Empty hook that derived editors may override.
    ''' </summary>
    Public Overridable Sub fillCurrentInfo()
    End Sub

End Class 'BaseTextBox
