' Edits a sequence file as a text view in which each move unit of a parsed SrcUnit tree is shown
' as one row followed by its SPS rows, while a companion .dat file (mDatFile) holds the
' coordinates and parameters of the points. LoadFolge builds the tree and has the dat rebuilt when
' it no longer matches, and UpdateView renders the tree to text through getAllText. Typing only
' records mLastModifiedRow. OnLineChanged, Commit and the insert, paste and delete commands turn
' the text back into units through updateAll or updateMovSection, then updateParaBlocks
' regenerates footers, trigger cases and dat labels before the view is rendered again. Undo and
' redo store the copySrcUnit results of both trees as one pair, and several commands refuse to run
' while an edited row is still uncompiled.
Imports System.IO
Imports System.Text.RegularExpressions

Public Class FolgeTextBox
    Inherits EditorBase
    ''' <summary>
    ''' Parsed sequence. UpdateView points its mSrcUnit at the current mSrcUnit before rendering,
    ''' and undo and redo replace it, so it and mSrcUnit must refer to the same tree.
    ''' </summary>
    Public mFolgeUnit As FolgeUnit
    ''' <summary>
    ''' Built without a source unit; insertNewMov uses it only as a supplier of default dat units
    ''' for a new move.
    ''' </summary>
    Public mCoordUnit As New CoordUnit(Nothing)
    ''' <summary>
    ''' Helper built without a source unit in LoadFolge, used for getMovType, default units and
    ''' label checks; the MovUnit of a specific row always comes from createMovUnit.
    ''' </summary>
    Private mMovUnit As MovUnit

    ''' <summary>
    ''' Jumps and labels of the whole file. updateMov fills them only while mMustCommit is set,
    ''' updateAll clears them first and compares them after all sections are parsed.
    ''' </summary>
    Public mSpruenge As New ArrayList
    Public mLabels As New UniqueElementList

    ''' <summary>
    ''' Row of an SPS line that was just inserted, or -1 when no insertion is in progress;
    ''' updateMovSection converts it into the row that line has after compiling, and the inserting
    ''' method uses it for the selection before resetting it.
    ''' </summary>
    Public mNeueSpsZeilennummer As Integer = -1
    ''' <summary>
    ''' Values returned by getRowType; every row that is not a move, comment or blank row counts as
    ''' rowtypeSps.
    ''' </summary>
    Public Const rowtypeMov As Integer = 2
    Public Const rowtypeSps As Integer = 3
    Public Const rowtypeEmpty As Integer = 5
    Public Const rowtypeComment As Integer = 6
    ''' <summary>
    ''' Start line of the temporary child that BewegungUmdrehen hangs under a move to carry the
    ''' units that preceded it; drehen recognises it by this text and removes it again.
    ''' </summary>
    Private Const containerlabel As String = "container"

    ''' <summary>
    ''' Highest SPS case number recorded in the dat; buildSrcUnits aligns it with the last case of
    ''' the sequence and setSpsTrigRows only ever raises it.
    ''' </summary>
    Public mMaxSps As Integer

    ''' <summary>
    ''' mTools, mToolFolge and mMovCount hold the tool set, tool order and numbered-move count of
    ''' the previous render, so that checkTools can report what changed.
    ''' </summary>
    Public mTools As New UniqueElementList
    Private mToolFolge As String = ""
    Private mMovCount As Integer = 0
    ''' <summary>
    ''' Set during a compile when any section contains an anadel SPS row; updateAll then marks the
    ''' last move unit through setAnaDelAktivFlag.
    ''' </summary>
    Public mHasAnaDelay As Boolean = False

    Public Sub New(ByVal aMainForm As MainFormExt, ByVal aFilename As String)
        MyBase.New(aMainForm, aFilename)
        Dim lFileType = FileTypes.fileTypeFolge
        Dim lMenuItem As ToolStripMenuItem
        lMenuItem = New ToolStripMenuItem
        ' The extra context menu entry runs the same handler as a double click, so it opens the
        ' dialog or macro that belongs to the current row.
        lMenuItem.Text = FTBAendern
        Me.ContextMenuStrip.Items.Add(lMenuItem)
        AddHandler lMenuItem.Click, AddressOf handleDoubleClick
        Me.ForeColor = SystemColors.WindowText
        LoadFolge()
        ' mSpsUnit is created inside LoadFolge; when loading failed before that step it is still
        ' Nothing and renewRx is skipped.
        If mSpsUnit IsNot Nothing Then
            mSpsUnit.renewRx()
        End If
    End Sub

    Public Sub LoadFolge()
        Try
            ' The dat path is the source path with its ".src" extension replaced regardless of
            ' case, e.g. "folge12.src" and "folge12.SRC" both become "folge12.dat".
            mDatFilenameLong = Regex.Replace(mFilename, "\.src$", ".dat", RegexOptions.IgnoreCase)
            ' The dat path must be set before buildSrcUnits, which opens the dat from it, and the
            ' SpsUnit and MovUnit helpers need the archive type that buildSrcUnits determines. The
            ' dirty flag is cleared first, so it is only set again when buildSrcUnits had to
            ' repair the dat or the SPS maximum.
            isDirty = False
            buildSrcUnits()
            mSpsUnit = New SpsUnit(Nothing, mMainForm, mSrcUnit.mArchivType)
            setCycTimer()
            mMovUnit = createMovUnit(Nothing, mMainForm, mSrcUnit.mArchivType)
            UpdateView()
        Catch ex As Exception
            mErrClass = New ErrClass(-1, ex.Message)
            MsgBox("Fehler beim Öffnen der Datei" & vbNewLine & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Reads the source file into mSrcUnit and mFolgeUnit, takes the archive type from the main
    ''' form when the file declares none, and opens the dat. A True from checkDatIntegrity means a
    ''' mismatch, so the dat is rebuilt from the sequence's point list and the file is marked dirty.
    ''' Both the normal path and the path after an exception return True; errors are reported
    ''' through mErrClass and a message box.
    ''' </summary>
    Overridable Function buildSrcUnits() As Boolean
        Try
            mSrcUnit = New SrcUnit(mFilename, mFilename)
            If mSrcUnit.mArchivType = Globals.ArchivTypes.None Then
                mSrcUnit.mArchivType = mMainForm.mArchivType
            End If
            mFolgeUnit = New FolgeUnit(mSrcUnit, mMainForm, mSrcUnit.mArchivType)
            Dim lMovParas As New ArrayList
            Dim lPointList As List(Of MovPoints) = mFolgeUnit.getPointList(lMovParas)
            mDatFile = New DatFile(mDatFilenameLong)
            If checkDatIntegrity(lPointList, lMovParas) Then
                mCleared = True
                mDatFile.cleanDatFile(lPointList)
                setDirtyFlag()
            End If
            mMaxSps = mDatFile.getMaxSps()
            Dim lTestSps As Integer = 0
            ' lTestSps is read after getLastCase, so the sequence's last case decides: if the dat
            ' stores 105 but the sequence ends at case 108, mMaxSps becomes 108 and is written
            ' back to the dat.
            mFolgeUnit.getLastCase(lTestSps)
            If mMaxSps <> lTestSps Then
                mMaxSps = lTestSps
                mDatFile.setMaxSps(mMaxSps)
                setDirtyFlag()
            End If
            Return True

        Catch ex As Exception
            mErrClass = New ErrClass(-1, ex.Message)
            MsgBox(mFilename & vbNewLine & ex.Message)
        End Try
        UpdateStatus()
        Return True
    End Function

    ''' <summary>
    ''' Full compile of the text. The snapshot of both trees is taken before updateAll changes them
    ''' and pushed only when the compile succeeds, so one undo returns to the state before this
    ''' commit. While committing, MDIParent1.mIsCommitting is set and the wait cursor is shown; both
    ''' are restored at the end regardless of the result.
    ''' </summary>
    Public Overrides Sub Commit(Optional ByVal withSaveUndo As Boolean = True)
        mTick = My.Computer.Clock.TickCount
        MDIParent1.mIsCommitting = True
        Dim lCursor As Cursor = mMainForm.Cursor
        mMainForm.Cursor = Cursors.WaitCursor
        setDirtyFlag()
        Dim lUndo As UndoUnit = Nothing
        ' No snapshot is taken while an error is pending, the same rule SaveUndo follows;
        ' setToolBase passes withSaveUndo False to commit without one.
        If mErrClass Is Nothing And withSaveUndo Then 'be nice unmöglich weil cursor auf fr-positionen
            Dim lUndoSrcUnit As SrcUnit = mSrcUnit.copySrcUnit
            Dim lUndoDatSrcUnit As SrcUnit = mDatFile.mSrcUnit.copySrcUnit
            lUndo = New UndoUnit(lUndoSrcUnit, lUndoDatSrcUnit)
        End If
        If updateAll() Then
            If lUndo IsNot Nothing Then
                mUndoBuffer.LimitedPush(lUndo)
            End If
            ' After a successful compile, footers and triggers are regenerated before rendering,
            ' and the dat list is refreshed only when a DatListCtrl is attached.
            updateParaBlocks()
            UpdateView()
            If TypeOf mDatListCtrl Is DatListCtrl Then
                mDatListCtrl.updateView()
            End If
        End If
        mMainForm.Cursor = lCursor
        MDIParent1.mIsCommitting = False
    End Sub

    ''' <summary>
    ''' Builds the entry pattern the dat should have: "pc" for each point whose p2 is "-1" and
    ''' "ccpp" for each point that has a second number. Points (1,-1), (2,3), (4,-1) give
    ''' "pcccpppc", which checkDatIntegrity compares with getDatTypeString.
    ''' </summary>
    Public Function createDatOrderString(ByVal aPointList As List(Of MovPoints)) As String
        Dim lRetvalue As String = ""
        For Each lPoint As MovPoints In aPointList
            If lPoint.p2 = "-1" Then
                lRetvalue += "pc"
            Else
                lRetvalue += "ccpp"
            End If
        Next
        Return lRetvalue
    End Function

    ''' <summary>
    ''' Returns True at the first mismatch between sequence and dat, which makes buildSrcUnits
    ''' rebuild the dat, and False when all checks pass. Checked in order: every point carries its
    ''' expected numbers (p1soll, p2soll); dat coordinate numbers and dat point numbers each run
    ''' consecutively from 0, or from 1 when mIsUp; both end at the highest point used in the
    ''' sequence; the entry pattern matches; parameter lines match when spaces are ignored.
    ''' </summary>
    Public Function checkDatIntegrity(ByVal aPointList As List(Of MovPoints), ByVal movParaList As ArrayList) As Boolean
        'kontrolle folgen
        'order der coord-sru prüfen (ab punkt 1 aufsteigend nummeriert) 
        'kontrolle params
        Dim lDatCoordList As ArrayList = mDatFile.getDatCoordList()
        Dim lPointList As ArrayList = mDatFile.getDatPointList()
        Dim lParaList As New ArrayList
        Dim lLastPoint As String = "0"
        Dim lNextCoordnum As Integer
        Dim lNextDatPointnum As Integer
        For Each lPoint As MovPoints In aPointList
            If lPoint.p1 <> lPoint.p1soll Then
                Return True
            End If
            If lPoint.p2 <> lPoint.p2soll Then
                Return True
            End If
            ' lLastPoint ends as the highest number used, taking p2 when a point has one: points
            ' (1,-1) and (2,3) leave "3".
            lLastPoint = lPoint.p1
            If lPoint.p2 <> "-1" Then
                lLastPoint = lPoint.p2
            End If
        Next
        lNextCoordnum = 0
        If mFolgeUnit.mIsUp Then
            lNextCoordnum = 1
        End If
        For Each lCoord As String In lDatCoordList
            If CDbl(lCoord) <> lNextCoordnum Then
                Return True
            End If
            lNextCoordnum += 1
        Next
        ' The loop leaves the counter one past the last number, so it is stepped back. With mIsUp
        ' and coordinates "1","2","3" it reaches 4 and becomes 3, which must equal lLastPoint.
        lNextCoordnum -= 1
        lNextDatPointnum = 0
        If mFolgeUnit.mIsUp Then
            lNextDatPointnum = 1
        End If
        For Each lCoordPpintnum As String In lPointList
            If CDbl(lCoordPpintnum) <> lNextDatPointnum Then
                Return True
            End If

            lNextDatPointnum += 1
        Next
        lNextDatPointnum -= 1

        ' With no points lLastPoint stays "0", so the check only passes when the dat lists are
        ' also empty and numbering starts at 0, or when they are empty with mIsUp (counter 1
        ' stepped back to 0).
        If CDbl(lLastPoint) <> lNextDatPointnum Then 'Datmakro könnte sehr langsam sein deshalb nur stichproben?
            Return True
        End If
        If CDbl(lLastPoint) <> lNextCoordnum Then
            Return True
        End If
        Dim lDatOrderString As String = createDatOrderString(aPointList)
        Dim lDatString As String = mDatFile.getDatTypeString()
        If lDatOrderString <> lDatString Then
            Return True
        End If
        Dim lDatParaList As List(Of String) = mDatFile.getParamLines()
        If lDatParaList.Count <> movParaList.Count Then
            Return True
        Else
            For lindex = 0 To lDatParaList.Count - 1
                Dim lDatOrderString1 As String = ""
                Dim lDatOrderString2 As String = ""
                ' Spaces are stripped from both sides, so "A = 1" and "A=1" compare equal and only
                ' differences in other characters count.
                For lIndex2 = 0 To lDatParaList(lindex).Length - 1
                    If lDatParaList(lindex)(lIndex2) <> " " Then
                        lDatOrderString1 += lDatParaList(lindex)(lIndex2)
                    End If
                Next
                For lIndex2 = 0 To movParaList(lindex).Length - 1
                    If movParaList(lindex)(lIndex2) <> " " Then
                        lDatOrderString2 &= movParaList(lindex)(lIndex2)
                    End If
                Next
                If lDatOrderString1 <> lDatOrderString2 Then
                    ' A differing dat line that contains "4711" still counts as a mismatch, but no
                    ' message is shown for it.
                    If Not lDatParaList(lindex).Contains("4711") Then


                        Dim lFileText As String = Path.GetFileName(mFilename)
                        MsgBox(lFileText & ": " & FTBDatOrder1 & vbNewLine & FTBDatOrder2 & movParaList(lindex) & vbNewLine & FTBDatOrder3 & lDatParaList(lindex))
                    End If
                    Return True
                End If
            Next
        End If
        Return False
    End Function

    ''' <summary>
    ''' Reparses every section without collecting labels or checking jumps; undo and redo use it to
    ''' rebuild the unit state from the freshly rendered text.
    ''' </summary>
    Private Sub updateSmall()
        Dim lStartRowNum As Integer = 0
        mLines = getLines()
        If mLines Is Nothing Then
            Exit Sub
        End If
        Dim lRetvalue As Boolean = True
        Dim lMovIndex As Integer = 0
        Dim lMovRowNum As Integer = 0
        ' updateMovSection receives the loop variable ByRef and leaves it on the last row of the
        ' section it parsed, so the next pass starts at the following move row. Rows 0 move, 1
        ' SPS, 2 move: the first call stops on row 2, steps back to 1, and Next moves to 2.
        ' lMovIndex starts at 0, not -1, so each call begins its section at the given row.
        For lStartRowNum = 0 To mLines.Length - 1
            lRetvalue = updateMovSection(lStartRowNum, lMovIndex, lMovRowNum)
            If lRetvalue = False Then
                Exit For
            End If
        Next

    End Sub

    ''' <summary>
    ''' Compiles the whole text. It clears labels, jumps and the anadel flag, applies pending edits
    ''' of the dat list first, parses every section in turn, and then checks the labels against the
    ''' jumps of the entire file. Returns False and leaves mErrClass set on the first failing
    ''' section or on a label error.
    ''' </summary>
    Public Overrides Function updateAll() As Boolean
        mErrClass = Nothing
        Dim lMovNum As Integer
        Dim lColNum As Integer = 0
        Dim lret As Boolean = True
        ' With mMustCommit set, updateMov records the labels and jumps that the final check needs.
        mMustCommit = True
        mStatusText = FTBUebersetzung
        mMDIParent.DirectCallMenuControl(0)
        mLabels.Clear()
        mSpruenge.Clear()
        mHasAnaDelay = False
        Try
            mLines = getLines()
            If mLines Is Nothing Then
                Return False
            End If
            mLoopCounter = 0
            Dim lMovIndex As Integer = 0
            Dim lMovRowNum As Integer = 0
            ' Pending changes in the dat list are applied before the reparse, which itself writes
            ' parameters back to the dat through setDatParas.
            If mDatListCtrl.mIsDirty Then
                mDatListCtrl.updateAll()
            End If

            For lMovNum = 0 To mLines.Length - 1
                lret = updateMovSection(lMovNum, lMovIndex, lMovRowNum)
                If lret = False Then
                    Exit For
                End If
            Next
            If mHasAnaDelay Then
                setAnaDelAktivFlag()
            End If
            If mErrClass Is Nothing Then
                ' A successful pass of all sections leaves no pending edited row.
                mLastModifiedRow = -1
                mErrClass = mMovUnit.checkSpsLabelAndSpruenge(mLabels, mSpruenge)
                If TypeOf mErrClass Is ErrClass Then
                    UpdateStatus()
                    lret = False
                End If
            Else
                UpdateStatus()
                lret = False
            End If

        Catch ex As Exception
            mErrClass = New ErrClass(-1, ex.Message)
            ' When mSaveAll is set, the file gets a tab so the error can be shown in its editor.
            If mMainForm.mSaveAll Then
                mMainForm.addTab(mFilename)
            End If
            UpdateStatus()
            Return False
        End Try
        Return lret
    End Function

    ''' <summary>
    ''' Renders the tree into mText, which UpdateView has emptied. Each top-level move unit becomes
    ''' one row; moves of a motion type get a running number prefix ("1 ", "2 ", ...) and contribute
    ''' their tool to the tool set and tool order, which checkTools compares with the previous
    ''' render.
    ''' </summary>
    Overridable Sub getAllText()
        Dim lRowCount As Integer = 1
        Dim lToolPointsCount As Integer = 0
        Dim lTools As New UniqueElementList
        Dim lToolFolge As String = ""
        Dim lFoldSrcs As ArrayList = mFolgeUnit.getFoldSrcUnits()
        For Each lSrcUnit As SrcUnit In lFoldSrcs
            If mFolgeUnit.isMov(lSrcUnit.mStartLine) Then
                Dim lMovUnit As MovUnit = createMovUnit(lSrcUnit, mMainForm, mSrcUnit.mArchivType)
                ' mMovType and mBewegungen are combined as bit flags; a nonzero result marks a
                ' motion move.
                If lMovUnit.mMovType And lMovUnit.mBewegungen Then
                    mText &= lRowCount & " " & lMovUnit.getShortMovRow() & ControlChars.CrLf
                    lRowCount += 1
                    Dim lTool As String = lMovUnit.getWzg
                    lToolFolge += lTool
                    lToolPointsCount += 1
                    lTools.AddUnique(lTool)
                Else
                    mText &= lMovUnit.getShortMovRow() & ControlChars.CrLf
                End If

                If mMDIParent.SPSAnzeigenToolStripMenuItem.Checked AndAlso lMovUnit.mMovType And lMovUnit.mBewegungen Then
                    ' All children except the last are shown as SPS rows, and only when SPS
                    ' display is switched on; mSpsUnit is a shared helper that is pointed at each
                    ' child in turn.
                    For lIndex = 0 To lMovUnit.mSrcUnit.mSrcUnits.Count - 2
                        mSpsUnit.mSrcUnit = lMovUnit.mSrcUnit.mSrcUnits(lIndex)
                        Dim lSpsRow = mSpsUnit.getShortSpsRow
                        mText &= lSpsRow & ControlChars.CrLf
                    Next
                End If
            End If

        Next
        checkTools(lTools, lToolFolge, lToolPointsCount)
    End Sub

    ''' <summary>
    ''' Rebuilds and highlights the text from the tree while keeping the caret and, after the first
    ''' call, the vertical scroll position. It does nothing while the main form is closing and shows
    ''' only a status text when no sequence is loaded.
    ''' </summary>
    Overrides Sub UpdateView()
        Static initialize As Boolean = True
        Dim lTick As Integer
        Dim lScrollPos As UInteger
        If mMainForm.mIsClosing Then
            Exit Sub
        End If
        mTick = My.Computer.Clock.TickCount
        lScrollPos = GetScrollPos(Me.Handle, SB_VERT)
        mText = ""
        If mFolgeUnit Is Nothing Then
            Me.Text = FTBUngFolge
            Exit Sub
        End If
        Dim lCursor As Cursor = Me.Cursor
        Me.Cursor = Cursors.WaitCursor
        ' The render reads mFolgeUnit, which must follow mSrcUnit after an undo or redo has
        ' replaced the tree.
        mFolgeUnit.mSrcUnit = mSrcUnit
        lTick = Me.SelectionStart
        mIsHighlighting = True
        getAllText()
        highlightAll()
        Me.Cursor = lCursor

        ' The static flag skips scroll restoring on the very first render. WM_VSCROLL carries the
        ' scroll code in the low word (4, SB_THUMBPOSITION) and the position in the high word:
        ' position 12 gives 4 + 12 * 65536 = 786436.
        If Not initialize Then
            Dim lKeyParam As UInteger = 4 + ((65536 * lScrollPos))
            If SetScrollPos(Me.Handle, SB_VERT, lScrollPos, True) <> -1 Then
                PostMessageA(Me.Handle, WM_VSCROLL, lKeyParam, 0)
            End If
        End If
        Me.SelectionStart = lTick

        Me.Refresh()
        mIsHighlighting = False
        initialize = False
        ' mLinesOld is the row count the KeyUp and delete handlers compare against to detect added
        ' or removed rows, and mLines is dropped so the next reader fetches the new text.
        mLinesOld = Me.Lines.Length
        mLines = Nothing
        refreshLangtexts()
        UpdateStatus()
        mLineHeight = getLineHeight()
    End Sub

    ''' <summary>
    ''' Keeps mMaxSps at least 101 above the trigger number being written, creating one new trigger
    ''' case per step and recording the new maximum in the dat. With mMaxSps 103 and spsCallCounter
    ''' 5 the loop runs three times, ending at 106, before the trigger rows are stored.
    ''' </summary>
    Sub setSpsTrigRows(ByVal spsCallCounter As Integer, ByVal trigRows As List(Of SrcUnitBase))

        While mMaxSps < (spsCallCounter + 101)
            mMaxSps += 1
            mFolgeUnit.createNewSpsTrig()
            mDatFile.setMaxSps(mMaxSps)
            'anlegen offenbar noch notwendig
        End While
        mFolgeUnit.setSpsTrigRows(spsCallCounter, trigRows)
    End Sub

    ''' <summary>
    ''' Selects the user ini file that matches the main form's mUserParas setting, 7 or 10; any
    ''' other value gives Nothing, which is passed on to updateFooter.
    ''' </summary>
    Function getUserIniFile() As UserIniFile
        If mMainForm.mUserParas = 7 Then
            Return mMainForm.mIoSettings.mUserIniFile7
        ElseIf mMainForm.mUserParas = 10 Then
            Return mMainForm.mIoSettings.mUserIniFile10
        End If
        Return Nothing
    End Function

    Private Sub setAnaDelAktivFlag()
        Dim lMovUnits As List(Of SrcUnitBase) = mFolgeUnit.getMovSrcUnits()
        ' Only the last unit returned by getMovSrcUnits receives the flag.
        CType(lMovUnits(lMovUnits.Count - 1), SrcUnit).mHasAnaDelay = True
    End Sub

    ''' <summary>
    ''' Regenerates the footer of every move and rebuilds the SPS trigger calls from scratch. Motion
    ''' moves receive the running trigger counter, are asked for their trigger rows under it, and
    ''' take one more number when they have a second trigger list; after the last move the dat
    ''' labels are refreshed and the counter plus one is stored as the next free number. Returns
    ''' False when no sequence is loaded or an exception occurs.
    ''' </summary>
    Public Overrides Function updateParaBlocks() As Boolean
        Dim lLcj As Integer = 0
        Dim lSpsCallCounter As Integer = 0
        If mFolgeUnit Is Nothing Then
            Exit Function
        End If
        ' The footer numbering base is 1 when mIsUp is set and 0 otherwise.
        If mFolgeUnit.mIsUp Then
            lLcj = 1
        End If
        Dim lMovUnitIO7 As UserIniFile = getUserIniFile()

        mFolgeUnit.clearSpsTrigCalls()
        Try
            For Each lMovSrcUnit As SrcUnit In mFolgeUnit.getMovSrcUnits()
                Dim lMovUnit As MovUnit = createMovUnit(lMovSrcUnit, mMainForm, mSrcUnit.mArchivType)
                If lMovUnit.mMovType And lMovUnit.mBewegungen Then
                    lMovUnit.updateFooter(lLcj, lSpsCallCounter, lMovUnitIO7)
                    Dim lTrigs As List(Of SrcUnitBase) = lMovUnit.getSpsTrigRows(lSpsCallCounter)
                    setSpsTrigRows(lSpsCallCounter, lTrigs)
                    Dim lTrigs2 As List(Of SrcUnitBase) = lMovUnit.getSpsTrigRows2
                    ' A second trigger list advances the counter only when it is not empty, so
                    ' moves without one share no extra number.
                    If lTrigs2.Count > 0 Then
                        lSpsCallCounter += 1
                        setSpsTrigRows(lSpsCallCounter, lTrigs2)
                    End If
                Else
                    lMovUnit.updateFooter()
                End If
            Next
            mDatFile.refreshDatLabels()
            lSpsCallCounter += 1
            mDatFile.setNextFreeSps(lSpsCallCounter.ToString)

        Catch ex As Exception
            mErrClass = New ErrClass(-1, ex.Message)
            If mMainForm.mSaveAll Then
                mMainForm.addTab(mFilename)
            End If
            UpdateStatus()
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Sends the point number to a separate viewer window found by its exact title, built from the
    ''' file name with ".src"; the point arrives in wParam of a WM_USER + 1 message.
    ''' </summary>
    Public Sub selViewPoint(ByVal apoint As String)
        Dim lFilename As String = Path.GetFileNameWithoutExtension(mFilename)
        Dim lWindowName As String = "Ixrario Visual [" & lFilename & ".src]"
        Dim lHWND As IntPtr = FindWindow(Nothing, lWindowName)
        Dim lint As Integer = CInt(apoint)
        SendMessage(lHWND, WM_USER + 1, lint, 0)
    End Sub

    ''' <summary>
    ''' Runs after key and caret changes. When the caret moves to another row, a motion row selects
    ''' its point in the viewer and the dat list. Then, if a row has been edited and immediate
    ''' compiling is enabled, either the whole text is committed (mMustCommit set and no error) or,
    ''' once the caret has left the edited row, only that row's section is recompiled.
    ''' </summary>
    Overrides Sub OnLineChanged()
        Dim lRowNum As Integer = GetLineFromCharIndex(SelectionStart)
        If lRowNum <> mCurrentRow Then
            mCurrentRow = lRowNum
            If mFolgeUnit Is Nothing Then
                Exit Sub
            End If
            Try
                mLines = getLines()
                If mLines Is Nothing Then
                    Exit Sub
                End If
                Dim lMovIndexOfRow As Integer = getIndexofUnits(mCurrentRow)
                If lMovIndexOfRow <> -1 Then
                    Dim lMovUnit As MovUnit = createMovUnit(mFolgeUnit.getMovSrcUnitAt(lMovIndexOfRow), mMainForm, mSrcUnit.mArchivType)
                    If lMovUnit.mMovType And lMovUnit.mBewegungen Then
                        Dim lPoint As String = ""
                        Dim lpoint2 As String = lMovUnit.getPoints(lPoint)
                        selViewPoint(lpoint2)
                        mDatListCtrl.selectItem(lpoint2, lPoint)
                        Me.Select()
                    End If
                End If
            Catch ex As Exception
                ' A failure while syncing the point selection only drops the cached lines; the
                ' compile step below still runs.
                mLines = Nothing
            End Try
        End If
        If mLastModifiedRow = -1 OrElse Not mMDIParent.mSettings.Direktuebersetzen Then
            Exit Sub
        End If
        ' The edited row may lie past the end when rows were removed, so it is clamped to the last
        ' row.
        If mLastModifiedRow >= Me.Lines.Length Then
            mLastModifiedRow = Me.Lines.Length - 1
        End If
        If mMustCommit And mErrClass Is Nothing Then
            Commit()
            mLastModifiedRow = -1
        Else
            If mCurrentRow <> mLastModifiedRow Then
                If mErrClass Is Nothing Then
                    Dim lfolUndoSrcUnit As SrcUnit = mSrcUnit.copySrcUnit
                    Dim lDatUndoSrcUnit As SrcUnit = mDatFile.mSrcUnit.copySrcUnit
                    Dim lUndoUnit As New UndoUnit(lfolUndoSrcUnit, lDatUndoSrcUnit)
                    ' Only the section of the edited row is reparsed; the snapshot taken before it
                    ' is pushed only on success. On failure mLastModifiedRow stays set, so the
                    ' next caret change tries again.
                    If updateMovSection(mLastModifiedRow) Then
                        mUndoBuffer.LimitedPush(lUndoUnit)
                        updateParaBlocks()
                        UpdateView()
                        mDatListCtrl.updateView()
                        mLastModifiedRow = -1
                    End If
                Else
                    ' With an error already pending, a full commit is used instead of a single
                    ' section.
                    Commit()
                    mLastModifiedRow = -1
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Shows StrNotSave and clears the dirty marker without writing anything.
    ''' </summary>
    Public Overrides Sub saveDataModelIntoFile()
        MsgBox(StrNotSave)
        ClearDirtyFlag()
    End Sub

    ''' <summary>
    ''' The move test comes first, so a move row that also starts with "&amp;COMMENT" is still a
    ''' move; anything not move, comment or blank counts as SPS. Returns -1 when no sequence is
    ''' loaded.
    ''' </summary>
    Public Function getRowType(ByVal aRow As String) As Integer
        If mFolgeUnit Is Nothing Then
            Return -1
        End If
        If mFolgeUnit.isMov(aRow) Then
            Return rowtypeMov
        ElseIf aRow.StartsWith("&COMMENT") Then
            Return rowtypeComment
        ElseIf aRow.Trim.Length = 0 Then
            Return rowtypeEmpty
        Else
            Return rowtypeSps
        End If 'spsrow
    End Function

    ''' <summary>
    ''' Collects flags for the SPS rows that follow a move: scanning starts at rowNum and stops
    ''' before the next move row or at the end, and each recognised SPS type switches on its fixed
    ''' set of flags without ever clearing one. A section with one warteZeitType row and one
    ''' makroType row yields mHasSpsTrig, mHasP and mHasMakro.
    ''' </summary>
    Public Function getSpsFlags(ByVal rowNum As Integer) As SpsFlags
        Dim lRetval As SpsFlags
        lRetval.mHasSpsTrig = False
        lRetval.mHasNotVeEnabled = False
        lRetval.mHasOnl = False
        lRetval.mHasP = False
        lRetval.mHasF = False
        lRetval.mHasU = False
        lRetval.mHasMakro = False
        lRetval.mHasRepeatMakro = False
        lRetval.mHasVerriegelungEin = False
        lRetval.mHasAnaDelay = False
        lRetval.mHasBs = False
        lRetval.mHasUsr = False
        lRetval.mHasPendeln = False
        lRetval.mHasWarteOnl = False
        lRetval.mHasFbOnl = False
        lRetval.mVeFlag = False
        lRetval.mHasServozange = False
        lRetval.mHasIbgn = False
        ' The cached mLines are used as they are; they are fetched only when the cache is empty.
        If mLines Is Nothing Then
            mLines = getLines()
        End If
        For i = rowNum To mLines.Length - 1
            If mFolgeUnit.isMov(mLines(i)) Then
                Exit For
            End If
            Select Case mSpsUnit.getSpsType(mLines(i))
                Case SpsUnit.SpsTypes.warteZeitType
                    lRetval.mHasSpsTrig = True
                    lRetval.mHasP = True
                Case SpsUnit.SpsTypes.warte3Type
                    lRetval.mHasSpsTrig = True
                    lRetval.mHasP = True
                Case SpsUnit.SpsTypes.warteZustType
                    lRetval.mHasSpsTrig = True
                    lRetval.mHasP = True
                Case SpsUnit.SpsTypes.notVeZustType
                    lRetval.mHasNotVeEnabled = True
                    lRetval.mHasSpsTrig = True
                    lRetval.mHasP = True
                Case SpsUnit.SpsTypes.vsETtype
                    lRetval.mHasSpsTrig = True
                    lRetval.mHasP = True
                Case SpsUnit.SpsTypes.upType
                    lRetval.mHasU = True
                Case SpsUnit.SpsTypes.repeatUpType
                    lRetval.mHasU = True
                Case SpsUnit.SpsTypes.upDaemonType
                    lRetval.mHasSpsTrig = True
                    lRetval.mHasP = True
                Case SpsUnit.SpsTypes.aproDefType
                    lRetval.mHasSpsTrig = True
                    lRetval.mHasP = True
                Case SpsUnit.SpsTypes.repeatMakroType
                    lRetval.mHasSpsTrig = True
                    lRetval.mHasRepeatMakro = True
                    lRetval.mHasP = True
                Case SpsUnit.SpsTypes.warteBisType
                    lRetval.mHasP = True
                Case SpsUnit.SpsTypes.makroType
                    lRetval.mHasSpsTrig = True
                    lRetval.mHasP = True
                    lRetval.mHasMakro = True
                Case SpsUnit.SpsTypes.userType
                    lRetval.mHasSpsTrig = True
                    lRetval.mHasP = True
                    lRetval.mHasUsr = True
                Case SpsUnit.SpsTypes.oszillType
                    lRetval.mHasSpsTrig = True
                    lRetval.mHasP = True
                Case SpsUnit.SpsTypes.podaType
                    lRetval.mHasSpsTrig = True
                    lRetval.mHasP = True
                Case SpsUnit.SpsTypes.wcoStartType
                    lRetval.mHasSpsTrig = True
                    lRetval.mHasP = True
                Case SpsUnit.SpsTypes.ioStartType
                    lRetval.mHasSpsTrig = True
                    lRetval.mHasP = True
                Case SpsUnit.SpsTypes.ausrColType
                    lRetval.mHasSpsTrig = True
                    lRetval.mHasP = True
                Case SpsUnit.SpsTypes.warteZeit3Type
                    lRetval.mHasSpsTrig = True
                    lRetval.mHasP = True
                Case SpsUnit.SpsTypes.warteZust3Type
                    lRetval.mHasSpsTrig = True
                    lRetval.mHasP = True
                Case SpsUnit.SpsTypes.warteOnlType
                    lRetval.mHasF = True
                    lRetval.mHasOnl = True
                    lRetval.mHasFbOnl = True
                Case SpsUnit.SpsTypes.warte3OnlType
                    lRetval.mHasP = True
                    lRetval.mHasOnl = True
                    lRetval.mHasWarteOnl = True
                Case SpsUnit.SpsTypes.notVeEnabledType
                    lRetval.mHasSpsTrig = True
                    lRetval.mHasNotVeEnabled = True
                    lRetval.mHasP = True
                Case SpsUnit.SpsTypes.verriegelnOnType
                    lRetval.mHasP = True
                    lRetval.mHasOnl = True
                    lRetval.mHasVerriegelungEin = True
                Case SpsUnit.SpsTypes.warteZeitVeType
                    lRetval.mHasSpsTrig = True
                    lRetval.mHasP = True
                Case SpsUnit.SpsTypes.anadelType
                    ' For anadel rows, mHasSpsTrig depends on the archive type value; the other
                    ' anadel flags are set for every archive type.
                    If mSpsUnit.mArchivType >= 256 Then
                        lRetval.mHasSpsTrig = True
                    End If
                    lRetval.mHasAnaDelay = True
                    lRetval.mHasOnl = True
                    lRetval.mHasP = True
                Case SpsUnit.SpsTypes.automvlType
                    lRetval.mHasSpsTrig = True
                    lRetval.mHasOnl = True
                    lRetval.mHasP = True
                Case SpsUnit.SpsTypes.warteOnlPrioType
                    lRetval.mHasSpsTrig = True
                    lRetval.mHasP = True
                Case SpsUnit.SpsTypes.pendelnType
                    lRetval.mHasSpsTrig = True
                    lRetval.mHasP = True
                    lRetval.mHasPendeln = True
                Case SpsUnit.SpsTypes.bahnStartType
                    lRetval.mHasP = True
                    lRetval.mHasOnl = True
                    lRetval.mHasBs = True
                Case SpsUnit.SpsTypes.bahnEndType
                    lRetval.mHasP = True
                    lRetval.mHasOnl = True
                    lRetval.mHasBs = True
                Case SpsUnit.SpsTypes.unknownType
                    lRetval.mHasSpsTrig = True
                    lRetval.mHasP = True
                Case SpsUnit.SpsTypes.genKonstType
                    lRetval.mHasSpsTrig = True
                    lRetval.mHasP = True
                    lRetval.mHasNotVeEnabled = True
                Case SpsUnit.SpsTypes.servozange
                    lRetval.mHasP = True
                    lRetval.mHasServozange = True
                Case SpsUnit.SpsTypes.ibgn
                    lRetval.mHasIbgn = True
                Case SpsUnit.SpsTypes.leerType
                Case Else
            End Select
        Next
        Return lRetval
    End Function

    ''' <summary>
    ''' Turns a USER row into its SPS units. Outside VKRC3 and VKRC34 archives a loaded user ini
    ''' file is required, otherwise the exception becomes a row error in updateMovSection. The start
    ''' line, parameter line and trigger lines are generated in that order, the later ones from the
    ''' parameter string.
    ''' </summary>
    Overridable Sub handleUserType(ByVal aSpsSrcUnit As SrcUnit, ByVal aLine As String)
        If Not (mSrcUnit.mArchivType = Globals.ArchivTypes.VKRC3 Or mSrcUnit.mArchivType = Globals.ArchivTypes.VKRC34) Then
            If Not TypeOf mMainForm.mIoSettings.mUserIniFile7 Is UserIniFile Then
                Throw New Exception(FTBNoUserini)
            End If
        End If
        aSpsSrcUnit.mStartLine = aLine
        Dim lUserSps As New UserSpsUnit(aSpsSrcUnit, mMainForm, mSrcUnit.mArchivType, SpsUnit.SpsTypes.userType)
        lUserSps.createStartLine()
        Dim lUserString As String = lUserSps.createParaLine
        lUserSps.createUserTrigLines(lUserString)
    End Sub

    ''' <summary>
    ''' Recompiles one move section from the text. The first move row is parsed into its existing
    ''' unit, whose SPS children are cleared, then every following non-blank row is inserted and
    ''' parsed as an SPS unit until the next move row. aRowNum returns the last row of the section,
    ''' and aMovIndex, when not -1, is advanced for the next section. SPS display must be on;
    ''' otherwise it is switched on, the view re-rendered and False returned.
    ''' </summary>
    Overridable Function updateMovSection(ByRef aRowNum As Integer, Optional ByRef aMovIndex As Integer = -1, Optional ByRef aMovRowNum As Integer = -1) As Boolean
        If mFolgeUnit Is Nothing Then
            Return True
        End If
        If Not mMDIParent.SPSAnzeigenToolStripMenuItem.Checked Then
            MsgBox(FTBMustShowSps)
            mMDIParent.SPSAnzeigenToolStripMenuItem.Checked = True
            UpdateView()
            Return False
        End If
        Dim lLabelCollectionlist As New UniqueElementList
        Dim lSpruenge As New ArrayList
        Dim lLastsps As SrcUnit = Nothing
        Dim lMovUnit As MovUnit = Nothing
        Try
            'alte section löschen und neue section generieren und in parent tree einfügen und angezeigte sru-referenzen holen
            mErrClass = Nothing
            If mLines Is Nothing Then
                mLines = getLines()
                If mLines Is Nothing Then
                    Return False
                End If
            End If
            Dim lOnlCntr As Integer = 0
            Dim lVETrigCntr As Integer = 0
            Dim lSpsCntr As Integer
            Dim lAenderungEingetragen As Boolean
            lSpsCntr = -2
            ' Called with aMovIndex -1, the section start is looked up: getIndexofUnits stores the
            ' last move row at or before aRowNum in aMovRowNum. Called from a loop, the section
            ' starts at aRowNum itself.
            If aMovIndex = -1 Then
                getIndexofUnits(aRowNum, lSpsCntr, aMovRowNum)
            Else
                aMovRowNum = aRowNum
            End If

            ' The ByRef parameter is the loop variable, so the caller learns where the walk
            ' stopped.
            For aRowNum = aMovRowNum To mLines.Length - 1
                mSpsUnit.mSrcUnit = Nothing
                Select Case getRowType(mLines(aRowNum))
                    Case FolgeTextBox.rowtypeMov
                        ' A second move row ends the section; the first one creates lMovUnit.
                        If lMovUnit IsNot Nothing Then ' and spruenge erledigt
                            Exit For
                        End If
                        lAenderungEingetragen = updateMov(lMovUnit, mLines(aRowNum), aMovRowNum, aMovIndex)
                        If lAenderungEingetragen = False Then
                            Return False
                        End If
                        ' Existing SPS children are removed so they are rebuilt from the text, and
                        ' the per-section counters restart.
                        If TypeOf lMovUnit Is MovUnit Then
                            lMovUnit.clearSps()
                        End If
                        lVETrigCntr = 0
                        lOnlCntr = 0
                        lSpsCntr = -1
                    Case Else
                        Dim lInsertedSru As SrcUnit = Nothing
                        Dim lActualSpsTypeIndex As SpsUnit.SpsTypes
                        If mLines(aRowNum).Trim.Length > 0 Then 'leerzeilen sind keine sps - wir bewahgen sie als sru zum späteren draufsetzen dat

                            lActualSpsTypeIndex = mSpsUnit.getSpsType(mLines(aRowNum))
                            ' A row getSpsType cannot classify stops the section; the catch
                            ' reports it at aRowNum + 1, the 1-based row number.
                            If lActualSpsTypeIndex = -1 Then
                                Throw New Exception(FTBUnknownSps)
                            End If
                            ' The position passed to insertSpsUnit is the number of SPS rows
                            ' already inserted in this section minus one: -1 for the first, 0 for
                            ' the second.
                            Dim lIndex As Integer = lSpsCntr
                            If lActualSpsTypeIndex <> SpsUnit.SpsTypes.leerType Then
                                lInsertedSru = lMovUnit.insertSpsUnit(lActualSpsTypeIndex, lIndex)
                                lSpsCntr += 1
                                ' The inserted row is recognised by its text row: with the move on
                                ' row 10, the third SPS row (counter 2 after the increment)
                                ' matches row 13.
                                If mNeueSpsZeilennummer <> -1 AndAlso mNeueSpsZeilennummer = lSpsCntr + aMovRowNum + 1 Then
                                    lLastsps = lInsertedSru
                                End If
                                If TypeOf lInsertedSru Is SrcUnit Then
                                    mSpsUnit.mSrcUnit = lInsertedSru
                                    If lActualSpsTypeIndex = SpsUnit.SpsTypes.userType Then
                                        handleUserType(lInsertedSru, mLines(aRowNum))
                                    Else
                                        ' handleSpsRow reports what the row was; label actions go
                                        ' to lSpruenge and sprungLabel actions to
                                        ' lLabelCollectionlist, each with the number from
                                        ' mSpsParas(1) and the row. OnlRow and IbgnTrig may each
                                        ' appear at most once per section.
                                        Dim lRet As Integer = mSpsUnit.handleSpsRow(mLines(aRowNum), lMovUnit.mSrcUnit.mSpsFlags.mSchaltpktErlaubt)
                                        Select Case lRet
                                            Case SpsUnit.Actions.none 'done
                                            Case SpsUnit.Actions.unknown
                                                Throw New Exception(FTBUnknownSps)
                                            Case SpsUnit.Actions.label 'ja
                                                Dim lSprungLabel As New SprungLabel(Integer.Parse(mSpsUnit.mSpsParas(1)), aRowNum)
                                                lSpruenge.Add(lSprungLabel)
                                            Case SpsUnit.Actions.sprungLabel 'ja
                                                lLabelCollectionlist.AddUnique(New SprungLabel(Integer.Parse(mSpsUnit.mSpsParas(1)), aRowNum))
                                            Case SpsUnit.Actions.OnlRow 'ja
                                                lOnlCntr += 1
                                                If lOnlCntr > 1 Then
                                                    Throw New Exception(FTBOnlOne)
                                                End If
                                            Case SpsUnit.Actions.IbgnTrig 'ja
                                                lVETrigCntr += 1
                                                If lVETrigCntr > 1 Then
                                                    Throw New Exception(FTBIbgnOne)
                                                End If
                                        End Select
                                    End If
                                End If  ' end if is toplevel sru
                            End If
                        End If
                        ' The shared helper is detached after every row so a later call does not
                        ' act on this unit.
                        mSpsUnit.mSrcUnit = Nothing
                End Select
            Next 'for
            ' The loop stopped on the next move row or ran one past the end, so stepping back
            ' leaves aRowNum on the last row of this section.
            aRowNum -= 1
            If TypeOf lMovUnit Is MovUnit Then
                If (lMovUnit.mMovType And lMovUnit.mBewegungen) Then
                    ' When a motion move has only one child left after clearSps, an empty SPS unit
                    ' is added at index 1.
                    If lMovUnit.mSrcUnit.mSrcUnits.Count = 1 Then
                        lMovUnit.insertSpsUnit(SpsUnit.SpsTypes.leerType, 1)
                    End If
                End If
            End If
            ' Converts the remembered unit into its text row: section start plus one plus its
            ' child index. Move on row 10 and the unit at index 2 give row 13.
            If mNeueSpsZeilennummer <> -1 Then
                mNeueSpsZeilennummer = 1 + aMovRowNum + lMovUnit.mSrcUnit.mSrcUnits.IndexOf(lLastsps)
            End If

        Catch ex As Exception
            mErrClass = New ErrClass(aRowNum + 1, ex.Message)
            If mMainForm.mSaveAll Then
                mMainForm.addTab(mFilename)
            End If
            UpdateStatus()
            Return False
        End Try
        ' Labels and jumps are checked for this section only; updateAll repeats the check with the
        ' lists of the whole file.
        If TypeOf mMovUnit Is MovUnit Then
            mErrClass = mMovUnit.checkSpsLabelAndSpruenge(lLabelCollectionlist, lSpruenge)
            If TypeOf mErrClass Is ErrClass Then

                If mMainForm.mSaveAll Then
                    mMainForm.addTab(mFilename)
                End If
                UpdateStatus()
                Return False
            End If
        End If
        Return True
    End Function

    ''' <summary>
    ''' Parses one move row into the existing unit at aMovIndex, computing the index from the row
    ''' when -1 and returning it advanced by one for the next section. Before parsing, the unit
    ''' receives fresh SPS flags from the rows below it. Motion moves write their parameters to the
    ''' dat; labels and jumps are recorded only during a full compile; Folgenstart units lose their
    ''' parameters. Rows past the end and empty rows return True with nothing changed.
    ''' </summary>
    Public Function updateMov(ByRef aMovUnit As MovUnit, ByVal aRow As String, ByVal aMovRowNum As Integer, Optional ByRef aMovIndex As Integer = -1) As Boolean
        If aMovRowNum = -1 Then
            MsgBox("Bug: No Rownum to actualize")
            Return False
        End If

        If aMovRowNum > Me.Lines.Length - 1 Then
            Return True
        End If
        If mFolgeUnit Is Nothing Then
            Return False
        End If
        If aRow = "" Then
            Return True
        End If

        ' Flags are read from the row after the move, which is where its SPS rows start.
        Dim lSpsFlags As SpsFlags = getSpsFlags(aMovRowNum + 1)
        If lSpsFlags.mHasAnaDelay Then
            mHasAnaDelay = True
        End If
        Try
            If aMovIndex = -1 Then
                aMovIndex = getIndexofUnits(aMovRowNum)
            End If
            ' The unit is fetched with the index before it is advanced for the caller.
            Dim lDatSru As SrcUnit = mFolgeUnit.getMovSrcUnitAt(aMovIndex)
            If aMovIndex <> -1 Then
                aMovIndex += 1
            End If
            If lDatSru Is Nothing Then
                Throw New Exception(FTBMovRowNotFound)
            End If
            ' The unit's anadel marker is reset here; updateAll sets it again only on the last
            ' move when any section has an anadel row.
            lDatSru.mHasAnaDelay = False
            lDatSru.mSpsFlags = lSpsFlags
            aMovUnit = createMovUnit(lDatSru, mMainForm, mSrcUnit.mArchivType)
            Dim lMovliste As List(Of String) = aMovUnit.parseMovValues(aRow)
            If aMovUnit.mMovType And aMovUnit.mBewegungen Then
                Dim lType As String = ""
                Dim lpt1 As String = aMovUnit.getPoints(lType)
                mDatFile.setDatParas(lpt1, lType, lMovliste)
            ElseIf aMovUnit.mMovType = MovUnit.movTypes.Label And mMustCommit Then
                mLabels.AddUnique(New SprungLabel(Integer.Parse(aMovUnit.mSrcUnit.mParas(1)), aMovRowNum))
            ElseIf aMovUnit.mMovType = MovUnit.movTypes.Sprung And mMustCommit Then
                mSpruenge.Add(New SprungLabel(Integer.Parse(aMovUnit.mSrcUnit.mParas(1)), aMovRowNum))
            ElseIf aMovUnit.mMovType = MovUnit.movTypes.Folgenstart Then
                aMovUnit.mSrcUnit.mParas.Clear()
            End If
            Return True
        Catch ex As Exception
            mErrClass = New ErrClass(aMovRowNum + 1, ex.Message)
            UpdateStatus()
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Finds the text row of a move unit by counting move rows until the count equals the unit's
    ''' position in getMovSrcUnits. For position 2 and move rows 0, 3 and 5 it returns 5. When no
    ''' row matches, the loop variable is returned, which then equals Lines.Length.
    ''' </summary>
    Function getRowNumofMovUnit(ByVal aMovSrcUnit As SrcUnit) As Integer
        If mFolgeUnit Is Nothing Then
            Return 0
        End If
        Dim lMovIndex As Integer = mFolgeUnit.getMovSrcUnits.IndexOf(aMovSrcUnit)
        Dim lIndex As Integer = -1
        Dim i As Integer
        For i = 0 To Me.Lines.Length - 1
            If getRowType(Me.Lines(i)) = rowtypeMov Then
                lIndex += 1
                If lIndex = lMovIndex Then
                    Return i
                End If
            End If
        Next
        Return i
    End Function

    ''' <summary>
    ''' Returns the zero-based index of the last move row at or before aktZeilennummer, or -1 when
    ''' there is none or fewer than two lines; movRowNum receives that row. spsCounter, when not
    ''' passed as -2, counts recognised SPS rows after that move, the first being 0. Rows 0 move, 1
    ''' SPS, 2 move, 3 SPS, 4 SPS with row 4 and spsCounter -1 give index 1, movRowNum 2 and
    ''' spsCounter 1. A counter passed as -2 is returned as -1.
    ''' </summary>
    Function getIndexofUnits(ByVal aktZeilennummer As Integer, Optional ByRef spsCounter As Integer = -2, Optional ByRef movRowNum As Integer = -1) As Integer
        Dim lMovGesamt As Integer = -1
        ' mLines must have been filled by getLines before the call.
        If mLines.Length < 2 Then
            Return lMovGesamt
        End If
        If mFolgeUnit Is Nothing Then
            Return -1
        End If
        For lZl As Integer = 0 To aktZeilennummer
            If mFolgeUnit.isMov(mLines(lZl).ToUpper) Then
                lMovGesamt += 1
                If spsCounter <> -2 Then
                    spsCounter = -1
                End If
                movRowNum = lZl
            ElseIf spsCounter <> -2 AndAlso mSpsUnit.getSpsType(mLines(lZl)) <> -1 Then 'ignore empty and comments
                spsCounter += 1
            End If
        Next
        If spsCounter = -2 Then
            spsCounter = -1
        End If
        Return lMovGesamt
    End Function

    ''' <summary>
    ''' Index of the last motion row at or before rowNum, counted from -1, over a given row array;
    ''' setToolBase uses it on rows it is editing. rowNum past the end is clamped to the last row.
    ''' </summary>
    Function getIndexOfBewegung(ByVal aLines As String(), ByVal rowNum As Integer) As Integer
        Dim lMovGesamt As Integer = -1
        If mFolgeUnit Is Nothing Then
            Return lMovGesamt
        End If
        If aLines.Length = 0 Then
            Return lMovGesamt
        End If
        If rowNum + 1 > aLines.Length Then
            rowNum = aLines.Length - 1
        End If
        For lZl As Integer = 0 To rowNum
            If mFolgeUnit.isBewegung(aLines(lZl)) Then
                lMovGesamt += 1
            End If
        Next
        Return lMovGesamt
    End Function

    ''' <summary>
    ''' Same count over the rows currently shown in the control.
    ''' </summary>
    Function getIndexOfBewegung(ByVal rowNum As Integer) As Integer
        Dim lMovGesamt As Integer = -1
        If mFolgeUnit Is Nothing Then
            Return lMovGesamt
        End If
        If Me.Lines.Length = 0 Then
            Return lMovGesamt
        End If
        If rowNum + 1 > Me.Lines.Length Then
            rowNum = Me.Lines.Length - 1
        End If
        For lZl As Integer = 0 To rowNum
            If mFolgeUnit.isBewegung(Me.Lines(lZl)) Then
                lMovGesamt += 1
            End If
        Next
        Return lMovGesamt
    End Function

    ''' <summary>
    ''' Maps a text row to a position in the top-level unit list, the list that inserts and deletes
    ''' use. It counts rows matching mrxMov up to currentRow, then walks the units until as many
    ''' matching units have been seen. For units matching at positions 0 and 2 and a row after the
    ''' second matching row, the count 2 yields position 2. A count of 0 stops at the first matching
    ''' unit, and a count larger than the matches leaves the list length.
    ''' </summary>
    Function getIndexOfSrcUnits(ByVal currentRow As Integer) As Integer
        Dim lMovGesamt As Integer = -1
        Dim lCounter As Integer = 0
        Dim lIndex As Integer = 0
        If mFolgeUnit Is Nothing Then
            Return -1
        End If
        If currentRow > Me.Lines.Length - 1 Then
            currentRow = Me.Lines.Length - 1
        End If
        Dim lLines() As String = Me.Lines
        For lZl As Integer = 0 To currentRow
            If mFolgeUnit.mrxMov.IsMatch(lLines(lZl).ToUpper) Then
                lIndex += 1
            End If
        Next
        For lMovGesamt = 0 To mFolgeUnit.mSrcUnit.mSrcUnits.Count - 1
            Dim lsru As SrcUnit = mFolgeUnit.mSrcUnit.mSrcUnits(lMovGesamt)
            If mFolgeUnit.mrxMov.IsMatch(lsru.mStartLine.ToUpper) Then
                lCounter += 1
                If lCounter >= lIndex Then
                    Exit For
                End If
            End If
        Next
        Return lMovGesamt
    End Function

    ''' <summary>
    ''' Clears the move clipboard that is shared by all editors through Globals.
    ''' </summary>
    Overridable Sub clearCopyMovs()
        Globals.clearCopyMovs()
    End Sub

    ''' <summary>
    ''' Stores copied move units and their dat units on the MDI parent so another editor can paste
    ''' them.
    ''' </summary>
    Overridable Sub setCopyMovs(ByVal copyMovs As ArrayList, ByVal copyPoints As ArrayList)
        CType(mMainForm.MdiParent, MDIParent1).mCopyMovs = copyMovs
        CType(mMainForm.MdiParent, MDIParent1).mCopyPoints = copyPoints
    End Sub

    ''' <summary>
    ''' Copies the selection. Plain text always goes to the clipboard first; a partial single-row
    ''' selection returns False, which makes cutUnits fall back to a plain cut. For every selected
    ''' move row the unit, its number prefix and its dat units are collected. If any selected move
    ''' is not a comment, a dialog shows them and the units are stored for pasteUnits; a selection
    ''' of comments only is copied as text.
    ''' </summary>
    Overrides Function copyUnits() As Boolean
        Dim lCursor As Cursor = Me.Cursor
        Dim lBewegungStart, lBewegungEnd As Integer
        Dim lSelectedText As String

        Try
            ' Digit set for reading the leading number of a move row.
            lSelectedText = "0123456789"
            If mFolgeUnit Is Nothing Then
                Return True
            End If
            Me.Copy()
            clearCopyMovs()
            lBewegungStart = GetLineFromCharIndex(SelectionStart)
            lBewegungEnd = GetLineFromCharIndex(SelectionStart + SelectionLength - 1)
            If lBewegungEnd < lBewegungStart Then
                lBewegungEnd = lBewegungStart
            End If
            If lBewegungStart = lBewegungEnd AndAlso SelectionLength < Me.Lines(lBewegungStart).Length And SelectionLength > 0 Then
                Return False ' generic copy oder make error msg
            End If
            Dim lFoundSelectedMov As Boolean = False
            Dim lMovIndexOfRow As Integer = -1
            Dim lMovList As New ArrayList
            Dim lCopyMovs As New ArrayList
            Dim lCopyPoints As New ArrayList
            mLines = getLines()
            For lrow = lBewegungStart To lBewegungEnd
                If mFolgeUnit.isMov(mLines(lrow)) Then
                    ' Copying moves is refused while an edited row is uncompiled, since the units
                    ' would not reflect the text.
                    If Me.mLastModifiedRow <> -1 Then
                        MsgBox(StrUebersKopieren)
                        Return False
                    End If
                    lFoundSelectedMov = True
                    lMovIndexOfRow = getIndexofUnits(lrow)
                    Dim lSrcUnit As SrcUnit = mFolgeUnit.getMovSrcUnitAt(lMovIndexOfRow)
                    lCopyMovs.Add(lSrcUnit)
                    Dim lPoint As String = ""
                    Dim lPoint2 As String = ""
                    Dim lMovUnit As MovUnit = createMovUnit(lSrcUnit, mMainForm, mSrcUnit.mArchivType)
                    If lMovUnit.mMovType And lMovUnit.mBewegungen Then
                        Dim lNrStr As String = ""
                        For i = 0 To mLines(lrow).Length - 1
                            If Not lSelectedText.Contains(mLines(lrow)(i)) Then
                                Exit For
                            End If
                            lNrStr &= mLines(lrow)(i)
                        Next
                        lMovList.Add(lNrStr)
                        lPoint = lMovUnit.getPoints(lPoint2)
                        ' Two-point moves copy coordinates of both points followed by parameters
                        ' of both; other motion moves copy parameters then coordinates. pasteUnits
                        ' inserts them in this order.
                        If lMovUnit.mMovType = MovUnit.movTypes.Kcirc Or lMovUnit.mMovType = MovUnit.movTypes.Circ Then
                            If lPoint <> -1 And lPoint2 <> -1 Then
                                Dim lCoordSru As SrcUnit = mDatFile.getCoordSrcUnitOfPoint(lPoint)
                                lCopyPoints.Add(lCoordSru)
                                lCoordSru = mDatFile.getCoordSrcUnitOfPoint(lPoint2)
                                lCopyPoints.Add(lCoordSru)
                                Dim lParaSru As SrcUnit = mDatFile.getParaSrcUnitOfPoint(lPoint)
                                lCopyPoints.Add(lParaSru)
                                lParaSru = mDatFile.getParaSrcUnitOfPoint(lPoint2)
                                lCopyPoints.Add(lParaSru)
                            End If
                        Else
                            If lPoint <> -1 Then
                                Dim lParaSru As SrcUnit = mDatFile.getParaSrcUnitOfPoint(lPoint)
                                lCopyPoints.Add(lParaSru)
                                Dim lCoordSru As SrcUnit = mDatFile.getCoordSrcUnitOfPoint(lPoint)
                                lCopyPoints.Add(lCoordSru)
                            End If
                        End If
                    End If
                End If
            Next

            Dim lGenericCopy As Boolean = True
            Dim lTextstring As String = ""
            If lFoundSelectedMov Then
                Dim lDlg As New CopyDlg()
                Dim lMovNrIndex As Integer = 0
                For Each lSru As SrcUnit In lCopyMovs
                    Dim lNextMov As MovUnit = createMovUnit(lSru, mMainForm, mSrcUnit.mArchivType)
                    Dim lMovItemtext As String = ""
                    If lNextMov.mMovType And lNextMov.mBewegungen Then
                        If lMovNrIndex < lMovList.Count Then
                            lMovItemtext = lMovList(lMovNrIndex) & " "
                        End If
                        lMovNrIndex += 1
                    End If
                    lMovItemtext &= lNextMov.getShortMovRow()
                    lDlg.ListBox1.Items.Add(lMovItemtext)

                    If lNextMov.mMovType <> MovUnit.movTypes.Comment Then
                        lGenericCopy = False
                        ' With no selection, the clipboard gets the move row with its SPS rows,
                        ' rendered the same way as in getAllText.
                        If SelectionLength = 0 Then
                            lTextstring = lMovItemtext & vbNewLine
                            For lSpscnt = 0 To lSru.mSrcUnits.Count - 2
                                mSpsUnit.mSrcUnit = lSru.mSrcUnits(lSpscnt)
                                lTextstring &= mSpsUnit.getShortSpsRow & vbNewLine
                            Next
                            Clipboard.SetText(lTextstring)
                        End If
                    Else
                        lTextstring &= lMovItemtext & vbNewLine
                    End If
                Next
                If Not lGenericCopy Then
                    If Not lDlg.ListBox1.Items.Count > 0 Then
                        Return True
                    End If
                    lDlg.CbCoordinates.Checked = True
                    lDlg.ShowDialog()
                    ' With coordinates unchecked the dat units are dropped, which makes pasteUnits
                    ' overwrite existing moves instead of inserting new points.
                    If Not lDlg.CbCoordinates.Checked Then
                        lCopyPoints.Clear()
                    End If
                    setCopyMovs(lCopyMovs, lCopyPoints)
                    Return True
                Else
                    Clipboard.SetText(lTextstring)
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
            Return False
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Handles Delete or Backspace on a single row. A selection is passed to deleteUnits. Each move
    ''' type has a fixed length: when the row is exactly one shorter, the whole unit and its dat
    ''' points are removed; when it is shorter than that length plus one, a message explains the
    ''' limit; otherwise False lets the key edit the text. For a Lin row (length 7) a row of 6
    ''' characters is deleted and one of 7 shows the message. Exceptions are swallowed and give
    ''' False.
    ''' </summary>
    Overrides Function deleteUnit() As Boolean
        If SelectionLength > 0 Then
            Return deleteUnits()
        End If
        If mCurrentRow = -1 Then 'or selections länger als eine zeile
            Return False
        End If
        Dim lReturn As Boolean = False
        If mCurrentRow < Me.Lines.Length Then

            Dim lRow As String = Me.Lines(mCurrentRow)
            Dim lCommentEndIndex As Integer = 0
            Try
                Dim lType As Integer = mMovUnit.getMovType(lRow)
                Select Case lType
                    Case MovUnit.movTypes.Ptp
                        lCommentEndIndex = 7
                    Case MovUnit.movTypes.Lin
                        lCommentEndIndex = 7
                    Case MovUnit.movTypes.Klin
                        lCommentEndIndex = 8
                    Case MovUnit.movTypes.Circ
                        lCommentEndIndex = 8
                    Case MovUnit.movTypes.Comment
                        lCommentEndIndex = 6
                    Case MovUnit.movTypes.Folgenstart
                        lCommentEndIndex = 21
                    Case MovUnit.movTypes.Sprung
                        lCommentEndIndex = 5
                    Case MovUnit.movTypes.Label
                        lCommentEndIndex = 5
                End Select

                Dim lIndexOfRow As Integer = getIndexOfSrcUnits(mCurrentRow)
                Dim lMovUnit As MovUnit = createMovUnit(mFolgeUnit.mSrcUnit.mSrcUnits(lIndexOfRow), mMainForm, mSrcUnit.mArchivType)
                If lRow.Length = lCommentEndIndex - 1 Then
                    ' Comment units are never deleted this way; Exit Function returns False.
                    If lType = MovUnit.movTypes.Comment Then
                        MsgBox(FTBNotDelMovComment1 & vbNewLine & FTBNotDelMovComment2)
                        Exit Function
                    End If
                    Dim lpt As String = ""
                    Dim lreverspt As String = ""
                    If lMovUnit.mMovType And lMovUnit.mBewegungen Then
                        lpt = lMovUnit.getPoints(lreverspt)
                        If lpt <> -1 Then
                            mDatFile.removeDatSrcUnitsAt(lpt)
                        End If
                        If lreverspt <> -1 Then
                            mDatFile.removeDatSrcUnitsAt(lreverspt)
                        End If
                    End If
                    mFolgeUnit.mSrcUnit.mSrcUnits.RemoveAt(lIndexOfRow)

                    MsgBox(FTBDeleted)
                    updateParaBlocks()

                    UpdateView()
                    mDatListCtrl.updateView()
                    lReturn = True
                ElseIf lRow.Length < lCommentEndIndex + 1 Then
                    If lType = MovUnit.movTypes.Comment Then
                        MsgBox(FTBNotDelMovComment1 & vbNewLine & FTBNotDelMovComment2)
                    Else
                        MsgBox(FTBDelMovComment1 & vbNewLine & FTBDelMovComment2)
                    End If
                End If
            Catch ex As Exception
                'do nothing
            End Try
        End If
        Return lReturn
    End Function

    ''' <summary>
    ''' Deletes selected rows. A selection inside one row is removed as plain text with an undo
    ''' step. Otherwise move rows are removed bottom-up, each with its dat points, after
    ''' confirmation for Folgenstart and for motion moves above the Folgenstart row. A selection
    ''' without move rows is removed as plain text and marks the edited row for compiling.
    ''' </summary>
    Overrides Function deleteUnits() As Boolean
        Dim lStartIndex As Integer
        Dim lReturn As Boolean = False
        Dim lBewegungStart As Integer = GetLineFromCharIndex(SelectionStart)
        Dim lBewegungEnd As Integer = GetLineFromCharIndex(SelectionStart + SelectionLength - 1)
        If lBewegungEnd < lBewegungStart Then
            lBewegungEnd = lBewegungStart
        End If
        setDirtyFlag()
        If lBewegungStart = lBewegungEnd AndAlso SelectionLength > 0 And SelectionLength < Me.Lines(lBewegungStart).Length Then
            mLastModifiedRow = lBewegungStart
            SaveUndo()
            Dim lStart As Integer = SelectionStart
            Me.Text = Me.Text.Remove(SelectionStart, SelectionLength)
            SelectionStart = lStart
            Return True
        End If
        lStartIndex = -1

        Try
            mLines = getLines()
            Dim lIndexDelMov As Integer = -1
            Dim lMovIndexOfRow As Integer
            Dim lUndoSaved As Boolean
            ' Only files without mIsUp look for a Folgenstart row; its row number guards motion
            ' moves above it.
            If Not mFolgeUnit.mIsUp Then
                For lZl = 0 To mLines.Length - 1
                    If mLines(lZl).ToLower.Contains("folgenstart") Then
                        lIndexDelMov = lZl
                        Exit For
                    End If
                Next
            End If

            lUndoSaved = False
            Dim lMovSeleted As Boolean = False
            ' Rows are walked from the bottom so the indices of moves above a removed one stay
            ' valid.
            For lZl As Integer = lBewegungEnd To lBewegungStart Step -1
                If Me.mFolgeUnit.isMov(mLines(lZl)) Then
                    ' Without immediate compiling, the text is compiled once before the first
                    ' removal so the unit indices match the rows.
                    If Not mMDIParent.mSettings.Direktuebersetzen And Not lMovSeleted Then
                        updateAll()
                        lMovSeleted = True
                    End If
                    lMovIndexOfRow = getIndexofUnits(lZl)
                    Dim lMovUnit As MovUnit = createMovUnit(mFolgeUnit.getMovSrcUnitAt(lMovIndexOfRow), mMainForm, mSrcUnit.mArchivType)
                    If lIndexDelMov > lZl AndAlso lMovUnit.mMovType And lMovUnit.mBewegungen Then
                        If MsgBox(FTBDelFirstMov, MsgBoxStyle.OkCancel) = MsgBoxResult.Cancel Then
                            lReturn = True
                            Exit For
                        End If
                    End If
                    Dim lDatPoint As String = ""
                    Dim lReverseDatPoint As String = ""

                    If lMovUnit.mMovType = MovUnit.movTypes.Folgenstart Then
                        If MsgBox(FTBDelFolgestart, MsgBoxStyle.OkCancel) = MsgBoxResult.Cancel Then
                            lReturn = True
                            Exit For
                        End If
                    End If
                    ' One undo step covers all removals of this call.
                    If Not lUndoSaved Then
                        SaveUndo()
                        lUndoSaved = True
                    End If
                    If lMovUnit.mMovType And lMovUnit.mBewegungen Then
                        lDatPoint = lMovUnit.getPoints(lReverseDatPoint)

                        If lDatPoint <> -1 Then
                            mDatFile.removeDatSrcUnitsAt(lDatPoint)
                        End If
                        If lReverseDatPoint <> -1 Then
                            mDatFile.removeDatSrcUnitsAt(lReverseDatPoint)
                        End If
                    End If
                    mFolgeUnit.removeMovSrcUnitAt(lMovIndexOfRow)
                    lReturn = True
                    Me.OnLineChanged()
                End If
            Next
            If lReturn Then
                mLastModifiedRow = lBewegungStart
                updateParaBlocks()
                UpdateView()
                mDatListCtrl.updateView()
            End If
            If Not lReturn And SelectionLength > 0 Then
                Dim lStart As Integer = SelectionStart
                Me.Text = Me.Text.Substring(0, SelectionStart) & Me.Text.Substring(SelectionStart + SelectionLength)
                lReturn = True
                mLastModifiedRow = lBewegungStart
                SelectionStart = lStart
                If mLinesOld <> Me.Lines.Length Then
                    mLinesOld = Me.Lines.Length
                    mMustCommit = True
                End If
            End If
        Catch ex As Exception
            UpdateView()
            Me.OnLineChanged()
            mDatListCtrl.updateView()
            MsgBox(FTBDelErr & ex.Message)
            Return False
        End Try
        Return lReturn
    End Function

    ''' <summary>
    ''' Cuts through copyUnits and deleteUnits when whole rows are selected, and as plain text when
    ''' copyUnits declined a partial row. Always returns True.
    ''' </summary>
    Overrides Function cutUnits() As Boolean
        'relevante Anweisungsblöcke/Kontrollstrukturen komplett herausziehen und löschen und ausschneiden
        Dim lCursor As Cursor = Me.Cursor
        Try
            If Me.copyUnits Then
                deleteUnits()
            Else
                Cut()
                mLastModifiedRow = GetLineFromCharIndex(SelectionStart)
            End If
        Catch ex As Exception
            Me.Cursor = lCursor
            MsgBox(ex.Message)
        End Try
        Return True
    End Function

    Overridable Function getCopyMovs(ByRef copyMovs As ArrayList) As ArrayList
        copyMovs = mMDIParent.mCopyMovs

        Return mMDIParent.mCopyPoints
    End Function

    ''' <summary>
    ''' Adds the number of points a move type uses: two for Circ and Kcirc, one for Ptp, Lin and
    ''' Klin, none for every other type.
    ''' </summary>
    Private Sub incCoordsCount(ByRef count As Integer, ByVal aMovType As MovUnit.movTypes)
        Select Case aMovType
            Case MovUnit.movTypes.Ptp
                count += 1
            Case MovUnit.movTypes.Lin
                count += 1
            Case MovUnit.movTypes.Circ
                count += 2
            Case MovUnit.movTypes.Klin
                count += 1
            Case MovUnit.movTypes.Kcirc
                count += 2
        End Select
    End Sub

    ''' <summary>
    ''' Pastes copied moves without coordinates by replacing existing moves from the caret on, so
    ''' their points are reused. It counts the points the copies need, asks for confirmation when
    ''' any are needed, checks that enough points exist from the caret to the end, removes moves
    ''' until enough points are freed, and inserts copies at the list position of the first removed
    ''' move. Copies [Circ, Lin] need 3; existing [Circ, Lin, Ptp] lose Circ and Lin.
    ''' </summary>
    Function overwriteMovs(ByVal aCopyMovs As ArrayList) As Boolean
        Dim lCopyNeeded As Integer = 0
        Dim lCopyProvided As Integer = 0
        Dim lMovType As MovUnit.movTypes
        Dim lIndex As Integer
        For Each lsru As SrcUnit In aCopyMovs
            lMovType = mMovUnit.getMovType(lsru.mStartLine)
            incCoordsCount(lCopyNeeded, lMovType)
        Next
        If lCopyNeeded > 0 Then
            If MsgBox(FTBOverwriteMov, MsgBoxStyle.YesNo, FTBPasteNoCoord) = MsgBoxResult.No Then
                Return True
            End If
        End If

        lIndex = GetLineFromCharIndex(SelectionStart)
        Try
            SaveUndo()
            mLines = getLines()
            Dim iMov As Integer = 0
            ' Row 0 is treated as row 1 for finding the first move.
            If lIndex = 0 Then lIndex = 1
            iMov = getIndexofUnits(lIndex)
            Dim lScanMov As Integer = iMov
            Dim lCurrentMov As SrcUnit
            Do
                lCurrentMov = CType(mFolgeUnit.getMovSrcUnitAt(lScanMov), SrcUnit)
                If lCurrentMov IsNot Nothing Then
                    lMovType = mMovUnit.getMovType(lCurrentMov.mStartLine)
                    incCoordsCount(lCopyProvided, lMovType)
                End If
                lScanMov += 1
            Loop Until lCurrentMov Is Nothing

            If lCopyProvided < lCopyNeeded Then
                Throw New Exception("Ab Einfügeposition sind zu wenig Koordinaten")
            End If
            lCopyProvided = 0
            lCurrentMov = CType(mFolgeUnit.getMovSrcUnitAt(iMov), SrcUnit)
            Dim lInsertIndex As Integer = mFolgeUnit.mSrcUnit.mSrcUnits.IndexOf(lCurrentMov)
            While lCopyProvided < lCopyNeeded
                lCurrentMov = CType(mFolgeUnit.getMovSrcUnitAt(iMov), SrcUnit)
                lMovType = mMovUnit.getMovType(lCurrentMov.mStartLine)
                incCoordsCount(lCopyProvided, lMovType)
                ' Each pass reads and removes at the same index iMov, relying on the next move
                ' taking that index.
                mFolgeUnit.removeMovSrcUnitAt(iMov)
            End While

            Dim ltempSrclist As New List(Of SrcUnitBase)
            For Each lSruCopy As SrcUnit In aCopyMovs
                ' Copies are inserted, so the stored clipboard units stay unchanged and can be
                ' pasted again.
                Dim lnewcopy As SrcUnit = CType(lSruCopy.copySrcUnit(), SrcUnit)
                ltempSrclist.Add(lnewcopy)
            Next
            mFolgeUnit.mSrcUnit.mSrcUnits.InsertRange(lInsertIndex, ltempSrclist)
            UpdateView()
            Commit()
        Catch ex As Exception
            MsgBox(ex.Message, , FTBErrPaste)
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Decides how clipboard text is pasted. When every line contains "--...--", a dialog chooses
    ''' between keeping only the comment parts (Yes), text paste (No) or cancel. Lines that start
    ''' with a comment become new comment move units; a line matching lBewegungRegex in lower case
    ''' forces text paste. Returns True when it pasted or the dialog was cancelled, False when the
    ''' caller should paste the clipboard itself.
    ''' </summary>
    Private Function pasteWithComments(ByVal firstRow As Integer) As Boolean
        Dim lBewegungRegex As Regex
        Dim lKommentarZeileRegex As Regex
        Dim lKommentarRegex As Regex
        lBewegungRegex = New Regex("a\d+\s*=|bs (a|f)\d+|bs (ana|bin)|f\d+\s*=|fb psps|(?<!(verr).*)warte bis|t\s*\d+.+\[\s*1/10sek\s*\]repeat up\d+ n=|(?<!(repeat)\s)up\d+\s*=|(?<!(bs)\s*)bin\d+\s*\(.+\)\s*=|goto spslabel|repeat makrospsmakro\d+|user|spslabel|t\s*\d+.+stop|^\s*(\d+:)*\s*($|;%{se})|m\d+\s*=|i\s*\d+\s*\(.+\)\s*=zange\d+|f\d+\s*= .+( < | > | = | ! | <= | >= )|puls|fb onl|warte onl|warte\s*(!|\().+zeitverr.+prio|ana\d+.+konst:|ana\d+.+vprop:|ana\d+.+(kst\+p):.+(pendel):|pendeln.+figur.+amplitude.+periodeverr.+aus|ibg|makro anfang|servozange|users|userr|warte\s+zeit")
        lKommentarZeileRegex = New Regex("^--.+--")
        lKommentarRegex = New Regex("--.+--")
        Dim lClipboardText As String = Clipboard.GetText()
        Dim llines As New List(Of String)
        Using lSr As New StringReader(lClipboardText)
            While lSr.Peek <> -1
                llines.Add(lSr.ReadLine)
            End While
        End Using
        Dim lPasteAsText As Boolean = False
        Dim lPasteAsCommentLines As New List(Of SrcUnitBase)
        Dim lAllAreComments As Boolean = True
        For Each lrow As String In llines
            If Not lKommentarRegex.IsMatch(lrow) Then
                lAllAreComments = False
            End If
        Next
        If lAllAreComments Then
            Dim ldlg As New PasteCommentdlg
            Dim lresult As DialogResult = ldlg.ShowDialog()
            If lresult = Windows.Forms.DialogResult.Yes Then
                Dim lcommentlines As String = ""
                For lIndex = 0 To llines.Count - 1
                    Dim lStart As Integer = llines(lIndex).IndexOf("--")
                    ' Text before "--" is cut away only where "--" does not already start the
                    ' line.
                    If lStart > 0 Then
                        lcommentlines &= llines(lIndex).Substring(lStart) & vbNewLine
                        llines(lIndex) = llines(lIndex).Substring(lStart)
                    End If
                Next
                If lcommentlines.Length > 0 Then
                    Clipboard.SetText(lcommentlines)
                End If
            ElseIf lresult = Windows.Forms.DialogResult.No Then
                lPasteAsText = True
            Else
                Return True
            End If
        End If
        Try
            For Each lrow As String In llines
                If lKommentarZeileRegex.IsMatch(lrow.Trim) Then
                    Dim lMovSru As SrcUnit = mMovUnit.getDefaultMovComment
                    Dim lMovUnit = createMovUnit(lMovSru, mMainForm, mSrcUnit.mArchivType)
                    lMovUnit.mSrcUnit.mParas = lMovUnit.parseCommentValues(lrow)
                    lMovUnit.setMovValuesOfSrcUnit()
                    lMovUnit.updateFooter()
                    lPasteAsCommentLines.Add(lMovSru)
                End If
                If lBewegungRegex.IsMatch(lrow.ToLower()) Then
                    lPasteAsText = True
                End If
            Next

            If lPasteAsText Then
                Dim lMustPasteClipboard As Boolean = False
                SaveUndo()
                lPasteAsCommentLines.Clear()
                Dim lZahlstring As String = "0123456789"
                Dim lCopyTextstring As String = ""
                For lIndex As Integer = 0 To llines.Count - 1
                    Dim llineText As String = llines.Item(lIndex).Trim
                    ' A line break is kept after each line when several lines were pasted, or
                    ' after a single line when the clipboard text ended with one.
                    If llines.Count > 1 Then
                        llineText &= vbNewLine
                    ElseIf llines.Count = 1 AndAlso lClipboardText.EndsWith(vbNewLine) Then
                        llineText &= vbNewLine
                    End If
                    ' Comment lines not starting with a digit get a "1: " prefix so they parse as
                    ' move rows: "-- a --" becomes "1: -- a --". If no line needed one, False
                    ' hands the unchanged clipboard back to the caller.
                    If lKommentarRegex.IsMatch(llineText) AndAlso Not lZahlstring.Contains(llineText(0)) Then
                        llineText = "1: " & llineText
                        lMustPasteClipboard = True
                    End If
                    lCopyTextstring &= llineText
                Next
                If Not lMustPasteClipboard Then
                    Return False
                End If
                Clipboard.SetText(lCopyTextstring)
                Dim lInitialLineCount As Integer = Lines.Length
                MyBase.Paste()
                ' Added rows require a full commit later.
                If Lines.Length > lInitialLineCount Then
                    mMustCommit = True
                End If
                Return True
            End If
            If lPasteAsCommentLines.Count > 0 Then 'comments pasten
                ' Without immediate compiling, the text is compiled first so the row-to-unit
                ' mapping used for the insert position is current.
                If Not mMDIParent.mSettings.Direktuebersetzen Then
                    updateAll()
                    updateParaBlocks()
                End If
                SaveUndo()
                Dim lInsertSrcListIdx As Integer = getIndexOfSrcUnits(firstRow)
                ' InsertUnits places new units before the unit at the caret, otherwise after it;
                ' the same rule holds in every insert command.
                If mMDIParent.mSettings.InsertUnits Then
                    mFolgeUnit.mSrcUnit.mSrcUnits.InsertRange(lInsertSrcListIdx, lPasteAsCommentLines)
                Else
                    mFolgeUnit.mSrcUnit.mSrcUnits.InsertRange(lInsertSrcListIdx + 1, lPasteAsCommentLines)
                End If
                UpdateView()
                Me.SelectionStart = Me.GetFirstCharIndexFromLine(firstRow)
                Return True
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
            Return False
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Pastes what the last copy left. When both text and copied moves exist, a dialog picks moves
    ''' (Yes) or text (No clears the move clipboard). Moves without dat units and with a motion move
    ''' go to overwriteMovs; no moves means a text paste. Otherwise the selection is deleted, the
    ''' copied dat units are inserted after the point before the caret, the moves are inserted at
    ''' the caret, and the last pasted move row is selected.
    ''' </summary>
    Overrides Function pasteUnits() As Boolean
        setDirtyFlag()
        Dim lCopyMovSrcUnit As SrcUnit
        Dim lCopyMovs As ArrayList = Nothing
        Dim lCopyPoints As ArrayList = getCopyMovs(lCopyMovs)

        If Clipboard.ContainsText And lCopyMovs.Count > 0 Then
            Dim lDlg As New PasteMovOrTextDlg
            Dim lresult = lDlg.ShowDialog()
            If lresult = Windows.Forms.DialogResult.Yes Then
                'nothing to do
            ElseIf lresult = Windows.Forms.DialogResult.No Then
                If Clipboard.ContainsText Then
                    Globals.clearCopyMovs()
                    lCopyPoints = getCopyMovs(lCopyMovs)
                End If
            End If
        End If

        Dim lContainsMov As Boolean = False
        ' An empty coordinate list with moves present means the coordinates were unchecked in the
        ' copy dialog.
        If lCopyMovs.Count > 0 And lCopyPoints.Count = 0 Then 'mov pasting
            For Each lCopySru As SrcUnit In lCopyMovs
                If mMovUnit.getMovType(lCopySru.mStartLine) And mMovUnit.mBewegungen Then
                    lContainsMov = True
                End If
            Next
            If lContainsMov Then
                Return overwriteMovs(lCopyMovs)
            End If
        End If

        Dim lStartIndex As Integer = GetLineFromCharIndex(SelectionStart)
        Dim lEndIndex As Integer = GetLineFromCharIndex(SelectionStart + SelectionLength - 1)

        If lCopyMovs.Count = 0 Then 'generic paste
            mLastModifiedRow = lStartIndex
            If Clipboard.ContainsText Then
                If Not pasteWithComments(lStartIndex) Then
                    MyBase.Paste()
                End If
            End If
            Return True
        End If
        ' Pasting moves is refused while an edited row is uncompiled.
        If mLastModifiedRow <> -1 Then
            MsgBox(StrUebersEinfuegen)
            Return False
        End If

        Dim lPastedMovCount As Integer = -1
        Dim lLastModifiedMov As SrcUnit = Nothing
        Try
            SaveUndo()
            If SelectionLength > 0 Then 'aktion bei multiselection
                If lStartIndex = lEndIndex Then
                    If SelectionLength >= Me.Lines(lStartIndex).Length Then
                        deleteUnits()
                        ' After deleting a selection of whole rows, the insert row moves up by
                        ' one.
                        lStartIndex -= 1
                    End If
                Else
                    deleteUnits()
                    lStartIndex -= 1
                End If
            End If
            mLines = getLines()
            If lCopyMovs.Count > 0 Then
                If Not mMDIParent.mSettings.Direktuebersetzen Then
                    updateAll()
                End If
                Dim lbFoldstart As Boolean = Me.mFolgeUnit.mIsUp 'isfolge
                ' Without mIsUp, a Folgenstart row at or above the insert row allows motion moves;
                ' otherwise each pasted motion move shows a warning but is still inserted.
                If Not lbFoldstart Then
                    For i = 0 To lStartIndex
                        If Me.Lines(i).Contains("Folgenstart") Then
                            lbFoldstart = True
                            Exit For
                        End If
                    Next
                End If
                Dim lBewegungsIndex As String = "0"
                Dim lMovIndexOfRow As Integer = 0
                lMovIndexOfRow = getIndexofUnits(lStartIndex)
                lCopyMovSrcUnit = mFolgeUnit.getMovSrcUnitAt(lMovIndexOfRow)
                If lCopyMovSrcUnit Is Nothing Then
                    MsgBox(FTBInvInsPos)
                    Return True
                End If
                Dim lDatAppendFlag As Boolean = mustAppendDat()
                Dim lDatItemOfPrev As String = ""
                Dim lDatIndexOfPrev As String = ""
                lBewegungsIndex = getPrevNextPoint(lDatItemOfPrev, lDatIndexOfPrev)

                Dim ltempSrclist As New List(Of SrcUnitBase)
                For Each lSruCopy As SrcUnit In lCopyPoints
                    Dim lnewcopy As SrcUnit = CType(lSruCopy.copySrcUnit(), SrcUnit)
                    ltempSrclist.Add(lnewcopy)
                Next
                ' The dat units go in after the point returned by getPrevNextPoint, with
                ' mustAppendDat deciding the append flag the same way as for a new move.
                mDatFile.insertSrcUnitsAt(lBewegungsIndex, ltempSrclist, lDatAppendFlag)
                Dim lInsertIndex As Integer = getIndexOfSrcUnits(lStartIndex)
                If Not mMDIParent.mSettings.InsertUnits Then
                    lInsertIndex += 1
                End If
                For Each lCopyMovSrcUnit In lCopyMovs
                    lLastModifiedMov = CType(lCopyMovSrcUnit.copySrcUnit, SrcUnit)
                    If ((mMovUnit.getMovType(lLastModifiedMov.mStartLine) And mMovUnit.mBewegungen)) And Not lbFoldstart Then
                        MsgBox(FTBFsNoMov)
                    End If
                    Dim lMov = createMovUnit(lLastModifiedMov, mMainForm, mSrcUnit.mArchivType)
                    lMov.parseMovValues(lMov.getShortMovRow)
                    mFolgeUnit.mSrcUnit.mSrcUnits.Insert(lInsertIndex, lLastModifiedMov)
                    lPastedMovCount += 1
                    lInsertIndex += 1
                Next

            End If
            updateParaBlocks()

            UpdateView()
            mDatListCtrl.updateView()
            If lLastModifiedMov Is Nothing Then
                lStartIndex += 1
                Me.SelectionStart = Me.GetFirstCharIndexFromLine(lStartIndex)
                Dim lLenght As Integer = Me.GetFirstCharIndexFromLine(lStartIndex + lPastedMovCount) + Me.Lines(lStartIndex + lPastedMovCount).Length
                SelectionLength = lLenght - Me.SelectionStart
            Else
                ' The selection is set on the row of the last pasted move, found through its unit.
                lStartIndex = getRowNumofMovUnit(lLastModifiedMov)
                Me.SelectionStart = Me.GetFirstCharIndexFromLine(lStartIndex)
                Dim lLenght As Integer = Me.GetFirstCharIndexFromLine(lStartIndex) + Me.Lines(lStartIndex).Length
                SelectionLength = lLenght - Me.SelectionStart
            End If
            Me.Select()
        Catch ex As Exception
            MsgBox(FTBErrPaste)
        End Try
    End Function

    ''' <summary>
    ''' Uses the motion move at or before the caret (the first one when none precedes it) as
    ''' reference for an insertion. It returns that move's point number, taking the second one when
    ''' getPoints reports it, and hands back its tool and base as defaults. A non-motion unit at
    ''' that index gives a message and "0".
    ''' </summary>
    Private Function getPrevNextPoint(ByRef aWzg As String, ByRef aBase As String) As String
        Dim lDatIndexOfRow As Integer = getIndexOfBewegung(mCurrentRow)
        Dim lDatItemOfPrev As String = ""
        Dim lDatIndexOfPrev As String = "0"
        If lDatIndexOfRow = -1 Then
            lDatIndexOfRow = 0
        End If
        Dim lDatMovUnit As MovUnit = createMovUnit(mFolgeUnit.getBewegungAt(lDatIndexOfRow), mMainForm, mSrcUnit.mArchivType)
        If lDatMovUnit.mMovType And lDatMovUnit.mBewegungen Then
            lDatIndexOfPrev = lDatMovUnit.getPoints(lDatItemOfPrev)
            If lDatItemOfPrev <> "-1" Then
                lDatIndexOfPrev = lDatItemOfPrev
            End If
            aWzg = lDatMovUnit.getWzg
            aBase = lDatMovUnit.getBase
        Else
            MsgBox(FTBNoPaste1 & vbNewLine & FTBNoPaste2)
            Return lDatIndexOfPrev
        End If
        Return lDatIndexOfPrev
    End Function

    ''' <summary>
    ''' Decides the append flag for inserting dat units. With InsertUnits (insert before), a caret
    ''' on a motion row gives False; otherwise True when any motion row lies at or above the caret.
    ''' Without InsertUnits, a caret on a motion row gives True and other rows follow the same rule.
    ''' Since the caret row is part of the scan, a motion caret row always counts as a previous
    ''' move.
    ''' </summary>
    Private Function mustAppendDat() As Boolean
        Dim lHasPrevMov As Boolean = False
        Dim lActLineIsMov As Boolean = mFolgeUnit.isBewegung(Me.Lines(mCurrentRow))
        For i = 0 To mCurrentRow
            If mFolgeUnit.isBewegung(Me.Lines(i)) Then
                lHasPrevMov = True
            End If
        Next
        If mMDIParent.mSettings.InsertUnits Then
            If lActLineIsMov Then
                Return False
            End If
            If lHasPrevMov Then
                Return True
            End If
            Return False
        Else
            If lActLineIsMov Then
                Return True
            Else
                If lHasPrevMov Then
                    Return True
                End If
                Return False
            End If
        End If
    End Function

    ''' <summary>
    ''' Inserts a new default move. Without mIsUp it needs a Folgenstart row at or above the caret.
    ''' Motion moves also get dat units placed after the reference point from getPrevNextPoint and
    ''' take its tool and base. The undo snapshot is taken before any change and pushed after the
    ''' Try block, then footers are regenerated and the new row selected.
    ''' </summary>
    Public Function insertNewMov(ByVal aMovType As MovUnit.movTypes) As Boolean
        'ptp/ lin#/ circ
        If mFolgeUnit Is Nothing Then
            Return False
        End If
        Dim lfoundfolgenstart As Boolean = mFolgeUnit.mIsUp
        If Not lfoundfolgenstart Then
            For i As Integer = 0 To mCurrentRow
                If Me.Lines(i).Contains("Folgenstart") Then
                    lfoundfolgenstart = True
                    Exit For
                End If
            Next
        End If

        If Not lfoundfolgenstart Then
            ' Move types are tested as bit flags, so a type sharing a bit with Sprung gets the
            ' jump message.
            If aMovType And MovUnit.movTypes.Sprung Then
                MsgBox(FTBJumpFs)
            ElseIf aMovType And mMovUnit.mBewegungen Then
                MsgBox(FTBFsNoMov)
            End If
            Return False
        End If
        Dim ldatUndoUnit As UndoUnit
        Dim ldatUndoSrcUnit As SrcUnit = CType(mDatFile.mSrcUnit.copySrcUnit, SrcUnit)
        Dim lUndoSrcUnit As SrcUnit = CType(mSrcUnit.copySrcUnit, SrcUnit)
        ldatUndoUnit = New UndoUnit(lUndoSrcUnit, ldatUndoSrcUnit)
        Dim lnewMovSrcUnit As SrcUnit = Nothing
        Dim lnewMovUnit As MovUnit = Nothing
        Try
            If mLastModifiedRow <> -1 Then
                MsgBox(StrUebersEinfuegen)
                Return False
            End If

            Dim lInsertIndex = getIndexOfSrcUnits(mCurrentRow)
            Dim lPt1 As String = ""
            Dim lpt2 As String = ""
            Dim lBewegungsIndex As String = getPrevNextPoint(lPt1, lpt2)
            If lBewegungsIndex = "" Then
                Return False
            End If
            lnewMovSrcUnit = mMovUnit.getDefaultMovSrcUnit(aMovType)
            lnewMovUnit = createMovUnit(lnewMovSrcUnit, mMainForm, mSrcUnit.mArchivType)
            lnewMovUnit.setWzgBase(lPt1, lpt2)
            lnewMovUnit.parseMovValues(lnewMovUnit.getShortMovRow)
            If lnewMovUnit.mMovType And lnewMovUnit.mBewegungen Then
                Dim lCoordSrcUnits As New List(Of SrcUnitBase)
                ' Two-point moves get two coordinate units made from the reference point's
                ' coordinate line, then the defaults; other moves get the defaults, then one
                ' coordinate unit made from it.
                If aMovType = MovUnit.movTypes.Circ Or aMovType = MovUnit.movTypes.Kcirc Then
                    lCoordSrcUnits.Add(New SrcUnit(mDatFile.getCoordSrcUnitOfPoint(lBewegungsIndex).mStartLine))
                    lCoordSrcUnits.Add(New SrcUnit(mDatFile.getCoordSrcUnitOfPoint(lBewegungsIndex).mStartLine))
                    lCoordSrcUnits.AddRange(mCoordUnit.getDefaultDatSrcUnits(aMovType))
                Else
                    lCoordSrcUnits.AddRange(mCoordUnit.getDefaultDatSrcUnits(aMovType))
                    lCoordSrcUnits.Add(New SrcUnit(mDatFile.getCoordSrcUnitOfPoint(lBewegungsIndex).mStartLine))
                End If
                Dim lDatAppendFlag As Boolean = mustAppendDat()
                mDatFile.insertSrcUnitsAt(lBewegungsIndex, lCoordSrcUnits, lDatAppendFlag)
            End If
            If Not mMDIParent.mSettings.InsertUnits Then
                mFolgeUnit.mSrcUnit.mSrcUnits.Insert(lInsertIndex + 1, lnewMovSrcUnit)
            Else
                mFolgeUnit.mSrcUnit.mSrcUnits.Insert(lInsertIndex, lnewMovSrcUnit)
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
        updateParaBlocks()
        mUndoBuffer.LimitedPush(ldatUndoUnit)
        UpdateView()
        Me.setCursorAtUnit(lnewMovSrcUnit)
        mDatListCtrl.updateView()
        Me.setDirtyFlag()
        Me.Select()
        Return True
    End Function

    ''' <summary>
    ''' Searches from the current row downwards for the row whose move unit is aSrcUnit (same
    ''' object) and selects that row; rows above the caret are not searched.
    ''' </summary>
    Sub setCursorAtUnit(ByVal aSrcUnit As SrcUnit)
        mLines = Me.getLines()
        For lRowIndex = mCurrentRow To Me.Lines.Length - 1
            Dim lMovIndex As Integer = getIndexofUnits(lRowIndex)
            If lMovIndex <> -1 Then
                If CType(mFolgeUnit.getMovSrcUnits()(lMovIndex), SrcUnit) Is aSrcUnit Then
                    SelectionStart = Me.GetFirstCharIndexFromLine(lRowIndex)
                    SelectionLength = Me.Lines(lRowIndex).Length
                    mCurrentRow = lRowIndex
                    Exit For
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Inserts a default expert unit at the caret without regenerating footers; pending edits block
    ''' it.
    ''' </summary>
    Overrides Function insertNewExpertRow() As Boolean
        If mFolgeUnit Is Nothing Then
            Return False
        End If
        If mLastModifiedRow <> -1 Then
            MsgBox(StrUebersEinfuegen)
            Return False
        End If

        Dim lInsertIndex = getIndexOfSrcUnits(mCurrentRow)
        Dim lnewSru As SrcUnit = mMovUnit.getDefaultExpertUnit()
        SaveUndo()
        setDirtyFlag()
        If mMDIParent.mSettings.InsertUnits Then
            mFolgeUnit.mSrcUnit.mSrcUnits.Insert(lInsertIndex, lnewSru)
        Else
            mFolgeUnit.mSrcUnit.mSrcUnits.Insert(lInsertIndex + 1, lnewSru)
        End If

        UpdateView()
        Me.setCursorAtUnit(lnewSru)
        Me.Select()
    End Function

    ''' <summary>
    ''' Inserts a default comment move at the caret, then regenerates footers, renders and selects
    ''' it; pending edits block it.
    ''' </summary>
    Function insertNewComment() As Boolean
        If mFolgeUnit Is Nothing Then
            Return False
        End If
        If mLastModifiedRow <> -1 Then
            MsgBox(StrUebersEinfuegen)
            Return False
        End If

        Dim lInsertIndex = getIndexOfSrcUnits(mCurrentRow)
        Dim lCommentSru As SrcUnit = mMovUnit.getDefaultMovComment()
        SaveUndo()
        If mMDIParent.mSettings.InsertUnits Then
            mFolgeUnit.mSrcUnit.mSrcUnits.Insert(lInsertIndex, lCommentSru)
        Else
            mFolgeUnit.mSrcUnit.mSrcUnits.Insert(lInsertIndex + 1, lCommentSru)
        End If

        setDirtyFlag()
        updateParaBlocks()
        UpdateView()
        Me.setCursorAtUnit(lCommentSru)
        Me.Select()
        mDatListCtrl.updateView()

        Return True
    End Function

    ''' <summary>
    ''' Inserts the default text of an SPS type under the move that owns the caret row and compiles
    ''' that section. The owner is found from the last non-blank row at or above the caret and must
    ''' be a motion move. The new row is selected afterwards and the scroll position restored.
    ''' </summary>
    Public Overrides Function insertSpsRow(ByVal aSpsTypeIndex As SpsUnit.SpsTypes) As Boolean
        mMainForm.mLastVkrcMovCommand = -1
        mMainForm.mLastVkrcSpsCommand = aSpsTypeIndex
        If mFolgeUnit Is Nothing Then
            Return False
        End If
        Dim lFoundOnl As Integer = 0
        Dim lSpsIndex As Integer = -1
        Dim lFirstVisibleRow As Integer = GetScrollPos(Me.Handle, SB_VERT)
        Try
            mLines = getLines()
            ' VKRC3 and VKRC34 archives use warteZeit3Type in place of warteZeitType.
            If aSpsTypeIndex = SpsUnit.SpsTypes.warteZeitType AndAlso (mSrcUnit.mArchivType = Globals.ArchivTypes.VKRC3 Or mSrcUnit.mArchivType = Globals.ArchivTypes.VKRC34) Then
                aSpsTypeIndex = SpsUnit.SpsTypes.warteZeit3Type
            End If
            Dim i As Integer = mCurrentRow
            For i = mCurrentRow To 0 Step -1
                If mLines(i).Trim <> "" Then
                    Exit For
                End If
            Next
            Dim lMovSrcUnitIndex As Integer = getIndexofUnits(i, lSpsIndex, lFoundOnl)
            Dim lMovUnit As MovUnit = createMovUnit(mFolgeUnit.getMovSrcUnitAt(lMovSrcUnitIndex), mMainForm, mSrcUnit.mArchivType)
            If (lMovUnit.mMovType And lMovUnit.mBewegungen) = 0 Then
                Throw New Exception(FTBNoSps)
            End If
            Dim ldefaultSpsString As String = lMovUnit.getDefaultSps(aSpsTypeIndex) & vbCrLf
            If Not mMDIParent.mSettings.InsertUnits Then
                ' The text goes at the start of the next row, or is appended, with a line break
                ' first when the last row is not empty.
                If mCurrentRow + 1 < Me.Lines.Length Then
                    Me.Text = Me.Text.Insert(Me.GetFirstCharIndexFromLine(mCurrentRow + 1), ldefaultSpsString)
                ElseIf Me.Lines(Me.Lines.Length - 1) = "" Then
                    Me.Text = Me.Text & ldefaultSpsString
                Else
                    Me.Text = Me.Text & vbNewLine & ldefaultSpsString
                End If
            Else
                ' With InsertUnits the row goes before the caret row, so the caret row is moved up
                ' by one first.
                mCurrentRow -= 1 'sps vor mov stellen
                If mCurrentRow + 1 < Me.Lines.Length Then
                    Me.Text = Me.Text.Insert(Me.GetFirstCharIndexFromLine(mCurrentRow + 1), ldefaultSpsString)
                ElseIf Me.Lines(Me.Lines.Length - 1) = "" Then
                    Me.Text = Me.Text & ldefaultSpsString
                Else
                    Me.Text = Me.Text & vbNewLine & ldefaultSpsString
                End If
            End If
            ' Marks the new row so updateMovSection can report where it ends up after compiling.
            mNeueSpsZeilennummer = mCurrentRow + 1
            Me.Update()
            Dim lRowNum As Integer = mCurrentRow
            SaveUndo()
            mLines = getLines()
            If updateMovSection(lRowNum) Then
                updateParaBlocks()
                UpdateView()
            End If
            mCurrentRow = mNeueSpsZeilennummer
            Dim lfirstCharIndex As Integer = Me.GetFirstCharIndexFromLine(mNeueSpsZeilennummer)
            If lfirstCharIndex <> -1 Then

                Me.SelectionStart = lfirstCharIndex
                SelectionLength = Me.Lines(mNeueSpsZeilennummer).Length
            End If
            mDatListCtrl.updateView()
            setDirtyFlag()
            ' The product is computed as Long because row 40000 times 65536 gives 2,621,440,000,
            ' more than an Integer holds.
            Dim lKeyParam As UInteger = 4 + (65536L * lFirstVisibleRow)
            If SetScrollPos(Me.Handle, SB_VERT, lFirstVisibleRow, True) <> -1 Then
                PostMessageA(Me.Handle, WM_VSCROLL, lKeyParam, 0)
            End If
            Me.Select()
            mNeueSpsZeilennummer = -1
        Catch ex As Exception
            MsgBox(ex.Message)
            Return False
        End Try
        Return True

    End Function

    ''' <summary>
    ''' Opens the USER dialog for the current row. Without a user ini file it offers to choose one
    ''' and returns False. A row that cannot be parsed shows the error and is replaced by a built-in
    ''' sample USER row. On OK the edited parameters are written back through writeUserRow.
    ''' </summary>
    Overridable Function userSpsDialog(ByVal movIndex As Integer) As Boolean
        If mMainForm.mIoSettings.mUserIniFile7 Is Nothing Then
            If MsgBox(FTBNoUserEdit1 & vbNewLine & FTBNoUserEdit2, MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                mMainForm.selectUserIniFile7()
            End If
            Return False
        End If
        Dim lUserSpsUnit As UserSpsUnit = Nothing
        Dim lDlg As vw_user_spsDialog = Nothing
        Dim selstart As Integer = Me.SelectionStart
        Try
            lUserSpsUnit = New UserSpsUnit(Me.Lines(mCurrentRow), mMainForm, mSrcUnit.mArchivType, SpsUnit.SpsTypes.userType)
        Catch ex As Exception
            MsgBox(ex.Message)
            lUserSpsUnit = New UserSpsUnit("2: USER_B8_4.Fzg-Nullpunkt_VMT P1= 3 P2= 10 P3= 1 P4= 1 P5= 1 P6= 1 P7=EIN P8=101     [USER_B8_4_Fzg-Nullpunkt_VMT 3  1 1 EIN ]", mMainForm, mSrcUnit.mArchivType, SpsUnit.SpsTypes.userType)
        End Try

        lDlg = New vw_user_spsDialog(mMainForm.mIoSettings.mUserIniFile7, lUserSpsUnit)
        If lDlg.ShowDialog = Windows.Forms.DialogResult.OK Then
            lUserSpsUnit.mSpsParas = lDlg.mUserSpsUnit.mSpsParas
            writeUserRow(lUserSpsUnit)
        End If
        Return True
    End Function

    ''' <summary>
    ''' Puts the USER row of aUserSpsUnit in place of the current row, as one undo step, and
    ''' compiles its move section.
    ''' </summary>
    Protected Sub writeUserRow(ByVal aUserSpsUnit As UserSpsUnit)
        'mIsCommitting ignoriert clicks - wird eingeschaltet undzurueckgesetzt - stattdessen kann mman sonst disable setzen
        MDIParent1.mIsCommitting = True
        ' Clicks are ignored while mIsCommitting is set; the flag is cleared at the end.
        mErrClass = Nothing
        Me.setDirtyFlag()
        Me.SaveUndo()
        aUserSpsUnit.createStartLine()
        Dim ltext = aUserSpsUnit.getShortSpsRow
        Me.replaceLine(mCurrentRow, ltext)
        Me.mLines = Me.getLines()
        ' mCurrentRow is passed ByRef and updateMovSection leaves it on the last row of the
        ' section, so the original row is kept for placing the caret.
        Dim lRowNum As Integer = mCurrentRow
        If updateMovSection(mCurrentRow) Then
            updateParaBlocks()
            UpdateView()
        End If
        Me.SelectionStart = Me.GetFirstCharIndexFromLine(lRowNum)
        MDIParent1.mIsCommitting = False
    End Sub

    ''' <summary>
    ''' Rebuilds the dat entries of a move whose type changed, at the old first point's position.
    ''' Old entries are read, removed, and reinserted in the new type's layout: for Circ and Kcirc
    ''' coordinate, coordinate, parameter, parameter, using copies of the first point when no second
    ''' exists; for other types parameter then coordinate of the first point only.
    ''' </summary>
    Function handleDatChangings(ByVal aMovUnit As MovUnit, ByVal oldPt1 As String, ByVal oldPt2 As String) As Boolean
        Dim lIndex As String = CInt(oldPt1)
        Dim lDatCoordSru As SrcUnit = Nothing
        Dim lDatReverseCoordSru As SrcUnit = Nothing
        Dim lDatParaSru As SrcUnit = Nothing
        Dim lDatReverseParaSru As SrcUnit = Nothing
        If oldPt1 <> -1 Then
            lDatCoordSru = mDatFile.getCoordSrcUnitOfPoint(oldPt1)
            lDatParaSru = mDatFile.getParaSrcUnitOfPoint(oldPt1)
            mDatFile.removeDatSrcUnitsAt(oldPt1)
        End If
        If oldPt2 <> "-1" Then
            lDatReverseCoordSru = mDatFile.getCoordSrcUnitOfPoint(oldPt2)
            lDatReverseParaSru = mDatFile.getParaSrcUnitOfPoint(oldPt2)
            mDatFile.removeDatSrcUnitsAt(oldPt2)
        End If
        mDatFile.refreshDatLabels()
        Dim lCoordParaList As New List(Of SrcUnitBase)
        If aMovUnit.mMovType = MovUnit.movTypes.Kcirc Or aMovUnit.mMovType = MovUnit.movTypes.Circ Then
            lCoordParaList.Add(lDatCoordSru)
            If lDatReverseCoordSru Is Nothing Then
                lCoordParaList.Add(lDatCoordSru.copySrcUnit)
            Else
                lCoordParaList.Add(lDatReverseCoordSru)
            End If
            lCoordParaList.Add(lDatParaSru)
            If lDatReverseParaSru Is Nothing Then
                lCoordParaList.Add(lDatParaSru.copySrcUnit)
            Else
                lCoordParaList.Add(lDatReverseParaSru)
            End If
        Else
            lCoordParaList.Add(lDatParaSru)
            lCoordParaList.Add(lDatCoordSru)
        End If
        mDatFile.insertSrcUnitsAt(lIndex, lCoordParaList, False)
        'datfile paras erstellt
        Return True
    End Function

    ''' <summary>
    ''' Replaces an expert unit from its dialog: the start line becomes a fold header with the
    ''' entered name, and the children become one unit per non-blank code line, trimmed and indented
    ''' by three spaces.
    ''' </summary>
    Function expertDlg(ByVal aMovUnit As MovUnit) As Boolean
        If mCurrentRow < 0 Then
            Return True
        End If
        Dim rowText As String = Me.Lines(mCurrentRow)
        Dim ldlg As New ExpertFoldDlg(aMovUnit, rowText)
        If ldlg.ShowDialog = DialogResult.OK Then
            Try
                mErrClass = Nothing
                Me.setDirtyFlag()
                Me.SaveUndo()
                aMovUnit.mSrcUnit.mStartLine = ";FOLD " & ldlg.TbExpertName.Text.Trim & " ;%{PSE}%MKUKATPVW,%CUSER,%VEXPERT"
                Dim lexpertLines() As String = ldlg.TbExpertCode.Lines
                aMovUnit.mSrcUnit.mSrcUnits.Clear()
                For Each lstring As String In lexpertLines
                    If lstring.Trim.Length > 0 Then
                        aMovUnit.mSrcUnit.mSrcUnits.Add(New SrcUnit("   " & lstring.Trim))
                    End If
                Next
                UpdateView()
            Catch ex As Exception
                MsgBox(ex.Message)
            End Try
        End If
        Return True
    End Function

    ''' <summary>
    ''' Edits a motion move in its dialog. Points and type are read before the dialog so that, when
    ''' the type changed, handleDatChangings can rebuild the dat entries of the old points. The
    ''' values are then written to the unit, footers regenerated and rendered, and the rendered row
    ''' parsed again to write the parameter list to the dat under the current points.
    ''' </summary>
    Overridable Function movEditDialog(ByVal aMovUnit As MovUnit) As Boolean
        Dim lPt1 As String = ""
        Dim lpt2 As String = aMovUnit.getPoints(lPt1)
        Dim lmovType As MovUnit.movTypes = aMovUnit.mMovType
        Dim ldlg As New MovEditDlg(aMovUnit)
        If ldlg.ShowDialog = DialogResult.OK Then
            Try
                mErrClass = Nothing
                Me.setDirtyFlag()
                Me.SaveUndo()
                If lmovType <> aMovUnit.mMovType Then
                    'punkte überschreiben
                    handleDatChangings(aMovUnit, lpt2, lPt1)
                End If
                aMovUnit.setMovValuesOfSrcUnit()
                updateParaBlocks()
                UpdateView()
                Dim lMovrowText As String = aMovUnit.createViewRow
                Dim lNewParaList As List(Of String) = aMovUnit.parseMovValues(lMovrowText)
                lpt2 = aMovUnit.getPoints(lPt1)
                mDatFile.setDatParas(lpt2, lPt1, lNewParaList)
                mDatListCtrl.updateView()
            Catch ex As Exception
                MsgBox(ex.Message)
            End Try
        End If
        Return True
    End Function

    ''' <summary>
    ''' Chooses the double-click action for a move: expert units open their dialog, other non-motion
    ''' units show the hint dialog unless it has been turned off, motion types numbered above Expert
    ''' show a message, and all other motion moves open movEditDialog.
    ''' </summary>
    Public Overridable Sub handleMovDblClck(ByVal aMovIndex As Integer)
        Dim lMovUnit As MovUnit = createMovUnit(mFolgeUnit.getMovSrcUnitAt(aMovIndex), mMainForm, mSrcUnit.mArchivType)
        If (lMovUnit.mMovType And lMovUnit.mBewegungen) = 0 Then
            If lMovUnit.mMovType = MovUnit.movTypes.Expert Then
                expertDlg(lMovUnit)
                Exit Sub
            End If
            If Not mMDIParent.mSettings.DoublClickDialog Then
                Dim lDoppelklickDlg As New DoubelClickDlg(-1)
                lDoppelklickDlg.ShowDialog()
                mMDIParent.mSettings.DoublClickDialog = lDoppelklickDlg.CheckBox1.Checked
            End If

        ElseIf lMovUnit.mMovType > MovUnit.movTypes.Expert Then
            MsgBox("Für diese Bewegung ist kein Dialog verfügbar")
        Else
            movEditDialog(lMovUnit)
        End If

    End Sub

    ''' <summary>
    ''' Macro and UP rows get the open entry before the context menu is shown.
    ''' </summary>
    Overrides Sub handleRightclick()
        Dim lSpsType As SpsUnit.SpsTypes
        If mCurrentRow <> -1 Then
            lSpsType = mSpsUnit.getSpsType(Me.Lines(mCurrentRow))
            If lSpsType = SpsUnit.SpsTypes.makroType _
                    Or lSpsType = SpsUnit.SpsTypes.repeatMakroType _
                    Or lSpsType = SpsUnit.SpsTypes.upType _
                    Or lSpsType = SpsUnit.SpsTypes.repeatUpType Then
                hasMenuItem(FTBOpen)
            End If
        End If
        Me.ContextMenuStrip.Show()
    End Sub

    ''' <summary>
    ''' Double-click on the current row. SPS rows are resolved to their unit by position inside
    ''' their move section: macro and UP rows open their file, USER rows open the USER dialog, and
    ''' other rows show the hint dialog unless it has been turned off. All non-SPS rows go to
    ''' handleMovDblClck.
    ''' </summary>
    Function handleDoubleClick() As Boolean
        If mFolgeUnit Is Nothing Then
            Return True
        End If
        If mCurrentRow <> -1 AndAlso mCurrentRow < Lines.Length Then
            mLines = getLines()
            If mLines Is Nothing Then
                Return False
            End If
            Dim lRowType As Integer = getRowType(mLines(mCurrentRow))
            Dim lSpsType As SpsUnit.SpsTypes = mSpsUnit.getSpsType(mLines(mCurrentRow))
            Dim lUserTrigIndex As Integer = -1

            Dim lMovIndex As Integer = getIndexofUnits(mCurrentRow, lUserTrigIndex)
            ' A move index beyond the number of move units means the row belongs to a move not yet
            ' compiled into the tree.
            If lMovIndex > mFolgeUnit.getMovSrcUnitCount() Then
                MsgBox(FTBNoMovNew)
                Return False
            End If
            If lRowType = rowtypeSps Then
                If lMovIndex = -1 Then
                    Return True
                End If
                Dim lMovUnit As MovUnit = createMovUnit(mFolgeUnit.getMovSrcUnitAt(lMovIndex), mMainForm, mSrcUnit.mArchivType)
                Dim lSpsSru As SrcUnit = lMovUnit.getSpsSrcUnitAt(lUserTrigIndex)
                If lSpsSru Is Nothing Then
                    If Not mMDIParent.mSettings.DoublClickDialog Then
                        Dim lDoppelklickDlg As New DoubelClickDlg(-1)
                        lDoppelklickDlg.ShowDialog()
                        mMDIParent.mSettings.DoublClickDialog = lDoppelklickDlg.CheckBox1.Checked
                    End If
                    Return False
                End If
                If lSpsType = SpsUnit.SpsTypes.makroType Then
                    openUpMakro(mLines(mCurrentRow))
                ElseIf lSpsType = SpsUnit.SpsTypes.repeatMakroType Then
                    openUpMakro(mLines(mCurrentRow))
                ElseIf lSpsType = SpsUnit.SpsTypes.upType Then
                    openUpMakro(mLines(mCurrentRow))
                ElseIf lSpsType = SpsUnit.SpsTypes.repeatUpType Then
                    openUpMakro(mLines(mCurrentRow))
                ElseIf lSpsType = SpsUnit.SpsTypes.userType Then
                    userSpsDialog(lMovIndex)
                Else
                    If Not mMDIParent.mSettings.DoublClickDialog Then
                        Dim lDoppelklickDlg As New DoubelClickDlg(-1)
                        lDoppelklickDlg.ShowDialog()
                        mMDIParent.mSettings.DoublClickDialog = lDoppelklickDlg.CheckBox1.Checked
                    End If
                End If
            Else
                handleMovDblClck(lMovIndex)
            End If
        End If
        Return True
    End Function

    Private Sub krlTextBox_MouseDoubleClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseDoubleClick
        handleDoubleClick()
    End Sub

    ''' <summary>
    ''' Removes the trailing "*" from the tab title that marks unsaved changes.
    ''' </summary>
    Public Overrides Sub ClearDirtyFlag()
        If isDirty Then
            Dim lTabPage As BaseTabPage = getFolgeTabPage()
            If lTabPage.Text.EndsWith("*") Then
                lTabPage.Text = lTabPage.Text.Remove(lTabPage.Text.Length - 1, 1)
            End If
            isDirty = False
        End If
    End Sub

    ''' <summary>
    ''' Delete and Backspace go to deleteUnit when there is no selection or the selection lies
    ''' inside one row, otherwise to deleteUnits; setting e.Handled stops the key from also editing
    ''' the text. F2 commits with UebersetzenLang off, F5 toggles it and commits, F3 and F4 navigate
    ''' back and forward.
    ''' </summary>
    Private Sub EditorBase_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        Dim lIsOneLineSelect As Boolean = False
        If SelectionLength > 0 Then
            Dim lBewegungStart As Integer = GetLineFromCharIndex(SelectionStart)
            Dim lBewegungEnd As Integer = GetLineFromCharIndex(SelectionStart + SelectionLength - 1)
            If lBewegungEnd < lBewegungStart Then

                lBewegungEnd = lBewegungStart
            End If
            If lBewegungStart = lBewegungEnd AndAlso SelectionLength < Me.Lines(lBewegungStart).Length Then
                lIsOneLineSelect = True
            End If
        Else
            lIsOneLineSelect = True
        End If
        If e.KeyCode = Keys.Back Or e.KeyCode = Keys.Delete Then ' For delete Key Operations
            setDirtyFlag()
            mLastModifiedRow = GetLineFromCharIndex(SelectionStart)
            If lIsOneLineSelect Then
                If deleteUnit() Then
                    e.Handled = True
                End If
            Else
                If deleteUnits() Then
                    e.Handled = True
                End If
            End If
        End If
        Select Case e.KeyCode
            Case Keys.F2
                MDIParent1.mSettings.UebersetzenLang = False
                Commit()
            Case Keys.F3
                mMainForm.goBack()
            Case Keys.F4
                mMainForm.goForward()
            Case Keys.F5
                If Not MDIParent1.mSettings.UebersetzenLang Then
                    MDIParent1.mSettings.UebersetzenLang = True
                Else
                    MDIParent1.mSettings.UebersetzenLang = False
                End If
                Commit()
            Case Keys.F6

            Case Keys.F7
        End Select
    End Sub

    Private Sub justage()
        Dim lJustageDlg As New JustageDlg
        lJustageDlg.Show()
    End Sub

    ''' <summary>
    ''' A changed row count after Delete or Backspace requires a full commit; OnLineChanged then
    ''' decides whether to compile.
    ''' </summary>
    Private Sub EditorBase_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        If e.KeyCode = Keys.Back Or e.KeyCode = Keys.Delete Then ' For delete Key Operations
            If mLinesOld <> Me.Lines.Length Then
                mLinesOld = Me.Lines.Length
                mMustCommit = True
            End If
        End If
        OnLineChanged()
    End Sub

    ''' <summary>
    ''' Every typed character marks the caret row as edited, and Enter triggers OnLineChanged.
    ''' </summary>
    Private Sub EditorBase_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MyBase.KeyPress
        mLastModifiedRow = GetLineFromCharIndex(SelectionStart)

        setDirtyFlag()
        mMDIParent.UndoToolStripMenuItem.Enabled = True
        If e.KeyChar = vbCr Then
            OnLineChanged()
        End If
    End Sub

    ''' <summary>
    ''' Saves under a new name, which must contain "up" or "folge" followed by digits. The text is
    ''' compiled first; only on success is a copy of the tree renamed with setNewDefName and written
    ''' line by line in the system default encoding, followed by the dat. The loaded tree keeps its
    ''' old name. Returns False when the name is rejected or the compile fails.
    ''' </summary>
    Public Overrides Function SaveAs(ByVal aFilename As String) As Boolean
        Dim lFileRegex As Regex = New Regex("up\d+|folge\d+")
        Dim lFoldName As String = Path.GetFileNameWithoutExtension(aFilename)
        If Not lFileRegex.IsMatch(lFoldName.ToLower) Then
            MsgBox("'" & lFoldName & "'" & FTBInvalidName)
            Return False
        End If

        If updateAll() Then
            updateParaBlocks()
            UpdateView()
            mMainForm.mDirtyArchiv = True
            mMustCommit = False
            Dim lFSUnit As SrcUnit = CType(mSrcUnit.copySrcUnit(), SrcUnit)
            setNewDefName(lFSUnit, aFilename)
            Dim lTextList As New ArrayList
            For Each lInterSru As SrcUnit In lFSUnit.mSrcUnits
                lTextList.AddRange(lInterSru.GetLines(0))
            Next
            Dim lStreamWriter As New StreamWriter(aFilename, False, System.Text.Encoding.Default)
            For Each lrow As Object In lTextList
                lStreamWriter.WriteLine(lrow)
            Next
            lStreamWriter.Close()
            mDatFile.SaveAsDatFile(aFilename)
            Return True
        Else
            MsgBox(FTBErrNoSave)
        End If

        Return False
    End Function

    ''' <summary>
    ''' Reads the digits after "P4=", skipping any non-digits in between: "P4= 905 P5=" gives "905".
    ''' An empty string comes back when "P4=" is missing or starts the row.
    ''' </summary>
    Private Function getP4UserPara(ByVal aRow As String) As String
        Dim lnum As String = "0123456789"
        Dim lIndex As Integer = aRow.IndexOf("P4=")
        Dim lRetValue As New System.Text.StringBuilder(5)
        If lIndex > 0 Then
            lIndex += 3
            For lIndex = lIndex To aRow.Length - 1
                If lnum.Contains(aRow(lIndex)) Then
                    Exit For
                End If
            Next
            For lIndex = lIndex To aRow.Length - 1
                If Not lnum.Contains(aRow(lIndex)) Then
                    Exit For
                Else
                    lRetValue.Append(aRow(lIndex))
                End If
            Next
        End If
        Return lRetValue.ToString
    End Function

    ''' <summary>
    ''' Same as getP4UserPara for "P5=".
    ''' </summary>
    Private Function getP5UserPara(ByVal aRow As String) As String
        Dim lnum As String = "0123456789"
        Dim lIndex As Integer = aRow.IndexOf("P5=")
        Dim lRetValue As New System.Text.StringBuilder(5)
        If lIndex > 0 Then
            lIndex += 3
            For lIndex = lIndex To aRow.Length - 1
                If lnum.Contains(aRow(lIndex)) Then
                    Exit For
                End If
            Next
            For lIndex = lIndex To aRow.Length - 1
                If Not lnum.Contains(aRow(lIndex)) Then
                    Exit For
                Else
                    lRetValue.Append(aRow(lIndex))
                End If
            Next
        End If
        Return lRetValue.ToString
    End Function

    ''' <summary>
    ''' Builds a "P5= " text from tool and base. An old value of three characters splits into one
    ''' tool digit and two base digits, four characters into two and two, anything else into "0" and
    ''' "00". A single-digit new base is padded, and "-1" keeps the old part: old "1204", tool "-1",
    ''' base "7" give "P5= 1207".
    ''' </summary>
    Private Function getP5Txt(ByVal oldP5 As String, ByVal newWzg As String, ByVal newBase As String) As String
        Dim lReplacement As String = "P5= "
        Dim lOldTool As String = ""
        Dim lOldBase As String = ""

        If oldP5.Length = 3 Then
            lOldTool = oldP5(0)
            lOldBase = oldP5.Substring(1)
        ElseIf oldP5.Length = 4 Then
            lOldTool = oldP5.Substring(0, 2)
            lOldBase = oldP5.Substring(2)
        Else
            lOldTool = "0"
            lOldBase = "00"
        End If
        If newBase.Length = 1 Then
            newBase = "0" & newBase
        End If
        If newWzg = "-1" And newBase = "-1" Then
            lReplacement &= oldP5
        ElseIf newWzg = "-1" And newBase <> "-1" Then
            lReplacement &= lOldTool & newBase
        ElseIf newWzg <> "-1" And newBase = "-1" Then
            lReplacement &= newWzg & lOldBase
        Else
            lReplacement &= newWzg & newBase
        End If

        Return lReplacement
    End Function

    ''' <summary>
    ''' Returns 0 when no row matches the regex, 1 when rows match, and 2 when one of them has a P5
    ''' value equal to tool plus base, the base padded to two digits: tool "3" and base "5" look for
    ''' "305".
    ''' </summary>
    Function hasFzgNullToolBase(ByVal oldTool As String, ByVal oldBase As String) As Integer
        'Returnwert: 1: hat anweisung
        'Returnwert: 2: hat schon drin
        Dim lRetValue As Integer = 0
        Dim lrxFzgNull As Regex = New Regex("FZG-NULLPUNKT.*P1=\s*100")
        Dim lAllString = Me.Lines
        Dim lPoint = oldTool
        If oldBase.Length = 1 Then
            lPoint &= "0"
        End If
        lPoint &= oldBase
        For Each lrow As String In lAllString
            If lrxFzgNull.IsMatch(lrow.ToUpper) Then
                If lRetValue = 0 Then
                    lRetValue = 1
                End If
                If Not getP5UserPara(lrow) <> lPoint Then
                    lRetValue = 2
                End If
            End If
        Next
        Return lRetValue
    End Function

    ''' <summary>
    ''' Changes tool, and for archive types from VKRC2 on also base, in the first motion row whose
    ''' leading number equals aPoint, then writes all rows back to the control.
    ''' </summary>
    Sub setToolBaseAt(ByVal aPoint As String, ByVal aBase As String, ByVal aTool As String)
        Dim lNumStr = "0123456789"
        Dim lrxWzg As Regex = New Regex("Wzg=\d+")
        Dim lrxBase As Regex = New Regex("Base=\d+")

        Dim lrows() As String = Me.getLines
        For lRowNum = 0 To lrows.Length - 1
            If Me.mFolgeUnit.isBewegung(lrows(lRowNum)) Then
                Dim lpoint As String = ""
                Dim lIndex As Integer = 0
                For lIndex = 0 To lrows(lRowNum).Length - 1
                    If lNumStr.Contains(lrows(lRowNum)(lIndex)) Then
                        Exit For
                    End If
                Next
                For lIndex = lIndex To lrows(lRowNum).Length - 1
                    If Not lNumStr.Contains(lrows(lRowNum)(lIndex)) Then
                        Exit For
                    Else
                        lpoint &= lrows(lRowNum)(lIndex)
                    End If
                Next
                If lpoint = aPoint Then
                    Dim lBewReplacement As String = "Wzg=" & aTool
                    lrows(lRowNum) = lrxWzg.Replace(lrows(lRowNum), lBewReplacement)
                    If mSrcUnit.mArchivType >= Globals.ArchivTypes.VKRC2 Then
                        Dim lUserReplacement As String = "Base=" & aBase
                        lrows(lRowNum) = lrxBase.Replace(lrows(lRowNum), lUserReplacement)
                    End If
                    Exit For
                End If
            End If
        Next
        Me.Lines = lrows
    End Sub

    ''' <summary>
    ''' Rewrites tool and base in the rows of every motion move whose points appear in
    ''' coordSrcUnits; "-1" leaves a value unchanged. Rows matching the user regex also get their P5
    ''' value and, when it equals "9" followed by the two-digit old tool, their P4 value updated.
    ''' The rows are written back and compiled without an undo snapshot.
    ''' </summary>
    Sub setToolBase(ByVal newWzg As String, ByVal newBase As String, ByVal oldWzg As String, ByVal oldBase As String, ByVal coordSrcUnits As List(Of SrcUnitBase))
        Dim lrows() As String = Me.Lines
        Dim lBewPosition As Integer = -1
        Dim lrxWzg As Regex = New Regex("Wzg=\d+")
        Dim lrxBase As Regex = New Regex("Base=\d+")
        Dim lrxUserH7 As Regex = New Regex("FZG-NULLPUNKT.*P1=\s*100")
        Dim lrxUserP5 As Regex = New Regex("P5= \d+")
        Dim lrxUserP4 As Regex = New Regex("P4= \d+")

        For lRowNum = 0 To lrows.Length - 1
            If mFolgeUnit.isBewegung(lrows(lRowNum)) Then
                lBewPosition = getIndexOfBewegung(lrows, lRowNum)
                If lBewPosition >= 0 Then
                    Dim loldMovUnit As MovUnit = createMovUnit(mFolgeUnit.getBewegungAt(lBewPosition), mMainForm, mSrcUnit.mArchivType)
                    Dim loldPoint1 As String = ""
                    Dim loldPoint2 As String = loldMovUnit.getPoints(loldPoint1)
                    For Each lCoordSru As SrcUnit In coordSrcUnits
                        Dim lcoordUnit As New CoordUnit(lCoordSru)
                        Dim lPointNum As String = lcoordUnit.getPointNum
                        If lPointNum = loldPoint2 Or lPointNum = loldPoint1 Then ' punkt gehört zu bewegung
                            If newWzg <> "-1" Then
                                Dim lBewReplacement As String = "Wzg=" & newWzg
                                lrows(lRowNum) = lrxWzg.Replace(lrows(lRowNum), lBewReplacement)
                            End If
                            If mSrcUnit.mArchivType >= Globals.ArchivTypes.VKRC2 AndAlso newBase <> "-1" Then
                                Dim lUserReplacement As String = "Base=" & newBase
                                lrows(lRowNum) = lrxBase.Replace(lrows(lRowNum), lUserReplacement)
                            End If
                        End If
                    Next
                End If
            End If
            If lrxUserH7.IsMatch(lrows(lRowNum).ToUpper) Then
                Dim lP5UserPara = getP5UserPara(lrows(lRowNum))
                Dim loldP5Txt = getP5Txt(lP5UserPara, oldWzg, oldBase)
                Dim lNewP5Txt = getP5Txt(lP5UserPara, newWzg, newBase)
                If lrows(lRowNum).Contains(loldP5Txt) Then
                    lrows(lRowNum) = lrxUserP5.Replace(lrows(lRowNum), lNewP5Txt)
                End If
                Dim lP4UserPara = getP4UserPara(lrows(lRowNum))
                Dim oldP4User = "9"
                ' Old tool "3" gives "903"; a tool longer than two characters stops with an
                ' exception.
                If oldWzg.Length = 1 Then
                    oldP4User = oldP4User & "0" & oldWzg
                ElseIf oldWzg.Length = 2 Then
                    oldP4User = oldP4User & oldWzg
                Else
                    Throw New Exception("Unerlaubtes Format von Werkzeug")
                End If
                If lP4UserPara.Length = 3 AndAlso lP4UserPara = oldP4User Then
                    Dim lNewP4Txt = "P4= 9"
                    If newWzg.Length = 1 Then
                        lNewP4Txt &= "0"
                    End If
                    lNewP4Txt &= newWzg
                    lrows(lRowNum) = lrxUserP4.Replace(lrows(lRowNum), lNewP4Txt)
                End If
            End If
        Next
        Me.Lines = lrows
        Commit(False)
    End Sub

    ''' <summary>
    ''' Compares the tools of the latest render with the previous one; the first render only stores
    ''' them. A different number of tools, a changed single tool, a changed tool order with an equal
    ''' move count, or an equal tool count with a different move count each show their message. The
    ''' new values are stored in every case and True is returned.
    ''' </summary>
    Public Function checkTools(ByVal newTools As UniqueElementList, ByVal newtoolFolge As String, ByVal aMovCount As Integer) As Boolean
        If mMovCount > 0 Then
            If newTools.Count = mTools.Count Then
                If newTools.Count = 1 Then
                    If Not newTools(0) = mTools(0) Then
                        MsgBox(FTBToolChanged)
                    End If
                ElseIf mMovCount = aMovCount Then
                    If newtoolFolge <> mToolFolge Then
                        MsgBox(FTBToolChangedPoint)
                    End If
                Else
                    MsgBox(FTBToolCheckPoints)
                End If
            Else
                MsgBox(FTBToolCount)
            End If
        End If
        mMovCount = aMovCount
        mTools = newTools
        mToolFolge = newtoolFolge
        Return True
    End Function

    ''' <summary>
    ''' Reads the number after leading spaces; Integer.Parse throws a FormatException when no digit
    ''' follows.
    ''' </summary>
    Private Function getPointNo(ByVal aRow As String) As Integer
        Dim lnumStr As String = "0123456789"
        Dim lRetvalue As String = ""
        Dim lIndex As Integer = 0
        For lIndex = 0 To aRow.Length - 1
            If aRow(lIndex) <> " " Then
                Exit For
            End If
        Next
        For lIndex = lIndex To aRow.Length - 1
            If Not lnumStr.Contains(aRow(lIndex)) Then
                Exit For
            Else
                lRetvalue &= aRow(lIndex)
            End If
        Next
        Return Integer.Parse(lRetvalue)
    End Function

    ''' <summary>
    ''' Gives the first and last row numbers of motion rows in the selection; last stays -1 when
    ''' only one is found. A partial single-row selection returns False, while a caret with no
    ''' selection or a full single row covers the whole text. Selected rows numbered 4 to 9 give 4
    ''' and 9.
    ''' </summary>
    Private Function getSelectedPoints(ByRef first As Integer, ByRef last As Integer) As Boolean
        Dim lretval As Boolean = False
        first = -1
        last = -1
        Dim lBewegungStart = GetLineFromCharIndex(SelectionStart)
        Dim lBewegungEnd As Integer = GetLineFromCharIndex(SelectionStart + SelectionLength - 1)
        If lBewegungEnd < lBewegungStart Then
            lBewegungEnd = lBewegungStart
        End If
        If lBewegungStart = lBewegungEnd Then 'aktion bei keine multi selection
            If SelectionLength < Me.Lines(lBewegungStart).Length And SelectionLength > 0 Then
                Return False
            End If   'aktion bei "ganze zeile selected"
            lBewegungStart = 0
            lBewegungEnd = Me.Lines.Length - 1
        End If
        If mLastModifiedRow <> -1 Then
            MsgBox(StrUebersKopieren)
            Return False
        End If

        Dim lLine As String = ""
        For lrow = lBewegungStart To lBewegungEnd
            If mFolgeUnit.isBewegung(Me.Lines(lrow)) Then
                lLine = getPointNo(Me.Lines(lrow))
                If first = -1 Then
                    first = CInt(lLine)
                    lretval = True
                Else
                    last = CInt(lLine)
                End If
            End If
        Next

        Return lretval
    End Function

    ''' <summary>
    ''' Collects the dat units of a move in the same order copyUnits uses: coordinates then
    ''' parameters for both points of Circ and Kcirc, parameter then coordinate for one point
    ''' otherwise. A point of -1 yields nothing.
    ''' </summary>
    Private Function getCoords(ByVal aMovType As MovUnit.movTypes, ByVal pt1 As String, ByVal pt2 As String) As List(Of SrcUnitBase)
        Dim lRetList As New List(Of SrcUnitBase)
        If aMovType = MovUnit.movTypes.Circ Or aMovType = MovUnit.movTypes.Kcirc Then
            If pt1 <> -1 And pt2 <> -1 Then
                Dim lCoordSru = mDatFile.getCoordSrcUnitOfPoint(pt1)
                lRetList.Add(lCoordSru)
                lCoordSru = mDatFile.getCoordSrcUnitOfPoint(pt2)
                lRetList.Add(lCoordSru)
                Dim lParaSru = mDatFile.getParaSrcUnitOfPoint(pt1)
                lRetList.Add(lParaSru)
                lParaSru = mDatFile.getParaSrcUnitOfPoint(pt2)
                lRetList.Add(lParaSru)
            End If
        Else
            If pt1 <> -1 Then
                Dim lParaSru = mDatFile.getParaSrcUnitOfPoint(pt1)
                lRetList.Add(lParaSru)
                Dim lCoordSru = mDatFile.getCoordSrcUnitOfPoint(pt1)
                lRetList.Add(lCoordSru)
            End If
        End If
        Return lRetList
    End Function

    ''' <summary>
    ''' Reverses a block of motion moves while each move keeps the units that preceded it. c1, M1,
    ''' c2, M2 with containers M1{c1} and M2{c2} becomes c2, M2, c1, M1. The container child is
    ''' removed from each move, and moved labels, jumps or Folgenstart units trigger a warning.
    ''' </summary>
    Private Function drehen(ByRef movSrcUnits As List(Of SrcUnitBase)) As List(Of SrcUnitBase)
        Dim lRetlist As New List(Of SrcUnitBase)
        Dim lReversedList As New List(Of SrcUnitBase)
        Dim lHasLabels As Boolean = False
        Dim lHasFolgenstart As Boolean = False
        For lIndex As Integer = movSrcUnits.Count - 1 To 0 Step -1
            lReversedList.Add(movSrcUnits(lIndex))
        Next


        For Each lMovsru As SrcUnit In lReversedList
            If lMovsru.mSrcUnits(lMovsru.mSrcUnits.Count - 1).mStartLine = containerlabel Then
                Dim lcontainer As SrcUnit = lMovsru.mSrcUnits(lMovsru.mSrcUnits.Count - 1)
                For Each lSru As SrcUnit In lcontainer.mSrcUnits
                    Dim lMovType As MovUnit.movTypes = mMovUnit.getMovType(lSru.mStartLine)
                    If lMovType = MovUnit.movTypes.Label Or lMovType = MovUnit.movTypes.Sprung Then
                        lHasLabels = True
                    End If
                    If lMovType = MovUnit.movTypes.Folgenstart Then
                        lHasFolgenstart = True
                    End If
                    lRetlist.Add(lSru)
                Next
                lMovsru.mSrcUnits.Remove(lcontainer)
            End If
            lRetlist.Add(lMovsru)
        Next
        If lHasFolgenstart Then
            MsgBox("Folgenstart wurde verschoben - bitte prüfen sie die Position")
        End If
        If lHasLabels Then
            MsgBox("Label oder Goto wurde verschoben - bitte prüfen sie die Positionen")
        End If
        Return lRetlist

    End Function

    ''' <summary>
    ''' Reverses the order of motion moves numbered von to bis. Moves are counted from 1 in the
    ''' order getAllText numbers them. Non-motion move units are carried along with the next motion
    ''' move inside the range; any other unit or a motion move outside the range ends the block.
    ''' Then all dat coordinates are removed and written again in the new move order, before the
    ''' last dat unit, and the text is recompiled.
    ''' </summary>
    Overrides Sub BewegungUmdrehen()
        Dim lPoint1 As Integer = -1
        Dim lPoint2 As String = -1
        getSelectedPoints(lPoint1, lPoint2)
        Dim lumdrehDlg As New UmdrehDlg
        lumdrehDlg.TbVon.Text = lPoint1
        lumdrehDlg.TbBis.Text = lPoint2
        If lumdrehDlg.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            mErrClass = Nothing
            Me.setDirtyFlag()
            Me.SaveUndo()
            lPoint1 = CInt(lumdrehDlg.TbVon.Text)
            lPoint2 = lumdrehDlg.TbBis.Text
            If lPoint2 <= lPoint1 Then
                MsgBox("von-bis nichts zu drehen")
                Exit Sub
            End If

            Dim movSrcUnits As New List(Of SrcUnitBase)
            Dim datSrcUnits As New List(Of SrcUnitBase)
            Dim newList As New List(Of SrcUnitBase)
            Dim toReverseList As New List(Of SrcUnitBase)
            Dim lPointcounter = 1
            For Each lSrcUnit As SrcUnit In mSrcUnit.mSrcUnits
                If mFolgeUnit.isMov(lSrcUnit.mStartLine) Then
                    If mFolgeUnit.isBewegung(lSrcUnit.mStartLine) Then
                        If lPointcounter >= lPoint1 And lPointcounter <= lPoint2 Then
                            Dim lContainerSru As New SrcUnit(containerlabel)
                            lContainerSru.mSrcUnits = toReverseList
                            lSrcUnit.mSrcUnits.Add(lContainerSru)
                            toReverseList = New List(Of SrcUnitBase)
                            movSrcUnits.Add(lSrcUnit)
                        Else
                            If movSrcUnits.Count > 0 Then
                                newList.AddRange(drehen(movSrcUnits))
                                movSrcUnits.Clear()
                            End If
                            newList.AddRange(toReverseList)
                            toReverseList = New List(Of SrcUnitBase)
                            newList.Add(lSrcUnit) 'nebent bewegung, mov in container mit addrange übernehmen
                        End If
                        lPointcounter += 1
                    Else
                        toReverseList.Add(lSrcUnit)
                    End If
                Else
                    If movSrcUnits.Count > 0 Then
                        newList.AddRange(drehen(movSrcUnits))
                        movSrcUnits.Clear()
                    End If
                    newList.Add(lSrcUnit)
                End If
            Next
            mSrcUnit.mSrcUnits = newList

            For Each lSru As SrcUnit In mSrcUnit.mSrcUnits
                If mFolgeUnit.isMov(lSru.mStartLine) Then
                    Dim lMovUnit As MovUnit = createMovUnit(lSru, mMainForm, mSrcUnit.mArchivType)
                    If lMovUnit.mMovType And lMovUnit.mBewegungen Then
                        Dim lPt1 As String = ""
                        Dim lPt2 As String = lMovUnit.getPoints(lPt1)
                        ' getPoints returns one point and hands back the other; they are passed to
                        ' getCoords in that order.
                        Dim lCoordMovlist As List(Of SrcUnitBase) = getCoords(lMovUnit.mMovType, lPt2, lPt1)
                        datSrcUnits.AddRange(lCoordMovlist)
                    End If
                End If
            Next
            mDatFile.removeCoordSrcUnits()
            mDatFile.mSrcUnit.mSrcUnits.InsertRange(mDatFile.mSrcUnit.mSrcUnits.Count - 1, datSrcUnits)
            UpdateView()
            If updateAll() Then
                updateParaBlocks()
                UpdateView()

                If TypeOf mDatListCtrl Is DatListCtrl Then
                    mDatListCtrl.updateView()
                End If
            End If

        End If
    End Sub

    ''' <summary>
    ''' Pushes copies of both trees as one undo step; nothing is stored while an error is pending.
    ''' </summary>
    Public Overrides Sub SaveUndo()
        If mErrClass Is Nothing Then
            Dim lFolUndoSrcUnit As SrcUnit = CType(mSrcUnit.copySrcUnit, SrcUnit)
            Dim lDatUndoSrcUnit As SrcUnit = CType(mDatFile.mSrcUnit.copySrcUnit, SrcUnit)
            Dim lUndoUnit As New UndoUnit(lFolUndoSrcUnit, lDatUndoSrcUnit)
            mUndoBuffer.LimitedPush(lUndoUnit)
        End If
    End Sub

    ''' <summary>
    ''' Same snapshot as SaveUndo, pushed to the redo buffer.
    ''' </summary>
    Public Overrides Sub saveRedo()
        If mErrClass Is Nothing Then
            Dim lFolUndoSrcUnit As SrcUnit = CType(mSrcUnit.copySrcUnit, SrcUnit)
            Dim lDatUndoSrcUnit As SrcUnit = CType(mDatFile.mSrcUnit.copySrcUnit, SrcUnit)
            Dim lUndoUnit As New UndoUnit(lFolUndoSrcUnit, lDatUndoSrcUnit)
            mRedoBuffer.LimitedPush(lUndoUnit)
        End If
    End Sub

    ''' <summary>
    ''' Restores the last snapshot after saving the current state for redo. Both mSrcUnit and
    ''' mFolgeUnit.mSrcUnit are set to the restored tree, the view is rendered from it, and
    ''' updateSmall reparses the new text so the unit state matches.
    ''' </summary>
    Public Overrides Sub LimitedUndo()
        If mUndoBuffer.Count > 0 Then
            saveRedo()
            Dim lUndo As UndoUnit = CType(mUndoBuffer.Pop, UndoUnit)
            mDatFile.mSrcUnit = CType(lUndo.mDatUnit, SrcUnit)
            mFolgeUnit.mSrcUnit = CType(lUndo.mFolgeUnit, SrcUnit)
            mSrcUnit = lUndo.mFolgeUnit
            UpdateView()
            Me.updateSmall()
            mDatListCtrl.updateView()
            setDirtyFlag()
        End If
    End Sub

    ''' <summary>
    ''' Mirror of LimitedUndo: the current state goes to the undo buffer and the redo snapshot is
    ''' restored.
    ''' </summary>
    Public Overrides Sub LimitedRedo()
        If mRedoBuffer.Count > 0 Then
            SaveUndo()
            Dim lUndo As UndoUnit = CType(mRedoBuffer.Pop, UndoUnit)
            mDatFile.mSrcUnit = CType(lUndo.mDatUnit, SrcUnit)
            mFolgeUnit.mSrcUnit = CType(lUndo.mFolgeUnit, SrcUnit)
            mSrcUnit = lUndo.mFolgeUnit
            UpdateView()
            Me.updateSmall()
            mDatListCtrl.updateView()
            setDirtyFlag()
        End If
    End Sub

    ''' <summary>
    ''' Inserts the start lines of all children of aSrcUnit after the caret row and compiles that
    ''' section, like insertSpsRow but always after the caret. The owning move must be a motion
    ''' move; the first inserted row is selected and the scroll position restored.
    ''' </summary>
    Sub insertSpsBst(ByVal aSrcUnit As SrcUnit)
        Dim lFoundOnl As Integer = 0
        Dim lSpsIndex As Integer = -1
        Dim lFirstVisibleRow As Integer = GetScrollPos(Me.Handle, SB_VERT)
        mLines = getLines()
        Try
            Dim lMovSrcUnitIndex As Integer
            Dim lStartScan As Integer
            Dim lMovUnit As MovUnit
            For lStartScan = mCurrentRow To 0 Step -1
                If mLines(lStartScan).Trim <> "" Then
                    Exit For
                End If
            Next
            lMovSrcUnitIndex = getIndexofUnits(lStartScan, lSpsIndex, lFoundOnl)
            lMovUnit = createMovUnit(mFolgeUnit.getMovSrcUnitAt(lMovSrcUnitIndex), mMainForm, mSrcUnit.mArchivType)
            If (lMovUnit.mMovType And lMovUnit.mBewegungen) = 0 Then
                Throw New Exception(FTBNoSps)
            End If
            Dim lText As String = ""
            For Each lSpsSru As SrcUnit In aSrcUnit.mSrcUnits
                lText &= lSpsSru.mStartLine & vbCrLf
            Next
            If mCurrentRow + 1 < Me.Lines.Length Then
                Me.Text = Me.Text.Insert(Me.GetFirstCharIndexFromLine(mCurrentRow + 1), lText)
            ElseIf Me.Lines(Me.Lines.Length - 1) = "" Then
                Me.Text = Me.Text & lText
            Else
                Me.Text = Me.Text & vbNewLine & lText
            End If
            mNeueSpsZeilennummer = mCurrentRow + 1
            Me.Update()
            mLines = getLines()
            Dim lRowNum As Integer = mCurrentRow
            SaveUndo()

            If updateMovSection(lRowNum) Then
                updateParaBlocks()
                UpdateView()
            End If
            Dim lfirstCharIndex As Integer = Me.GetFirstCharIndexFromLine(mNeueSpsZeilennummer)
            If lfirstCharIndex <> -1 Then

                Me.SelectionStart = lfirstCharIndex
                SelectionLength = Me.Lines(mNeueSpsZeilennummer).Length
            End If
            mDatListCtrl.updateView()
            setDirtyFlag()
            Dim lKeyParam As UInteger = 4 + (65536L * lFirstVisibleRow)
            If SetScrollPos(Me.Handle, SB_VERT, lFirstVisibleRow, True) <> -1 Then
                PostMessageA(Me.Handle, WM_VSCROLL, lKeyParam, 0)
            End If
            Me.Select()
            mNeueSpsZeilennummer = -1
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the trimmed text between the first and last "--": "1: -- a b --" gives "a b". A row
    ''' with a single "--" gives "".
    ''' </summary>
    Private Function getcommentText(ByVal aLine As String) As String
        Dim lCommentMIdIndex As Integer
        Dim lretString As String = ""
        lCommentMIdIndex = aLine.IndexOf("--")
        If lCommentMIdIndex <> -1 Then
            Dim lCommentStartIndex = aLine.LastIndexOf("--")
            If lCommentStartIndex > lCommentMIdIndex Then
                lretString = aLine.Substring(lCommentMIdIndex + 2, lCommentStartIndex - lCommentMIdIndex - 2)
            End If
        End If
        Return lretString.Trim
    End Function

    ''' <summary>
    ''' Exports points to the clipboard as tab-separated rows. A comment move containing the chosen
    ''' marker starts a record with its comment text and the robot name; the next motion move with a
    ''' first point adds its X, Y and Z values and ends it. The comma option replaces every "." in
    ''' the whole result; with no records a fixed message is copied.
    ''' </summary>
    Sub copyProcessPoints()
        Dim lPunktExportDlg As New PunktExportDlg
        If Not MDIParent1.mSettings.ExportKomma Then
            lPunktExportDlg.RbPunkt.Checked = True
        Else
            lPunktExportDlg.RbKomma.Checked = True
        End If
        lPunktExportDlg.TbTextPart.Text = MDIParent1.mSettings.ExportKommentarTeil
        lPunktExportDlg.TbRobName.Text = IO.Path.GetFileName(mMainForm.mUnzippedPath)

        If lPunktExportDlg.ShowDialog() = DialogResult.OK Then
            If lPunktExportDlg.RbPunkt.Checked Then
                MDIParent1.mSettings.ExportKomma = False
            Else
                MDIParent1.mSettings.ExportKomma = True
            End If
        Else
            Exit Sub
        End If
        MDIParent1.mSettings.ExportKommentarTeil = lPunktExportDlg.TbTextPart.Text
        MDIParent1.mSettings.ExprotRobname = lPunktExportDlg.TbRobName.Text
        Dim ltablator As String = vbTab
        Dim lHasPointComment As Boolean = False
        Dim lreturnstring As String = ""
        Dim lresultString As String = ""
        For Each lSiunit As SrcUnit In mSrcUnit.mSrcUnits
            If mFolgeUnit.isMov(lSiunit.mStartLine) Then
                Dim lMovUnit As MovUnit = createMovUnit(lSiunit, mMainForm, mSrcUnit.mArchivType)
                If lMovUnit.mMovType = MovUnit.movTypes.Comment Then
                    If lSiunit.mStartLine.Contains(MDIParent1.mSettings.ExportKommentarTeil) Then
                        lHasPointComment = True
                        lresultString = getcommentText(lSiunit.mStartLine)
                        lresultString &= ltablator & MDIParent1.mSettings.ExprotRobname
                    End If
                End If
                If lMovUnit.mMovType And lMovUnit.mBewegungen Then
                    If lHasPointComment Then

                        Dim lpoint2 As String = ""
                        Dim lpoint1 As String = lMovUnit.getPoints(lpoint2)
                        If lpoint1 <> -1 Then
                            Dim lCoordSru As SrcUnit = mDatFile.getCoordSrcUnitOfPoint(lpoint1)
                            Dim lcoordUnit As New CoordUnit(lCoordSru)
                            Dim lCoordStringList As ArrayList = lcoordUnit.getDatValuePairsOfSrcUnit
                            For Each lCoordValuePair As CoordValuePair In lCoordStringList
                                ' Names are matched by containment, so every value whose name
                                ' contains X, Y or Z is added.
                                If lCoordValuePair.mName.ToUpper.Contains("X") Then
                                    lresultString &= ltablator & lCoordValuePair.mValue & ltablator
                                End If
                                If lCoordValuePair.mName.ToUpper.Contains("Y") Then
                                    lresultString &= lCoordValuePair.mValue & ltablator
                                End If
                                If lCoordValuePair.mName.ToUpper.Contains("Z") Then
                                    lresultString &= lCoordValuePair.mValue
                                End If
                            Next
                            lreturnstring &= lresultString & vbNewLine
                            lHasPointComment = False
                        End If
                    End If
                End If
            End If
        Next
        If MDIParent1.mSettings.ExportKomma Then
            lreturnstring = lreturnstring.Replace(".", ",")
        End If
        If lreturnstring = "" Then
            lreturnstring = "keine Punkte kopiert"
        End If
        Clipboard.SetText(lreturnstring)
    End Sub

    ''' <summary>
    ''' Not offered in this editor; only a message is shown.
    ''' </summary>
    Public Overrides Sub punkteBereinigen()
        MsgBox("Command not available here")
    End Sub

    Public Overrides Sub punkteNummerieren()
        MsgBox("Command not available here")
    End Sub

    ''' <summary>
    ''' Lists one entry per motion move, numbered from 1 in text order. Circ, Kcirc and SCIR moves
    ''' give two entries, so Lin then Circ yields "1", "2 HP" and "2 ZP".
    ''' </summary>
    Function getPointList() As List(Of String)
        Dim lList As New List(Of String)
        Dim lCounter As Integer = 0
        For Each lG1Unit As SrcUnit In mSrcUnit.mSrcUnits
            If mFolgeUnit.isBewegung(lG1Unit.mStartLine) Then
                lCounter += 1
                Dim lMovtype As MovUnit.movTypes = mMovUnit.getMovType(lG1Unit.mStartLine)
                If lMovtype = MovUnit.movTypes.Circ Or lMovtype = MovUnit.movTypes.Kcirc Or lMovtype = MovUnit.movTypes.SCIR Then
                    lList.Add(lCounter & " HP")
                    lList.Add(lCounter & " ZP")
                Else
                    lList.Add(lCounter)
                End If
            End If
        Next
        Return lList
    End Function
End Class
