' Hosts one unpacked robot-controller archive, or a no-archive "file info" mode when the path is
' empty, inside an MDI child form. The constructor stores the path, detects the archive type from
' the folder layout with getArchivType, and builds the long-text panel. It then fills either the
' project and structure trees with the type-specific settings or a fixed grid of path rows.
' Editing happens in one MainTabControl, or two side by side after zweiterEditor. Most file
' operations check SplitContainer1.Panel2.Controls(0): when it is a SplitContainer they try the
' editor that is not active first and fall back to mActiveMainTabControl. mUnzippedPath,
' mArchivType, mIoSettings and mLangTextQuelle are the shared state that nearly every reader and
' loader here depends on.
Imports System.Text.RegularExpressions
Imports System.IO

Partial Public Class MainFormExt
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Groups the per-archive I/O limits and the loaded user and macro ini objects. Being a
    ''' Structure, it is held by value in mIoSettings, so Me.mIoSettings.x = ... writes straight
    ''' into the form's copy; a copy handed elsewhere gets its own limit values but the same ini
    ''' object references.
    ''' </summary>
    Public Structure IoSettings
        ''' <summary>
        ''' Filled by readIoSize with 1024, 2048 or 4096; the constructor presets 4096 for archives
        ''' where it is never read.
        ''' </summary>
        Public mIoLimit As Integer
        ''' <summary>
        ''' Set by readLimit from the "INT $COUNT_I[" entry; the constructor default of 64 matches
        ''' readLimit's own fallback.
        ''' </summary>
        Public mILimit As Integer
        Public mTLimit As Integer
        ''' <summary>
        ''' Output and input bin counts come from the "DECL BIN_TYPE $BIN_OUT[" and "$BIN_IN["
        ''' entries, each 64 unless read.
        ''' </summary>
        Public mBinLimit As Integer
        Public mBinInLimit As Integer
        ''' <summary>
        ''' Digit string read by setCycTimer; "?" until then, "" if vw.src has no matching timer
        ''' line, and "61" or "31" when vw.src cannot be read.
        ''' </summary>
        Public mCycTimer As String
        ''' <summary>
        ''' initializeWithTree puts a parsed vw_user.ini here when its mParaCount is 7; any other
        ''' count goes into mUserIniFile10.
        ''' </summary>
        Public mUserIniFile7 As UserIniFile
        Public mUserIniFile10 As UserIniFile
        ''' <summary>
        ''' Can also hold a UserIniFileF2 instance; mFanucTyp2 tells which loader succeeded.
        ''' </summary>
        Public mUserIniFileF As UserIniFileF
        ''' <summary>
        ''' The "83" macro slots are filled instead of the "8" ones when mArchivType is VKRC83 or
        ''' higher.
        ''' </summary>
        Public mMakroUserRIniFile8 As UserIniFile
        Public mMakroUserRIniFile83 As UserIniFile
        Public mMakroUserSIniFile8 As UserIniFile
        Public mMakroUserSIniFile83 As UserIniFile
        ''' <summary>
        ''' Read through 'switch.con'.
        ''' </summary>
        Public mSwitchCon As String 'in file switch.con program name and point time
        Public mMaxStep As Integer 'For Fanuc: for XYZPane
    End Structure

    ''' <summary>
    ''' Created only by initializeWithTree, so it stays Nothing in file-info mode.
    ''' </summary>
    Private mProjectTabControl As TabControl = Nothing
    ''' <summary>
    ''' ProjectTreeF for ArchivTypes.Fanuc, ProjectTree otherwise; Nothing in file-info mode, so
    ''' callers such as addTab(), Export and updateProjectTree need an archive.
    ''' </summary>
    Public mProjectTree As BaseProjectTree = Nothing
    ''' <summary>
    ''' Created only for the VKRC, Krc and Fanuc types; Abb and None archives leave it Nothing,
    ''' which the TypeOf checks on it tolerate.
    ''' </summary>
    Public mStructTree As TreeView = Nothing
    ''' <summary>
    ''' Editor that receives new tabs; isOpen, activeTabChanged, zweiterEditor and both
    ''' zweiterEditorEntfernen overloads move it between the two editors.
    ''' </summary>
    Public mActiveMainTabControl As MainTabControl
    ''' <summary>
    ''' An empty string selects file-info mode in the constructor; getArchivType can replace it with
    ''' a nested folder that holds the program files.
    ''' </summary>
    Public mUnzippedPath As String = ""
    Public mZippedFileName As String = "Unbekannt/Unknown"
    Friend WithEvents mSuchDlg As ProgSuchDlg = Nothing
    ''' <summary>
    ''' Backing field of mDirtyArchiv.
    ''' </summary>
    Private _DirtyArchiv As Boolean = False
    ''' <summary>
    ''' Setting it, even to the value it already has, empties mStructTypes. CompressZip clears it,
    ''' and Form1_FormClosing asks about saving the archive only while it is True.
    ''' </summary>
    Public Property mDirtyArchiv() As Boolean
        Get
            Return _DirtyArchiv
        End Get
        Set(ByVal Value As Boolean)
            _DirtyArchiv = Value
            mStructTypes.Clear()
        End Set
    End Property
    Public mFont As Font
    Public mLangTextQuelle As String
    Public mLangTexteTree As LangTexteTree
    Public mLangTexteList As ListBox
    Public mInfoList As ListBox
    ''' <summary>
    ''' Back and forward navigation history, each holding at most 10 entries through LimitedStack;
    ''' goBack and goForward move an entry from one stack to the other.
    ''' </summary>
    Public mGoBackStack As LimitedStack = New LimitedStack(10)
    Public mGoFwdStack As LimitedStack = New LimitedStack(10)
    Public mArchivType As Globals.ArchivTypes
    Public mVwSrcVersion As String = "" 'Versions of TPVW-Format for vkrc
    Public mFanucVersion As String = "" 'For version of fanuc version
    ''' <summary>
    ''' Defaults to 7; replaced by countUserParas for archives from VKRC5 up, or by the mParaCount
    ''' of the ini file loaded last.
    ''' </summary>
    Public mUserParas As Integer = 7 'Number of user parameter
    Public mIsClosing As Boolean = False
    ''' <summary>
    ''' mSaveNone is reset by allowClosingAll before the editors are asked, so a previous "save
    ''' none" answer does not carry over to the next close.
    ''' </summary>
    Public mSaveAll As Boolean = False 'For global for closing tabs with same return
    Public mSaveNone As Boolean = False 'For global for closing tabs with same return
    ''' <summary>
    ''' Constructor presets the limits; the ini slots are filled by initializeWithTree,
    ''' initializeTest, initializeForFileInfo and the select methods.
    ''' </summary>
    Public mIoSettings As IoSettings

    'For Config.dat
    Public mGlobalAxPos As List(Of String)
    ''' <summary>
    ''' This list and the two name lists below are created by initializeForKrc before readConfigData
    ''' fills them; for other archive types they stay Nothing.
    ''' </summary>
    Public mConfigPara As ArrayList
    Public mBaseNames As ArrayList
    Public mToolNames As ArrayList
    Public mIbusNames As List(Of String)
    ''' <summary>
    ''' Emptied whenever mDirtyArchiv is assigned.
    ''' </summary>
    Public mStructTypes As New List(Of String) 'Stores the recent used structs
    'Property for different versions of FanucFiles


    Public mFanucTyp2 As Boolean = False 'Fanuc Argname: New Format
    Public mAbbDefs As List(Of AbbDefClass)
    ''' <summary>
    ''' readConfigData converts the text after "=" on the INT MAX_BASE line.
    ''' </summary>
    Public mMaxBase As Integer 'Number of Bases aus $config.dat
    ''' <summary>
    ''' The whole unmodified config line that matched "DECL TQM_TQDAT_T TM0".
    ''' </summary>
    Public mTM0 As String 'Nullpositon
    'user1/2...
    Public mLbUser5 As New Label
    Public mLbUser8 As New Label
    Public mLbUser83 As New Label
    Public mLbUserR8 As New Label
    Public mLBUserR83 As New Label
    Public mLbUserS As New Label
    Public mFanucArgn As New Label
    'Aufruf last Command
    Private mLastFanucCommand As String = "" 'For last command in fanuc
    ''' <summary>
    ''' -1 means no command yet; lastCommand prefers a stored move command over a stored SPS
    ''' command.
    ''' </summary>
    Public mLastVkrcMovCommand As MovUnit.movTypes = -1
    Public mLastVkrcSpsCommand As SpsUnit.SpsTypes = -1
    'settings of gegebener pfad
    Friend WithEvents btFilename As New Button
    Friend WithEvents btLangtexte As New Button
    Friend WithEvents btUserIniVkrc5 As New Button
    Friend WithEvents btUserIniVkrc8 As New Button
    Friend WithEvents btUserIniVkrc83 As New Button
    Friend WithEvents btMakroUserR8 As New Button
    Friend WithEvents btMakroUserR83 As New Button
    Friend WithEvents btMakroUserS As New Button
    Friend WithEvents btFanucUser As New Button


    ''' <summary>
    ''' Several steps depend on each other's order here. The I/O defaults come first, then the path.
    ''' getArchivType follows, since it reads the path and may change it. initializeLangtexte then
    ''' creates mLangTexteTree before either init branch uses it. With reserve = "test",
    ''' initializeForFileInfo skips loading the saved settings.
    ''' </summary>
    Public Sub New(ByVal aFont As Font, ByVal aUnzippedPath As String,
                   ByVal aZippedFileName As String, ByVal aLangtextquelle As String,
                   ByVal reserve As String)
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Defaults that stay in force unless readLimit and readIoSize run for this archive type.
        mIoSettings.mIoLimit = 4096
        mIoSettings.mILimit = 64
        mIoSettings.mTLimit = 64
        mIoSettings.mBinLimit = 64
        mIoSettings.mBinInLimit = 64
        mIoSettings.mCycTimer = "?"
        mFont = aFont
        mUnzippedPath = aUnzippedPath
        mZippedFileName = aZippedFileName
        mLangTextQuelle = aLangtextquelle
        ' Must run after mUnzippedPath is set; for an archive that holds .tp or .ls files it may
        ' also repoint mUnzippedPath to the folder holding them.
        mArchivType = getArchivType()
        ' Needs mArchivType already set, because the Info/Fanuc-Header page is shown only for
        ' ArchivTypes.Fanuc.
        initializeLangtexte(aFont)
        If mUnzippedPath <> "" Then
            initializeWithTree()
        Else
            initializeForFileInfo(reserve)
        End If
        ' Added to SplitContainer1.Panel2 after the side panels are built; this single editor as
        ' Panel2.Controls(0) is the non-split layout every routing method tests for.
        Me.mActiveMainTabControl = New MainTabControl(Me)
        Me.SplitContainer1.Panel2.Controls.Add(Me.mActiveMainTabControl)
        Me.mActiveMainTabControl.Dock = DockStyle.Fill
        'The turn of first MainTabControl happens at ProjectTree_AfterSelect
        Globals.mMDIParent.ToolStripStatusCursorPos.Text = "..."
        ' TypeOf is False for Nothing, so the font is only set when a structure tree was built.
        If TypeOf Me.mStructTree Is TreeView Then
            Me.mStructTree.Font = aFont
        End If
    End Sub

    Private Sub Form1_Load(ByVal sender As Object, ByVal e As System.EventArgs) _
       Handles MyBase.Load
        ' Refreshing after maximizing lets the tree draw with the font set in the constructor; the
        ' MDI parent is then told through formInitialized.
        Me.WindowState = FormWindowState.Maximized
        'following refreshs the tree with the right font-size -> Should not be necessary
        If TypeOf Me.mProjectTree Is BaseProjectTree Then
            Me.mProjectTree.RefreshTree()
        End If
        Globals.mMDIParent.DirectCallMenuControl(EnumEvents.formInitialized)
    End Sub
    ''' <summary>
    ''' Builds the lower-right tab set with the long-text tree, a plain list and an info list.
    ''' tabPage3 and mInfoList are always created but the page is added only for ArchivTypes.Fanuc,
    ''' so mInfoList is never Nothing even where it is not shown.
    ''' </summary>
    Private Sub initializeLangtexte(aFont As Font)
        Dim aTabControl As New TabControl
        aTabControl.Dock = DockStyle.Fill
        Dim aTreePage As New TabPage
        aTreePage.Text = MyLocals.MEIoTree
        Me.mLangTexteTree = New LangTexteTree(Me)
        Me.mLangTexteTree.Dock = DockStyle.Fill
        aTreePage.Controls.Add(Me.mLangTexteTree)
        Dim tabPage2 As New TabPage
        tabPage2.Text = MyLocals.MEIoFile
        Me.mLangTexteList = New ListBox
        Me.mLangTexteList.Dock = DockStyle.Fill
        tabPage2.Controls.Add(Me.mLangTexteList)
        aTabControl.TabPages.Add(aTreePage)
        aTabControl.TabPages.Add(tabPage2)
        Dim tabPage3 As New TabPage
        tabPage3.Text = "Info/Fanuc-Header"
        Me.mInfoList = New ListBox
        Me.mInfoList.Dock = DockStyle.Fill
        tabPage3.Controls.Add(Me.mInfoList)
        If Me.mArchivType = Globals.ArchivTypes.Fanuc Then
            aTabControl.TabPages.Add(tabPage3)
        End If

        SplitContainer2.Panel2.Controls.Add(aTabControl)
        Me.mLangTexteTree.Font = aFont
        Me.mLangTexteList.Font = aFont
        Me.mInfoList.Font = aFont
        'Set Context-Menu (Lazy implementation)
        Dim aCmSuchen As New ToolStripMenuItem()
        aCmSuchen.Text = MyLocals.LTTSearch
        AddHandler aCmSuchen.Click, AddressOf cmLangtextSuchen_Click
        Dim aContextMenu As New ContextMenuStrip()
        aContextMenu.Items.Add(aCmSuchen)
        Me.mLangTexteList.ContextMenuStrip = aContextMenu
    End Sub
    ''' <summary>
    ''' Takes the selected list line, splits it on the tab character and searches for its first
    ''' field. Lines with no tab or with more than one tab give a different field count and are
    ''' ignored. Example: "A&lt;tab&gt;B" yields "A" as the search text, converted first by
    ''' createSearchText for ArchivTypes.Fanuc.
    ''' </summary>
    Private Sub cmLangtextSuchen_Click()
        If Not Me.mLangTexteList.SelectedIndex = -1 Then
            Dim aText As String = CStr(Me.mLangTexteList.Items(Me.mLangTexteList.SelectedIndex))
            If aText <> "" Then
                Dim Umwandler As Char() = {Chr(9)}
                Dim Abschnitte As String()
                Abschnitte = aText.Split(Umwandler)
                If Abschnitte.Length = 2 Then
                    If Me.mArchivType = Globals.ArchivTypes.Fanuc Then
                        Globals.mMDIParent.mSettings.Suchtext = Me.mLangTexteTree.createSearchText(Abschnitte(0))
                    Else
                        Globals.mMDIParent.mSettings.Suchtext = Abschnitte(0)
                    End If
                    ' ContextSearch reads Globals.mMDIParent.mSettings.Suchtext, so the text has
                    ' to be stored before this call.
                    Me.ContextSearch()
                End If
            End If
        End If
    End Sub


    ''' <summary>
    ''' Re-reads the type-dependent settings for the current mUnzippedPath. Types below 128 other
    ''' than Fanuc and Abb use kuka_con.mdb and vw_user.ini. Types from 128 upward use RefListe.txt,
    ''' vw_user.ini and the macro ini files.
    ''' </summary>
    Public Sub initializeTest()
        ' Re-detects the type, which for archives with .tp or .ls files can also move
        ' mUnzippedPath.
        mArchivType = getArchivType()
        'Set mLangTextQuelle to default vaue to read to read kuka_con.mdb
        If mArchivType < 128 AndAlso mArchivType <> Globals.ArchivTypes.Fanuc AndAlso mArchivType <> Globals.ArchivTypes.Abb Then
            ' The default path is used only when no source has been chosen, so a user-selected
            ' long-text file survives re-initialisation.
            If Me.mLangTextQuelle = "" Then
                Me.mLangTextQuelle = Me.mUnzippedPath & "\C\KRC\Data\kuka_con.mdb"
            End If
            Try
                ' A parse error is shown together with the path and leaves the slot empty rather
                ' than stopping initialisation.
                Me.mIoSettings.mUserIniFile7 = New UserIniFile(Me.mUnzippedPath & "\C\KRC\Roboter\Init\vw_user.ini")
            Catch ex As System.Exception
                MsgBox(ex.Message & vbCrLf & Me.mUnzippedPath & "\C\KRC\Roboter\Init\vw_user.ini")
                Me.mIoSettings.mUserIniFile7 = Nothing
            End Try
        ElseIf mArchivType >= 128 Then
            If Me.mLangTextQuelle = "" Then
                Me.mLangTextQuelle = Me.mUnzippedPath & "\C\KRC\Roboter\Init\RefListe.txt"
            End If
            Try
                ' From VKRC83 upward the user ini and R macro ini go into the "10" and "83" slots
                ' read elsewhere for those versions.
                If mArchivType >= Globals.ArchivTypes.VKRC83 Then
                    Me.mIoSettings.mUserIniFile10 = New UserIniFile(Me.mUnzippedPath & "\C\KRC\Roboter\Init\vw_user.ini")
                    Me.mIoSettings.mMakroUserRIniFile83 = New UserIniFile(Me.mUnzippedPath & "\C\KRC\Roboter\Init\VW_USR_R_Makro.ini")
                Else
                    Me.mIoSettings.mUserIniFile7 = New UserIniFile(Me.mUnzippedPath & "\C\KRC\Roboter\Init\vw_user.ini")
                    Me.mIoSettings.mMakroUserRIniFile8 = New UserIniFile(Me.mUnzippedPath & "\C\KRC\Roboter\Init\VW_USR_R_Makro.ini")
                End If
                ' All three ini files share one Try, so a failure stops the remaining loads but
                ' keeps those already assigned.
                Me.mIoSettings.mMakroUserSIniFile8 = New UserIniFile(Me.mUnzippedPath & "\C\KRC\Roboter\Init\VW_USR_S_Makro.ini")
            Catch ex As System.Exception
                MsgBox(ex.Message)
                Me.mIoSettings.mUserIniFile7 = Nothing
            End Try
        ElseIf mArchivType = Globals.ArchivTypes.Fanuc Then
            If Me.mLangTextQuelle = "" Then
                Me.mLangTextQuelle = Me.mUnzippedPath & "\IO_SET.DT"
            End If
            Try
                ' Only a fixed message and the path are shown here; the exception text is dropped.
                Me.mIoSettings.mUserIniFileF = New UserIniFileF(Me.mUnzippedPath & "\ARGNAME.DT")
            Catch ex As System.Exception
                MsgBox("Fehler in UserIni" & vbCrLf & Me.mUnzippedPath & "\ARGNAME.DT")
            End Try
        ElseIf mArchivType = Globals.ArchivTypes.Abb Then
            If Me.mLangTextQuelle = "" Then
                Me.mLangTextQuelle = Me.mUnzippedPath & "\SYSPAR\EIO.cfg"
            End If
        End If
        ' Only Krc archives read $config.dat and collect global axis positions.
        If mArchivType = Globals.ArchivTypes.Krc Then
            Me.initializeForKrc()
        End If
        ' Every type but ArchivTypes.Fanuc reads the limits, including Abb and None; Krc skips
        ' only the cycle timer.
        If Not mArchivType = Globals.ArchivTypes.Fanuc Then
            If mArchivType <> Globals.ArchivTypes.Krc Then
                Me.setCycTimer()
            End If
            Me.mIoSettings.mILimit = Me.readLimit("INT $COUNT_I[")
            Me.mIoSettings.mBinLimit = Me.readLimit("DECL BIN_TYPE $BIN_OUT[")
            Me.mIoSettings.mBinInLimit = Me.readLimit("DECL BIN_TYPE $BIN_IN[")
            Me.mIoSettings.mIoLimit = Me.readIoSize()
        End If
    End Sub
    ''' <summary>
    ''' Makes sure an ENGLISH folder exists when an English.zip is present. It returns early when
    ''' the zip cannot be opened or when both folder and zip already exist. A zip that has its own
    ''' ENGLISH folder is unpacked into the archive root; any other zip is unpacked into
    ''' root\ENGLISH, so the files end up under ENGLISH either way.
    ''' </summary>
    Private Sub unpackEnglishFolder()
        Dim aHasEnglish As Boolean = False
        Dim aHasEnglishZip As Boolean = False
        If Directory.Exists(Path.Combine(Me.mUnzippedPath, "English")) Then aHasEnglish = True
        Dim aEnglishZipFile As String = Path.Combine(Me.mUnzippedPath, "English.zip")
        Try
            ' Opening the file is the existence test: a missing or locked zip both end the method
            ' without unpacking.
            Dim aTestStream As New FileStream(aEnglishZipFile, FileMode.Open)
            aTestStream.Close()
            aHasEnglishZip = True
        Catch ex As Exception
            Exit Sub
        End Try
        If aHasEnglish And aHasEnglishZip Then Exit Sub
        Dim aTargetFolder As String

        aTargetFolder = Me.mUnzippedPath
        Try
            ' This first UnzipClass only inspects the zip contents; if it throws, the target stays
            ' the archive root and the real unpack below is still attempted.
            Dim aUnzipper As New UnzipClass(aEnglishZipFile, Me.mUnzippedPath)
            If aUnzipper.hasFolder("ENGLISH") Then
                MsgBox("Zip mit English")
            Else
                aTargetFolder = aTargetFolder & "\ENGLISH"
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
            ' the EnglishFolder seems to be incomplete or nonexistent
        End Try
        Try
            Dim aUnzip As New UnzipClass(aEnglishZipFile, aTargetFolder)
            aUnzip.UnzipNow()
        Catch ex As Exception
            MsgBox(ex.Message, , "Fehler beim Entpacken")
        End Try
    End Sub
    Private Sub initializeWithTree()
        Dim parentFolder As String = IO.Path.GetDirectoryName(Me.mUnzippedPath)
        'showing version information
        If mArchivType < 65 And mArchivType > 8 Then
            If Me.getVwSrcVersion().Contains("3.3") Then
                MsgBox("Achtung TPVW_VERSION 3.3:" & vbCrLf & "VKRC-Version kann KRC Teile enthalten" & vbCrLf & "Eingeschränkt editierbar")
            End If
        End If

        ' Added before the project tab control so that the panel holds exactly two controls with
        ' the TabControl at index 1, the layout onSplit2Panel1SizeChanged relies on.
        Dim filenameBox As New TextBox()
        filenameBox.Text = "ZIP: " & Me.mZippedFileName
        filenameBox.Enabled = False
        Me.SplitContainer2.Panel1.Controls.Add(filenameBox)
        filenameBox.Dock = DockStyle.Bottom
        'Tree must be drawn inside of MainPanel: Two Panels: one for button and other for treeview
        Me.mProjectTabControl = New TabControl
        Me.mProjectTabControl.Dock = DockStyle.Top
        ' Leaves 22 pixels for the docked file-name box; onSplit2Panel1SizeChanged applies the
        ' same offset on resize.
        Me.mProjectTabControl.Height = Me.SplitContainer2.Panel1.Height - 22
        Me.SplitContainer2.Panel1.Controls.Add(Me.mProjectTabControl)
        If mArchivType = Globals.ArchivTypes.Fanuc Then
            ' The English folder is unpacked before ProjectTreeF is built so the tree can list its
            ' files.
            Me.unpackEnglishFolder()
            Me.mProjectTree = New ProjectTreeF(Me)
            Me.mFanucVersion = Me.getFanucVersion()
        Else
            Me.mProjectTree = New ProjectTree(Me)
        End If
        Me.mProjectTree.Dock = DockStyle.Fill
        Dim aTabPage As New TabPage(MyLocals.PTFolders)
        Me.mProjectTabControl.TabPages.Add(aTabPage)
        aTabPage.Controls.Add(Me.mProjectTree)
        Me.mProjectTree.checkVersions()
        AddHandler Me.mProjectTree.DoubleClick, AddressOf ProjectTree_DoubleClick

        ' The caption is also a mode flag: Form1_FormClosing compares Me.Text with
        ' MyLocals.StrKeinArchiv to decide whether to offer saving the archive.
        Me.Text = Me.mProjectTree.mZipname
        'UserParameter

        If mArchivType >= Globals.ArchivTypes.VKRC5 Then
            Me.mUserParas = countUserParas()
            Try
                Dim vkrcStandard7 As New UserIniFile(Me.mUnzippedPath & "\C\KRC\Roboter\Init\vw_user.ini")
                'Check for same paramaetercount
                If Me.mUserParas <> vkrcStandard7.mParaCount Then
                    MsgBox("Different number of parameters defined at vw_user.ini and vw_user.src")
                End If
                ' Seven parameters select the 7 slot, any other count the 10 slot, so both slots
                ' are never filled from this one file.
                If vkrcStandard7.mParaCount = 7 Then
                    Me.mIoSettings.mUserIniFile7 = vkrcStandard7
                Else
                    Me.mIoSettings.mUserIniFile10 = vkrcStandard7
                End If
            Catch ex As System.Exception
                MsgBox(ex.Message & vbCrLf & Me.mUnzippedPath & "\C\KRC\Roboter\Init\vw_user.ini")
            End Try
        End If
        'Drawn tree oly for vkrc/VKRC3/fanuc, IO_ein... files aside
        If mArchivType = Globals.ArchivTypes.VKRC5 Or mArchivType = Globals.ArchivTypes.VKRC3 Or mArchivType = Globals.ArchivTypes.VKRC34 Or mArchivType = Globals.ArchivTypes.Krc Then
            aTabPage = New TabPage(MyLocals.PTProgStruct)
            If mArchivType = Globals.ArchivTypes.Krc Then
                Me.mStructTree = New ProjectStructTreeKrc(Me)
            Else
                Me.mStructTree = New ProjectStructTree(Me)
            End If
            Me.mStructTree.Dock = DockStyle.Fill
            aTabPage.Controls.Add(Me.mStructTree)
            Me.mProjectTabControl.TabPages.Add(aTabPage)
            AddHandler Me.mStructTree.DoubleClick, AddressOf StructTree_DoubleClick


            ' Defaults to the .mdb under C\KRC\Data unless a source was already given.
            If Me.mLangTextQuelle = "" Then
                Me.mLangTextQuelle = Me.mUnzippedPath & "\C\KRC\Data\kuka_con.mdb"
            End If
            ' loadLangtexte reads mLangTextQuelle, so the default above must be set first.
            Me.mLangTexteTree.loadLangtexte()
            Me.mLangTexteTree.loadUpTexte()
            Me.mLangTexteTree.loadMakroTexte5()
            ' Krc reads $config.dat instead of the cycle timer; all four types then read the same
            ' limits.
            If mArchivType = Globals.ArchivTypes.Krc Then
                Me.initializeForKrc()
            Else
                Me.setCycTimer()
            End If
            Me.mIoSettings.mILimit = Me.readLimit("INT $COUNT_I[")
            Me.mIoSettings.mBinLimit = Me.readLimit("DECL BIN_TYPE $BIN_OUT[")
            Me.mIoSettings.mBinInLimit = Me.readLimit("DECL BIN_TYPE $BIN_IN[")
            Me.mIoSettings.mIoLimit = Me.readIoSize()
        ElseIf Me.mArchivType = Globals.ArchivTypes.VKRC8 Or
            Me.mArchivType = Globals.ArchivTypes.VKRC83 Or
            Me.mArchivType = Globals.ArchivTypes.VKRC85 Then
            ' Progress traces on the console only.
            Console.WriteLine("Strukturbaum")
            aTabPage = New TabPage(MyLocals.PTProgStruct)
            Me.mStructTree = New ProjectStructTree(Me)
            Me.mStructTree.Dock = DockStyle.Fill
            aTabPage.Controls.Add(Me.mStructTree)
            Me.mProjectTabControl.TabPages.Add(aTabPage)
            AddHandler Me.mStructTree.DoubleClick, AddressOf StructTree_DoubleClick
            If Me.mLangTextQuelle = "" Then
                Me.mLangTextQuelle = Me.mUnzippedPath & "\C\KRC\Roboter\Init\RefListe.txt"
            End If
            Try
                If mArchivType >= Globals.ArchivTypes.VKRC83 Then
                    Me.mIoSettings.mMakroUserRIniFile83 = New UserIniFile(Me.mUnzippedPath & "\C\KRC\Roboter\Init\VW_USR_R_Makro.ini")
                Else
                    Me.mIoSettings.mMakroUserRIniFile8 = New UserIniFile(Me.mUnzippedPath & "\C\KRC\Roboter\Init\VW_USR_R_Makro.ini")
                End If
            Catch ex As System.Exception
                MsgBox(ex.Message & vbCrLf & "\C\KRC\Roboter\Init\VW_USR_R_Makro.ini")
                Me.mIoSettings.mMakroUserRIniFile8 = Nothing
            End Try
            Try
                If mArchivType >= Globals.ArchivTypes.VKRC83 Then
                    Me.mIoSettings.mMakroUserSIniFile83 = New UserIniFile(Me.mUnzippedPath & "\C\KRC\Roboter\Init\VW_USR_S_Makro.ini")
                Else
                    Me.mIoSettings.mMakroUserSIniFile8 = New UserIniFile(Me.mUnzippedPath & "\C\KRC\Roboter\Init\VW_USR_S_Makro.ini")
                End If

            Catch ex As System.Exception
                Me.mIoSettings.mMakroUserSIniFile8 = Nothing
            End Try


            ' Here the limits are read before the texts, and the text loaders run in the reverse
            ' order of the VKRC5 branch: macros, UPs, then long texts.
            Me.mIoSettings.mILimit = Me.readLimit("INT $COUNT_I[")
            Me.mIoSettings.mBinLimit = Me.readLimit("DECL BIN_TYPE $BIN_OUT[")
            Me.mIoSettings.mBinInLimit = Me.readLimit("DECL BIN_TYPE $BIN_IN[")
            Me.mIoSettings.mIoLimit = Me.readIoSize()

            Console.WriteLine("Langtexte")
            Me.mLangTexteTree.loadMakroTexte5()
            Me.mLangTexteTree.loadUpTexte()
            Me.mLangTexteTree.loadLangtexte()
        ElseIf mArchivType = Globals.ArchivTypes.Fanuc Then
            aTabPage = New TabPage(MyLocals.PTProgStruct)
            Me.mStructTree = New ProjectStructTreeF(Me)
            Me.mStructTree.Dock = DockStyle.Fill
            aTabPage.Controls.Add(Me.mStructTree)
            Me.mProjectTabControl.TabPages.Add(aTabPage)
            AddHandler Me.mStructTree.DoubleClick, AddressOf StructTree_DoubleClick
            If Me.mLangTextQuelle = "" Then
                Me.mLangTextQuelle = Me.mUnzippedPath & "\IO_SET.DT"
            End If
            Me.mLangTexteTree.loadLangtexte()
            Me.mLangTexteTree.loadMakroTexteF()
            Me.mLangTexteTree.loadUpTexteF() 'Fanuc labels
            ' Numeric and position register texts come from NUMREG.VA and POSREG.VA in the archive
            ' root.
            Me.mLangTexteTree.loadLangTextsNumreg(Me.mUnzippedPath & "\NUMREG.VA")
            Me.mLangTexteTree.loadLangTextsPosreg(Me.mUnzippedPath & "\POSREG.VA")
            'Loading IoSettings for Fanuc
            Dim aSuccess As Boolean = False
            Dim anError As String = ""
            Try
                Me.mIoSettings.mUserIniFileF = New UserIniFileF(Me.mUnzippedPath & "\ARGNAME.DT")
                aSuccess = True
            Catch ex As Exception
                anError = ex.Message
            End Try
            If Not aSuccess Then
                Try
                    Me.mIoSettings.mUserIniFileF = New UserIniFileF2(Me.mUnzippedPath & "\ARGDISPEG01.DT")
                    aSuccess = True
                    Me.mFanucTyp2 = True
                Catch ex As Exception
                    anError = ex.Message
                End Try
            End If
            ' When both loaders fail, only the message of the second attempt is shown.
            If Not aSuccess Then MsgBox("Fehler beim Laden von VW_USER Definition:" & vbCrLf & anError)
        ElseIf mArchivType = Globals.ArchivTypes.Abb Then
            ' Abb archives only load long texts from EIO.cfg.
            If Me.mLangTextQuelle = "" Then
                Me.mLangTextQuelle = Me.mUnzippedPath & "\SYSPAR\EIO.cfg"
            End If

            Me.mLangTexteTree.loadLangTexteFromEioCfg(mLangTextQuelle)
        ElseIf mArchivType = Globals.ArchivTypes.None Then
            ' An unknown archive still gets a project tree; only a message is added.
            MsgBox(MyLocals.MFUnknownArchivtype)
        End If
        ' Runs for every archive type so the long-text tree shows whatever the branch loaded.
        Me.mLangTexteTree.RefreshTree()
    End Sub
    ''' <summary>
    ''' Reads KRC\R1\System\$config.dat line by line. Each line is matched on an upper-cased copy
    ''' but stored in its original case. The branches are exclusive, so the first pattern that
    ''' matches decides. The lists must have been created by initializeForKrc. An error shows a
    ''' message and returns, keeping what was read so far.
    ''' </summary>
    Private Sub readConfigData()
        Dim numbers As String = "0123456789"
        Dim i As Integer = 0
        'Reading config.dat
        Dim fs As FileStream = Nothing
        Dim sr As StreamReader = Nothing
        Dim aFilename As String = Path.Combine(Me.mUnzippedPath, "KRC\R1\System\$config.dat")
        ' Not anchored, so POS X or AXIS X anywhere on a line counts; the BASE_NAME, TOOL_NAME and
        ' IBUS_SEGMENT patterns are anchored with ^, so lines with leading blanks do not match
        ' them.
        Dim aRex As New Regex("(POS |AXIS )X")
        Dim aRexDef As New Regex("DECL PDAT") 'for moving params: Dynamik changes breaking at ABC_2DEG.dat
        Dim aBaseRex As New Regex("^BASE_NAME")
        Dim aToolRex As New Regex("^TOOL_NAME")
        Dim aMaxRex As New Regex("INT MAX_BASE")
        Dim aTmRex As New Regex("DECL TQM_TQDAT_T TM0")
        Dim aIbusRex As New Regex("^IBUS_SEGMENT")
        Dim aName As String = ""
        Try
            fs = New FileStream(aFilename, FileMode.Open, FileAccess.Read)
            sr = New StreamReader(fs)
            While sr.Peek <> -1
                Dim s As String = sr.ReadLine
                Dim t As String = s.ToUpper
                If aRex.IsMatch(t) Then
                    Me.mGlobalAxPos.Add(s)
                ElseIf aRexDef.IsMatch(t) Then
                    Me.mConfigPara.Add(New SrcUnit(s))
                ElseIf aBaseRex.IsMatch(t) Then
                    ' The name is the text between the first double quote and the next one.
                    ' Example: BASE_NAME[1,]="TABLE" gives TABLE. With no quote at all, aStartPos
                    ' is -1 and the copy starts at index 0.
                    Dim aStartPos As Integer = s.IndexOf(Chr(34))
                    aName = ""
                    For i = aStartPos + 1 To s.Length - 1
                        If s.Chars(i) = Chr(34) Then
                            Exit For
                        End If
                        aName = aName & s.Chars(i)
                    Next
                    Me.mBaseNames.Add(aName)
                ElseIf aToolRex.IsMatch(t) Then
                    Dim aStartPos As Integer = s.IndexOf(Chr(34))
                    aName = ""
                    For i = aStartPos + 1 To s.Length - 1
                        If s.Chars(i) = Chr(34) Then
                            Exit For
                        End If
                        aName = aName & s.Chars(i)
                    Next
                    Me.mToolNames.Add(aName)
                ElseIf aMaxRex.IsMatch(t) Then
                    Dim aStartPos As Integer = s.IndexOf("=")
                    ' The whole text after "=" is converted; "INT MAX_BASE=32" gives 32, and a
                    ' non-numeric value throws, which ends the reading through the catch.
                    Me.mMaxBase = CType(s.Substring(aStartPos + 1), Integer)
                ElseIf aTmRex.IsMatch(t) Then
                    Me.mTM0 = s
                ElseIf aIbusRex.IsMatch(t) Then
                    Dim aStartPos As Integer = s.IndexOf("=")
                    ' A segment whose value after "=" is exactly "0" is skipped; otherwise the
                    ' digits after the first "[" are kept. Example: IBUS_SEGMENT[3]=1 adds "3".
                    If s.Substring(aStartPos + 1) <> "0" Then
                        aStartPos = s.IndexOf("[")
                        If aStartPos = -1 Then
                        Else
                            Dim aIbusName As String = ""
                            For i = aStartPos + 1 To s.Length - 1
                                If numbers.Contains(s.Chars(i)) = False Then
                                    Exit For
                                End If
                                aIbusName = aIbusName & s.Chars(i)
                            Next
                            Me.mIbusNames.Add(aIbusName)
                        End If
                    Else
                    End If

                End If
            End While
            sr.Close()
            fs.Close()
        Catch ex As Exception
            If sr IsNot Nothing Then sr.Close()
            If fs IsNot Nothing Then fs.Close()
            MsgBox(ex.Message)
            Return
        End Try

    End Sub
    ''' <summary>
    ''' Recreates all five lists on each call, so a repeated initializeTest starts from empty lists
    ''' instead of appending duplicates. After readConfigData, AllScanner scans the whole archive
    ''' with getGlobalAxPos.
    ''' </summary>
    Private Sub initializeForKrc()
        Dim aAllScanner As AllScanner
        Me.mGlobalAxPos = New List(Of String)
        Me.mConfigPara = New ArrayList 'AXIS_HOME im $config.dat || kalibration!!!
        Me.mToolNames = New ArrayList
        Me.mBaseNames = New ArrayList
        Me.mIbusNames = New List(Of String)
        Me.readConfigData()
        aAllScanner = New AllScanner(Me)
        aAllScanner.doSomethingWithAll(Me.mUnzippedPath, AllScanner.ActionTypes.getGlobalAxPos)
    End Sub
    ''' <summary>
    ''' Builds the no-archive panel: nine rows of label, text box and "..." button, 27 controls in
    ''' all. Row r has its label at index 3r, its text box at 3r+1 and its button at 3r+2.
    ''' updatePathInfo and onSplit2Panel1SizeChanged test for exactly 27 controls and use these
    ''' indexes, so adding, removing or reordering controls here breaks both.
    ''' </summary>
    Private Sub initializeForFileInfo(ByVal reserve As String)
        'Perhaps useful to clear LangtexteTree !!!
        Me.mArchivType = Globals.ArchivTypes.None
        ' Rows are 41 pixels apart (16 + 25) starting at y = 5, with the text box 16 below the
        ' label; row 3 has its label at 5 + 3 * 41 = 128 and its text box at 144. The resize
        ' handler's first button y of 21 matches 5 + 16.
        Dim aPosY As Integer = 5
        Dim intYSize As Integer = 16
        Dim intLbToTBDist As Integer = 25
        Dim aPosX As Integer = 5
        Dim aTextBoxWidth As Integer = 90
        Dim aLbWidth As Integer = 150
        Dim aSizeXButton As New Size(24, 20)
        Dim aLbName As New Label
        aLbName.Text = MyLocals.MFPath
        aLbName.ForeColor = Color.Black
        aLbName.AutoSize = True
        aLbName.Location = New Point(aPosX, aPosY)
        Me.SplitContainer2.Panel1.Controls.Add(aLbName)
        Dim aTextBox As New MyTextBox
        aTextBox.Text = ""
        aTextBox.Size = New Size(aTextBoxWidth, 20)
        aTextBox.Location = New Point(aPosX, aPosY + intYSize)
        aTextBox.Enabled = False
        Me.SplitContainer2.Panel1.Controls.Add(aTextBox)
        ' New button instances are wired with AddHandler on MouseClick; the parameterless handlers
        ' are accepted through relaxed delegate conversion.
        btFilename = New Button
        btFilename.Text = "..."
        btFilename.Size = aSizeXButton
        btFilename.Location = New Point(aLbWidth, aPosY + intYSize)
        Me.SplitContainer2.Panel1.Controls.Add(btFilename)
        AddHandler btFilename.MouseClick, AddressOf btFilename_MouseClick
        aPosY = aPosY + intYSize + intLbToTBDist

        aLbName = New Label
        aLbName.Text = MyLocals.MFIODesc
        aLbName.ForeColor = Color.Black
        aLbName.AutoSize = True
        aLbName.Location = New Point(aPosX, aPosY)
        Me.SplitContainer2.Panel1.Controls.Add(aLbName)
        aTextBox = New MyTextBox
        aTextBox.Text = ""
        aTextBox.Size = New Size(aTextBoxWidth, 20)
        aTextBox.Location = New Point(aPosX, aPosY + intYSize)
        aTextBox.Enabled = False
        Me.SplitContainer2.Panel1.Controls.Add(aTextBox)
        btLangtexte = New Button
        btLangtexte.Text = "..."
        btLangtexte.Size = aSizeXButton
        btLangtexte.Location = New Point(aLbWidth, aPosY + intYSize)
        Me.SplitContainer2.Panel1.Controls.Add(btLangtexte)
        AddHandler btLangtexte.MouseClick, AddressOf btLangtexte_MouseClick
        aPosY = aPosY + intYSize + intLbToTBDist

        'UserIni VKRC5
        Me.mLbUser5.Text = "VWUser.ini VKRC3/5"
        Me.mLbUser5.ForeColor = Color.Black
        Me.mLbUser5.AutoSize = True
        Me.mLbUser5.Location = New Point(aPosX, aPosY)
        Me.SplitContainer2.Panel1.Controls.Add(Me.mLbUser5)
        Dim aTbUser7 As New MyTextBox
        aTbUser7.Text = ""
        aTbUser7.Size = New Size(aTextBoxWidth, 16)
        aTbUser7.Location = New Point(aPosX, aPosY + intYSize)
        aTbUser7.Enabled = False
        Me.SplitContainer2.Panel1.Controls.Add(aTbUser7)
        btUserIniVkrc5 = New Button
        btUserIniVkrc5.Text = "..."
        btUserIniVkrc5.Size = aSizeXButton
        btUserIniVkrc5.Location = New Point(aLbWidth, aPosY + intYSize)
        Me.SplitContainer2.Panel1.Controls.Add(btUserIniVkrc5)
        AddHandler btUserIniVkrc5.MouseClick, AddressOf btUserIniVkrc5_MouseClick
        aPosY = aPosY + intYSize + intLbToTBDist

        'UserIni Vkrc8
        Me.mLbUser8.Text = "VWUser.ini VKRC8"
        Me.mLbUser8.ForeColor = Color.Black
        Me.mLbUser8.AutoSize = True
        Me.mLbUser8.Location = New Point(aPosX, aPosY)
        Me.SplitContainer2.Panel1.Controls.Add(Me.mLbUser8)
        aTextBox = New MyTextBox
        aTextBox.Text = ""
        aTextBox.Size = New Size(aTextBoxWidth, 16)
        aTextBox.Location = New Point(aPosX, aPosY + intYSize)
        aTextBox.Enabled = False
        Me.SplitContainer2.Panel1.Controls.Add(aTextBox)
        btUserIniVkrc8 = New Button
        btUserIniVkrc8.Text = "..."
        btUserIniVkrc8.Size = aSizeXButton
        btUserIniVkrc8.Location = New Point(aLbWidth, aPosY + intYSize)
        Me.SplitContainer2.Panel1.Controls.Add(btUserIniVkrc8)
        AddHandler btUserIniVkrc8.MouseClick, AddressOf btUserIniVkrc8_MouseClick
        aPosY = aPosY + intYSize + intLbToTBDist

        'VUserIni VKRC83
        Me.mLbUser83.Text = "VWUser.ini VKRC83"
        Me.mLbUser83.ForeColor = Color.Black
        Me.mLbUser83.AutoSize = True
        Me.mLbUser83.Location = New Point(aPosX, aPosY)
        Me.SplitContainer2.Panel1.Controls.Add(Me.mLbUser83)
        Dim aTbUser10 As New MyTextBox
        aTbUser10.Text = ""
        aTbUser10.Size = New Size(aTextBoxWidth, 16)
        aTbUser10.Location = New Point(aPosX, aPosY + intYSize)
        aTbUser10.Enabled = False
        Me.SplitContainer2.Panel1.Controls.Add(aTbUser10)
        btUserIniVkrc83 = New Button
        btUserIniVkrc83.Text = "..."
        btUserIniVkrc83.Size = aSizeXButton
        btUserIniVkrc83.Location = New Point(aLbWidth, aPosY + intYSize)
        Me.SplitContainer2.Panel1.Controls.Add(btUserIniVkrc83)
        AddHandler btUserIniVkrc83.MouseClick, AddressOf btUserIniVkrc83_MouseClick
        aPosY = aPosY + intYSize + intLbToTBDist

        'Makro UserR-Ini VKRC8
        Me.mLbUserR8.Text = "Makro-UserR-Ini VKRC8"
        Me.mLbUserR8.ForeColor = Color.Black
        Me.mLbUserR8.AutoSize = True
        Me.mLbUserR8.Location = New Point(aPosX, aPosY)
        Me.SplitContainer2.Panel1.Controls.Add(Me.mLbUserR8)
        Dim aTbMakroR8 As New MyTextBox
        aTbMakroR8.Text = ""
        aTbMakroR8.Size = New Size(aTextBoxWidth, 16)
        aTbMakroR8.Location = New Point(aPosX, aPosY + intYSize)
        aTbMakroR8.Enabled = False
        Me.SplitContainer2.Panel1.Controls.Add(aTbMakroR8)
        btMakroUserR8 = New Button
        btMakroUserR8.Text = "..."
        btMakroUserR8.Size = aSizeXButton
        btMakroUserR8.Location = New Point(aLbWidth, aPosY + intYSize)
        Me.SplitContainer2.Panel1.Controls.Add(btMakroUserR8)
        AddHandler btMakroUserR8.MouseClick, AddressOf btMakroUserR_MouseClick
        aPosY = aPosY + intYSize + intLbToTBDist

        'Makro UserR-Ini VKRC8.3
        Me.mLBUserR83.Text = "Makro-UserR-Ini VKRC83"
        Me.mLBUserR83.ForeColor = Color.Black
        Me.mLBUserR83.AutoSize = True
        Me.mLBUserR83.Location = New Point(aPosX, aPosY)
        Me.SplitContainer2.Panel1.Controls.Add(Me.mLBUserR83)
        aTextBox = New MyTextBox
        aTextBox.Text = ""
        aTextBox.Size = New Size(aTextBoxWidth, 16)
        aTextBox.Location = New Point(aPosX, aPosY + intYSize)
        aTextBox.Enabled = False
        Me.SplitContainer2.Panel1.Controls.Add(aTextBox)
        btMakroUserR83 = New Button
        btMakroUserR83.Text = "..."
        btMakroUserR83.Size = aSizeXButton
        btMakroUserR83.Location = New Point(aLbWidth, aPosY + intYSize)
        Me.SplitContainer2.Panel1.Controls.Add(btMakroUserR83)
        AddHandler btMakroUserR83.MouseClick, AddressOf btMakroUserR83_MouseClick
        aPosY = aPosY + intYSize + intLbToTBDist

        'Makro UserS-Ini
        Me.mLbUserS.Text = "Makro-UserS-Ini"
        Me.mLbUserS.ForeColor = Color.Black
        Me.mLbUserS.AutoSize = True
        Me.mLbUserS.Location = New Point(aPosX, aPosY)
        Me.SplitContainer2.Panel1.Controls.Add(Me.mLbUserS)
        Dim aTbMakroS As New MyTextBox
        aTbMakroS.Text = ""
        aTbMakroS.Size = New Size(aTextBoxWidth, 16)
        aTbMakroS.Location = New Point(aPosX, aPosY + intYSize)
        aTbMakroS.Enabled = False
        Me.SplitContainer2.Panel1.Controls.Add(aTbMakroS)
        btMakroUserS = New Button
        btMakroUserS.Text = "..."
        btMakroUserS.Size = aSizeXButton
        btMakroUserS.Location = New Point(aLbWidth, aPosY + intYSize)
        Me.SplitContainer2.Panel1.Controls.Add(btMakroUserS)
        AddHandler btMakroUserS.MouseClick, AddressOf btMakroUserS_MouseClick
        aPosY = aPosY + intYSize + intLbToTBDist

        Me.mFanucArgn.Text = "Fanuc argname.dt"
        Me.mFanucArgn.ForeColor = Color.Black
        Me.mFanucArgn.AutoSize = True
        Me.mFanucArgn.Location = New Point(aPosX, aPosY)
        Me.SplitContainer2.Panel1.Controls.Add(Me.mFanucArgn)
        Dim aTbFanuc As New MyTextBox
        aTbFanuc.Text = ""
        aTbFanuc.Size = New Size(aTextBoxWidth, 16)
        aTbFanuc.Location = New Point(aPosX, aPosY + intYSize)
        aTbFanuc.Enabled = False
        Me.SplitContainer2.Panel1.Controls.Add(aTbFanuc)
        btFanucUser = New Button
        btFanucUser.Text = "..."
        btFanucUser.Size = aSizeXButton
        btFanucUser.Location = New Point(aLbWidth, aPosY + intYSize)
        Me.SplitContainer2.Panel1.Controls.Add(btFanucUser)
        AddHandler btFanucUser.MouseClick, AddressOf btFanucUser_MouseClick
        'Filling of Text Values
        Me.Text = MyLocals.StrKeinArchiv
        ' "test" leaves every row empty and loads no saved paths.
        If reserve = "test" Then 'do nothing
        Else
            'replace if necessary mLangTexteQuelle with value from property Reihe
            'Changed: sometimes if tree stays empty
            If Globals.mMDIParent.mSettings.LangTextQuelle <> "" Then
                Me.mLangTextQuelle = Globals.mMDIParent.mSettings.LangTextQuelle
                If Not Me.mLangTexteTree.loadLangtexte() Then
                    Me.mLangTextQuelle = ""
                Else
                    Me.mLangTexteTree.RefreshTree()
                End If
            End If
            'from property Vwuserininame -> must be checked if property = "" -> will work?
            If Not Globals.mMDIParent.mSettings.UserIniFileName = "" Then
                Try
                    Me.mIoSettings.mUserIniFile7 = New UserIniFile(Globals.mMDIParent.mSettings.UserIniFileName)
                    aTbUser7.Text = Globals.mMDIParent.mSettings.UserIniFileName
                Catch ex As System.Exception
                    MsgBox(ex.Message & vbCrLf & Globals.mMDIParent.mSettings.UserIniFileName)
                    Me.mIoSettings.mUserIniFile7 = Nothing
                    If MsgBox(MyLocals.FTBNoUserEdit1 & vbCrLf & MyLocals.FTBNoUserEdit2, MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                        Me.selectUserIniFile7()
                    End If
                End Try
            End If
            If Not Globals.mMDIParent.mSettings.UserIniFileName10 = "" Then
                Try
                    Me.mIoSettings.mUserIniFile10 = New UserIniFile(Globals.mMDIParent.mSettings.UserIniFileName10)
                    aTbUser10.Text = Globals.mMDIParent.mSettings.UserIniFileName10
                    ' mUserParas ends up with the parameter count of the last file that loaded, in
                    ' the order 10, R8, S.
                    Me.mUserParas = Me.mIoSettings.mUserIniFile10.mParaCount
                Catch ex As System.Exception
                    MsgBox(ex.Message & vbCrLf & Globals.mMDIParent.mSettings.UserIniFileName10)
                    Me.mIoSettings.mUserIniFile10 = Nothing
                    If MsgBox(MyLocals.FTBNoUserEdit1 & vbCrLf & MyLocals.FTBNoUserEdit2, MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                        Me.selectUserIniFile10()
                    End If
                End Try
            End If
            If Not Globals.mMDIParent.mSettings.MakroUserRFilename8 = "" Then
                Try
                    Me.mIoSettings.mMakroUserRIniFile8 = New UserIniFile(Globals.mMDIParent.mSettings.MakroUserRFilename8)
                    aTbMakroR8.Text = Globals.mMDIParent.mSettings.MakroUserRFilename8
                    Me.mUserParas = Me.mIoSettings.mMakroUserRIniFile8.mParaCount
                Catch ex As System.Exception
                    MsgBox(ex.Message)
                End Try
            End If
            If Not Globals.mMDIParent.mSettings.MakroUserSFilename = "" Then
                Try
                    Me.mIoSettings.mMakroUserSIniFile8 = New UserIniFile(Globals.mMDIParent.mSettings.MakroUserSFilename)
                    aTbMakroS.Text = Globals.mMDIParent.mSettings.MakroUserSFilename
                    Me.mUserParas = Me.mIoSettings.mMakroUserSIniFile8.mParaCount
                Catch ex As System.Exception
                    MsgBox(ex.Message)
                End Try
            End If
            If Not Globals.mMDIParent.mSettings.UserDefinitionF = "" Then
                Try
                    Me.mIoSettings.mUserIniFileF = New UserIniFileF(Globals.mMDIParent.mSettings.UserDefinitionF)
                    aTbFanuc.Text = Globals.mMDIParent.mSettings.UserDefinitionF
                Catch ex As System.Exception
                    MsgBox(ex.Message & vbCrLf & Globals.mMDIParent.mSettings.UserDefinitionF)
                    Me.mIoSettings.mUserIniFileF = Nothing
                    If MsgBox(MyLocals.FTBNoUserEdit1 & vbCrLf & MyLocals.FTBNoUserEdit2, MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                        Me.selectUserIniFileF()
                    End If
                End Try
            End If

        End If
    End Sub
    ''' <summary>
    ''' Proceeds only when Globals.mMDIParent.readBlock() returns True. The dialog starts in the
    ''' last used folder or in My Documents, and the chosen file is opened through addTab(String).
    ''' </summary>
    Public Sub btFilename_MouseClick()
        If Globals.mMDIParent.readBlock() Then
            Dim aOpenDlg As New OpenFileDialog
            If Globals.mMDIParent.mSettings.LastOpenFileFolder <> "" Then
                aOpenDlg.InitialDirectory = Globals.mMDIParent.mSettings.LastOpenFileFolder
            Else
                aOpenDlg.InitialDirectory = My.Computer.FileSystem.SpecialDirectories.MyDocuments
            End If
            aOpenDlg.Filter = "Roboter Programme (*.src;*.ls)|*.src;*.ls|Alle Dateien (*.*)|*.*"
            Dim Ergebnis As DialogResult = aOpenDlg.ShowDialog(Me)
            If Ergebnis = DialogResult.OK Then
                Me.addTab(aOpenDlg.FileName)
            End If
        End If
    End Sub
    ''' <summary>
    ''' The row buttons simply forward to the matching select method.
    ''' </summary>
    Public Sub btLangtexte_MouseClick()
        Me.selectLangTextQuelle()
    End Sub
    Public Sub btUserIniVkrc5_MouseClick()
        Me.selectUserIniFile7()
    End Sub
    Public Sub btUserIniVkrc8_MouseClick()
        Me.selectUserIniFile8()
    End Sub
    Public Sub btUserIniVkrc83_MouseClick()
        Me.selectUserIniFile10()
    End Sub
    Public Sub btMakroUserR_MouseClick()
        Me.selectMakroUserRIniFile8()
    End Sub
    Public Sub btMakroUserR83_MouseClick()
        Me.selectMakroUserRIniFile83()
    End Sub
    Public Sub btMakroUserS_MouseClick()
        Me.selectMakroUserSIniFile8()
    End Sub
    Public Sub btFanucUser_MouseClick()
        Me.selectUserIniFileF()
    End Sub
    ''' <summary>
    ''' Checks only files directly in aFolder, comparing the lower-cased name, so ".TP" also counts;
    ''' GetFiles throws for a missing folder.
    ''' </summary>
    Public Function hasTp(ByVal aFolder As String) As Boolean
        Dim aDirInfo As New DirectoryInfo(aFolder)
        Dim aFiles() As FileInfo = aDirInfo.GetFiles()
        For i As Integer = 0 To aFiles.Length - 1
            If aFiles(i).FullName.ToLower.EndsWith(".tp") Then
                Return True
            End If
        Next
        Return False
    End Function
    ''' <summary>
    ''' Same check as hasTp for ".ls" files.
    ''' </summary>
    Public Function hasLs(ByVal aFolder As String) As Boolean
        Dim aDirInfo As New DirectoryInfo(aFolder)
        Dim aFiles() As FileInfo = aDirInfo.GetFiles()
        For i As Integer = 0 To aFiles.Length - 1
            If aFiles(i).FullName.ToLower.EndsWith(".ls") Then
                Return True
            End If
        Next
        Return False
    End Function
    ''' <summary>
    ''' Depth-first search for the first folder that holds .tp files, or failing that .ls files.
    ''' Subfolders are visited in GetDirectories order, and a subfolder's own subfolders come before
    ''' its siblings. resFolder is written only when a folder is found. Example: root empty, root\A
    ''' empty, root\A\B with X.TP gives root\A\B even if root\C holds .ls files.
    ''' </summary>
    Public Function getFanucRootFolder(ByVal aRoot As String, ByRef resFolder As String) As Boolean
        If hasTp(aRoot) Then
            resFolder = aRoot
            Return True
        ElseIf hasLs(aRoot) Then
            resFolder = aRoot
            Return True
        Else
            Dim someFolders() As String = Directory.GetDirectories(aRoot)
            For i As Integer = 0 To UBound(someFolders)
                Dim aFolder As String = someFolders(i)
                If getFanucRootFolder(aFolder, resFolder) Then
                    Return True
                End If
            Next
            Return False
        End If
    End Function
    ''' <summary>
    ''' The checks run in a fixed order and the first hit wins. KRC\R1\Program means Krc;
    ''' KRC\R1\Folgen means a VKRC type chosen by the vw.src version; RAPID means Abb. After that,
    ''' any nested folder with .tp or .ls files means Fanuc, and nothing found means None; an empty
    ''' path always gives None. Besides the result it sets mVwSrcVersion and may change
    ''' mUnzippedPath.
    ''' </summary>
    Public Function getArchivType() As Globals.ArchivTypes
        'testing correct archiv
        If Me.mUnzippedPath <> "" Then
            Dim aFolder As String
            Dim orgFolder As String
            aFolder = Path.Combine(Me.mUnzippedPath, "KRC\R1\Program")
            orgFolder = Path.Combine(Me.mUnzippedPath, "KRC\R1\Folgen")
            Dim rapidFolder As String
            rapidFolder = Path.Combine(Me.mUnzippedPath, "RAPID")
            If Directory.Exists(aFolder) Then
                Return Globals.ArchivTypes.Krc
            End If
            If Directory.Exists(orgFolder) Then
                ' Version mapping: "5…" gives VKRC5. "8.1" and "8.2" give VKRC8, "8.3" VKRC83, and
                ' "8.5", "8.6" or any other "8…" VKRC85. "3.4" gives VKRC34 and other "3…" VKRC3.
                ' Anything else, an empty version included, falls back to VKRC8.
                Me.mVwSrcVersion = getVwSrcVersion()
                If Me.mVwSrcVersion.StartsWith("5") Then
                    Return Globals.ArchivTypes.VKRC5
                ElseIf Me.mVwSrcVersion.StartsWith("8") Then
                    If Me.mVwSrcVersion.Trim.StartsWith("8.1") Then
                        Return Globals.ArchivTypes.VKRC8
                    ElseIf Me.mVwSrcVersion.Trim.StartsWith("8.2") Then
                        Return Globals.ArchivTypes.VKRC8
                    ElseIf Me.mVwSrcVersion.Trim.StartsWith("8.3") Then
                        Return Globals.ArchivTypes.VKRC83
                    ElseIf Me.mVwSrcVersion.Trim.StartsWith("8.5") Then
                        Return Globals.ArchivTypes.VKRC85
                    ElseIf Me.mVwSrcVersion.Trim.StartsWith("8.6") Then
                        Return Globals.ArchivTypes.VKRC85
                    Else
                        Return Globals.ArchivTypes.VKRC85 'unknown version
                    End If
                ElseIf Me.mVwSrcVersion.StartsWith("3") Then
                    If Me.mVwSrcVersion.StartsWith("3.4") Then
                        Return Globals.ArchivTypes.VKRC34
                    Else
                        Return Globals.ArchivTypes.VKRC3
                    End If
                Else
                    Return Globals.ArchivTypes.VKRC8 'unknown version
                End If
            End If
            If Directory.Exists(rapidFolder) Then
                Return Globals.ArchivTypes.Abb
            End If
            Dim PfadFanucAlt As String = Me.mUnzippedPath

            'change mUnzippedPath to AddOn-Path, if Fanucfolder is found in folder
            Dim aFanucPath As String = ""
            ' The program folder found becomes the new mUnzippedPath, so every later path built
            ' for this archive is relative to it; the Else sets the saved path again.
            If getFanucRootFolder(Me.mUnzippedPath, aFanucPath) Then
                If aFanucPath <> "" Then
                    Me.mUnzippedPath = aFanucPath
                End If
                Return Globals.ArchivTypes.Fanuc
            Else
                Me.mUnzippedPath = PfadFanucAlt
            End If
        End If
        Return Globals.ArchivTypes.None
    End Function
    ''' <summary>
    ''' Takes the first line of VERSION.DG whose trimmed text starts with "$VERSION:". The result is
    ''' the token after the colon, with leading blanks skipped, up to the next blank; "$VERSION:
    ''' V1.2 build" gives "V1.2". SUMMARY.DG is read the same way only when reading VERSION.DG
    ''' throws, not when that file merely lacks the line. With no match a message is shown and "" is
    ''' returned.
    ''' </summary>
    Private Function getFanucVersion() As String
        Dim res As String = ""
        Dim aFound As Boolean = False
        Dim aFilename As String = Me.mUnzippedPath & "\VERSION.DG"
        Dim aFilename2 As String = Me.mUnzippedPath & "\SUMMARY.DG"
        Dim fs As FileStream
        Dim sr As StreamReader
        Try
            fs = New FileStream(aFilename, FileMode.Open, FileAccess.Read)
            sr = New StreamReader(fs)
            While Not (sr.Peek = -1 Or aFound)
                Dim s As String
                s = sr.ReadLine
                If s.Trim.StartsWith("$VERSION:") Then
                    aFound = True
                    Dim z As Integer
                    Dim i As Integer
                    z = s.IndexOf(":")
                    ' z > 0 means a colon exists past the first character; the first loop leaves i
                    ' at the first non-blank, where the second loop starts collecting.
                    If z > 0 Then
                        For i = z + 1 To s.Length - 1
                            If s.Chars(i) <> " " Then Exit For
                        Next
                        For i = i To s.Length - 1
                            If s.Chars(i) = " " Then Exit For
                            res = res & s.Chars(i)
                        Next
                    End If
                End If
            End While
            sr.Close()
            fs.Close()
        Catch ex As Exception
            Try
                fs = New FileStream(aFilename2, FileMode.Open, FileAccess.Read)
                sr = New StreamReader(fs)
                While Not (sr.Peek = -1 Or aFound)
                    Dim s As String
                    s = sr.ReadLine
                    If s.Trim.StartsWith("$VERSION:") Then
                        aFound = True
                        Dim z As Integer
                        Dim i As Integer
                        z = s.IndexOf(":")
                        If z > 0 Then
                            For i = z + 1 To s.Length - 1
                                If s.Chars(i) <> " " Then Exit For
                            Next
                            For i = i To s.Length - 1
                                If s.Chars(i) = " " Then Exit For
                                res = res & s.Chars(i)
                            Next
                        End If
                    End If
                End While
                sr.Close()
                fs.Close()
            Catch except As Exception
            End Try
        End Try
        If aFound = False Then MsgBox("Fanuc Version not found")
        Return res
    End Function
    ''' <summary>
    ''' Trimmed, so the StartsWith checks in getArchivType see no leading blanks.
    ''' </summary>
    Public Function getVwSrcVersion() As String
        Return Globals.getTPVWVersion(Me.mUnzippedPath & "\KRC\R1\System\vw.src").Trim
    End Function
    ''' <summary>
    ''' Finds the first line whose trimmed text starts with "DEF VW_USER" and counts the
    ''' case-sensitive occurrences of "IN" in it, inside longer words as well. Each search restarts
    ''' two characters after a hit, so matches never overlap. The result is that count minus 2; a
    ''' line with 9 hits gives 7. With no such line or a read error the result is -2.
    ''' </summary>
    Private Function countUserParas() As Integer 'number of User paras from vw_user.src
        Dim aFilename As String = Me.mUnzippedPath & "\KRC\R1\VW_User\vw_user.src"
        Dim aREx As New Regex("IN")
        Dim aFound As Boolean = False 'found Paracount
        Dim aStartPos As Integer = 0
        Dim aCount As Integer = 0
        Try
            Dim fs As New FileStream(aFilename, FileMode.Open, FileAccess.Read)
            Dim sr As New StreamReader(fs)
            While Not (sr.Peek = -1 Or aFound)
                Dim s As String = sr.ReadLine()
                If s.Trim.StartsWith("DEF VW_USER") Then
                    aFound = True
                    While aStartPos <= s.Length - 1
                        Dim aMatch As Match = aREx.Match(s, aStartPos)
                        If aMatch.Success Then
                            aCount += 1
                            aStartPos = aMatch.Index + 2
                        Else
                            Exit While
                        End If
                    End While
                End If
            End While
            sr.Close()
            fs.Close()
        Catch ex As Exception
            Return aCount - 2
        End Try
        Return (aCount - 2)

    End Function
    ''' <summary>
    ''' Linear search over the pages, comparing with sameFileName; every page must be a BaseTabPage
    ''' or the CType throws. Returns the first match's text box, or Nothing.
    ''' </summary>
    Private Function getTextBoxOfTabControl(ByVal aTabControl As MainTabControl, _
                                      ByVal aFilename As String) As BaseTextBox
        'Get EditorBase from aTabControl with following(include) aFilename
        For i As Integer = 0 To aTabControl.TabPages.Count - 1
            Dim aBaseTabpage As BaseTabPage = CType(aTabControl.TabPages.Item(i), BaseTabPage)
            If sameFileName(aFilename, aBaseTabpage.mFileName) Then
                Return aBaseTabpage.mTextBox
            End If
        Next
        Return Nothing
    End Function
    ''' <summary>
    ''' Only a PrinterClass box can answer; when the file is not open the function ends without
    ''' Return and yields False.
    ''' </summary>
    Public Function getDirtyFlag(ByVal filename As String) As Boolean
        Dim aBaseTextBox As PrinterClass = CType(Me.getOpenTextBox(filename), PrinterClass)
        If TypeOf aBaseTextBox Is PrinterClass Then
            Return aBaseTextBox.isDirty
        End If
    End Function

    ''' <summary>
    ''' Does nothing when the file is not open in either editor.
    ''' </summary>
    Public Sub saveFile(ByVal filename As String)
        Dim aBaseTextBox As PrinterClass = CType(Me.getOpenTextBox(filename), PrinterClass)
        If TypeOf aBaseTextBox Is PrinterClass Then
            aBaseTextBox.Save()
        End If
    End Sub

    ''' <summary>
    ''' In split mode the left editor is searched first and the right editor second; otherwise only
    ''' the active editor is searched. Nothing comes back when no tab has the file.
    ''' </summary>
    Public Function getOpenTextBox(ByVal filename As String) As BaseTextBox
        'Get EditorBase with aFilename
        'first searching in second SplitContainer
        Dim res As BaseTextBox = Nothing
        If TypeOf Me.SplitContainer1.Panel2.Controls(0) Is SplitContainer Then
            Dim aSpltContainer As SplitContainer = CType(Me.SplitContainer1.Panel2.Controls(0), SplitContainer)
            Dim aTabControl As MainTabControl = CType(aSpltContainer.Panel1.Controls(0), MainTabControl)
            res = getTextBoxOfTabControl(aTabControl, filename)
            If TypeOf res Is BaseTextBox Then
                Return res
            Else
                aTabControl = CType(aSpltContainer.Panel2.Controls(0), MainTabControl)
                res = getTextBoxOfTabControl(aTabControl, filename)
                Return res
            End If
        Else
            Return getTextBoxOfTabControl(mActiveMainTabControl, filename)
        End If
    End Function
    ''' <summary>
    ''' In split mode the editor that is not active is asked first and the method stops if it has
    ''' the file; otherwise the active editor is asked. Paths are lower-cased before the lookup.
    ''' </summary>
    Public Sub selectTab(ByVal afilename As String)
        'Try to switch to other Maincontrol
        If TypeOf Me.SplitContainer1.Panel2.Controls(0) Is SplitContainer Then
            Dim aSpltContainer As SplitContainer = CType(Me.SplitContainer1.Panel2.Controls(0), SplitContainer)
            If aSpltContainer.Panel1.Controls(0) IsNot mActiveMainTabControl Then
                If CType(aSpltContainer.Panel1.Controls(0), MainTabControl).isOpen(afilename.ToLower) <> FileTypes.none Then
                    Exit Sub
                End If
            Else
                If CType(aSpltContainer.Panel2.Controls(0), MainTabControl).isOpen(afilename.ToLower) <> FileTypes.none Then
                    Exit Sub
                End If
            End If
        End If
        mActiveMainTabControl.isOpen(afilename.ToLower)
    End Sub
    ''' <summary>
    ''' Same routing as selectTab: the editor that is not active may close the tab first, otherwise
    ''' the active one is asked.
    ''' </summary>
    Public Function removeTab(ByVal aFileName As String) As Boolean
        'closes tab of afileName
        If TypeOf Me.SplitContainer1.Panel2.Controls(0) Is SplitContainer Then
            Dim aSpltContainer As SplitContainer = CType(Me.SplitContainer1.Panel2.Controls(0), SplitContainer)
            If Not aSpltContainer.Panel1.Controls(0) Is mActiveMainTabControl Then
                If CType(aSpltContainer.Panel1.Controls(0), MainTabControl).removeTab(aFileName.ToLower) Then
                    Exit Function
                End If
            Else
                If CType(aSpltContainer.Panel2.Controls(0), MainTabControl).removeTab(aFileName.ToLower) Then
                    Exit Function
                End If
            End If
        End If
        mActiveMainTabControl.removeTab(aFileName.ToLower)
    End Function
    ''' <summary>
    ''' The editor that is not active gets the first chance to open the file; only if its addTab
    ''' returns False does the active editor open it. The same fallback pattern is used by the other
    ''' tab-opening methods below.
    ''' </summary>
    Public Sub addTab(ByVal aFileName As String)
        ' at first trying to open tab on 2.Main, when file is exisitent
        If TypeOf Me.SplitContainer1.Panel2.Controls(0) Is SplitContainer Then
            Dim aSpltContainer As SplitContainer = CType(Me.SplitContainer1.Panel2.Controls(0), SplitContainer)
            If Not aSpltContainer.Panel1.Controls(0) Is mActiveMainTabControl Then
                If CType(aSpltContainer.Panel1.Controls(0), MainTabControl).addTab(aFileName, FileTypes.fileTypeElse) Then
                    Exit Sub
                End If
            Else
                If CType(aSpltContainer.Panel2.Controls(0), MainTabControl).addTab(aFileName, FileTypes.fileTypeElse) Then
                    Exit Sub
                End If
            End If
        End If
        mActiveMainTabControl.addTab(aFileName, FileTypes.fileTypeElse)
    End Sub
    ''' <summary>
    ''' In split mode only the editor that is not active is asked, and when it has the file it
    ''' becomes mActiveMainTabControl; closeTabIfWrongType relies on that switch. Outside split mode
    ''' the active editor answers alone.
    ''' </summary>
    Public Function isOpen(ByVal aPath As String) As FileTypes
        'determines if file with aPath is already open in tab
        Dim aFileType As FileTypes = FileTypes.none
        If TypeOf Me.SplitContainer1.Panel2.Controls(0) Is SplitContainer Then
            Dim aTabControl As MainTabControl
            Dim aSpltContainer As SplitContainer = CType(Me.SplitContainer1.Panel2.Controls(0), SplitContainer)
            If Not aSpltContainer.Panel1.Controls(0) Is mActiveMainTabControl Then
                aTabControl = CType(aSpltContainer.Panel1.Controls(0), MainTabControl)
                aFileType = aTabControl.isOpen(aPath.ToLower)
            Else
                aTabControl = CType(aSpltContainer.Panel2.Controls(0), MainTabControl)
                aFileType = aTabControl.isOpen(aPath.ToLower)
            End If
            If Not aFileType = FileTypes.none Then mActiveMainTabControl = aTabControl
            Return aFileType
        End If
        aFileType = mActiveMainTabControl.isOpen(aPath.ToLower)
        Return aFileType

    End Function
    ''' <summary>
    ''' Opens the file of the selected structure node. A copy already open as a different type is
    ''' closed first, then the usual inactive-then-active routing applies. Without a selected node
    ''' nothing happens and the result is False.
    ''' </summary>
    Public Function addTabbyStruct(Optional ByVal aFileType As FileTypes = FileTypes.fileTypeElse) As Boolean
        Dim aMainTabControl As MainTabControl
        Dim aTabAdded As Boolean = False
        Dim aTN As StructTreeNode = CType(Me.mStructTree.SelectedNode, StructTreeNode)
        If aTN IsNot Nothing Then
            Me.closeTabIfWrongType(aTN.mPath, aFileType)
            If TypeOf Me.SplitContainer1.Panel2.Controls(0) Is SplitContainer Then
                Dim aSpltContainer As SplitContainer = CType(Me.SplitContainer1.Panel2.Controls(0), SplitContainer)
                If Not aSpltContainer.Panel1.Controls(0) Is mActiveMainTabControl Then
                    aMainTabControl = CType(aSpltContainer.Panel1.Controls(0), MainTabControl)
                    aTabAdded = aMainTabControl.addTab(aTN.mPath, aFileType)
                Else
                    aMainTabControl = CType(aSpltContainer.Panel2.Controls(0), MainTabControl)
                    aTabAdded = aMainTabControl.addTab(aTN.mPath, aFileType)
                End If
            End If
            If aTabAdded = False Then
                aTabAdded = mActiveMainTabControl.addTab(aTN.mPath, aFileType)
            End If
            Globals.mMDIParent.DirectCallMenuControl(EnumEvents.treeElementAdded)
            Return aTabAdded
        End If
    End Function
    ''' <summary>
    ''' Acts only for a specific requested type: if isOpen reports the file open as some other type,
    ''' the active editor's closeTab runs. Requesting fileTypeElse never closes anything.
    ''' </summary>
    Private Sub closeTabIfWrongType(ByVal aPath As String, ByVal aFileType As FileTypes)
        If aFileType <> FileTypes.fileTypeElse Then
            Dim aFile As FileTypes = isOpen(aPath)
            If aFile <> aFileType And aFile <> FileTypes.none Then
                mActiveMainTabControl.closeTab()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Opens the file of the selected project tree node. The root node and nodes with children open
    ''' nothing, though the menu event still fires for the latter. The wait cursor is restored on
    ''' every exit, and a False result makes ProjectTree_DoubleClick refresh the tree.
    ''' </summary>
    Public Function addTab(Optional ByVal aFileType As FileTypes = FileTypes.fileTypeElse) As Boolean
        Dim aCursor As Cursor = Me.Cursor
        Me.Cursor = Cursors.WaitCursor
        Dim aMainTabControl As MainTabControl
        Dim aTabAdded As Boolean = False
        Dim aTN As TreeNode = mProjectTree.SelectedNode
        If aTN Is Nothing Then
            Me.Cursor = aCursor
            Exit Function
        End If
        If aTN.Parent Is Nothing Then
            Me.Cursor = aCursor
            Exit Function
        End If
        If aTN.Nodes.Count = 0 Then
            'new_ at Fanuc: substring without infos at " <" (num|pos|arg)
            Dim indexNummern As Integer = aTN.FullPath.IndexOf(" <")
            Dim aFilename As String = aTN.FullPath
            If indexNummern > 0 Then aFilename = aTN.FullPath.Substring(0, indexNummern)
            ' Tree paths of ArchivTypes.Fanuc archives are mapped to real file paths by
            ' Globals.getFanucPath.
            If Me.mArchivType = Globals.ArchivTypes.Fanuc Then aFilename = Globals.getFanucPath(aFilename)

            Me.closeTabIfWrongType(aFilename, aFileType)
            If TypeOf Me.SplitContainer1.Panel2.Controls(0) Is SplitContainer Then
                Dim aSpltContainer As SplitContainer = CType(Me.SplitContainer1.Panel2.Controls(0), SplitContainer)
                If Not aSpltContainer.Panel1.Controls(0) Is mActiveMainTabControl Then
                    aMainTabControl = CType(aSpltContainer.Panel1.Controls(0), MainTabControl)
                    aTabAdded = aMainTabControl.addTab(aFilename, aFileType)
                Else
                    aMainTabControl = CType(aSpltContainer.Panel2.Controls(0), MainTabControl)
                    aTabAdded = aMainTabControl.addTab(aFilename, aFileType)
                End If
            End If

            If aTabAdded = False Then
                aTabAdded = mActiveMainTabControl.addTab(aFilename, aFileType)
            End If
        End If
        Globals.mMDIParent.DirectCallMenuControl(EnumEvents.treeElementAdded)
        Me.Cursor = aCursor
        Return aTabAdded
    End Function
    ''' <summary>
    ''' Builds one comma-separated record. The eleven fixed fields are path, zip name, text source,
    ''' "reserve", window state, X, Y, width, height and both splitter distances. Then comes a
    ''' tab-text, file-name pair for each tab, with any trailing "*" dirty mark removed. Pairs
    ''' therefore start at index 11, which addTabsOfSettings expects; two tabs give 15 fields. In
    ''' split mode the left editor's tabs come before the right editor's.
    ''' </summary>
    Public Function getWindowSettings() As String
        Dim aResult As String = ""
        aResult = aResult & mUnzippedPath & ","
        aResult = aResult & mZippedFileName & ","
        aResult = aResult & mLangTextQuelle & ","
        aResult = aResult & "reserve" & ","
        If Me.WindowState = FormWindowState.Maximized Then
            aResult = aResult & "maximized" & ","
        ElseIf Me.WindowState = FormWindowState.Minimized Then
            aResult = aResult & "minimized" & ","
        Else
            aResult = aResult & "normal" & ","
        End If
        aResult = aResult & Me.Location.X & "," & Me.Location.Y & ","
        aResult = aResult & Me.Size.Width & "," & Me.Size.Height & ","
        aResult = aResult & Me.SplitContainer1.SplitterDistance & ","
        aResult = aResult & Me.SplitContainer2.SplitterDistance
        Dim tabText As String = ""
        If TypeOf Me.SplitContainer1.Panel2.Controls(0) Is SplitContainer Then
            Dim aSpltContainer As SplitContainer = CType(Me.SplitContainer1.Panel2.Controls(0), SplitContainer)
            If TypeOf aSpltContainer.Panel1.Controls(0) Is MainTabControl Then
                Dim aMainTabControl As MainTabControl = CType(aSpltContainer.Panel1.Controls(0), MainTabControl)
                For Each aTabPage As BaseTabPage In aMainTabControl.TabPages
                    If aTabPage.Text.EndsWith("*") Then
                        tabText = aTabPage.Text.Remove(aTabPage.Text.Length - 1, 1)
                    Else
                        tabText = aTabPage.Text
                    End If
                    aResult = aResult & "," & tabText & ","
                    aResult = aResult & aTabPage.mFileName
                Next
            End If
            If TypeOf aSpltContainer.Panel2.Controls(0) Is MainTabControl Then
                Dim aMainTabControl As MainTabControl = CType(aSpltContainer.Panel2.Controls(0), MainTabControl)
                For Each aTabPage As BaseTabPage In aMainTabControl.TabPages
                    If aTabPage.Text.EndsWith("*") Then
                        tabText = aTabPage.Text.Remove(aTabPage.Text.Length - 1, 1)
                    Else
                        tabText = aTabPage.Text
                    End If
                    aResult = aResult & "," & tabText & ","
                    aResult = aResult & aTabPage.mFileName
                Next
            End If
        Else
            For Each aTabPage As BaseTabPage In mActiveMainTabControl.TabPages
                If aTabPage.Text.EndsWith("*") Then
                    tabText = aTabPage.Text.Remove(aTabPage.Text.Length - 1, 1)
                Else
                    tabText = aTabPage.Text
                End If
                aResult = aResult & "," & tabText & ","
                aResult = aResult & aTabPage.mFileName
            Next
        End If
        Return aResult
    End Function
    ''' <summary>
    ''' Walks the tab pairs from index 11 in steps of two. A tab text of "mada" in any case reopens
    ''' the MADA view; any other entry opens the file name at counter + 1. All tabs go into the
    ''' active editor, so a saved split layout comes back as one editor. Example: 15 fields give
    ''' counters 11 and 13.
    ''' </summary>
    Public Sub addTabsOfSettings(ByVal settingValues As String())
        Dim counter As Integer
        For counter = 11 To settingValues.Length - 1 Step 2
            If settingValues(counter).ToLower = "mada" Then
                mActiveMainTabControl.AddMadaTab(mUnzippedPath)
            Else
                Me.mActiveMainTabControl.
                                addTab(settingValues(counter + 1), FileTypes.fileTypeElse)
            End If
        Next
    End Sub
    Private Sub StructTree_DoubleClick(ByVal sender As Object, ByVal e As EventArgs)
        Me.addTabbyStruct()
    End Sub
    Private Sub ProjectTree_DoubleClick(ByVal sender As Object, ByVal e As EventArgs)
        ' A False result, such as a node with children, refreshes the tree.
        If Not Me.addTab() Then
            Me.mProjectTree.RefreshTree()
        End If
    End Sub
    ''' <summary>
    ''' SubItems(3) is the file, SubItems(4) must hold an integer string or CType throws, and
    ''' SubItems(5) plus the item text are passed on. Routing is the same as addTab(String).
    ''' </summary>
    Public Sub showTabofSearchResult(ByVal aListItem As System.Windows.Forms.ListViewItem)
        'FileNr; Word; Filename
        If TypeOf Me.SplitContainer1.Panel2.Controls(0) Is SplitContainer Then
            Dim aSpltContainer As SplitContainer = CType(Me.SplitContainer1.Panel2.Controls(0), SplitContainer)
            If Not aSpltContainer.Panel1.Controls(0) Is mActiveMainTabControl Then
                If CType(aSpltContainer.Panel1.Controls(0), MainTabControl).ShowTextTab(aListItem.SubItems(3).Text,
                                                                                         aListItem.Text,
                                                                                         CType(aListItem.SubItems(4).Text, Integer),
                                                                                         aListItem.SubItems(5).Text) Then
                    Exit Sub
                End If
            Else
                If CType(aSpltContainer.Panel2.Controls(0), MainTabControl).ShowTextTab(aListItem.SubItems(3).Text,
                                                                                        aListItem.Text,
                                                                                        CType(aListItem.SubItems(4).Text, Integer),
                                                                                        aListItem.SubItems(5).Text) Then
                    Exit Sub
                End If
            End If
        End If
        mActiveMainTabControl.ShowTextTab(aListItem.SubItems(3).Text,
                                            aListItem.Text,
                                            CType(aListItem.SubItems(4).Text, Integer),
                                            aListItem.SubItems(5).Text)
    End Sub
    ''' <summary>
    ''' aNr must be an integer string; the editor that is not active gets the first chance, as in
    ''' addTab(String).
    ''' </summary>
    Public Sub addTabofDefinition(ByVal aPath As String, ByVal aNr As String, ByVal aWord As String, ByVal aLineNo As Integer)
        If TypeOf Me.SplitContainer1.Panel2.Controls(0) Is SplitContainer Then
            Dim aSpltContainer As SplitContainer = CType(Me.SplitContainer1.Panel2.Controls(0), SplitContainer)
            If Not aSpltContainer.Panel1.Controls(0) Is mActiveMainTabControl Then
                If CType(aSpltContainer.Panel1.Controls(0), MainTabControl).AddTextTab(aPath, CType(aNr, Integer), aWord, aLineNo) Then
                    Exit Sub
                End If
            Else
                If CType(aSpltContainer.Panel2.Controls(0), MainTabControl).AddTextTab(aPath, CType(aNr, Integer), aWord, aLineNo) Then
                    Exit Sub
                End If
            End If
        End If
        mActiveMainTabControl.AddTextTab(aPath, CType(aNr, Integer), aWord, aLineNo)
    End Sub
    ''' <summary>
    ''' Passes -1 as the line number, unlike addTabofDefinition, which passes a real line.
    ''' </summary>
    Public Sub addTabofSearchResult(ByVal aListItem As ListViewItem)
        'FileNr; Word; Filename
        If TypeOf Me.SplitContainer1.Panel2.Controls(0) Is SplitContainer Then
            Dim aSpltContainer As SplitContainer = CType(Me.SplitContainer1.Panel2.Controls(0), SplitContainer)
            If Not aSpltContainer.Panel1.Controls(0) Is mActiveMainTabControl Then
                If CType(aSpltContainer.Panel1.Controls(0), MainTabControl).AddTextTab(aListItem.SubItems(3).Text, _
                                                            CType(aListItem.SubItems(4).Text, Integer), _
                                                             aListItem.SubItems(5).Text, -1) Then
                    Exit Sub
                End If
            Else
                If CType(aSpltContainer.Panel2.Controls(0), MainTabControl).AddTextTab(aListItem.SubItems(3).Text, _
                                                            CType(aListItem.SubItems(4).Text, Integer), _
                                                             aListItem.SubItems(5).Text, -1) Then
                    Exit Sub
                End If
            End If
        End If
        mActiveMainTabControl.AddTextTab(aListItem.SubItems(3).Text, _
                            CType(aListItem.SubItems(4).Text, Integer), _
                             aListItem.SubItems(5).Text, -1)
    End Sub
    ''' <summary>
    ''' Replaces whatever is currently selected in the box holding the item's file, so the match
    ''' must already be selected. The row of the selection start is recorded, the box is marked
    ''' dirty and committed at once. DoEvents lets pending window messages run between successive
    ''' calls.
    ''' </summary>
    Public Sub replaceTextOfSearchResult(ByVal replaceText As String, _
                                         ByVal aListItem As ListViewItem)
        Dim aBaseTextBox As BaseTextBox = Me.getOpenTextBox(CType(aListItem.SubItems(3).Text, String))
        If TypeOf aBaseTextBox Is BaseTextBox Then
            aBaseTextBox.SelectedText = replaceText
            aBaseTextBox.mLastModifiedRow = aBaseTextBox.GetLineFromCharIndex(aBaseTextBox.SelectionStart)
            aBaseTextBox.setDirtyFlag()
            aBaseTextBox.mMustCommit = True
            'commit changes
            aBaseTextBox.Commit(True)
        End If
        Application.DoEvents()
    End Sub
    Public Sub replaceAllTextOfSearchResult(ByVal aRegExpression As String, _
                                       ByVal replaceText As String, _
                                       ByVal aFilename As String) 'has to do something with regular expressions
        ' Nothing is replaced while the search dialog is closed.
        If TypeOf Me.mSuchDlg Is ProgSuchDlg Then
            Dim aBaseTextBox As BaseTextBox = Me.getOpenTextBox(aFilename)
            If TypeOf aBaseTextBox Is BaseTextBox Then
                aBaseTextBox.replaceAll(aRegExpression, replaceText)
            End If
        End If
        Application.DoEvents()
    End Sub

    Private Sub MainFormExt_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        Globals.mMDIParent.DirectCallMenuControl(EnumEvents.formClosed)
    End Sub
    ''' <summary>
    ''' Clearing the reference makes the next ContextSearch or Suchen create a fresh dialog instead
    ''' of showing a closed one.
    ''' </summary>
    Private Sub ProgSuchDlg_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles mSuchDlg.FormClosed
        mSuchDlg = Nothing
    End Sub
    ''' <summary>
    ''' Picks the search mode from the innermost focused control: any EditorBase gives currentVkrc,
    ''' a FolgeTextBoxF gives currentF, and everything else currentcommon. An open dialog is
    ''' restored and re-initialised with that mode instead of being recreated.
    ''' </summary>
    Public Sub ContextSearch()
        Dim aSearchType As ProgSuchDlg.SearchTypes = ProgSuchDlg.SearchTypes.currentcommon
        Dim aForm As Control = getActiveForm(Me)
        If TypeOf aForm Is EditorBase Then
            aSearchType = ProgSuchDlg.SearchTypes.currentVkrc
            If TypeOf aForm Is FolgeTextBoxF Then
                aSearchType = ProgSuchDlg.SearchTypes.currentF
            End If
        End If
        'open new sidebar for contextsearch
        If mSuchDlg Is Nothing Then
            mSuchDlg = New ProgSuchDlg(Me, aSearchType)
            AddHandler mSuchDlg.FormClosed, AddressOf ProgSuchDlg_FormClosed
        Else
            mSuchDlg.WindowState = FormWindowState.Normal
            mSuchDlg.reInitialize(aSearchType)
        End If
        'open dialog in right Mode
        If TypeOf mSuchDlg Is ProgSuchDlg Then
            mSuchDlg.Show()
            mSuchDlg.BringToFront()
        End If
    End Sub
    ''' <summary>
    ''' A selection in the active text box replaces the stored search text. A new dialog opens in
    ''' fileContentSearch mode, while an existing one keeps its mode; exact search is unchecked each
    ''' time.
    ''' </summary>
    Public Sub Suchen()
        Dim aTextBox As BaseTextBox = Globals.mMDIParent.getActiveBaseTextBox()
        If TypeOf (aTextBox) Is BaseTextBox Then
            If aTextBox.SelectionLength > 0 Then
                Globals.mMDIParent.mSettings.Suchtext = aTextBox.SelectedText
            End If
        End If
        If mSuchDlg Is Nothing Then
            mSuchDlg = New ProgSuchDlg(Me, ProgSuchDlg.SearchTypes.fileContentSearch)
            AddHandler mSuchDlg.FormClosed, AddressOf ProgSuchDlg_FormClosed
        Else
            mSuchDlg.WindowState = FormWindowState.Normal
        End If
        'open dialog in right Mode
        If TypeOf mSuchDlg Is ProgSuchDlg Then
            mSuchDlg.CheckBoxExactSearch.Checked = False
            mSuchDlg.Show()
            mSuchDlg.BringToFront()
        End If
    End Sub

    ''' <summary>
    ''' Every editor receives the same event args and may set e.Cancel; in split mode both editors
    ''' are asked. mSaveNone is cleared first so an earlier "save none" answer does not apply to
    ''' this close.
    ''' </summary>
    Public Sub allowClosingAll(ByRef e As System.Windows.Forms.FormClosingEventArgs, ByVal saveType As BaseTextBox.saveTypes)
        Me.mSaveNone = False
        Dim aSplitContainer As SplitContainer = Nothing
        If TypeOf Me.SplitContainer1.Panel2.Controls(0) Is SplitContainer Then
            aSplitContainer = CType(Me.SplitContainer1.Panel2.Controls(0), SplitContainer)
            If TypeOf aSplitContainer.Panel1.Controls(0) Is MainTabControl Then
                CType(aSplitContainer.Panel1.Controls(0), MainTabControl).allowClosing(e, saveType)
            End If
            If TypeOf aSplitContainer.Panel2.Controls(0) Is MainTabControl Then
                CType(aSplitContainer.Panel2.Controls(0), MainTabControl).allowClosing(e, saveType)
            End If
        Else
            CType(Me.SplitContainer1.Panel2.Controls(0), MainTabControl).allowClosing(e, saveType)
        End If
    End Sub

    ''' <summary>
    ''' Shows the StrNotSave message, clears the dirty flag and reports success without writing an
    ''' archive, whatever arguments are given.
    ''' </summary>
    Public Function CompressZip(ByVal tabsSaved As Boolean, ByVal saveType As BaseTextBox.saveTypes) As Boolean
        MsgBox(MyLocals.StrNotSave)
        Me.mDirtyArchiv = False
        Return True
    End Function

    ''' <summary>
    ''' Order matters: the search dialog is emptied and hidden, then the editors decide on their own
    ''' unsaved tabs. Only if closing is still allowed, the archive is dirty and the form shows an
    ''' archive is the user asked about the archive. Cancel there also resets mIsClosing.
    ''' </summary>
    Private Sub Form1_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        If mSuchDlg IsNot Nothing Then
            mSuchDlg.ListView1.Items.Clear()
            mSuchDlg.Hide()
        End If
        e.Cancel = False
        Me.allowClosingAll(e, BaseTextBox.saveTypes.closeAll)
        If e.Cancel = False Then
            Me.mIsClosing = True
        End If
        If e.Cancel = False And Me.mDirtyArchiv And Not Me.Text = MyLocals.StrKeinArchiv Then
            Dim aResult As MsgBoxResult = MsgBox(IO.Path.GetFileNameWithoutExtension(Me.mUnzippedPath) & ": " &
                                                 MyLocals.MFArchivSpeichern,
                                                 MsgBoxStyle.YesNoCancel)
            If aResult = MsgBoxResult.Yes Then 'Wenn Speicherung, Bedingungen abwarten, bevor Form geschlossen wird
                If Not Me.CompressZip(True, BaseTextBox.saveTypes.closeAll) Then
                    e.Cancel = True
                End If
            ElseIf aResult = MsgBoxResult.No Then
                'nothing
            ElseIf aResult = MsgBoxResult.Cancel Then
                Me.mIsClosing = False
                e.Cancel = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Saves every tab in one or both editors without asking.
    ''' </summary>
    Private Sub saveAllTabs()
        Dim aSplitContainer As SplitContainer = Nothing
        If TypeOf Me.SplitContainer1.Panel2.Controls(0) Is SplitContainer Then
            aSplitContainer = CType(Me.SplitContainer1.Panel2.Controls(0), SplitContainer)
            If TypeOf aSplitContainer.Panel1.Controls(0) Is MainTabControl Then
                CType(aSplitContainer.Panel1.Controls(0), MainTabControl).saveAll()
            End If
            If TypeOf aSplitContainer.Panel2.Controls(0) Is MainTabControl Then
                CType(aSplitContainer.Panel2.Controls(0), MainTabControl).saveAll()
            End If
        Else
            mActiveMainTabControl.saveAll()
        End If
    End Sub
    ''' <summary>
    ''' Follows ActiveControl down through nested ContainerControls and returns the first control
    ''' that is not a container, such as a text box inside split panels. If some container has no
    ''' active control, the result is Nothing.
    ''' </summary>
    Private Function getActiveForm(ByVal ctr As Control) As Control
        Dim res As ContainerControl = TryCast(ctr, ContainerControl)
        Do While res IsNot Nothing
            ctr = res.ActiveControl
            res = TryCast(ctr, ContainerControl)
        Loop
        Return ctr
    End Function
    ''' <summary>
    ''' The selected page must be a BaseTabPage or the CType throws.
    ''' </summary>
    Public Function getActiveBaseTabPage() As BaseTabPage
        If mActiveMainTabControl Is Nothing Then Return Nothing
        Dim aTabPage As TabPage = mActiveMainTabControl.SelectedTab
        If aTabPage Is Nothing Then
            Return Nothing
        Else
            Return CType(aTabPage, BaseTabPage)
        End If
    End Function
    ''' <summary>
    ''' FolgeTabPage pages yield the DatListCtrl and FolgeTabPageF pages the DatListCtrlF, each as
    ''' Controls(0) of Panel2 of the page's first control. Any other page, an empty page or a
    ''' different control there returns Nothing. A first control that is not a SplitContainer makes
    ''' the CType throw.
    ''' </summary>
    Public Function getActiveDatListControl() As Control
        Dim aListControl As Control
        If mActiveMainTabControl Is Nothing Then
            Return Nothing
        Else
            Dim aTabPage As TabPage = mActiveMainTabControl.SelectedTab
            If aTabPage Is Nothing Then
                Return Nothing
            ElseIf aTabPage.Controls.Count = 0 Then
                Return Nothing
            Else
                If TypeOf aTabPage Is FolgeTabPage Then
                    Dim aSpltContainer As SplitContainer = CType(aTabPage.Controls(0), SplitContainer)
                    If Not TypeOf aSpltContainer Is SplitContainer Then
                        Return Nothing
                    Else
                        aListControl = aSpltContainer.Panel2.Controls(0)
                        If Not TypeOf aListControl Is DatListCtrl Then
                            Return Nothing
                        Else
                            Return CType(aListControl, DatListCtrl)
                        End If
                    End If
                ElseIf TypeOf aTabPage Is FolgeTabPageF Then
                    Dim aSpltContainer As SplitContainer = CType(aTabPage.Controls(0), SplitContainer)
                    If TypeOf aSpltContainer Is SplitContainer Then
                        aListControl = aSpltContainer.Panel2.Controls(0)
                        If TypeOf aListControl Is DatListCtrlF Then
                            Return CType(aListControl, DatListCtrlF)
                        End If
                    End If
                End If
            End If
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' Searches mSpsBausteine when mDisplayFBaust is 1 and mSpsBausteineF when it is 2, matching
    ''' mStartLine exactly; for other values the result is Nothing.
    ''' </summary>
    Private Function getSpsBaust(ByVal menuText As String) As SrcUnit
        Dim aBaust As SrcUnit = Nothing
        If Globals.mMDIParent.mDisplayFBaust = 1 Then
            For Each aBaust In Globals.mMDIParent.mSpsBausteine
                If menuText = aBaust.mStartLine Then
                    Return aBaust
                End If
            Next
        ElseIf Globals.mMDIParent.mDisplayFBaust = 2 Then
            For Each aBaust In Globals.mMDIParent.mSpsBausteineF
                If menuText = aBaust.mStartLine Then
                    Return aBaust
                End If
            Next
        End If
        Return aBaust
    End Function
    ''' <summary>
    ''' The command is remembered before inserting so lastCommand can repeat it even if no editor is
    ''' active.
    ''' </summary>
    Public Sub insertFanucRow(ByVal menuText As String) 'Called directly via Contextmenu in FolgeTextBoxF
        Dim aTextBox As FolgeTextBoxF = MDIParent1.getActiveFolgeTextBoxF
        If Not aTextBox Is Nothing Then
            Me.mLastFanucCommand = menuText
            aTextBox.insertFanucRow(menuText)
        End If
    End Sub

    ''' <summary>
    ''' Only FolgeTextBox and FolgeTextBoxF editors receive the block; other editors are ignored.
    ''' </summary>
    Public Sub insertSpsBaust(ByVal menuText As String) 'Called directly via Contextmenu in EditorBase (and ist childs)
        Dim aSrcUnit As SrcUnit = Me.getSpsBaust(menuText)
        Dim aTextBox As EditorBase = MDIParent1.getActiveEditorBase()
        If Not aTextBox Is Nothing Then
            If TypeOf aTextBox Is FolgeTextBox Then
                CType(aTextBox, FolgeTextBox).insertSpsBst(aSrcUnit)
            ElseIf TypeOf aTextBox Is FolgeTextBoxF Then
                CType(aTextBox, FolgeTextBoxF).insertSpsBst(aSrcUnit)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Scans vw.src. From the first line matching "DEF\s+INIT_PROG" onward, the first line
    ''' containing "$TIMER[" supplies the digits after its first "["; "$TIMER[31]=0" gives "31". A
    ''' "[" at index 0 is not used. A read failure falls back to "61" from VKRC81 up and "31" below,
    ''' and reports the fallback.
    ''' </summary>
    Private Sub setCycTimer()
        Dim aFilename As String = Me.mUnzippedPath & "\KRC\R1\System\vw.src"
        Dim aRex As Regex = New Regex("DEF\s+INIT_PROG")
        Dim aRex2 As Regex = New Regex("\$TIMER\[")
        Dim numbers As String = "0123456789"
        Dim number As String = ""
        Dim fs As FileStream
        Dim sr As StreamReader
        Dim found As Boolean = False
        Dim aCycFound As Boolean = False
        Try
            fs = New FileStream(aFilename, FileMode.Open, FileAccess.Read)
            sr = New StreamReader(fs)
            Dim s As String = ""
            While Not (sr.Peek = -1 Or aCycFound)
                s = sr.ReadLine
                If aRex.IsMatch(s) Then
                    found = True
                End If
                If found Then
                    If aRex2.IsMatch(s) Then
                        Dim index As Integer = s.IndexOf("[")
                        If index > 0 Then
                            For i As Integer = index + 1 To s.Length - 1
                                If numbers.Contains(s.Chars(i)) Then
                                    number = number & s.Chars(i)
                                Else
                                    aCycFound = True
                                    Exit For
                                End If
                            Next
                        End If
                    End If
                End If
            End While
            sr.Close()
            fs.Close()
            Me.mIoSettings.mCycTimer = number
        Catch ex As Exception
            If Me.mArchivType >= Globals.ArchivTypes.VKRC81 Then
                Me.mIoSettings.mCycTimer = "61"
            Else
                Me.mIoSettings.mCycTimer = "31"
            End If
            MsgBox(ex.Message & vbCrLf & MyLocals.EBFbOnlNo1 & Me.mIoSettings.mCycTimer & MyLocals.EBFbOnlNo2)
        End Try
    End Sub
    ''' <summary>
    ''' Returns the number that directly follows aLimitString on the first line of
    ''' KRC\Steu\MADA\$custom.dat starting with it (after trimming). With the prefix "INT
    ''' $COUNT_I[", the line "INT $COUNT_I[128]" gives 128. No digits, no such line, or a read error
    ''' return the default 64; a read error also shows a message.
    ''' </summary>
    Private Function readLimit(ByVal aLimitString As String) As Integer 'Liest aus $custom.dat die Einträge zu INT $COUNT_I[....] aus
        Dim numbers As String = "0123456789"
        Dim aCount As Integer = 64
        Dim number As String = ""
        Dim aFilename As String = Path.Combine(Me.mUnzippedPath, "KRC\Steu\MADA\$custom.dat")
        Dim fs As FileStream = Nothing
        Dim sr As StreamReader = Nothing
        Try
            fs = New FileStream(aFilename, FileMode.Open, FileAccess.Read)
            sr = New StreamReader(fs)
            Dim s As String
            Dim aFound As Boolean = False
            While Not (sr.Peek = -1 Or aFound)
                s = sr.ReadLine
                ' Lines are trimmed before the test, so indented entries count; only the first
                ' matching line is parsed.
                If s.Trim.StartsWith(aLimitString) Then
                    aFound = True
                    s = s.Trim
                    For i As Integer = aLimitString.Length To s.Length - 1
                        If Not numbers.Contains(s.Chars(i)) Then
                            Exit For
                        End If
                        number = number & s.Chars(i)
                    Next
                End If
            End While
            ' More digits than an Integer can hold make Parse throw, so the catch reports the
            ' error and 64 is returned.
            If number <> "" Then aCount = Integer.Parse(number)
            sr.Close()
            fs.Close()
        Catch ex As Exception
            If sr IsNot Nothing Then sr.Close()
            If fs IsNot Nothing Then fs.Close()
            MsgBox(ex.Message)
        End Try
        Return aCount
    End Function
    ''' <summary>
    ''' Reads the single character after "INT $SET_IO_SIZE=" on the first matching trimmed line of
    ''' KRC\Steu\MADA\$option.dat. 1, 2 and 4 map to 1024, 2048 and 4096, and any other digit keeps
    ''' 4096; "INT $SET_IO_SIZE=2" gives 2048. A missing file, a non-digit or an empty value throws,
    ''' shows the message and keeps 4096.
    ''' </summary>
    Private Function readIoSize() As Integer
        Dim aCount As Integer = 4096
        Dim aFilename As String = Path.Combine(Me.mUnzippedPath, "KRC\Steu\MADA\$option.dat")
        Dim aFs As FileStream = Nothing
        Dim aSr As StreamReader = Nothing
        Try
            aFs = New FileStream(aFilename, FileMode.Open, FileAccess.Read)
            aSr = New StreamReader(aFs)
            Dim s As String
            Dim aFound As Boolean = False
            Dim aSearchString As String = "INT $SET_IO_SIZE="
            While Not (aSr.Peek = -1 Or aFound)
                s = aSr.ReadLine
                If s.Trim.StartsWith(aSearchString) Then
                    s = s.Trim
                    Dim aNumb As Integer
                    aNumb = Integer.Parse(s.Substring(aSearchString.Length, 1))
                    aFound = True
                    Select Case aNumb
                        Case 1 : aCount = 1024
                        Case 2 : aCount = 2048
                        Case 4 : aCount = 4096
                    End Select
                End If
            End While
            aSr.Close()
            aFs.Close()
        Catch ex As Exception
            If aSr IsNot Nothing Then aSr.Close()
            If aFs IsNot Nothing Then aFs.Close()
            MsgBox(ex.Message)

        End Try
        Return aCount
    End Function
    ''' <summary>
    ''' The editor that owns the newly selected page becomes the active one, so later addTab calls
    ''' target it. EditorBase and AbbTextBox pages refresh their info; any other page empties the
    ''' long-text list.
    ''' </summary>
    Public Sub activeTabChanged(ByVal aBaseTabPage As BaseTabPage)
        If TypeOf aBaseTabPage.Parent Is MainTabControl Then
            Me.mActiveMainTabControl = CType(aBaseTabPage.Parent, MainTabControl)
        End If
        If TypeOf aBaseTabPage.mTextBox Is EditorBase Then
            aBaseTabPage.mTextBox.fillCurrentInfo()
        ElseIf TypeOf aBaseTabPage.mTextBox Is AbbTextBox Then
            aBaseTabPage.mTextBox.fillCurrentInfo()
        Else
            mLangTexteList.Items.Clear()
        End If
    End Sub
    ''' <summary>
    ''' Splits the editor area only from single-editor mode and only with at least two tabs. The
    ''' selected tab moves into a new right-hand MainTabControl, which becomes active, and the rest
    ''' stay on the left. Afterwards Panel2.Controls(0) is a SplitContainer with the old editor in
    ''' Panel1, the layout all routing methods test for.
    ''' </summary>
    Public Sub zweiterEditor()
        If TypeOf Me.SplitContainer1.Panel2.Controls(0) Is MainTabControl Then
            Dim aTabControl As MainTabControl = CType(Me.SplitContainer1.Panel2.Controls(0), MainTabControl)
            'wenn mehrere Tabs vorhanden sind wählt man zwei aus
            If aTabControl.TabPages.Count > 1 Then
                Dim aTabPage As TabPage = aTabControl.SelectedTab
                aTabControl.SelectedIndex = 0 ' Mono reads the removed last page as selected when the focus moves
                aTabControl.TabPages.Remove(aTabPage)
                Me.SplitContainer1.Panel2.Controls.Remove(aTabControl)
                Dim aSpltContainer As New SplitContainer
                aSpltContainer.Dock = DockStyle.Fill
                aSpltContainer.Orientation = Orientation.Vertical
                Me.SplitContainer1.Panel2.Controls.Add(aSpltContainer)
                aSpltContainer.Panel1.Controls.Add(aTabControl)
                Dim aTabControl2 As New MainTabControl(Me)
                aTabControl2.Dock = DockStyle.Fill
                aSpltContainer.Panel2.Controls.Add(aTabControl2)
                aTabControl2.TabPages.Add(aTabPage)
                mActiveMainTabControl = aTabControl2
            End If
        End If
        Globals.mMDIParent.DirectCallMenuControl(EnumEvents.treeElementAdded)
    End Sub
    ''' <summary>
    ''' Moves every right-hand tab to the end of the left editor, then puts the left editor back as
    ''' the only control and makes it active. The loop walks from the last index down, so right tabs
    ''' A, B, C arrive as C, B, A.
    ''' </summary>
    Public Sub zweiterEditorEntfernen()
        If TypeOf Me.SplitContainer1.Panel2.Controls(0) Is SplitContainer Then
            Dim aSpltContainer As SplitContainer = CType(Me.SplitContainer1.Panel2.Controls(0), SplitContainer)
            If TypeOf aSpltContainer.Panel1.Controls(0) Is MainTabControl Then
                Dim aTabControl1 As MainTabControl = CType(aSpltContainer.Panel1.Controls(0), MainTabControl)
                Dim aTabControl2 As MainTabControl = CType(aSpltContainer.Panel2.Controls(0), MainTabControl)
                For i As Integer = aTabControl2.TabCount - 1 To 0 Step -1
                    Dim aTabPage As TabPage = aTabControl2.TabPages.Item(i)
                    aTabControl2.TabPages.Remove(aTabPage)
                    aTabControl1.TabPages.Add(aTabPage)
                Next
                Me.SplitContainer1.Panel2.Controls.Remove(aSpltContainer)

                Me.SplitContainer1.Panel2.Controls.Add(aTabControl1)
                mActiveMainTabControl = aTabControl1
            End If
        End If
        Globals.mMDIParent.DirectCallMenuControl(EnumEvents.treeElementAdded)
    End Sub
    ''' <summary>
    ''' Collapses the split only when the given editor has no tabs left; the other editor then
    ''' becomes the only and active one, keeping its tabs in order.
    ''' </summary>
    Public Sub zweiterEditorEntfernen(ByVal activeTabControl As MainTabControl)
        If activeTabControl.TabPages.Count = 0 AndAlso TypeOf Me.SplitContainer1.Panel2.Controls(0) Is SplitContainer Then
            Dim aSpltContainer As SplitContainer = CType(Me.SplitContainer1.Panel2.Controls(0), SplitContainer)
            If TypeOf aSpltContainer.Panel1.Controls(0) Is MainTabControl Then
                Dim aTabControl1 As MainTabControl = CType(aSpltContainer.Panel1.Controls(0), MainTabControl)
                Dim aTabControl2 As MainTabControl = CType(aSpltContainer.Panel2.Controls(0), MainTabControl)
                If aTabControl1 Is activeTabControl Then
                    If aTabControl1.TabPages.Count = 0 Then
                        Me.SplitContainer1.Panel2.Controls.Remove(aSpltContainer)
                        Me.SplitContainer1.Panel2.Controls.Add(aTabControl2)
                        mActiveMainTabControl = aTabControl2
                    End If
                ElseIf aTabControl2 Is activeTabControl Then
                    If aTabControl2.TabPages.Count = 0 Then
                        Me.SplitContainer1.Panel2.Controls.Remove(aSpltContainer)
                        Me.SplitContainer1.Panel2.Controls.Add(aTabControl1)
                        mActiveMainTabControl = aTabControl1
                    End If
                End If
            End If
        End If
        Globals.mMDIParent.DirectCallMenuControl(EnumEvents.treeElementAdded)
    End Sub

    ''' <summary>
    ''' Errors while opening the MADA view are shown instead of propagating.
    ''' </summary>
    Public Sub ShowMada()
        Try
            mActiveMainTabControl.AddMadaTab(Me.mUnzippedPath)
        Catch ex As System.Exception
            MsgBox(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Applies the new font to the trees, the long-text list and every open editor in one or both
    ''' panes.
    ''' </summary>
    Public Sub SetFont(ByVal aFont As Font)
        mFont = aFont
        If TypeOf Me.mProjectTree Is TreeView Then
            Me.mProjectTree.Font = aFont
        End If
        If TypeOf Me.mStructTree Is TreeView Then
            Me.mStructTree.Font = aFont
        End If
        Me.mLangTexteTree.Font = aFont
        Me.mLangTexteList.Font = aFont
        Dim aSplitContainer As SplitContainer = Nothing
        If TypeOf Me.SplitContainer1.Panel2.Controls(0) Is SplitContainer Then
            aSplitContainer = CType(Me.SplitContainer1.Panel2.Controls(0), SplitContainer)
            If TypeOf aSplitContainer.Panel1.Controls(0) Is MainTabControl Then
                CType(aSplitContainer.Panel1.Controls(0), MainTabControl).SetFont(aFont)
            End If
            If TypeOf aSplitContainer.Panel2.Controls(0) Is MainTabControl Then
                CType(aSplitContainer.Panel2.Controls(0), MainTabControl).SetFont(aFont)
            End If
        Else
            mActiveMainTabControl.SetFont(aFont)
        End If
    End Sub
    ''' <summary>
    ''' Commits each editor in one or both panes.
    ''' </summary>
    Public Sub Commit()
        'Commit of all EditorBases
        Dim aSplitContainer As SplitContainer = Nothing
        If TypeOf Me.SplitContainer1.Panel2.Controls(0) Is SplitContainer Then
            aSplitContainer = CType(Me.SplitContainer1.Panel2.Controls(0), SplitContainer)
            If TypeOf aSplitContainer.Panel1.Controls(0) Is MainTabControl Then
                CType(aSplitContainer.Panel1.Controls(0), MainTabControl).Commit()
            End If

            If TypeOf aSplitContainer.Panel2.Controls(0) Is MainTabControl Then
                CType(aSplitContainer.Panel2.Controls(0), MainTabControl).Commit()
            End If
        Else
            mActiveMainTabControl.Commit()
        End If
    End Sub
    ''' <summary>
    ''' Calls the same MainTabControl.calValuesAll as calValuesAll.
    ''' </summary>
    Public Sub calValuesAllF()
        'recalculation of Values in all FolgeDatListCtrlF
        Dim aSplitContainer As SplitContainer = Nothing
        If TypeOf Me.SplitContainer1.Panel2.Controls(0) Is SplitContainer Then
            aSplitContainer = CType(Me.SplitContainer1.Panel2.Controls(0), SplitContainer)
            If TypeOf aSplitContainer.Panel1.Controls(0) Is MainTabControl Then
                CType(aSplitContainer.Panel1.Controls(0), MainTabControl).calValuesAll()
            End If
            If TypeOf aSplitContainer.Panel2.Controls(0) Is MainTabControl Then
                CType(aSplitContainer.Panel2.Controls(0), MainTabControl).calValuesAll()
            End If
        Else
            mActiveMainTabControl.calValuesAll()
        End If
    End Sub
    ''' <summary>
    ''' Recalculates in one or both panes.
    ''' </summary>
    Public Sub calValuesAll()
        'recalculation of values in all DatListCtrl, always for Vkrc
        Dim aSplitContainer As SplitContainer = Nothing
        If TypeOf Me.SplitContainer1.Panel2.Controls(0) Is SplitContainer Then
            aSplitContainer = CType(Me.SplitContainer1.Panel2.Controls(0), SplitContainer)
            If TypeOf aSplitContainer.Panel1.Controls(0) Is MainTabControl Then
                CType(aSplitContainer.Panel1.Controls(0), MainTabControl).calValuesAll()
            End If
            If TypeOf aSplitContainer.Panel2.Controls(0) Is MainTabControl Then
                CType(aSplitContainer.Panel2.Controls(0), MainTabControl).calValuesAll()
            End If
        Else
            mActiveMainTabControl.calValuesAll()
        End If
    End Sub
    ''' <summary>
    ''' True when either editor reports a dirty tab.
    ''' </summary>
    Public Function getDirtyFlag() As Boolean
        Dim aResult As Boolean = False
        Dim aSplitContainer As SplitContainer = Nothing
        If TypeOf Me.SplitContainer1.Panel2.Controls(0) Is SplitContainer Then
            aSplitContainer = CType(Me.SplitContainer1.Panel2.Controls(0), SplitContainer)
            If TypeOf aSplitContainer.Panel1.Controls(0) Is MainTabControl Then
                Dim aRes As Boolean = CType(aSplitContainer.Panel1.Controls(0), MainTabControl).getDirtyFlag()
                If aResult = False Then aResult = aRes
            End If
            If TypeOf aSplitContainer.Panel2.Controls(0) Is MainTabControl Then
                Dim aRes As Boolean = CType(aSplitContainer.Panel2.Controls(0), MainTabControl).getDirtyFlag()
                If aResult = False Then aResult = aRes
            End If
        Else
            aResult = mActiveMainTabControl.getDirtyFlag()
        End If
        Return aResult
    End Function
    ''' <summary>
    ''' The export dialog disables coordinates for ArchivTypes.Fanuc and sequences, UPs and macros
    ''' for Krc. Cancelling the dialog or selecting no parts returns True without exporting. With
    ''' dirty tabs, Yes saves all, No exports the saved files as they are, and Cancel returns False.
    ''' Non-Fanuc exports go through a MADA tab, which is exported only if it ends up as the
    ''' selected page.
    ''' </summary>
    Public Function Export() As Boolean
        Dim anExportDlg As New ExportDlg(mProjectTree.mZipname)
        If Me.mArchivType = Globals.ArchivTypes.Fanuc Then
            anExportDlg.CbKoordinaten.Enabled = False
        End If
        If mArchivType = Globals.ArchivTypes.Krc Then
            anExportDlg.CBFolgen.Enabled = False
            anExportDlg.CBUps.Enabled = False
            anExportDlg.CBMakros.Enabled = False
        End If
        Dim ergebnis As DialogResult = anExportDlg.ShowDialog

        If ergebnis = DialogResult.OK Then
            If Globals.mMDIParent.mSettings.ExportTeile = 0 Then
                Return True
            End If
            If Me.getDirtyFlag Then
                Dim aResult As MsgBoxResult = MsgBox(MyLocals.MFExportSave, MsgBoxStyle.YesNoCancel)
                If aResult = MsgBoxResult.Yes Then
                    saveAllTabs()
                ElseIf aResult = MsgBoxResult.Cancel Then
                    Return False
                End If
            End If
            If Me.mArchivType = Globals.ArchivTypes.Fanuc Then
                Dim aExportFanuc As New ExportFanuc(Me)
                aExportFanuc.Export()
            Else
                Try
                    mActiveMainTabControl.AddMadaTab(Me.mUnzippedPath)
                Catch ex As System.Exception
                    MsgBox("Fehler beim Export: " & vbCrLf & ex.Message)
                    Return False
                End Try
                Dim aTabPage As TabPage = mActiveMainTabControl.SelectedTab
                If TypeOf aTabPage Is MadaTabPage Then
                    CType(aTabPage, MadaTabPage).Export()
                End If
            End If
        End If
        Return True
    End Function
    ''' <summary>
    ''' Starts the long-text source file through clsProcessEx; errors are shown instead of
    ''' propagating.
    ''' </summary>
    Public Sub openLangtextFile()
        Try
            Dim proc As New clsProcessEx
            proc.StartEx(Me.mLangTextQuelle)
        Catch exp As Exception

            MsgBox(exp.Message)
        End Try

    End Sub
    ''' <summary>
    ''' Adds the texts of the chosen file to the current set, redraws the tree and commits the
    ''' editors; cancelling changes nothing.
    ''' </summary>
    Public Sub addLangtexte()
        Dim aLangtexeDlg As New OpenFileDialog
        aLangtexeDlg.Title = MyLocals.MFLangtextSel
        aLangtexeDlg.InitialDirectory = Me.mLangTextQuelle
        aLangtexeDlg.Filter = "Langtexte (*.mdb;*.txt;*.csv;*.dt)|*.mdb;*.txt;*.csv;*.dt|Alle Dateien (*.*)|*.*"
        Dim ergebnis As DialogResult = aLangtexeDlg.ShowDialog(Me)
        If ergebnis = DialogResult.OK Then
            Me.mLangTexteTree.addLangtexte(aLangtexeDlg.FileName)
            Me.mLangTexteTree.RefreshTree()
            OnLangtexteChanged()
        End If
    End Sub
    ''' <summary>
    ''' Calls Commit on every open editor after the long-text set changes.
    ''' </summary>
    Public Sub OnLangtexteChanged()
        'State dirty, refreshing
        Me.Commit()
    End Sub
    Public Sub saveLangtexte()
        Me.mLangTexteTree.saveLangtexte()
    End Sub
    ''' <summary>
    ''' Sets the chosen file as the source and clears it again if loadLangtexte fails. The tree is
    ''' redrawn either way, and updatePathInfo runs even after Cancel.
    ''' </summary>
    Public Function selectLangTextQuelle() As Boolean
        Dim aUserIniDlg As New OpenFileDialog
        aUserIniDlg.Title = MyLocals.MFLangtextSel
        aUserIniDlg.InitialDirectory = Me.mLangTextQuelle
        aUserIniDlg.Filter = "Langtexte (*.mdb;*.txt;*.csv;*.dt)|*.mdb;*.txt;*.csv;*.dt|Alle Dateien (*.*)|*.*"
        Dim ergebnis As DialogResult = aUserIniDlg.ShowDialog(Me)
        If ergebnis = DialogResult.OK Then
            Me.mLangTextQuelle = aUserIniDlg.FileName
            If Not Me.mLangTexteTree.loadLangtexte() Then
                Me.mLangTextQuelle = ""
            End If
            Me.mLangTexteTree.RefreshTree()
            OnLangtexteChanged()
        End If
        Me.updatePathInfo()
    End Function
    ''' <summary>
    ''' The path is stored in the settings only after UserIniFile parses it, and mUserParas takes
    ''' its parameter count. A failure empties the slot and leaves the saved setting unchanged.
    ''' </summary>
    Public Function selectUserIniFile10() As Boolean
        Dim aUserIniDlg As New OpenFileDialog
        aUserIniDlg.Title = "vw_user.ini VKRC83 wählen"
        If TypeOf Me.mIoSettings.mUserIniFile10 Is UserIniFile Then
            aUserIniDlg.InitialDirectory = Me.mIoSettings.mUserIniFile10.mUserIniFilenameLong
        End If
        aUserIniDlg.Filter = "VW_User-Inifiles (*.ini)|*.ini|Alle Dateien (*.*)|*.*"
        Dim ergebnis As DialogResult = aUserIniDlg.ShowDialog(Me)
        If ergebnis = DialogResult.OK Then
            Try
                Me.mIoSettings.mUserIniFile10 = New UserIniFile(aUserIniDlg.FileName)
                Globals.mMDIParent.mSettings.UserIniFileName10 = aUserIniDlg.FileName
                Me.mUserParas = Me.mIoSettings.mUserIniFile10.mParaCount
                MsgBox(MyLocals.MFUserSelected)
            Catch ex As System.Exception
                MsgBox(ex.Message & vbCrLf & aUserIniDlg.FileName)
                Me.mIoSettings.mUserIniFile10 = Nothing
            End Try
            Me.updatePathInfo()
        End If

    End Function
    Public Function selectUserIniFile8() As Boolean
        MsgBox("Entfällt: User ini mit 7 oder 10 Parametern wählen")
    End Function
    ''' <summary>
    ''' Same flow as selectUserIniFile10 for the R macro ini of VKRC8, saved as MakroUserRFilename8.
    ''' </summary>
    Public Function selectMakroUserRIniFile8() As Boolean
        Dim aUserIniDlg As New OpenFileDialog
        aUserIniDlg.Title = MyLocals.MFUserR
        If TypeOf Me.mIoSettings.mMakroUserRIniFile8 Is UserIniFile Then
            aUserIniDlg.InitialDirectory = Me.mIoSettings.mMakroUserRIniFile8.mUserIniFilenameLong
        End If
        aUserIniDlg.Filter = "VW_User-Inifiles (*.ini)|*.ini|Alle Dateien (*.*)|*.*"
        Dim ergebnis As DialogResult = aUserIniDlg.ShowDialog(Me)
        If ergebnis = DialogResult.OK Then
            Try
                Me.mIoSettings.mMakroUserRIniFile8 = New UserIniFile(aUserIniDlg.FileName)
                Globals.mMDIParent.mSettings.MakroUserRFilename8 = aUserIniDlg.FileName
                Me.mUserParas = Me.mIoSettings.mMakroUserRIniFile8.mParaCount
                MsgBox(MyLocals.MFUserRChanged)
            Catch ex As System.Exception
                MsgBox(ex.Message & vbCrLf & aUserIniDlg.FileName)
                Me.mIoSettings.mMakroUserRIniFile8 = Nothing
            End Try
            Me.updatePathInfo()
        End If

    End Function
    ''' <summary>
    ''' Same flow for the VKRC83 R macro ini, saved as MakroUserRFilename83.
    ''' </summary>
    Public Function selectMakroUserRIniFile83() As Boolean
        Dim aUserIniDlg As New OpenFileDialog
        aUserIniDlg.Title = MyLocals.MFUserR
        If TypeOf Me.mIoSettings.mMakroUserRIniFile83 Is UserIniFile Then
            aUserIniDlg.InitialDirectory = Me.mIoSettings.mMakroUserRIniFile83.mUserIniFilenameLong
        End If
        aUserIniDlg.Filter = "VW_User-Inifiles (*.ini)|*.ini|Alle Dateien (*.*)|*.*"
        Dim ergebnis As DialogResult = aUserIniDlg.ShowDialog(Me)
        If ergebnis = DialogResult.OK Then
            Try
                Me.mIoSettings.mMakroUserRIniFile83 = New UserIniFile(aUserIniDlg.FileName)
                Globals.mMDIParent.mSettings.MakroUserRFilename83 = aUserIniDlg.FileName
                Me.mUserParas = Me.mIoSettings.mMakroUserRIniFile83.mParaCount
                MsgBox(MyLocals.MFUserRChanged)
            Catch ex As System.Exception
                MsgBox(ex.Message & vbCrLf & aUserIniDlg.FileName)
                Me.mIoSettings.mMakroUserRIniFile83 = Nothing
            End Try
            Me.updatePathInfo()
        End If
    End Function

    ''' <summary>
    ''' Same flow for the S macro ini, saved as MakroUserSFilename.
    ''' </summary>
    Public Function selectMakroUserSIniFile8() As Boolean
        Dim aUserIniDlg As New OpenFileDialog
        aUserIniDlg.Title = MyLocals.MFUserS
        If TypeOf Me.mIoSettings.mMakroUserSIniFile8 Is UserIniFile Then
            aUserIniDlg.InitialDirectory = Me.mIoSettings.mMakroUserSIniFile8.mUserIniFilenameLong
        End If
        aUserIniDlg.Filter = "VW_User-Inifiles (*.ini)|*.ini|Alle Dateien (*.*)|*.*"
        Dim ergebnis As DialogResult = aUserIniDlg.ShowDialog(Me)
        If ergebnis = DialogResult.OK Then
            Try
                Me.mIoSettings.mMakroUserSIniFile8 = New UserIniFile(aUserIniDlg.FileName)
                Globals.mMDIParent.mSettings.MakroUserSFilename = aUserIniDlg.FileName
                Me.mUserParas = Me.mIoSettings.mMakroUserSIniFile8.mParaCount
                MsgBox(MyLocals.MFUserSChanged)
            Catch ex As System.Exception
                MsgBox(ex.Message & vbCrLf & aUserIniDlg.FileName)
                Me.mIoSettings.mMakroUserSIniFile8 = Nothing
            End Try
            Me.updatePathInfo()
        End If

    End Function
    ''' <summary>
    ''' Unlike the other user-ini selectors, mUserParas is not changed here.
    ''' </summary>
    Public Function selectUserIniFile7() As Boolean
        'Allow to select a new user.ini-file
        Dim aUserIniDlg As New OpenFileDialog
        aUserIniDlg.Title = MyLocals.MFUserSelect
        If TypeOf Me.mIoSettings.mUserIniFile7 Is UserIniFile Then
            aUserIniDlg.InitialDirectory = Me.mIoSettings.mUserIniFile7.mUserIniFilenameLong
        End If
        aUserIniDlg.Filter = "VW_User-Inifiles (*.ini)|*.ini|Alle Dateien (*.*)|*.*"
        Dim ergebnis As DialogResult = aUserIniDlg.ShowDialog(Me)
        If ergebnis = DialogResult.OK Then
            Try
                Me.mIoSettings.mUserIniFile7 = New UserIniFile(aUserIniDlg.FileName)
                Globals.mMDIParent.mSettings.UserIniFileName = aUserIniDlg.FileName
                MsgBox(MyLocals.MFUserSelected)
            Catch ex As System.Exception
                MsgBox(ex.Message & vbCrLf & aUserIniDlg.FileName)
                Me.mIoSettings.mUserIniFile7 = Nothing
            End Try
            Me.updatePathInfo()
        End If
    End Function
    ''' <summary>
    ''' Tries the chosen file with UserIniFileF and, if that throws, with UserIniFileF2, setting
    ''' mFanucTyp2 to match the loader that succeeded. The path is saved only on success. After OK
    ''' either a success message or the second loader's error is shown; Cancel only refreshes the
    ''' path boxes.
    ''' </summary>
    Public Function selectUserIniFileF() As Boolean
        'Allow to select a new argname.dt file
        Dim aUserDefDlg As New OpenFileDialog
        aUserDefDlg.Title = MyLocals.MFUserSelectF
        If TypeOf Me.mIoSettings.mUserIniFileF Is UserIniFileF Then
            aUserDefDlg.InitialDirectory = Me.mIoSettings.mUserIniFileF.mUserIniFilename
        End If
        aUserDefDlg.Filter = "USER Definition (*.DT)|*.DT|Alle Dateien (*.*|*.*"
        Dim success As Boolean = False
        Dim errorMessage As String = ""
        Dim res As DialogResult = aUserDefDlg.ShowDialog(Me)
        If res = DialogResult.OK Then
            Try
                Me.mIoSettings.mUserIniFileF = New UserIniFileF(aUserDefDlg.FileName)
                Globals.mMDIParent.mSettings.UserDefinitionF = aUserDefDlg.FileName
                Me.mFanucTyp2 = False
                success = True
            Catch ex As Exception
                Me.mIoSettings.mUserIniFileF = Nothing
            End Try
            If Not success Then
                Try
                    Me.mIoSettings.mUserIniFileF = New UserIniFileF2(aUserDefDlg.FileName)
                    Globals.mMDIParent.mSettings.UserDefinitionF = aUserDefDlg.FileName
                    success = True
                    Me.mFanucTyp2 = True
                Catch ex As Exception
                    errorMessage = ex.Message
                End Try
            End If
        End If
        If success = True Then
            MsgBox(MyLocals.MFUserSelected)
        ElseIf res = DialogResult.OK Then
            MsgBox(errorMessage & vbCrLf & aUserDefDlg.FileName)
        End If
        Me.updatePathInfo()
    End Function
    ''' <summary>
    ''' Unlike selectUserIniFileF, this neither catches errors, tries UserIniFileF2, saves the path
    ''' in the settings nor changes mFanucTyp2.
    ''' </summary>
    Public Sub SelectFanucArgname()
        'Allow to select new argnanze.dg
        Dim aFanArgnameDlg As New OpenFileDialog
        If Globals.mMDIParent.mSettings.LastOpenFileFolder <> "" Then
            aFanArgnameDlg.InitialDirectory = Globals.mMDIParent.mSettings.LastOpenFileFolder
        Else
            aFanArgnameDlg.InitialDirectory = My.Computer.FileSystem.SpecialDirectories.MyDocuments
        End If
        aFanArgnameDlg.Filter = "Fanuc User Definition (*.dt)|*.dt|Alle Dateien (*.*)|*.*"
        Dim ergebnis As DialogResult = aFanArgnameDlg.ShowDialog(Me)
        If ergebnis = DialogResult.OK Then
            Me.mIoSettings.mUserIniFileF = New UserIniFileF(aFanArgnameDlg.FileName)
        End If
    End Sub
    ''' <summary>
    ''' Keeps the first three characters, then "..." and an ever shorter tail, dropping one more
    ''' leading character per step until the text fits or no tail is left. Example "ABCDEFGHIJ":
    ''' "ABC...BCDEFGHIJ", then "ABC...CDEFGHIJ", and at most down to "ABC...". Texts shorter than
    ''' three characters are returned unchanged.
    ''' </summary>
    Private Function createShortText(ByVal aTextBox As TextBox, ByVal aText As String) As String
        'Shorting a text for presentation in TextBox aTextBox
        Dim res As String = aText
        Dim aGraph As Graphics = aTextBox.CreateGraphics
        Dim i As Integer = 0
        While aText.Length >= 3 AndAlso i < aText.Length AndAlso aGraph.MeasureString(res, aTextBox.Font).Width > aTextBox.Width
            i += 1
            res = aText.Substring(0, 3) & "..." & aText.Substring(i)
        End While
        aGraph.Dispose()
        Return res
    End Function
    ''' <summary>
    ''' Works only in file-info mode, detected by exactly 27 controls, and uses the row text boxes
    ''' at indexes 1, 4, 7 and so on. Index 1 shows the active editor's file and index 4 the
    ''' long-text source. The ini rows are updated only when their object exists, so an emptied slot
    ''' keeps its old text.
    ''' </summary>
    Public Sub updatePathInfo()
        If Me.SplitContainer2.Panel1.Controls.Count = 27 Then
            Dim atextbox As TextBox = CType(Me.SplitContainer2.Panel1.Controls(1), TextBox)
            Dim aBaseTextbox As BaseTextBox = Globals.mMDIParent.getActiveBaseTextBox()
            If TypeOf aBaseTextbox Is BaseTextBox Then
                atextbox.Text = createShortText(atextbox, aBaseTextbox.mFilename)
            Else
                atextbox.Text = ""
            End If
            atextbox = CType(Me.SplitContainer2.Panel1.Controls(4), TextBox)
            atextbox.Text = createShortText(atextbox, Me.mLangTextQuelle)
            atextbox = CType(Me.SplitContainer2.Panel1.Controls(7), TextBox)
            If TypeOf Me.mIoSettings.mUserIniFile7 Is UserIniFile Then
                atextbox.Text = createShortText(atextbox, Me.mIoSettings.mUserIniFile7.mUserIniFilenameLong)
            End If
            atextbox = CType(Me.SplitContainer2.Panel1.Controls(10), TextBox)
            If TypeOf Me.mIoSettings.mUserIniFile7 Is UserIniFile Then
                atextbox.Text = createShortText(atextbox, Me.mIoSettings.mUserIniFile7.mUserIniFilenameLong)
            End If
            atextbox = CType(Me.SplitContainer2.Panel1.Controls(13), TextBox)
            If TypeOf Me.mIoSettings.mUserIniFile10 Is UserIniFile Then
                atextbox.Text = createShortText(atextbox, Me.mIoSettings.mUserIniFile10.mUserIniFilenameLong)
            End If
            atextbox = CType(Me.SplitContainer2.Panel1.Controls(16), TextBox)
            If TypeOf Me.mIoSettings.mMakroUserRIniFile8 Is UserIniFile Then
                atextbox.Text = createShortText(atextbox, Me.mIoSettings.mMakroUserRIniFile8.mUserIniFilenameLong)
            End If
            atextbox = CType(Me.SplitContainer2.Panel1.Controls(19), TextBox)
            If TypeOf Me.mIoSettings.mMakroUserRIniFile83 Is UserIniFile Then
                atextbox.Text = createShortText(atextbox, Me.mIoSettings.mMakroUserRIniFile83.mUserIniFilenameLong)
            End If
            atextbox = CType(Me.SplitContainer2.Panel1.Controls(22), TextBox)
            If TypeOf Me.mIoSettings.mMakroUserSIniFile8 Is UserIniFile Then
                atextbox.Text = createShortText(atextbox, Me.mIoSettings.mMakroUserSIniFile8.mUserIniFilenameLong)
            End If
            atextbox = CType(Me.SplitContainer2.Panel1.Controls(25), TextBox)
            If TypeOf Me.mIoSettings.mUserIniFileF Is UserIniFileF Then
                atextbox.Text = createShortText(atextbox, Me.mIoSettings.mUserIniFileF.mUserIniFilename)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Focus changes are reported to the MDI parent so it can update its menus.
    ''' </summary>
    Private Sub MainFormExt_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Enter
        Globals.mMDIParent.DirectCallMenuControl(EnumEvents.mainGotFocus)
    End Sub

    Private Sub MainFormExt_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Leave
        Globals.mMDIParent.DirectCallMenuControl(EnumEvents.mainLostFocus)
    End Sub
    ''' <summary>
    ''' In archive mode, with two controls, only the tab control height follows the panel. In
    ''' file-info mode, with 27 controls, the text boxes get the panel width minus 70 and the
    ''' buttons move to x = width - 50, y = 21 + 41 * row. Example: width 300 gives 230-pixel boxes
    ''' and buttons at x 250; the last row's button sits at y 21 + 8 * 41 = 349.
    ''' </summary>
    Private Sub onSplit2Panel1SizeChanged()
        'resize of all objects inside of SplitContainer2.Panel1
        Dim aMargin As Integer = Me.SplitContainer2.Panel1.Width - 50
        Dim aTextBoxDist As Integer = 70
        If SplitContainer2.Panel1.Controls.Count = 2 Then
            CType(SplitContainer2.Panel1.Controls(1), TabControl).Height = SplitContainer2.Panel1.Height - 22
        End If


        If Me.SplitContainer2.Panel1.Controls.Count = 27 Then 'width of TextBoxes
            CType(Me.SplitContainer2.Panel1.Controls(1), TextBox).Width = Me.SplitContainer2.Panel1.Width - aTextBoxDist
            CType(Me.SplitContainer2.Panel1.Controls(4), TextBox).Width = Me.SplitContainer2.Panel1.Width - aTextBoxDist
            CType(Me.SplitContainer2.Panel1.Controls(7), TextBox).Width = Me.SplitContainer2.Panel1.Width - aTextBoxDist
            CType(Me.SplitContainer2.Panel1.Controls(10), TextBox).Width = Me.SplitContainer2.Panel1.Width - aTextBoxDist
            CType(Me.SplitContainer2.Panel1.Controls(13), TextBox).Width = Me.SplitContainer2.Panel1.Width - aTextBoxDist
            CType(Me.SplitContainer2.Panel1.Controls(16), TextBox).Width = Me.SplitContainer2.Panel1.Width - aTextBoxDist
            CType(Me.SplitContainer2.Panel1.Controls(19), TextBox).Width = Me.SplitContainer2.Panel1.Width - aTextBoxDist
            CType(Me.SplitContainer2.Panel1.Controls(22), TextBox).Width = Me.SplitContainer2.Panel1.Width - aTextBoxDist
            CType(Me.SplitContainer2.Panel1.Controls(25), TextBox).Width = Me.SplitContainer2.Panel1.Width - aTextBoxDist
            Dim aY As Integer = 21
            Dim dY As Integer = 41
            Dim aPoint As New Point(aMargin, aY)
            CType(Me.SplitContainer2.Panel1.Controls(2), Button).Location = aPoint
            Dim aButton As Button = CType(Me.SplitContainer2.Panel1.Controls(5), Button)
            aY += dY
            aPoint.Y = aY
            aButton.Location = aPoint
            aY += dY
            aPoint.Y = aY
            CType(Me.SplitContainer2.Panel1.Controls(8), Button).Location = aPoint
            aY += dY
            aPoint.Y = aY
            CType(Me.SplitContainer2.Panel1.Controls(11), Button).Location = aPoint
            aY += dY
            aPoint.Y = aY
            CType(Me.SplitContainer2.Panel1.Controls(14), Button).Location = aPoint
            aY += dY
            aPoint.Y = aY
            CType(Me.SplitContainer2.Panel1.Controls(17), Button).Location = aPoint
            aY += dY
            aPoint.Y = aY
            CType(Me.SplitContainer2.Panel1.Controls(20), Button).Location = aPoint
            aY += dY
            aPoint.Y = aY
            CType(Me.SplitContainer2.Panel1.Controls(23), Button).Location = aPoint
            aY += dY
            aPoint.Y = aY
            CType(Me.SplitContainer2.Panel1.Controls(26), Button).Location = aPoint
        End If
    End Sub
    Private Sub SplitContainer2_Panel1_OnPaint(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SplitContainer2.Panel1.Paint
    End Sub

    Private Sub SplitContainer2_Panel1_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SplitContainer2.Panel1.SizeChanged
        onSplit2Panel1SizeChanged()
    End Sub
    ''' <summary>
    ''' Opens every file in the ENGLISH folder whose full upper-cased path contains FOLGE or UP
    ''' followed by digits, e.g. ...\ENGLISH\FOLGE12.LS. The -1 attribute test and the caught
    ''' GetFiles error both end the method quietly.
    ''' </summary>
    Public Sub ShowAllFolgenF()
        Dim aEnglisch As String = "\ENGLISH"
        Dim aFolder As String = Me.mUnzippedPath & aEnglisch
        Dim aDirInfo As New DirectoryInfo(aFolder)
        If aDirInfo.Attributes = -1 Then
            Exit Sub
        End If
        Dim aFiles() As FileInfo
        Try
            aFiles = aDirInfo.GetFiles()
        Catch ex As Exception
            Exit Sub
        End Try
        Dim aRex As Regex = New Regex("FOLGE\d+|UP\d+")
        For Each aFInfo As FileInfo In aFiles
            If aRex.IsMatch(aFInfo.FullName.ToUpper) Then
                Me.addTab(aFInfo.FullName)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Opens every .src file in KRC\R1\Folgen except those whose path contains "cell.src"
    ''' (case-sensitive), then every .src file in KRC\R1\UPs. A missing folder is skipped; only a
    ''' GetFiles error returns False.
    ''' </summary>
    Public Function ShowAllFolgen() As Boolean
        'shows all Folgen for a given archiv: alle vorhandenen tabs show
        Dim aFolgen As String = "\KRC\R1\"
        Dim aFolder As String = Me.mUnzippedPath & aFolgen
        Dim aSubPath As String = Path.Combine(aFolder, "Folgen")
        Dim aDirInfo As New DirectoryInfo(aSubPath)
        If aDirInfo.Attributes <> -1 Then
            Dim aFiles() As FileInfo
            Try
                aFiles = aDirInfo.GetFiles()
            Catch ex As Exception
                Return False
            End Try
            For Each aFInfo As FileInfo In aFiles
                If aFInfo.Extension.ToLower = ".src" Then
                    If Not aFInfo.FullName.Contains("cell.src") Then Me.addTab(aFInfo.FullName)
                End If
            Next
        End If
        aSubPath = Path.Combine(aFolder, "UPs")
        aDirInfo = New DirectoryInfo(aSubPath)
        If aDirInfo.Attributes <> -1 Then
            Dim aFiles() As FileInfo
            Try
                aFiles = aDirInfo.GetFiles()
            Catch ex As Exception
                Return False
            End Try
            For Each aFInfo As FileInfo In aFiles
                If aFInfo.Extension.ToLower = ".src" Then
                    Me.addTab(aFInfo.FullName)
                End If
            Next
        End If
        Return True
    End Function
    ''' <summary>
    ''' Works only when the active tab shows a DatListCtrlF.
    ''' </summary>
    Public Sub KalibF()
        Dim aDatListCtrl As Control = Me.getActiveDatListControl()
        If TypeOf aDatListCtrl Is DatListCtrlF Then
            CType(aDatListCtrl, DatListCtrlF).KalibFanuc()
        End If
    End Sub
    Private Sub KalibVKRC()
        Dim aDatListCtrl As Control = Me.getActiveDatListControl()
        If TypeOf aDatListCtrl Is DatListCtrl Then
            CType(aDatListCtrl, DatListCtrl).KalibVKRC()
        End If
    End Sub
    ''' <summary>
    ''' ArchivTypes.Fanuc calibrates through DatListCtrlF and the VKRC range through DatListCtrl;
    ''' Krc, Abb and None do nothing.
    ''' </summary>
    Public Sub Kalibrierung() 'Beschaffung Stromwerte nach Laden User.ini, Nullpunkt aus der Pgmfolge.dat
        If Me.mArchivType = Globals.ArchivTypes.Fanuc Then
            Me.KalibF()
        ElseIf Me.mArchivType >= Globals.ArchivTypes.VKRC5 Then
            Me.KalibVKRC()
        End If
    End Sub
    Public Sub punkteBereinigen()
        'lauter Programme auf Klammerfehler testen..
    End Sub
    Public Sub updateProjectTree()
        Me.mProjectTree.RefreshTree()
    End Sub

    ''' <summary>
    ''' Scans the "english" folder for ArchivTypes.Fanuc, KRC\R1 otherwise, with getUpRefList. A
    ''' non-empty reference list goes to the clipboard; errors are shown.
    ''' </summary>
    Public Sub createUpRefList()
        'Searching for ups (used in plc) through all files and adding them to clipboard
        Try
            Dim aScanner As New AllScanner(Me)
            'Starting of Progress
            Dim aSplash As New ProgressScreen
            aSplash.Label1.Text = "Ups werden gesammelt"
            aSplash.Show()
            Dim aBaseFolder As String = Me.mUnzippedPath
            If Me.mArchivType = Globals.ArchivTypes.Fanuc Then
                aBaseFolder = Path.Combine(Me.mUnzippedPath, "english")
            Else
                aBaseFolder = Path.Combine(Me.mUnzippedPath, "KRC\R1")
            End If
            aScanner.doSomethingWithAll(aBaseFolder,
                                          AllScanner.ActionTypes.getUpRefList)
            Dim res As String = aScanner.getReflist()
            aSplash.Hide()
            If Not res = "" Then
                Clipboard.SetText(res)
                MsgBox(MyLocals.ASReflistClipboard)
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Same flow as createUpRefList using getMacroRefList.
    ''' </summary>
    Public Sub createMakroRefList()
        Try
            Dim aScanner As New AllScanner(Me)
            'Starting of Progress
            Dim aSplash As New ProgressScreen
            aSplash.Label1.Text = "Makros werden gesammelt"
            aSplash.Show()
            Dim aBaseFolder As String = Me.mUnzippedPath
            If Me.mArchivType = Globals.ArchivTypes.Fanuc Then
                aBaseFolder = Path.Combine(Me.mUnzippedPath, "english")
            Else
                aBaseFolder = Path.Combine(Me.mUnzippedPath, "KRC\R1")
            End If
            aScanner.doSomethingWithAll(aBaseFolder,
                                          AllScanner.ActionTypes.getMacroRefList)
            Dim res As String = aScanner.getReflist()
            aSplash.Hide()
            If res <> "" Then
                Clipboard.SetText(res)
                MsgBox(MyLocals.ASReflistClipboard)
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Same scan for I/O references, but only the clipboard step is inside a Try, so a scan error
    ''' propagates to the caller.
    ''' </summary>
    Public Sub createRefList()
        'Searching for refs or reads in all files and adding to Clipboard
        Dim aScanner As New AllScanner(Me)
        'Starting of Particular Progress
        Dim aSplash As New ProgressScreen()
        aSplash.Label1.Text = MyLocals.ASReflisteProgress
        aSplash.Show()
        Dim aBaseFolder As String = Me.mUnzippedPath
        If Me.mArchivType = Globals.ArchivTypes.Fanuc Then
            aBaseFolder = Path.Combine(Me.mUnzippedPath, "english")
        Else
            aBaseFolder = Path.Combine(Me.mUnzippedPath, "KRC\R1")
        End If
        aScanner.doSomethingWithAll(aBaseFolder,
                                      AllScanner.ActionTypes.getIoRefList)
        Dim res As String = aScanner.getReflist()
        aSplash.Hide()
        If Not res = "" Then
            Try
                Clipboard.SetText(res)
                MsgBox(MyLocals.ASReflistClipboard)
            Catch ex As Exception
                MsgBox(ex.Message)
            End Try

        End If
    End Sub
    ''' <summary>
    ''' Preloads the dialog from the settings; any PunktExportType other than 0 or 1 selects the
    ''' user option. On OK the choices are written back, mapping the three options to 0, 1 and 2,
    ''' before the scan. The clipboard is cleared even when no points are found.
    ''' </summary>
    Public Sub copyProcessPoints()
        Dim punkteDlg As New PunktExportDlg()
        If Globals.mMDIParent.mSettings.ExportKomma = False Then
            punkteDlg.RbPunkt.Checked = True
        Else
            punkteDlg.RbKomma.Checked = True
        End If
        'Punkttype: 0 = comment; 1= panortho, 2=userR/S
        Select Case Globals.mMDIParent.mSettings.PunktExportType
            Case 0 : punkteDlg.RbComment.Checked = True
            Case 1 : punkteDlg.RbMakro.Checked = True
            Case Else : punkteDlg.RbUser.Checked = True
        End Select
        punkteDlg.TbTextPart.Text = Globals.mMDIParent.mSettings.ExportKommentarTeil
        punkteDlg.TbMakronr.Text = Globals.mMDIParent.mSettings.ExportMakroNr
        punkteDlg.TbUser.Text = Globals.mMDIParent.mSettings.ExportUser
        punkteDlg.TbRobName.Text = IO.Path.GetFileName(Me.mUnzippedPath)
        If punkteDlg.ShowDialog() = DialogResult.OK Then
            If punkteDlg.RbPunkt.Checked Then
                Globals.mMDIParent.mSettings.ExportKomma = False
            Else
                Globals.mMDIParent.mSettings.ExportKomma = True
            End If
            If punkteDlg.RbComment.Checked Then
                Globals.mMDIParent.mSettings.PunktExportType = 0
            ElseIf punkteDlg.RbMakro.Checked Then
                Globals.mMDIParent.mSettings.PunktExportType = 1
            Else
                Globals.mMDIParent.mSettings.PunktExportType = 2
            End If
            Globals.mMDIParent.mSettings.ExportKommentarTeil = punkteDlg.TbTextPart.Text
            Globals.mMDIParent.mSettings.ExprotRobname = punkteDlg.TbRobName.Text
            Globals.mMDIParent.mSettings.ExportMakroNr = punkteDlg.TbMakronr.Text
            Globals.mMDIParent.mSettings.ExportUser = punkteDlg.TbUser.Text
            Dim aScanner As New AllScanner(Me)
            'Starting of Particular Progress
            Dim aSplash As New ProgressScreen()
            aSplash.Label1.Text = MyLocals.ASProcPoints
            aSplash.Show()
            Dim aBaseFolder As String = Me.mUnzippedPath
            If Me.mArchivType = Globals.ArchivTypes.Fanuc Then
                aBaseFolder = Path.Combine(Me.mUnzippedPath, "english")
            Else
                aBaseFolder = Path.Combine(Me.mUnzippedPath, "KRC\R1")
            End If
            aScanner.doSomethingWithAll(aBaseFolder,
                                          AllScanner.ActionTypes.getProcPoints)
            aSplash.Hide()
            If aScanner.mResult <> "" Then
                Clipboard.Clear()
                Clipboard.SetText(aScanner.mResult)
                MsgBox(MyLocals.ASProcPointsClipboard)
            Else
                Clipboard.Clear()
                MsgBox("No Processpoints copied")
            End If
        End If
    End Sub
    ''' <summary>
    ''' Saves the current position from the Globals fields on the forward stack before popping the
    ''' previous one, so goForward can return here.
    ''' </summary>
    Public Sub goBack()
        If mGoBackStack.Count > 0 Then
            Dim aEditLoc As EditLocation = New EditLocation(Globals.mLastFilename,
                                                            Globals.mScrollPosAlt,
                                                            Globals.mEditPosAlt)
            mGoFwdStack.LimitedPush(aEditLoc)
            aEditLoc = CType(mGoBackStack.Pop(), EditLocation)
            mActiveMainTabControl.ShowViewPos(aEditLoc)
        End If
    End Sub
    ''' <summary>
    ''' Mirror of goBack: the current position goes onto the back stack and the newest forward entry
    ''' is shown.
    ''' </summary>
    Public Sub goForward()
        If mGoFwdStack.Count > 0 Then
            Dim aEditLoc As EditLocation = New EditLocation(Globals.mLastFilename,
                                                            Globals.mScrollPosAlt,
                                                            Globals.mEditPosAlt)
            mGoBackStack.LimitedPush(aEditLoc)
            aEditLoc = CType(mGoFwdStack.Pop(), EditLocation)
            mActiveMainTabControl.ShowViewPos(aEditLoc)
        End If

    End Sub

    ''' <summary>
    ''' In the VKRC range a stored move command takes precedence over a stored SPS command;
    ''' ArchivTypes.Fanuc repeats the last context-menu row. Nothing happens without an active
    ''' matching editor or stored command.
    ''' </summary>
    Public Sub lastCommand()
        If Me.mArchivType >= Globals.ArchivTypes.VKRC5 Then
            If Me.mLastVkrcMovCommand <> -1 Then
                Dim aFolgeTextBox As FolgeTextBox = Globals.mMDIParent.getActiveFolgeTextBox()
                If Not aFolgeTextBox Is Nothing Then
                    aFolgeTextBox.insertNewMov(Me.mLastVkrcMovCommand)
                End If
            ElseIf Me.mLastVkrcSpsCommand <> -1 Then
                Dim aEditorBase As EditorBase = Globals.mMDIParent.getActiveEditorBase()
                If Not aEditorBase Is Nothing Then
                    aEditorBase.insertSpsRow(mLastVkrcSpsCommand)
                End If
            End If
        ElseIf Me.mArchivType = Globals.ArchivTypes.Fanuc Then
            If Me.mLastFanucCommand <> "" Then
                Dim aFolgeTextBox As FolgeTextBoxF = Globals.mMDIParent.getActiveFolgeTextBoxF()
                If Not aFolgeTextBox Is Nothing Then
                    aFolgeTextBox.insertFanucRow(Me.mLastFanucCommand)
                End If
            End If
        End If
    End Sub

    Private Sub MainFormExt_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        ' The cursor position shown belongs to the editor that had focus before, so it is reset on
        ' activation.
        Globals.mMDIParent.ToolStripStatusCursorPos.Text = "..."
    End Sub
    ''' <summary>
    ''' Only constructs a TranslateAllClass with this form; nothing further is called on it here.
    ''' </summary>
    Public Sub alleDateienUebersetzen()
        Dim anAlleFiles As New TranslateAllClass(Me)
    End Sub
End Class
