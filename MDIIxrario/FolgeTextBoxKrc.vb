' Presents a .src motion program and its companion .dat file as a rich-text view where each
' top-level unit takes one row and folded blocks collapse to one line. It also lets the user
' insert, edit and rename movement commands. LoadFolge derives the .dat path, parses the source
' through buildSrcUnits into mFolgeUnit and renders it with UpdateView. Later changes edit the
' unit tree or the DatFileKrc object and call UpdateView again, which rebuilds the whole text.
' Rows of the text box are mapped back to units through mFolgeUnit, so OnLineChanged, the insert
' methods and handleDoubleClick all rely on mCurrentRow matching the last rendering. Key handlers
' and the dirty flag keep the tab caption's trailing "*" in step with edits.
Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions

Public Class FolgeTextBoxKrc
    Inherits PrinterClass

    ''' <summary>
    ''' Tree of the parsed program that UpdateView walks. It stays Nothing if building it throws,
    ''' and then UpdateView shows a placeholder and most handlers return early.
    ''' </summary>
    Public mFolgeUnit As FolgeUnitKrc
    Private mCoordUnit As New CoordUnit(Nothing)
    ''' <summary>
    ''' Built in the constructor with no source unit and used only to create default movement units.
    ''' UpdateView, OnLineChanged and handleDoubleClick declare locals of the same name that hide
    ''' it.
    ''' </summary>
    Private mMovUnit As MovUnitKrc

    Public mTPVW_Version As String = ""
    ''' <summary>
    ''' Passed on to FolgeUnitKrc whenever the tree is built.
    ''' </summary>
    Public mKRCType As Globals.ArchivTypes

    ''' <summary>
    ''' In-memory .dat companion. The movement dialogs read and write their pdat and ldat parameter
    ''' sets here, and SaveAs writes it next to the new file.
    ''' </summary>
    Public mDatFileKrc As DatFileKrc
    Public mDatFilenameLong As String

    ''' <summary>
    ''' Raised by insertNewMov after every attempt, including one that failed and only showed a
    ''' message.
    ''' </summary>
    Public Event krlTextBoxChanged()

    ''' <summary>
    ''' Value bag handed to the movement dialogs. Text flags become Booleans: cont is True for
    ''' "CONT", extTcp for "extTCP" and cd for "CD". orient is 1 for "#VAR" and 2 otherwise;
    ''' kreisorient is 1 for "#BASE" and 2 otherwise. Only the spline dialog fills fdat, while the
    ''' others use coord1 and coord2.
    ''' </summary>
    Structure tKrcMovDlgDat
        Dim fdat As String
        Dim coord1 As String
        Dim coord2 As String
        Dim cont As Boolean
        Dim vel As String
        Dim cpdat As String
        Dim toolNo As String
        Dim baseNo As String
        Dim extTcp As Boolean
        Dim cd As Boolean

        Dim acc As String
        Dim apodist As String
        Dim orient As Integer
        Dim ruckbegr As String
        Dim kreisorient As Integer
    End Structure

    ''' <summary>
    ''' Adds the search and go-to-definition entries to the inherited context menu, then loads and
    ''' renders the file before the movement factory unit is created.
    ''' </summary>
    Public Sub New(ByVal aMainForm As MainFormExt, ByVal aFilename As String)
        MyBase.New(aMainForm, aFilename)

        Dim cm_Suchen = New ToolStripMenuItem
        cm_Suchen.Text = MyLocals.EBSuchen
        Me.ContextMenuStrip.Items.Add(cm_Suchen)
        AddHandler cm_Suchen.Click, AddressOf suchen

        Dim cm_GoToDef = New ToolStripMenuItem
        cm_GoToDef.Text = "Gehe zu Definition F12"
        Me.ContextMenuStrip.Items.Add(cm_GoToDef)
        AddHandler cm_GoToDef.Click, AddressOf goToDef

        Dim aFileType = FileTypes.fileTypeFolgeKrc
        Me.mFilename = aFilename
        Me.ForeColor = System.Drawing.SystemColors.WindowText

        LoadFolge()

        mMovUnit = New MovUnitKrc(Nothing, Me)
        Me.ForeColor = System.Drawing.SystemColors.WindowText

        mMainForm = aMainForm
    End Sub

    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FolgeTextBox))
        Me.SuspendLayout()
        '
        'FolgeTextBox
        '
        Me.AccessibleDescription = Nothing
        Me.AccessibleName = Nothing
        resources.ApplyResources(Me, "$this")
        Me.BackgroundImage = Nothing
        Me.ForeColor = System.Drawing.SystemColors.WindowText
        Me.HideSelection = False
        Me.TabStop = False
        Me.ResumeLayout(False)

    End Sub

    Private Sub LoadFolge()
        ' The ".src" extension at the end of the name is replaced regardless of case. "Folge1.src"
        ' and "Folge1.SRC" both become "Folge1.dat".
        mDatFilenameLong = Regex.Replace(mFilename, "\.src$", ".dat", RegexOptions.IgnoreCase)
        ' A freshly loaded file starts clean.
        isDirty = False
        mDatFileKrc = New DatFileKrc(mDatFilenameLong)

        buildSrcUnits()
        UpdateView()

    End Sub

    ''' <summary>
    ''' Parses mFilename into a SrcUnitKrc tree, wraps it in a FolgeUnitKrc and reloads the .dat. A
    ''' failure is stored in mErrClass with code -1 and shown to the user. While mErrClass is set,
    ''' OnLineChanged commits instead of updating rows. The function returns True either way, so a
    ''' failure is visible only through mErrClass.
    ''' </summary>
    Public Function buildSrcUnits() As Boolean
        Try
            mSrcUnit = New SrcUnitKrc(mFilename, mFilename)
            mFolgeUnit = New FolgeUnitKrc(mSrcUnit, mMainForm, mKRCType)
            mDatFileKrc = New DatFileKrc(mDatFilenameLong)

        Catch e As Exception
            mErrClass = New ErrClass(-1, e.Message)
            MsgBox(e.Message)
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Builds the RTF for mText in two highlightText passes. The first pass starts at position 0
    ''' with an empty builder and returns a position. That position sizes the builder for the second
    ''' pass and is also passed to it. The output is appended to the header prepared by
    ''' initializeRtf.
    ''' </summary>
    Public Overrides Function highlightAll() As Boolean
        Dim currCursor As Windows.Forms.Cursor
        currCursor = Me.Cursor
        Me.Cursor = Cursors.WaitCursor
        initializeRtf()
        Dim sb As New StringBuilder

        ' Empty text leaves the control's current contents untouched.
        If mText <> "" Then

            Globals.mTick = My.Computer.Clock.TickCount
            Dim newPos = highlightText(mText, sb, 0)
            sb = New StringBuilder(newPos + 2)
            newPos = highlightText(mText, sb, newPos)

            Dim RtbStr As String = sb.ToString

            mRtf += RtbStr

            ' WM_SETREDRAW 0 stops repainting while the whole RTF is swapped in, and 1 turns it
            ' back on, so a half-loaded document is never drawn.
            SendMessage(MyBase.Handle, WM_SETREDRAW, 0, CType(0, IntPtr))
            Me.Rtf = mRtf
            SendMessage(MyBase.Handle, WM_SETREDRAW, 1, CType(0, IntPtr))
            ' Clears undo history so undo cannot step back into the previous rendering.
            Me.ClearUndo()
        End If

        Me.Cursor = currCursor
        Return True
    End Function

    ''' <summary>
    ''' Regenerates the displayed text from mFolgeUnit, one row per top-level unit, then restores
    ''' selection and scroll position. Units whose start line begins with "&amp;" are hidden and get
    ''' mViewRowNum -1. %MKUKATP units show the short move row from MovUnitKrc, ;FOLD units lose the
    ''' marker, and anything else is shown as is. The static flag, kept per instance, skips the
    ''' restore on the first call.
    ''' </summary>
    Public Overrides Sub UpdateView()
        Static doJustFirstResetScrollPos As Boolean = True
        Dim mCurrentScrollPos As Integer
        Dim prevCursor As Cursor
        Dim lineNr As Integer

        If mMainForm.mIsClosing Then Return
        ' The position is read before the text is rebuilt, since replacing the RTF moves the view.
        mCurrentScrollPos = GetScrollPos(Me.Handle, SB_VERT)
        prevCursor = Me.Cursor
        mText = ""
        If mFolgeUnit Is Nothing Then
            Me.Text = "Keine gültige Folge"
            Exit Sub
        End If
        lineNr = 0
        Me.Cursor = Cursors.WaitCursor
        ' IsMatch finds the marker anywhere in the start line, not only at its start.
        Dim reg As New Regex("%MKUKATP")
        For Each mSrcUnit As SrcUnitKrc In mFolgeUnit.mSrcUnit.mSrcUnits

            If mSrcUnit.mStartLine.Trim.StartsWith("&") Then
                mSrcUnit.mViewRowNum = -1
                Continue For
            End If

            ' handle MKUKATP
            If reg.IsMatch(mSrcUnit.mStartLine) Then
                Dim mMovUnit As New MovUnitKrc(mSrcUnit, Me)
                mText &= mMovUnit.getShortMovRow(lineNr) + vbCrLf
            Else
                If mSrcUnit.mStartLine.Trim.StartsWith(";FOLD") Then
                    ' Example: "  ;FOLD PTP P1 Vel=100 %" is trimmed, loses the five characters of
                    ' ";FOLD" and is trimmed again, giving "PTP P1 Vel=100 %".
                    mText &= mSrcUnit.mStartLine.Trim.Substring(5).Trim + vbCrLf
                Else
                    mText &= mSrcUnit.mStartLine & vbCrLf
                End If
                ' Only this branch assigns mViewRowNum and advances lineNr. The %MKUKATP branch
                ' passes the current lineNr to getShortMovRow instead.
                mSrcUnit.mViewRowNum = lineNr
                lineNr += 1
            End If
        Next
        Dim selStart As Integer = SelectionStart

        mIsHighlighting = True

        ' Drops the final CRLF so the control does not end with an empty line.
        mText = mText.TrimEnd

        highlightAll()

        mIsHighlighting = False

        Me.Cursor = prevCursor

        If Not doJustFirstResetScrollPos Then

            Me.SelectionStart = selStart

            ' SetScrollPos moves only the scrollbar thumb. The posted WM_VSCROLL scrolls the
            ' content to match. Its wParam carries SB_THUMBPOSITION in the low word and the saved
            ' position in the high word; for position 37 that is 37 * 65536 + SB_THUMBPOSITION.
            Dim maxScrollPos As Integer = SetScrollPos(Me.Handle, SB_VERT, mCurrentScrollPos, True)
            If maxScrollPos <> -1 Then
                PostMessageA(Me.Handle, WM_VSCROLL, SB_THUMBPOSITION + &H10000L * mCurrentScrollPos, 0)
            End If
        End If

        Me.Refresh()
        doJustFirstResetScrollPos = False
        ' The cached line count lets EditorBase_KeyUp notice lines removed or joined by Back or
        ' Delete.
        mLinesOld = Me.Lines.Length
        mLineHeight = getLineHeight()
    End Sub

    ''' <summary>
    ''' Empty, so where OnLineChanged calls Commit, only the reset of mLastModifiedRow that follows
    ''' takes effect.
    ''' </summary>
    Public Overrides Sub Commit(Optional withSaveUndo As Boolean = True)

    End Sub

    ''' <summary>
    ''' Runs after key releases and after Enter. When the caret reaches another row, it looks up
    ''' that row's unit and, for movement types below 14, selects the unit's point in the dat list.
    ''' It then settles any pending edit on mLastModifiedRow: a changed line count commits, and
    ''' leaving the edited row re-renders the view.
    ''' </summary>
    Public Overrides Sub OnLineChanged()
        Dim lineNum As Integer
        Dim srcUnit As SrcUnitKrc = Nothing

        lineNum = GetLineFromCharIndex(SelectionStart)
        If lineNum <> mCurrentRow Then
            mCurrentRow = lineNum

            If mFolgeUnit Is Nothing Then Exit Sub

            srcUnit = mFolgeUnit.getSrcUnitAt(mCurrentRow)
            If TypeOf (srcUnit) Is SrcUnitKrc Then
                Dim mMovUnit As New MovUnitKrc(srcUnit, Me)
                If mMovUnit.mMovType < 14 Then
                    Dim optName As String = ""
                    Dim point As String
                    point = mMovUnit.getPoints(optName)
                    ' An "X" is prepended unless the name already starts with "X" or "$". So "P1"
                    ' becomes "XP1", while "XP1" and "$POS_ACT" pass unchanged.
                    If Not point.StartsWith("X") And Not point.StartsWith("$") Then
                        point = "X" + point
                    End If
                    mDatListCtrl.selectItem(point, optName)
                    Me.Select()
                End If
            End If

        End If

        If mLastModifiedRow <> -1 Then
            ' After deletions the remembered row can lie past the end. With 10 lines, a stored row
            ' 12 becomes 9.
            If mLastModifiedRow >= Me.Lines.Length Then mLastModifiedRow = Me.Lines.Length - 1
            ' mMustCommit is set by EditorBase_KeyUp when Back or Delete changed the line count.
            If mMustCommit And mErrClass Is Nothing Then
                Commit()
                mLastModifiedRow = -1
                Exit Sub
            End If

            If mCurrentRow <> mLastModifiedRow Then
                If mErrClass Is Nothing Then
                    ' updateRow returns True unconditionally, so leaving an edited row always
                    ' re-renders the view from the unit tree.
                    If updateRow(Me.Lines(mLastModifiedRow), mLastModifiedRow) Then
                        UpdateView()
                        ' Only the KRC variant of the dat list is refreshed.
                        If TypeOf mDatListCtrl Is DatListCtrlKrc Then
                            mDatListCtrl.updateView()
                        End If
                        mLastModifiedRow = -1
                    End If
                Else
                    Commit()
                    mLastModifiedRow = -1
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Renames the program in the first child unit whose start line contains "DEF ", using
    ''' aFilename's base name. The old name is the text after the first four characters up to "(",
    ''' and every occurrence of it in that line is replaced. For example, "DEF Folge1( )" with
    ''' "Folge2.src" becomes "DEF Folge2( )". This text box is marked dirty whichever tree is passed
    ''' in.
    ''' </summary>
    Public Sub setNewDefName(ByVal bSrcUnit As SrcUnitKrc, ByVal aFilename As String)
        isDirty = True
        Dim defStr As String = "DEF "
        ' Matches "DEF " anywhere in the line. A "DEFDAT" line does not match because the
        ' character after DEF is not a space.
        Dim reg As New Regex(defStr)

        Dim newDefName As String
        newDefName = Path.GetFileNameWithoutExtension(aFilename)
        For Each aSrcUnit As SrcUnitKrc In bSrcUnit.mSrcUnits
            If reg.IsMatch(aSrcUnit.mStartLine) Then
                Dim defNameOld = aSrcUnit.mStartLine.Substring(defStr.Length)
                Dim ind As Integer = defNameOld.IndexOf("(")
                If ind <> -1 Then
                    defNameOld = defNameOld.Substring(0, ind)
                End If
                aSrcUnit.mStartLine = aSrcUnit.mStartLine.Replace(defNameOld, newDefName)
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' Writes a copy of the program with DEF renamed to aFilename and its dat lines with DEFDAT
    ''' renamed to the .dat beside it; the open units keep their name.
    ''' </summary>
    Public Overrides Function SaveAs(ByVal aFilename As String) As Boolean
        Dim newDefName = Path.GetFileNameWithoutExtension(aFilename)
        Dim lSrcUnit As SrcUnitKrc = CType(mSrcUnit.copySrcUnit(), SrcUnitKrc)
        setNewDefName(lSrcUnit, aFilename)
        Dim lLines As New List(Of String)
        ' Lines are gathered unit by unit, in tree order, from the renamed copy.
        For Each lUnit As SrcUnitKrc In lSrcUnit.mSrcUnits
            lLines.AddRange(lUnit.GetLines().Cast(Of String))
        Next
        File.WriteAllLines(aFilename, lLines, Encoding.Default)
        ' DatFileKrc writes the .dat part using the same target name. True is returned whenever no
        ' exception escapes.
        mDatFileKrc.SaveAsDatFile(aFilename)
        Return True
    End Function

    ''' <summary>
    ''' Accepts every row without inspecting it. OnLineChanged treats the True result as success and
    ''' re-renders.
    ''' </summary>
    Public Function updateRow(ByVal aRow As String, ByVal aRowNum As Integer) As Boolean
        Return True

    End Function

    ''' <summary>
    ''' Returns the first space-delimited word at or after pos, skipping spaces before it. "PTP XP1
    ''' Vel=100 %" with pos 4 yields "XP1". Only the space character separates words. A pos at or
    ''' past the end yields an empty string.
    ''' </summary>
    Public Function getPoint1(ByVal aLine As String, ByVal pos As Integer) As String
        Dim resStr As String = ""
        Dim i As Integer

        For i = pos To aLine.Length - 1
            If aLine(i) <> " " Then
                Exit For
            End If
        Next

        ' After the first loop, i is either the first non-space index or aLine.Length if the rest
        ' was blank; in the second case nothing is collected.
        For i = i To aLine.Length - 1
            If aLine(i) = " " Then
                Exit For
            End If
            resStr += aLine(i)
        Next
        Return resStr

    End Function

    ''' <summary>
    ''' Same scan as getPoint1, but it skips the first word and returns the second, which is the
    ''' point read from CIRC-type lines. "CIRC XP2 XP3 CPDAT1" with pos 5 yields "XP3". If only one
    ''' word follows pos, the result is empty.
    ''' </summary>
    Public Function getPoint2(ByVal aLine As String, ByVal pos As Integer) As String
        Dim resStr As String = ""
        Dim i As Integer

        For i = pos To aLine.Length - 1
            If aLine(i) <> " " Then
                Exit For
            End If
        Next

        For i = i To aLine.Length - 1
            If aLine(i) = " " Then
                Exit For
            End If
        Next

        For i = i To aLine.Length - 1
            If aLine(i) <> " " Then
                Exit For
            End If
        Next

        For i = i To aLine.Length - 1
            If aLine(i) = " " Then
                Exit For
            End If
            resStr += aLine(i)
        Next
        Return resStr

    End Function

    ''' <summary>
    ''' Walks upward from the caret row and returns the target point of the nearest movement line,
    ''' or an empty string if none is found. Within a line the tests run in a fixed order and the
    ''' first hit wins. IndexOf matches substrings, so "SLIN XP5" already hits "LIN " at index 1.
    ''' Then pos + 4 lands where the "SLIN " test with pos + 5 would, giving the same "XP5". With
    ''' mCurrentRow at -1 the loop does not run.
    ''' </summary>
    Public Function getLastPoint() As String
        Dim lines() = Me.Lines
        For i = mCurrentRow To 0 Step -1
            Dim pos = lines(i).IndexOf("PTP ")
            If pos <> -1 Then
                Return getPoint1(lines(i), pos + 4)
            End If

            pos = lines(i).IndexOf("LIN ")
            If pos <> -1 Then
                Return getPoint1(lines(i), pos + 4)
            End If

            pos = lines(i).IndexOf("CIRC ")
            If pos <> -1 Then
                Return getPoint2(lines(i), pos + 5)
            End If

            pos = lines(i).IndexOf("KLIN ")
            If pos <> -1 Then
                Return getPoint1(lines(i), pos + 5)
            End If

            pos = lines(i).IndexOf("KCIRC ")
            If pos <> -1 Then
                Return getPoint2(lines(i), pos + 6)
            End If

            pos = lines(i).IndexOf("SPL ")
            If pos <> -1 Then
                Return getPoint1(lines(i), pos + 4)
            End If

            pos = lines(i).IndexOf("SLIN ")
            If pos <> -1 Then
                Return getPoint1(lines(i), pos + 5)
            End If

            pos = lines(i).IndexOf("SCIRC ")
            If pos <> -1 Then
                Return getPoint2(lines(i), pos + 6)
            End If
        Next
        Return ""

    End Function

    ''' <summary>
    ''' Inserts a spline segment of aMovType. The caret's unit must have movement type 3 to 6;
    ''' otherwise the exception reaches insertNewMov's handler. For type 3, the one
    ''' handleDoubleClick sends to the spline dialog, the segment becomes that unit's second child.
    ''' For 4 to 6 it is placed after the caret's unit inside the preceding top-level unit. If the
    ''' unit is not found there, IndexOf gives -1 and the segment lands at index 0.
    ''' </summary>
    Public Function insertSplMov(ByVal aMovType As MovUnitKrc.movTypes) As Boolean
        Dim aSrcUnit = mFolgeUnit.getSrcUnitAt(mCurrentRow)
        Dim actMovUnit As New MovUnitKrc(aSrcUnit, Me)
        If actMovUnit.mMovType < 3 Or actMovUnit.mMovType > 6 Then
            Throw New Exception("Inserting movetype not allowed")
        End If

        Dim pointName As String = getLastPoint()
        Dim folgeIndex As Integer = mFolgeUnit.getUnitIndex(mCurrentRow)
        Dim aDefaultSrcUnit = mMovUnit.getDefaultMovSrcUnit(aMovType)
        Dim mNewMovUnit As New MovUnitKrc(aDefaultSrcUnit, Me)
        ' handleNewMovs receives the last point name, and its tSuggLast result is applied to the
        ' new unit by handleNewMov.
        Dim dbPos As DatFileKrc.tSuggLast = mDatFileKrc.handleNewMovs(aMovType, pointName)

        mNewMovUnit.handleNewMov(dbPos)

        If actMovUnit.mMovType = 3 Then
            actMovUnit.mSrcUnit.mSrcUnits.Insert(1, aDefaultSrcUnit)
        Else
            Dim previousSrcUnit As SrcUnitKrc = mFolgeUnit.mSrcUnit.mSrcUnits(folgeIndex - 1)
            Dim indexSplMov = previousSrcUnit.mSrcUnits.IndexOf(aSrcUnit)
            previousSrcUnit.mSrcUnits.Insert(indexSplMov + 1, aDefaultSrcUnit)
        End If

        Return True
    End Function

    ''' <summary>
    ''' Inserts a default movement of aMovType directly below the caret's top-level unit. Spline
    ''' types from Spl through Scirc are handed to insertSplMov. An exception is only shown: the
    ''' view is still rebuilt, the event raised, the file marked dirty and True returned. False
    ''' comes back only when no program is loaded.
    ''' </summary>
    Public Function insertNewMov(ByVal aMovType As MovUnitKrc.movTypes) As Boolean
        Dim aDefaultSrcUnit As SrcUnitKrc = Nothing
        Dim mNewMovUnit As MovUnitKrc = Nothing
        If mFolgeUnit Is Nothing Then Return False

        Try

            Dim folgeIndex As Integer
            If aMovType >= MovUnitKrc.movTypes.Spl And _
               aMovType <= MovUnitKrc.movTypes.Scirc Then

                insertSplMov(aMovType)

            Else


                folgeIndex = mFolgeUnit.getUnitIndex(mCurrentRow)
                Dim pointName As String = getLastPoint()

                aDefaultSrcUnit = mMovUnit.getDefaultMovSrcUnit(aMovType)
                mNewMovUnit = New MovUnitKrc(aDefaultSrcUnit, Me)
                ' Only movement types below 14 get .dat entries. Other inserted units enter the
                ' tree without them.
                If mNewMovUnit.mMovType < 14 Then

                    Dim dbPos As DatFileKrc.tSuggLast
                    dbPos = mDatFileKrc.handleNewMovs(aMovType, pointName)

                    mNewMovUnit.handleNewMov(dbPos)
                End If

                mFolgeUnit.mSrcUnit.mSrcUnits.Insert(folgeIndex + 1, aDefaultSrcUnit)
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
        UpdateView()
        RaiseEvent krlTextBoxChanged()
        setDirtyFlag()
        Me.Select()
        Return True
    End Function

    ''' <summary>
    ''' Edits a spline movement through SplineDlg. Point, velocity, parameter set, tool, base and
    ''' external-TCP flag come from the movement values. Acceleration, jerk factor and both
    ''' orientation choices come from the ldat set named by pdat. On OK everything is written back
    ''' and the start line is regenerated before the view refreshes. Cancel leaves everything
    ''' unchanged.
    ''' </summary>
    Private Function SplineEditDialog(ByVal aMovUnit As MovUnitKrc) As Boolean
        Dim krcMovDlgDat As tKrcMovDlgDat = New tKrcMovDlgDat()

        krcMovDlgDat.fdat = aMovUnit.mMovValues.coord1
        krcMovDlgDat.vel = aMovUnit.mMovValues.vel
        krcMovDlgDat.cpdat = aMovUnit.mMovValues.pdat
        krcMovDlgDat.toolNo = aMovUnit.mMovValues.toolno
        krcMovDlgDat.baseNo = aMovUnit.mMovValues.baseno
        If aMovUnit.mMovValues.exttcp = "extTCP" Then
            krcMovDlgDat.extTcp = True
        Else
            krcMovDlgDat.extTcp = False
        End If

        ' The set is read under the current pdat name but written back under the name returned by
        ' the dialog. So a renamed parameter set receives the old set's values with the edits
        ' applied.
        Dim krcLdat As DatFileKrc.tLdat = mDatFileKrc.getLdatParams(aMovUnit.mMovValues.pdat)
        krcMovDlgDat.acc = krcLdat.acc
        krcMovDlgDat.ruckbegr = krcLdat.jercFac
        If krcLdat.oriTyp = "#VAR" Then
            krcMovDlgDat.orient = 1
        Else
            krcMovDlgDat.orient = 2
        End If
        If krcLdat.circTyp = "#BASE" Then
            krcMovDlgDat.kreisorient = 1
        Else
            krcMovDlgDat.kreisorient = 2
        End If

        Dim Dlg = New SplineDlg(krcMovDlgDat)
        If Dlg.ShowDialog = Windows.Forms.DialogResult.OK Then

            setDirtyFlag()
            aMovUnit.mMovValues.coord1 = Dlg.TbFdat.Text
            aMovUnit.mMovValues.vel = Dlg.TbVel.Text
            aMovUnit.mMovValues.pdat = Dlg.TbCpdat.Text
            aMovUnit.mMovValues.toolno = Dlg.TbToolNo.Text
            aMovUnit.mMovValues.baseno = Dlg.TbBaseNo.Text
            If Dlg.CbextTcp.Checked Then
                aMovUnit.mMovValues.exttcp = "extTCP"
            Else
                aMovUnit.mMovValues.exttcp = ""
            End If
            krcLdat.acc = Dlg.TbAcc.Text
            krcLdat.jercFac = Dlg.TbRuck.Text

            If Dlg.RbHand.Checked Then
                krcLdat.oriTyp = "#VAR"
            Else
                krcLdat.oriTyp = "#CONSTANT"
            End If
            If Dlg.RbBasis.Checked Then
                krcLdat.circTyp = "#BASE"
            Else
                krcLdat.circTyp = "#PATH"
            End If

            mDatFileKrc.setLdatParams(aMovUnit.mMovValues.pdat, krcLdat)

            aMovUnit.createSplineStartLine()
            UpdateView()

        End If
    End Function

    ''' <summary>
    ''' Edits a circular movement through KrcCircDlg. Both points, CONT, velocity, parameter set,
    ''' tool, base, external TCP and collision detection come from the movement values; acceleration
    ''' and orientation come from the ldat set. OK writes back as the spline dialog does, and ldat
    ''' fields the dialog does not show, such as circTyp and jercFac, are stored unchanged.
    ''' </summary>
    Private Function CircEditDialog(ByVal aMovUnit As MovUnitKrc) As Boolean
        Dim krcMovDlgDat As tKrcMovDlgDat = New tKrcMovDlgDat()

        krcMovDlgDat.coord1 = aMovUnit.mMovValues.coord1
        krcMovDlgDat.coord2 = aMovUnit.mMovValues.coord2
        If aMovUnit.mMovValues.cont = "CONT" Then
            krcMovDlgDat.cont = True
        Else
            krcMovDlgDat.cont = False
        End If
        krcMovDlgDat.vel = aMovUnit.mMovValues.vel
        krcMovDlgDat.cpdat = aMovUnit.mMovValues.pdat
        krcMovDlgDat.toolNo = aMovUnit.mMovValues.toolno
        krcMovDlgDat.baseNo = aMovUnit.mMovValues.baseno
        If aMovUnit.mMovValues.exttcp = "extTCP" Then
            krcMovDlgDat.extTcp = True
        Else
            krcMovDlgDat.extTcp = False
        End If
        If aMovUnit.mMovValues.cd = "CD" Then
            krcMovDlgDat.cd = True
        Else
            krcMovDlgDat.cd = False
        End If

        Dim krcLdat As DatFileKrc.tLdat = mDatFileKrc.getLdatParams(aMovUnit.mMovValues.pdat)
        krcMovDlgDat.acc = krcLdat.acc
        If krcLdat.oriTyp = "#VAR" Then
            krcMovDlgDat.orient = 1
        Else
            krcMovDlgDat.orient = 2
        End If

        Dim Dlg = New KrcCircDlg(krcMovDlgDat)
        If Dlg.ShowDialog = Windows.Forms.DialogResult.OK Then

            setDirtyFlag()
            aMovUnit.mMovValues.coord1 = Dlg.TbCoord1.Text
            aMovUnit.mMovValues.coord2 = Dlg.TbCoord2.Text
            If Dlg.CbCont.Checked Then
                aMovUnit.mMovValues.cont = "CONT"
            Else
                aMovUnit.mMovValues.cont = ""
            End If
            aMovUnit.mMovValues.vel = Dlg.TbVel.Text
            aMovUnit.mMovValues.pdat = Dlg.TbCpdat.Text
            aMovUnit.mMovValues.toolno = Dlg.TbToolNo.Text
            aMovUnit.mMovValues.baseno = Dlg.TbBaseNo.Text
            If Dlg.CbextTcp.Checked Then
                aMovUnit.mMovValues.exttcp = "extTCP"
            Else
                aMovUnit.mMovValues.exttcp = ""
            End If
            If Dlg.CbCollDect.Checked Then
                aMovUnit.mMovValues.cd = "CD"
            Else
                aMovUnit.mMovValues.cd = ""
            End If

            krcLdat.acc = Dlg.TbAcc.Text
            If Dlg.RbHand.Checked Then
                krcLdat.oriTyp = "#VAR"
            Else
                krcLdat.oriTyp = "#CONSTANT"
            End If

            mDatFileKrc.setLdatParams(aMovUnit.mMovValues.pdat, krcLdat)

            aMovUnit.createCircStartLine()
            UpdateView()

        End If
    End Function

    ''' <summary>
    ''' Same pattern for a linear movement through KrcLinDlg, which also edits the apoDist value of
    ''' the ldat set.
    ''' </summary>
    Private Function LinEditDialog(ByVal aMovUnit As MovUnitKrc) As Boolean
        Dim krcMovDlgDat As tKrcMovDlgDat = New tKrcMovDlgDat()

        krcMovDlgDat.coord1 = aMovUnit.mMovValues.coord1
        If aMovUnit.mMovValues.cont = "CONT" Then
            krcMovDlgDat.cont = True
        Else
            krcMovDlgDat.cont = False
        End If
        krcMovDlgDat.vel = aMovUnit.mMovValues.vel
        krcMovDlgDat.cpdat = aMovUnit.mMovValues.pdat
        krcMovDlgDat.toolNo = aMovUnit.mMovValues.toolno
        krcMovDlgDat.baseNo = aMovUnit.mMovValues.baseno
        If aMovUnit.mMovValues.exttcp = "extTCP" Then
            krcMovDlgDat.extTcp = True
        Else
            krcMovDlgDat.extTcp = False
        End If
        If aMovUnit.mMovValues.cd = "CD" Then
            krcMovDlgDat.cd = True
        Else
            krcMovDlgDat.cd = False
        End If

        Dim krcLdat As DatFileKrc.tLdat = mDatFileKrc.getLdatParams(aMovUnit.mMovValues.pdat)
        krcMovDlgDat.acc = krcLdat.acc
        krcMovDlgDat.apodist = krcLdat.apoDist
        If krcLdat.oriTyp = "#VAR" Then
            krcMovDlgDat.orient = 1
        Else
            krcMovDlgDat.orient = 2
        End If

        Dim Dlg = New KrcLinDlg(krcMovDlgDat)
        If Dlg.ShowDialog = Windows.Forms.DialogResult.OK Then

            setDirtyFlag()
            aMovUnit.mMovValues.coord1 = Dlg.TbCoord1.Text
            If Dlg.CbCont.Checked Then
                aMovUnit.mMovValues.cont = "CONT"
            Else
                aMovUnit.mMovValues.cont = ""
            End If
            aMovUnit.mMovValues.vel = Dlg.TbVel.Text
            aMovUnit.mMovValues.pdat = Dlg.TbCpdat.Text
            aMovUnit.mMovValues.toolno = Dlg.TbToolNo.Text
            aMovUnit.mMovValues.baseno = Dlg.TbBaseNo.Text
            If Dlg.CbextTcp.Checked Then
                aMovUnit.mMovValues.exttcp = "extTCP"
            Else
                aMovUnit.mMovValues.exttcp = ""
            End If
            If Dlg.CbCollDect.Checked Then
                aMovUnit.mMovValues.cd = "CD"
            Else
                aMovUnit.mMovValues.cd = ""
            End If

            krcLdat.acc = Dlg.TbAcc.Text
            krcLdat.apoDist = Dlg.TbApodist.Text
            If Dlg.RbHand.Checked Then
                krcLdat.oriTyp = "#VAR"
            Else
                krcLdat.oriTyp = "#CONSTANT"
            End If

            mDatFileKrc.setLdatParams(aMovUnit.mMovValues.pdat, krcLdat)

            aMovUnit.createLinStartLine()
            UpdateView()
        End If

    End Function

    ''' <summary>
    ''' PTP movements use a pdat set instead of ldat. If it cannot be read, the error is shown and
    ''' False is returned before any dialog opens. Otherwise only acc and apoDist of the set are
    ''' edited, and True is returned whether or not OK was pressed.
    ''' </summary>
    Private Function PtpEditDialog(ByVal aMovUnit As MovUnitKrc) As Boolean
        Dim krcMovDlgDat As tKrcMovDlgDat = New tKrcMovDlgDat()

        krcMovDlgDat.coord1 = aMovUnit.mMovValues.coord1
        If aMovUnit.mMovValues.cont = "CONT" Then
            krcMovDlgDat.cont = True
        Else
            krcMovDlgDat.cont = False
        End If
        krcMovDlgDat.vel = aMovUnit.mMovValues.vel
        krcMovDlgDat.cpdat = aMovUnit.mMovValues.pdat
        krcMovDlgDat.toolNo = aMovUnit.mMovValues.toolno
        krcMovDlgDat.baseNo = aMovUnit.mMovValues.baseno
        If aMovUnit.mMovValues.exttcp = "extTCP" Then
            krcMovDlgDat.extTcp = True
        Else
            krcMovDlgDat.extTcp = False
        End If
        If aMovUnit.mMovValues.cd = "CD" Then
            krcMovDlgDat.cd = True
        Else
            krcMovDlgDat.cd = False
        End If

        Dim krcPdat As New DatFileKrc.tPdat
        Try
            krcPdat = mDatFileKrc.getPdatParams(aMovUnit.mMovValues.pdat)
        Catch e As Exception
            MsgBox(e.Message)
            Return False
        End Try

        krcMovDlgDat.acc = krcPdat.acc
        krcMovDlgDat.apodist = krcPdat.apoDist

        Dim Dlg = New KrcPtpDlg(krcMovDlgDat)

        If Dlg.ShowDialog = Windows.Forms.DialogResult.OK Then

            setDirtyFlag()
            aMovUnit.mMovValues.coord1 = Dlg.TbCoord1.Text
            If Dlg.CbCont.Checked Then
                aMovUnit.mMovValues.cont = "CONT"
            Else
                aMovUnit.mMovValues.cont = ""
            End If
            aMovUnit.mMovValues.vel = Dlg.TbVel.Text
            aMovUnit.mMovValues.pdat = Dlg.TbCpdat.Text
            aMovUnit.mMovValues.toolno = Dlg.TbToolNo.Text
            aMovUnit.mMovValues.baseno = Dlg.TbBaseNo.Text
            If Dlg.CbextTcp.Checked Then
                aMovUnit.mMovValues.exttcp = "extTCP"
            Else
                aMovUnit.mMovValues.exttcp = ""
            End If
            If Dlg.CbCollDect.Checked Then
                aMovUnit.mMovValues.cd = "CD"
            Else
                aMovUnit.mMovValues.cd = ""
            End If

            krcPdat.acc = Dlg.TbAcc.Text
            krcPdat.apoDist = Dlg.TbApodist.Text


            mDatFileKrc.setPdatParams(aMovUnit.mMovValues.pdat, krcPdat)

            aMovUnit.createPtpStartLine()
            UpdateView()
        End If

        Return True
    End Function

    ''' <summary>
    ''' Opens the edit dialog matching the caret row's movement after re-parsing the unit from its
    ''' own short row. Types other than Ptp, Lin, Circ and 3 are ignored. Errors from parsing or
    ''' from a dialog are only shown.
    ''' </summary>
    Function handleDoubleClick() As Boolean
        If mFolgeUnit Is Nothing Then Return True
        If mCurrentRow <> -1 Then
            Try
                Dim mMovUnit As New MovUnitKrc(mFolgeUnit.getSrcUnitAt(mCurrentRow), Me)
                mMovUnit.parse(mMovUnit.getShortMovRow(-1))

                Select Case mMovUnit.mMovType
                    Case MovUnitKrc.movTypes.Ptp
                        PtpEditDialog(mMovUnit)
                    Case MovUnitKrc.movTypes.Lin
                        LinEditDialog(mMovUnit)
                    Case MovUnitKrc.movTypes.Circ
                        CircEditDialog(mMovUnit)
                    Case 3
                        SplineEditDialog(mMovUnit)
                End Select

            Catch e As Exception
                MsgBox(e.Message)
            End Try
        End If

        Return True
    End Function

    Private Sub krlTextBox_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDoubleClick
        handleDoubleClick()
    End Sub

    ''' <summary>
    ''' Finds the owning tab page through the fixed nesting SplitterPanel, SplitContainer,
    ''' FolgeTabPageKrc. Any other parent chain yields Nothing.
    ''' </summary>
    Public Function getFolgeTabPageKrc() As FolgeTabPageKrc
        If TypeOf Me.Parent Is SplitterPanel Then

            Dim aSplitterPanel As SplitterPanel = Me.Parent
            If TypeOf aSplitterPanel.Parent Is SplitContainer Then

                Dim aSplitContainer As SplitContainer = aSplitterPanel.Parent
                If TypeOf aSplitContainer.Parent Is FolgeTabPageKrc Then

                    Return aSplitContainer.Parent
                End If
            End If
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Appends "*" to the tab caption only on the change from clean to dirty, so repeated calls add
    ''' a single star, and the main form's archive flag is set at the same moment. The menu refresh
    ''' runs on every call.
    ''' </summary>
    Public Overrides Sub setDirtyFlag()
        If Not isDirty Then
            Dim ft As FolgeTabPageKrc = getFolgeTabPageKrc()
            ft.Text += "*"
            isDirty = True
            mMainForm.mDirtyArchiv = True
        End If
        Globals.mMDIParent.DirectCallMenuControl(0)
    End Sub

    ''' <summary>
    ''' Removes the trailing "*" added by setDirtyFlag. The main form's mDirtyArchiv is left as it
    ''' is.
    ''' </summary>
    Public Overrides Sub ClearDirtyFlag()
        If isDirty Then
            Dim ft As FolgeTabPageKrc = getFolgeTabPageKrc()
            If ft.Text.EndsWith("*") Then
                ft.Text = ft.Text.Remove(ft.Text.Length - 1, 1)
            End If
            isDirty = False
        End If
        Globals.mMDIParent.DirectCallMenuControl(0)

    End Sub

    ''' <summary>
    ''' Returns the word around aCharIndex, bounded by any character in limits or by a line feed. It
    ''' scans left to the nearest boundary, then right to the next one. In "PTP XP1 Vel=100", any
    ''' index inside "XP1" yields "XP1". "$POS_ACT" yields "POS_ACT" because "$" is a boundary. num
    ''' is left untouched.
    ''' </summary>
    Public Overrides Function getTextAtPos(ByVal aCharIndex As Integer, ByRef num As String) As String
        Dim limits As String = "[]:,.()=+-*{}\/<>#&!$ "
        Dim resStr As String = ""
        Dim i As Integer


        ' Clamps to the last character. On empty text the index becomes -1, neither loop runs, and
        ' the result is empty.
        If aCharIndex >= Me.Text.Length Then aCharIndex = Me.Text.Length - 1
        For i = aCharIndex To 0 Step -1
            If limits.Contains(Me.Text(i)) Or Me.Text(i) = vbLf Then
                Exit For
            End If
        Next i
        ' If no boundary lies to the left, the first loop leaves i at -1, so collection starts at
        ' index 0.
        For i = i + 1 To Me.Text.Length - 1
            If limits.Contains(Me.Text(i)) Or Me.Text(i) = vbLf Then
                Exit For
            End If
            resStr += Me.Text(i)
        Next

        Return resStr.Trim

    End Function

    ''' <summary>
    ''' Takes the selected text, or the word at the caret if nothing is selected, and searches the
    ''' unzipped archive folder for its definition. A hit goes to addTabofDefinition; otherwise a
    ''' message is shown.
    ''' </summary>
    Private Sub goToDef()
        Dim selText As String = ""
        Dim num As String = ""

        If Me.SelectionLength = 0 Then
            selText = getTextAtPos(SelectionStart, num)
        Else
            selText = SelectedText
        End If
        Dim oldC As Cursor = Me.Cursor
        Try
            Me.Cursor = Cursors.WaitCursor
            Dim searchClass As New SearchClass(Me, mMainForm.mUnzippedPath, selText)

            If searchClass.mSuccess Then
                mMainForm.addTabofDefinition(searchClass.mResPath, searchClass.mResNr, searchClass.mResWord, searchClass.mLineNo)
            Else
                MsgBox("Definition nicht gefunden")
            End If

        Catch e As Exception
            MsgBox(e.Message)
        End Try
        ' Reached after success and after a caught exception alike, so the wait cursor is undone
        ' in both cases.
        Me.Cursor = oldC
    End Sub

    ''' <summary>
    ''' Records which row an edit touches before the key takes effect. With a selection, any key
    ''' marks the file dirty. A selection inside one row that covers less than the whole row records
    ''' that row for OnLineChanged. Back and Delete record the caret row; F3 and F4 navigate back
    ''' and forward, and F12 jumps to a definition.
    ''' </summary>
    Private Sub FolgeTextBoxKrc_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Dim doBaseAction As Boolean = False
        Dim rowNrStart As Integer
        Dim rowNrEnd As Integer

        If SelectionLength > 0 Then
            rowNrStart = GetLineFromCharIndex(SelectionStart)
            ' Uses the last selected character, so selecting "abc" together with its line break
            ' stays on that row.
            rowNrEnd = GetLineFromCharIndex(SelectionStart + SelectionLength - 1)
            If rowNrEnd < rowNrStart Then rowNrEnd = rowNrStart

            setDirtyFlag()
            If rowNrStart = rowNrEnd Then
                If SelectionLength > 0 And SelectionLength < Me.Lines(rowNrStart).Length Then
                    mLastModifiedRow = rowNrStart
                    doBaseAction = True
                End If
            End If
        Else
            doBaseAction = True
        End If

        Select Case e.KeyCode
            Case Keys.Back
                setDirtyFlag()
                mLastModifiedRow = GetLineFromCharIndex(SelectionStart)
                If doBaseAction Then

                End If
            Case Keys.Delete
                mLastModifiedRow = GetLineFromCharIndex(SelectionStart)
                setDirtyFlag()
                If doBaseAction Then

                End If
            Case Keys.F3
                mMainForm.goBack()
            Case Keys.F4
                mMainForm.goForward()
            Case Keys.F12
                goToDef()
            Case Keys.F2
        End Select

        If e.KeyCode = Keys.Back Then
        ElseIf e.KeyCode = Keys.Delete Then
        End If

    End Sub

    ''' <summary>
    ''' After Back or Delete, a changed line count means lines were removed or joined, and
    ''' mMustCommit makes the following OnLineChanged commit. Every key release then runs
    ''' OnLineChanged, so moving the caret with arrow keys also syncs the dat list.
    ''' </summary>
    Private Sub EditorBase_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        If e.KeyCode = Keys.Back Or e.KeyCode = Keys.Delete Then
            If mLinesOld <> Me.Lines.Length Then
                mLinesOld = Me.Lines.Length
                mMustCommit = True
            End If
        End If
        OnLineChanged()
    End Sub

    ''' <summary>
    ''' Each typed character records the caret row as modified, marks the file dirty and enables the
    ''' Undo menu item. Enter also runs OnLineChanged here, ahead of the call made on key release.
    ''' </summary>
    Private Sub EditorBase_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        mLastModifiedRow = GetLineFromCharIndex(SelectionStart)
        setDirtyFlag()
        Globals.mMDIParent.UndoToolStripMenuItem.Enabled = True
        If e.KeyChar = Chr(Keys.Return) Then
            OnLineChanged()
        End If
    End Sub

    ''' <summary>
    ''' Sets the program comment, which must start with "&amp;COMMENT "; anything else throws. The
    ''' first child of mSrcUnit whose start line begins with "&amp;COMMENT" receives the text. If
    ''' there is none, a new unit is inserted at index 2, which needs at least two existing
    ''' children. The .dat gets the same comment when one is loaded, since TypeOf is False for
    ''' Nothing.
    ''' </summary>
    Public Function setComment(ByVal aComment As String) As Boolean
        If Not aComment.StartsWith("&COMMENT ") Then
            Throw New Exception("'&&COMMENT ' erwartet")
        End If

        Dim updateFlag As Boolean = False
        For Each aSrcUnit As SrcUnit In mSrcUnit.mSrcUnits
            If aSrcUnit.mStartLine.Trim.StartsWith("&COMMENT") Then
                aSrcUnit.mStartLine = aComment
                updateFlag = True
                Exit For
            End If
        Next

        If Not updateFlag Then
            Dim newSrcUnit As New SrcUnit(aComment)
            mSrcUnit.mSrcUnits.Insert(2, newSrcUnit)
        End If

        If TypeOf (mDatFileKrc) Is DatFileKrc Then
            mDatFileKrc.setComment(aComment)
        End If

        Return True
    End Function

    ''' <summary>
    ''' Editing, saving and undo hooks of the base class are overridden with empty bodies, so these
    ''' commands do nothing in this view; saveOrSaveAs reports success.
    ''' </summary>
    Public Overrides Sub replaceAll(ByVal aRegExpression As String, ByVal replacetext As String)

    End Sub
    Public Overrides Sub delete()

    End Sub
    Public Overrides Sub Save()

    End Sub
    Public Overrides Function saveOrSaveAs(ByVal closeType As BaseTextBox.saveTypes) As Boolean
        Return True
    End Function
    Public Overrides Sub SaveUndo()

    End Sub
    Public Overrides Sub saveRedo()

    End Sub
    Public Overrides Sub LimitedRedo()

    End Sub
    Public Overrides Sub LimitedUndo()

    End Sub
    ''' <summary>
    ''' The point clean-up and numbering commands only show a notice in this view.
    ''' </summary>
    Public Overrides Sub punkteBereinigen()
        MsgBox("Command not available here")
    End Sub
    Public Overrides Sub punkteNummerieren()
        MsgBox("Command not available here")
    End Sub

End Class
