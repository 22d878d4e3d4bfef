' Runs the main MDI window: it restores and saves its own geometry and open child windows, opens
' robot program files, zip archives and already unpacked archive folders as MainFormExt children,
' and routes edit commands to whichever editor has focus. Window state lives in one settings
' string, written on closing as "X,Y,Width,Height,State" followed by one ";"-separated entry per
' child, and parsed back on load. Every open path is gated by readBlock, which depends on a stored
' first-start date. Unpacked archives go into a folder under mTempPathVkrc named after the zip,
' and the recent-files list remembers and reopens that folder, not the zip.
#Region "Imports"

Imports System.IO

#End Region

Partial Public Class MDIParent1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Startup order is: definition loads, then child windows restored from the saved settings
    ''' string, then files from the command line, and only then the parent's own position, size and
    ''' state.
    ''' </summary>
    Private Sub MDIParent1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Text = "Ixrario KRC-VKRC-FANUC-ABB Reader"

        m_MruList = New MruList("RalviNia", Me.FileMenu, 6)
        mSettings.ReturnDialog = True
        mSettings.DoublClickDialog = False

        ' These loads run before any child window is created below, so restored and command-line
        ' windows are built after them.
        loadAbbDefs()
        loadSpsBaust(mSettings.SpsBausteine)
        loadSpsBaustF(mSettings.SpsBausteineF)

        ' The parent part of the settings string ends at the first ";". Everything after it is
        ' child entries. With no ";" (no children saved, or an empty string), nothing is restored
        ' here.
        Dim i As Integer = mSettings.MDIParentSetting.IndexOf(";")
        ' Children are only restored when FensterMerken is set. The position of the first ";" must
        ' be known either way, but the loop skips it by starting one past it.
        If (mSettings.FensterMerken) AndAlso i <> -1 Then
            i = i + 1
            Dim aChildSetting As String = ""
            For i = i To mSettings.MDIParentSetting.Length - 1
                If mSettings.MDIParentSetting(i) <> ";" Then
                    aChildSetting &= mSettings.MDIParentSetting(i)
                End If
                ' An entry is flushed on each ";" and also on the last character, so the final
                ' entry needs no trailing ";". Example "0,0,800,600,0;A;B": "A" is flushed at the
                ' second ";" and "B" at the end of the string. Two adjacent ";" would pass an
                ' empty entry to openChildren.
                If mSettings.MDIParentSetting(i) = ";" Or i = mSettings.MDIParentSetting.Length - 1 Then
                    openChildren(aChildSetting)
                    aChildSetting = ""
                End If
            Next
        End If

        ' vereinbarte Eingabeparameter auswerten

        For Each arg As String In My.Application.CommandLineArgs
            openFile(arg)
        Next
        ' The parent geometry is parsed field by field from the same settings string. Example
        ' "2100,50,800,600,0;..." gives X 2100, Y 50, Width 800, Height 600 and State 0. Location
        ' and Size are only assigned after all five fields parse. If any CInt fails, for example
        ' on an empty string, the Catch swallows it and the form keeps its designer defaults.
        Dim aPointParent As Point = New Point(0, 0)
        Dim aSizeParent As Size = New Size(0, 0)
        Dim aWork As String = ""
        Try

            For i = 0 To mSettings.MDIParentSetting.Length - 1
                If mSettings.MDIParentSetting(i) = "," Then Exit For
                aWork &= mSettings.MDIParentSetting(i)
            Next
            ' Steps past the "," that ended the previous loop. The Y loop below has no such step
            ' because i is already one past after this line.
            i = i + 1

            If Screen.AllScreens.Length > 0 Then
                Dim r As Screen = Screen.AllScreens(0)
                ' The string is compared and reduced as a number through implicit conversion. With
                ' a primary screen 1920 wide, a saved X of 2100 becomes 180, pulling a window
                ' saved on a second screen back onto the first.
                If aWork > r.WorkingArea.Width Then aWork = aWork - r.WorkingArea.Width
            End If

            aPointParent.X = CInt(aWork)

            aWork = ""


            For i = i To mSettings.MDIParentSetting.Length - 1
                If mSettings.MDIParentSetting(i) = "," Then Exit For
                aWork &= mSettings.MDIParentSetting(i)
            Next
            aPointParent.Y = CInt(aWork)


            aWork = ""
            i = i + 1
            For i = i To mSettings.MDIParentSetting.Length - 1
                If mSettings.MDIParentSetting(i) = "," Then Exit For
                aWork &= mSettings.MDIParentSetting(i)
            Next
            aSizeParent.Width = CInt(aWork)

            aWork = ""
            i = i + 1
            For i = i To mSettings.MDIParentSetting.Length - 1
                If mSettings.MDIParentSetting(i) = "," Then Exit For
                aWork &= mSettings.MDIParentSetting(i)
            Next
            aSizeParent.Height = CInt(aWork)
            aWork = ""
            i = i + 1
            For i = i To mSettings.MDIParentSetting.Length - 1
                If mSettings.MDIParentSetting(i) = ";" Then Exit For
                aWork &= mSettings.MDIParentSetting(i)
            Next
            Dim aState As Integer = CInt(aWork)
            ' The stored integer is the FormWindowState value written by FormClosing, so 0, 1 and
            ' 2 round-trip as Normal, Minimized and Maximized.
            Me.WindowState = CType(aState, Windows.Forms.FormWindowState)
            Me.Location = aPointParent
            Me.Size = aSizeParent


        Catch ex As Exception

        End Try

        AutoTestToolStripMenuItem.Visible = True
        KRCBefehleToolStripMenuItem.Visible = False
        KRCTechnologieToolStripMenuItem.Visible = False
        RepairDownloadToolStripMenuItem.Visible = False

    End Sub

    ''' <summary>
    ''' Builds the settings string that MDIParent1_Load parses, then persists every setting with
    ''' saveall. The order of fields here must match the parse order in Load.
    ''' </summary>
    Private Sub MDIParent1_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        ' Toolbox visibility and position are remembered only when a ToolBoxDialog instance exists
        ' at close time.
        If TypeOf (mToolBox) Is ToolBoxDialog Then
            mSettings.Toolbox = True
            mSettings.ToolboxPos = mToolBox.Location
        Else
            mSettings.Toolbox = False
        End If
        Dim aSetting As String = Me.Location.X & "," & Me.Location.Y & ","
        aSetting &= Me.Size.Width & "," & Me.Size.Height & ","
        aSetting &= CInt(Me.WindowState)
        For Each frm As Form In Me.MdiChildren
            ' Only MainFormExt children contribute an entry. Each entry comes from
            ' getWindowSettings and is later handed back to openChildren on load.
            If TypeOf (frm) Is MainFormExt Then
                Dim aWork As String = (TryCast(frm, MainFormExt)).getWindowSettings
                aSetting &= ";" & aWork
                ' The child whose title equals StrKeinArchiv (the window not tied to an archive)
                ' also writes its language text source and user ini file names back to the global
                ' settings. Each ini name is written only if that UserIniFile exists.
                If frm.Text = MyLocals.StrKeinArchiv Then
                    mSettings.LangTextQuelle = (TryCast(frm, MainFormExt)).mLangTextQuelle
                    If TypeOf (TryCast(frm, MainFormExt)).mIoSettings.mUserIniFile7 Is UserIniFile Then mSettings.UserIniFileName = (TryCast(frm, MainFormExt)).mIoSettings.mUserIniFile7.mUserIniFilenameLong
                    If TypeOf (TryCast(frm, MainFormExt)).mIoSettings.mUserIniFile10 Is UserIniFile Then mSettings.UserIniFileName10 = (TryCast(frm, MainFormExt)).mIoSettings.mUserIniFile10.mUserIniFilenameLong
                End If
            End If
        Next

        mSettings.MDIParentSetting = aSetting
        mSettings.saveall()

    End Sub

    Private Sub ÖffnenDateiToolStripMenuItem_Click(ByVal sender As System.Object, _
        ByVal e As System.EventArgs) Handles ÖffnenDateiToolStripMenuItem.Click

        ' Opening is refused entirely when readBlock returns False, before any dialog is shown.
        If readBlock() Then
            Dim openFileDialog1 As New OpenFileDialog()

            If mSettings.LastOpenFileFolder <> "" Then
                openFileDialog1.InitialDirectory = mSettings.LastOpenFileFolder
            Else
                openFileDialog1.InitialDirectory = My.Computer.FileSystem.SpecialDirectories.MyDocuments()
            End If

            openFileDialog1.Filter = "Roboter Programme (*.src;*.ls)|*.src;*.ls|Alle Dateien (*.*)|*.*"

            If openFileDialog1.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then openFile(openFileDialog1.FileName)
        End If
    End Sub

#Region "m_MruList"
    Private Sub m_MruList_OpenFile(ByVal file_name As String) Handles m_MruList.OpenFile
        ' Entries in the recent list are unpacked folders, so a click reopens the folder with
        ' openArchiv rather than unzipping again.
        If readBlock() Then openArchiv(file_name)
    End Sub
#End Region

    Private Sub ArchivEntpackenVKRCToolStripMenuItem_Click( _
         ByVal sender As System.Object, ByVal e As System.EventArgs) _
         Handles EntpackenArchivToolStripMenuItem.Click, BtEntpacken.Click

        If readBlock() Then
            Dim openFileDialog1 As New OpenFileDialog()

            If mSettings.LastZipFolder <> "" Then
                openFileDialog1.InitialDirectory = mSettings.LastZipFolder
            Else
                openFileDialog1.InitialDirectory = My.Computer.FileSystem.SpecialDirectories.MyDocuments()
            End If

            openFileDialog1.Filter = "Archive (*.zip)|*.zip|Alle Dateien (*.*)|*.*"

            ' LastZipFolder is updated before unpacking, so it is kept even if the unpack later
            ' fails.
            If openFileDialog1.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then
                ' Keeps only the folder part, so the next zip dialog starts there.
                mSettings.LastZipFolder = Path.GetDirectoryName(openFileDialog1.FileName)
                Dim aFileName As String = openFileDialog1.FileName
                OpenZip(aFileName)

            End If
        End If
    End Sub

    ''' <summary>
    ''' Unpacks a zip into mTempPathVkrc\&lt;zip name without extension&gt; and opens it as a new
    ''' child. Example: C:\x\Robot1.zip unpacks into mTempPathVkrc\Robot1. Two different zips with
    ''' the same file name share that folder, which is why an existing folder triggers a Yes/No
    ''' overwrite question.
    ''' </summary>
    Private Sub OpenZip(ByVal aFileName As String)
        Dim aZipName As String = Path.GetFileNameWithoutExtension(aFileName)
        Dim aUnzippedPath As String = Path.Combine(mTempPathVkrc, aZipName)

        ' If a child already shows this folder, IsOpen reports it and activates that child, and
        ' nothing is unpacked.
        If Not IsOpen(aUnzippedPath) Then

            If Directory.Exists(aUnzippedPath) Then
                ' Activates the parent first so the question box appears over this window.
                Me.Activate()
                If MsgBox(String.Format(MyLocals.MDEntp, aZipName, mTempPathVkrc), MsgBoxStyle.YesNo) = MsgBoxResult.No Then Exit Sub
            End If

            Dim ps As New ProgressScreen
            ps.Show()
            ps.Update()

            Try
                ' Clears any old contents so the unpack starts from an empty folder. A failure,
                ' such as the folder not existing yet, is ignored.
                Directory.Delete(aUnzippedPath, True)
            Catch ex As Exception

            End Try

            ' On any unpack error the progress screen is closed and the error text shown. No child
            ' window is created.
            Try
                Dim unZip As New UnzipClass(aFileName, aUnzippedPath)
                unZip.UnzipNow()
            Catch ex As Exception

                ' The folder is dropped from the recent list so a broken unpack cannot be reopened
                ' from there.
                m_MruList.Remove(aUnzippedPath)
                ps.Close()
                MsgBox(ex.Message, , "Fehler beim Entpacken")
                Exit Sub
            End Try

            ' Unlike openArchiv, the original zip path is passed as well, tying the child to its
            ' source archive.
            Dim mfe As MainFormExt = New MainFormExt(mSettings.mFont, aUnzippedPath, aFileName, "", "")
            mfe.MdiParent = Me
            ps.Label1.Text = MyLocals.MDLongexts
            ps.Update()

            ps.Close()
            mfe.Show()
            mfe.mProjectTree.mZipname = aZipName
            ' The unpacked folder is added to the recent list only after the child has been shown
            ' successfully.
            m_MruList.Add(aUnzippedPath)

        End If
    End Sub

    ''' <summary>
    ''' Opens an already unpacked folder as a child window without touching any zip. A folder that
    ''' no longer exists is reported and removed from the recent list, so stale entries clean
    ''' themselves up on first use.
    ''' </summary>
    Private Sub openArchiv(ByVal aUnzippedPath As String)

        If Not IsOpen(aUnzippedPath) Then

            If Not Directory.Exists(aUnzippedPath) Then
                MsgBox(MyLocals.MDNoFolder & vbCrLf & aUnzippedPath)
                m_MruList.Remove(aUnzippedPath)
                Exit Sub
            End If

            ' Remembered as the start folder for the next folder browser in
            ' ÖffnenArchivToolStripMenuItem_Click.
            mSettings.LastOpenZipFolder = aUnzippedPath
            m_MruList.Add(aUnzippedPath)

            Dim ps As New ProgressScreen
            ps.Label1.Text = MyLocals.MDLongexts
            ps.Show()
            ps.Update()
            Dim mfe As MainFormExt = New MainFormExt(mSettings.mFont, aUnzippedPath, "", "", "")

            mfe.MdiParent = Me
            ps.Close()
            mfe.Show()


        End If
    End Sub

    ''' <summary>
    ''' In USB mode the temp folder is kept in the ini file through Globals; otherwise it goes in
    ''' the normal settings. GetTempFolderSetting reads from the same place, so the two must stay
    ''' symmetric.
    ''' </summary>
    Private Sub SetTempFolderSetting(ByVal aPath As String)
        If (mIsUsb) Then
            Globals.writeIniSetting(mSettingTempFolder, aPath)
        Else
            mSettings.TempFolder = aPath
        End If
    End Sub

    Private Function GetTempFolderSetting() As String
        Dim aPath As String = ""
        If (mIsUsb) Then
            aPath = Globals.readIniSetting(mSettingTempFolder)
        Else
            aPath = mSettings.TempFolder
        End If
        Return aPath
    End Function

    Private Sub ÖffnenArchivToolStripMenuItem_Click(ByVal sender As System.Object, _
        ByVal e As System.EventArgs) Handles ÖffnenArchivToolStripMenuItem.Click

        If readBlock() Then
            Dim openArchiv1 As New FolderBrowserDialog()
            openArchiv1.Description = MyLocals.MDselectArchiv
            openArchiv1.ShowNewFolderButton = False
            If mSettings.LastOpenZipFolder <> "" Then
                openArchiv1.SelectedPath = mSettings.LastOpenZipFolder
            Else
                ' With no folder remembered, browsing starts in the unpack folder that OpenZip
                ' writes into.
                openArchiv1.SelectedPath = mTempPathVkrc
            End If

            If openArchiv1.ShowDialog() = Windows.Forms.DialogResult.OK Then openArchiv(openArchiv1.SelectedPath)

        End If

    End Sub

    ''' <summary>
    ''' Chooses a new zip target for the active child and compresses all of its content there.
    ''' Setting mZippedFileName before CompressZip makes the save go to the chosen file. With no
    ''' active child, the chosen name is discarded.
    ''' </summary>
    Private Sub SaveAsToolStripMenuItem_Click( _
         ByVal sender As System.Object, ByVal e As System.EventArgs) _
         Handles SaveAsArchivToolStripMenuItem.Click

        Dim SaveFileDialog1 As New SaveFileDialog()
        SaveFileDialog1.InitialDirectory = My.Computer.FileSystem.SpecialDirectories.MyDocuments()
        SaveFileDialog1.Filter = "Archive (*.zip)|*.zip|Alle Dateien (*.*)|*.*"
        If SaveFileDialog1.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            Dim mExt As MainFormExt = ActiveMdiChild

            If mExt IsNot Nothing Then
                mExt.mZippedFileName = SaveFileDialog1.FileName
                mExt.CompressZip(False, BaseTextBox.saveTypes.saveAll)
            End If
        End If


        Exit Sub

    End Sub

    Protected Function getHomeId() As String
        Return "12"
    End Function

    Private Sub getLastInput()
        If readBlock() Then
            MsgBox(MyLocals.MDValidLicense & mRobotId)
        Else
            MsgBox(MyLocals.MDNoValidLicence)
        End If
    End Sub

    ''' <summary>
    ''' The result depends only on getGreen. Every open command in this window checks it first, and
    ''' getLastInput reports it as license validity.
    ''' </summary>
    Public Function readBlock() As Boolean
        Dim aHome As Boolean = False
        Dim aId As String = getHomeId()


        Dim aResult As Boolean
        aResult = getGreen()

        Return aResult
    End Function

    ''' <summary>
    ''' On the first call (Einstieg still DateTime.MinValue), the current time is stored and True is
    ''' returned. Later calls return True while at least one whole day remains before Einstieg plus
    ''' 365 days; TimeSpan.Days truncates, so with 0.5 days left the result is 0 and the call fails
    ''' with a message.
    ''' </summary>
    Private Function getGreen() As Boolean
        Dim aEinstieg As Date = mSettings.Einstieg
        If aEinstieg <> DateTime.MinValue Then

            Dim aNow As Date = Date.Now()
            Dim aEndDate As Date = aEinstieg.AddDays(365)
            If aEndDate.Subtract(aNow).Days > 0 Then
                Return True
            Else
                MsgBox("Version ist abgelaufen, bitte wenden Sie sich an support@vendor.example")
                Return False
            End If

        End If
        mSettings.Einstieg = Date.Now()
        Return True

    End Function

    ''' <summary>
    ''' Paths are compared case-insensitively against each MainFormExt's mUnzippedPath. A match also
    ''' shows a message and activates that child, so callers only need to stop when True comes back.
    ''' </summary>
    Private Function IsOpen(ByVal aUnzippedPath As String) As Boolean
        Dim aPath As String = aUnzippedPath.ToLower
        For Each child As Form In Me.MdiChildren
            If TypeOf (child) Is MainFormExt Then
                If TryCast(child, MainFormExt).mUnzippedPath.ToLower = aPath Then
                    MsgBox("Gleichnamiges Archiv ist bereits geöffnet")
                    child.Activate()
                    Return True
                End If
            End If
        Next
        Return False
    End Function

    Private Sub ExitToolsStripMenuItem_Click(ByVal sender As System.Object, _
       ByVal e As System.EventArgs) Handles ExitToolStripMenuItem.Click

        Me.Close()

    End Sub

    Private Sub CutToolStripMenuItem_Click(ByVal sender As System.Object, _
        ByVal e As System.EventArgs) Handles CutToolStripMenuItem.Click, BtCut.Click
        ' getActiveForm follows ActiveControl down from the parent to the innermost focused
        ' control, which decides the branch below.
        Dim aActive As Control = getActiveForm(Me)

        ' A control that is an EditorBase takes the unit-based path and never reaches the plain
        ' text branch.
        Dim edb As EditorBase = TryCast(aActive, EditorBase)
        If edb IsNot Nothing Then
            edb.cutUnits()
            Exit Sub
        End If
        Dim bs As BaseTextBox = TryCast(aActive, BaseTextBox)
        If bs IsNot Nothing Then

            bs.Cut()
        End If

    End Sub

    Private Sub CopyToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CopyToolStripMenuItem.Click, BtCopy.Click

        Dim actForm As Control = getActiveForm(Me)

        Dim edb As EditorBase = TryCast(actForm, EditorBase)
        If edb IsNot Nothing Then
            ' The cursor is saved so it can be put back if copyUnits throws partway, for example
            ' after switching to a wait cursor.
            Dim bar As Cursor = edb.Cursor

            Try
                edb.copyUnits()
            Catch ex As Exception
                Dim aMessage As String = ex.Message
                MsgBox(aMessage)
                edb.Cursor = bar

            End Try
            Exit Sub
        End If

        Dim bs As BaseTextBox = TryCast(actForm, BaseTextBox)
        If bs IsNot Nothing Then
            bs.Copy()
            Exit Sub
        End If

        Dim dcb As DatListCtrl = TryCast(actForm, DatListCtrl)
        If dcb IsNot Nothing Then
            dcb.copy()
            Exit Sub
        End If

        Dim mtb As MyTextBox = TryCast(actForm, MyTextBox)
        If mtb IsNot Nothing Then
            mtb.Copy()
            Exit Sub
        End If
    End Sub


    Private Sub LöschenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LöschenToolStripMenuItem.Click
        Dim bs As BaseTextBox = getActiveBaseTextBox()
        ' Looks at the editor in the selected tab rather than the focused control, so Delete works
        ' on the tab's editor even when focus is elsewhere.
        If TypeOf (bs) Is EditorBase Then
            DirectCast(bs, EditorBase).deleteUnits()
        ElseIf TypeOf (bs) Is BaseTextBox Then
            bs.delete()
        End If
    End Sub

    Private Sub PasteToolStripMenuItem_Click(ByVal sender As System.Object, _
        ByVal e As System.EventArgs) Handles PasteToolStripMenuItem.Click, BtPaste.Click
        Dim aActive As Control = getActiveForm(Me)
        Dim edb As EditorBase = TryCast(aActive, EditorBase)
        If edb IsNot Nothing Then
            edb.pasteUnits()
        Else
            Dim bs As BaseTextBox = TryCast(aActive, BaseTextBox)
            If bs IsNot Nothing Then

                bs.Paste()
                ' Plain paste into a BaseTextBox marks it dirty so the change is included in a
                ' later save.
                bs.setDirtyFlag()

            Else
                Dim dcb As DatListCtrl = TryCast(aActive, DatListCtrl)
                If dcb IsNot Nothing Then
                    dcb.paste()
                Else
                    Dim mtb As MyTextBox = TryCast(aActive, MyTextBox)
                    If mtb IsNot Nothing Then
                        mtb.Paste()

                    End If
                End If
            End If

        End If
    End Sub

    Private Sub ToolBarToolStripMenuItem_Click(ByVal sender As System.Object, _
        ByVal e As System.EventArgs) Handles ToolBarToolStripMenuItem.Click
        ToolS.Visible = Me.ToolBarToolStripMenuItem.Checked
    End Sub

    Private Sub StatusBarToolStripMenuItem_Click(ByVal sender As System.Object, _
        ByVal e As System.EventArgs) Handles StatusBarToolStripMenuItem.Click
        StatusStrip.Visible = Me.StatusBarToolStripMenuItem.Checked
    End Sub

    Private Sub CascadeToolStripMenuItem_Click(ByVal sender As System.Object, _
        ByVal e As System.EventArgs) Handles CascadeToolStripMenuItem.Click
        Me.LayoutMdi(MdiLayout.Cascade)
    End Sub

    Private Sub TileVerticalToolStripMenuItem_Click(ByVal sender As System.Object, _
        ByVal e As System.EventArgs) Handles TileVerticalToolStripMenuItem.Click
        Me.LayoutMdi(MdiLayout.TileVertical)
    End Sub

    Private Sub TileHorizontalToolStripMenuItem_Click(ByVal sender As System.Object, _
        ByVal e As System.EventArgs) Handles TileHorizontalToolStripMenuItem.Click
        Me.LayoutMdi(MdiLayout.TileHorizontal)
    End Sub

    Private Sub ArrangeIconsToolStripMenuItem_Click(ByVal sender As System.Object, _
        ByVal e As System.EventArgs)
        Me.LayoutMdi(MdiLayout.ArrangeIcons)
    End Sub

    Private Sub CloseAllToolStripMenuItem_Click(ByVal sender As System.Object, _
        ByVal e As System.EventArgs) Handles CloseAllToolStripMenuItem.Click
        ' Close all child forms of the parent.
        For Each ChildForm As MainFormExt In Me.MdiChildren
            ChildForm.Close()
        Next
    End Sub

    Private Sub SaveToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveFileToolStripButton.Click, SaveFileToolStripMenuItem.Click
        Dim bs As BaseTextBox = getActiveBaseTextBox()
        If bs IsNot Nothing Then
            bs.saveOrSaveAs(BaseTextBox.saveTypes.saveSingle)
        End If
    End Sub

    ''' <summary>
    ''' Runs on every check-state change, whether set by the user or by code, and tells each open
    ''' child to Commit.
    ''' </summary>
    Private Sub SPSAnzeigenToolStripMenuItem_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SPSAnzeigenToolStripMenuItem.CheckStateChanged
        For Each ChildForm As MainFormExt In Me.MdiChildren

            ChildForm.Commit()

        Next
    End Sub

    Private Sub ArchivSpeichernToolStripMenuItem_Click(ByVal sender As System.Object, _
        ByVal e As System.EventArgs) Handles ArchivSpeichernToolStripMenuItem.Click
        Dim mExt As MainFormExt = ActiveMdiChild
        If mExt IsNot Nothing Then
            mExt.CompressZip(False, BaseTextBox.saveTypes.saveAll)

        End If

    End Sub

    Private Sub SchließenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SchließenToolStripMenuItem.Click
        Schliessen()
    End Sub

    Public Sub Schliessen()

        ' Closes only the selected tab in the active child's current tab control, not the child
        ' window itself.
        Dim aExt As MainFormExt = ActiveMdiChild
        If aExt IsNot Nothing Then
            aExt.mActiveMainTabControl.closeTab()
        End If
    End Sub


    Private Sub BtUebersetzenLang_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtUebersetzenLang.Click
        ' Toggles the long-text translation flag, then recommits the active editor so it reflects
        ' the new mode at once.
        If Not mSettings.UebersetzenLang Then
            mSettings.UebersetzenLang = True
        Else
            mSettings.UebersetzenLang = False
        End If
        allesUebersetzen()
    End Sub

    Private Sub ToolStripCommit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtAllesUebersetzen.Click
        allesUebersetzen()
    End Sub

    Private Sub AllesÜbersetzenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AllesÜbersetzenToolStripMenuItem.Click
        allesUebersetzen()
    End Sub

    Private Sub allesUebersetzen()
        Dim f As MainFormExt = ActiveMdiChild
        If f IsNot Nothing Then
            Dim btb As BaseTextBox = getActiveBaseTextBox()
            If btb IsNot Nothing Then
                ' Commit(True) acts only on the editor in the active child's selected tab, not on
                ' the other tabs or children.
                btb.Commit(True)
            End If
        End If

    End Sub

    Private Sub PTPEinfügenToolStripMenuItem_Click(ByVal sender As System.Object, _
        ByVal e As System.EventArgs) Handles PTPToolStripMenuItem.Click

        insertNewMov(MovUnit.movTypes.Ptp)
    End Sub

    ''' <summary>
    ''' The layout expected here is a selected tab whose first control is a SplitContainer with the
    ''' list as the first control of Panel2. Any other layout gives Nothing.
    ''' </summary>
    Public Function getActiveDatListCtrl() As ListView
        Dim frm As MainFormExt = ActiveMdiChild
        If frm Is Nothing Then Return Nothing
        If frm.mActiveMainTabControl Is Nothing Then Return Nothing

        Dim frmPa As TabPage = frm.mActiveMainTabControl.SelectedTab
        If frmPa Is Nothing Then Return Nothing
        If frmPa.Controls.Count = 0 Then Return Nothing

        If TypeOf (frmPa.Controls(0)) Is SplitContainer Then
            Dim mySplitContainer As SplitContainer = DirectCast(frmPa.Controls(0), SplitContainer)

            If TypeOf mySplitContainer Is SplitContainer Then
                Dim firstChildControl As Control = DirectCast(mySplitContainer.Panel2.Controls(0), Control)
                If TypeOf firstChildControl Is ListView Then Return DirectCast(firstChildControl, ListView)
            End If
        End If


        Return Nothing

    End Function

    Public Function getActiveKrcTextBox() As FolgeTextBoxKrc

        Dim frm As MainFormExt = ActiveMdiChild
        If frm Is Nothing Then Return Nothing
        If frm.mActiveMainTabControl Is Nothing Then Return Nothing

        Dim frmPa As TabPage = frm.mActiveMainTabControl.SelectedTab
        If frmPa Is Nothing Then Return Nothing
        If frmPa.Controls.Count = 0 Then Return Nothing
        ' Both the tab page type and the SplitContainer are checked, and the text box is taken
        ' from Panel1. A FolgeTabPageKrc with any other layout gives Nothing.
        If TypeOf (frmPa) Is FolgeTabPageKrc AndAlso _
            TypeOf (frmPa.Controls(0)) Is SplitContainer Then
            Dim mySplitContainer As SplitContainer = DirectCast(frmPa.Controls(0), SplitContainer)

            If TypeOf mySplitContainer Is SplitContainer Then
                Dim firstChildControl As Control = DirectCast(mySplitContainer.Panel1.Controls(0), Control)
                If TypeOf firstChildControl Is FolgeTextBoxKrc Then Return DirectCast(firstChildControl, FolgeTextBoxKrc)
            End If
            Return Nothing

        End If
        Return Nothing

    End Function

    Public Function getActiveFolgeTextBox() As FolgeTextBox
        Dim frm As MainFormExt = ActiveMdiChild
        If frm Is Nothing Then Return Nothing
        If frm.mActiveMainTabControl Is Nothing Then Return Nothing

        Dim frmPa As TabPage = frm.mActiveMainTabControl.SelectedTab
        If frmPa Is Nothing Then Return Nothing
        ' Only a FolgeTabPage is searched. Its first control is cast straight to SplitContainer,
        ' and the text box must be the first control in Panel1.
        If TypeOf (frmPa) Is FolgeTabPage Then
            If frmPa.Controls.Count = 0 Then Return Nothing
            Dim mySplitContainer As SplitContainer = DirectCast(frmPa.Controls(0), SplitContainer)

            If TypeOf mySplitContainer Is SplitContainer Then
                Dim firstChildControl As Control = DirectCast(mySplitContainer.Panel1.Controls(0), Control)
                If TypeOf firstChildControl Is FolgeTextBox Then Return DirectCast(firstChildControl, FolgeTextBox)
            End If
        End If
        Return Nothing

    End Function

    Public Function getActiveFolgeTextBoxF() As FolgeTextBoxF
        Dim frm As MainFormExt = ActiveMdiChild
        If frm Is Nothing Then Return Nothing
        If frm.mActiveMainTabControl Is Nothing Then Return Nothing

        Dim frmPa As TabPage = frm.mActiveMainTabControl.SelectedTab
        If frmPa Is Nothing Then Return Nothing
        ' Same search as getActiveFolgeTextBox, restricted to FolgeTabPageF tabs and FolgeTextBoxF
        ' controls.
        If TypeOf (frmPa) Is FolgeTabPageF Then
            If frmPa.Controls.Count = 0 Then Return Nothing
            Dim mySplitContainer As SplitContainer = DirectCast(frmPa.Controls(0), SplitContainer)

            If TypeOf mySplitContainer Is SplitContainer Then
                Dim firstChildControl As Control = DirectCast(mySplitContainer.Panel1.Controls(0), Control)
                If TypeOf firstChildControl Is FolgeTextBoxF Then Return DirectCast(firstChildControl, FolgeTextBoxF)
            End If
        End If
        Return Nothing

    End Function

    ''' <summary>
    ''' Finds the editor either as the first control of Panel1 in a SplitContainer or as the tab's
    ''' first control. If the DirectCast finds a Panel1 control that is not an EditorBase, it
    ''' throws, the Catch swallows it and Nothing is returned without trying the second form.
    ''' MadaTabPage tabs always give Nothing.
    ''' </summary>
    Public Function getActiveEditorBase() As EditorBase
        Dim myEditor As EditorBase = Nothing
        Try
            Dim frm As MainFormExt = ActiveMdiChild
            If frm Is Nothing Then Return Nothing
            If frm.mActiveMainTabControl Is Nothing Then Return Nothing

            Dim frmPa As TabPage = frm.mActiveMainTabControl.SelectedTab

            If frmPa Is Nothing Then Return Nothing
            If TypeOf (frmPa) Is MadaTabPage Then Return Nothing
            If frmPa.Controls.Count = 0 Then Return Nothing
            If TypeOf (frmPa.Controls(0)) Is SplitContainer Then
                myEditor = DirectCast(DirectCast(frmPa.Controls(0), SplitContainer).Panel1.Controls(0), EditorBase)
                If TypeOf (myEditor) Is EditorBase Then
                    Return myEditor
                End If

            End If
            If TypeOf (frmPa.Controls(0)) Is EditorBase Then
                Return TryCast(frmPa.Controls(0), EditorBase)

            End If

        Catch ex As Exception

        End Try

        Return Nothing
    End Function

    ''' <summary>
    ''' Same two layouts as getActiveEditorBase, but any EditorBase found counts as a BaseTextBox.
    ''' Unlike the other helpers, nothing here catches a failed cast or an empty tab.
    ''' </summary>
    Public Function getActiveBaseTextBox() As BaseTextBox

        Dim frm As MainFormExt = ActiveMdiChild
        If frm Is Nothing Then Return Nothing
        If frm.mActiveMainTabControl Is Nothing Then Return Nothing

        Dim frmPa As TabPage = frm.mActiveMainTabControl.SelectedTab

        If frmPa Is Nothing Then Return Nothing

        'Wenn Baustein gerade erst eingestellt wurde, 
        'dann kann ActivecontrolMainForm.xxx.selected nicht ausgeführt werden.
        'Also
        Dim aBaseTextBox As BaseTextBox = Nothing
        If TypeOf (frmPa.Controls(0)) Is SplitContainer Then
            aBaseTextBox = DirectCast(DirectCast(frmPa.Controls(0), SplitContainer).Panel1.Controls(0), BaseTextBox)
            If TypeOf (aBaseTextBox) Is BaseTextBox Then
                Return aBaseTextBox
            End If
        End If

        If TypeOf (frmPa.Controls(0)) Is BaseTextBox Then
            Return TryCast(frmPa.Controls(0), BaseTextBox)

        End If
        Return Nothing

    End Function

    Private Function getActiveTabPage() As TabPage
        Dim frm As MainFormExt = ActiveMdiChild
        If frm Is Nothing Then Return Nothing
        If frm.mActiveMainTabControl Is Nothing Then Return Nothing
        Return frm.mActiveMainTabControl.SelectedTab

    End Function


    ''' <summary>
    ''' Starts from the given control and follows ActiveControl while the current control is itself
    ''' a container. The last control reached is returned; it can be Nothing when a container has no
    ''' active control.
    ''' </summary>
    Private Function getActiveForm(ByVal ctr As Control) As Control
        Dim containerControl As ContainerControl = TryCast(ctr, ContainerControl)
        While containerControl IsNot Nothing
            ctr = containerControl.ActiveControl
            containerControl = TryCast(ctr, ContainerControl)
        End While

        Return ctr
    End Function


    Private Sub SelectAllToolStripMenuItem_Click(ByVal sender As System.Object, _
      ByVal e As System.EventArgs) Handles SelectAllToolStripMenuItem.Click
        Dim aActive As Control = getActiveForm(Me)
        ' Only a focused PrinterClass or DatListCtrl reacts. With focus anywhere else, Select All
        ' does nothing.
        Dim pr As PrinterClass = TryCast(aActive, PrinterClass)
        If pr IsNot Nothing Then
            pr.SelectAll()
        Else

            Dim dcb As DatListCtrl = TryCast(aActive, DatListCtrl)
            If dcb IsNot Nothing Then dcb.selectAll()
        End If
    End Sub

    Private Sub NeuerMovKommentarToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BewegungsKommentarToolStripMenuItem.Click
        ' A comment is inserted only when the selected tab is a FolgeTabPage.
        Dim fo As FolgeTextBox = getActiveFolgeTextBox()
        If fo IsNot Nothing Then
            fo.insertNewComment()
        End If

    End Sub

    Private Sub VEXPERTToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles VEXPERTToolStripMenuItem.Click
        ' Inserts an expert row into whichever EditorBase the selected tab holds, regardless of
        ' tab page type, apart from the MadaTabPage exclusion in getActiveEditorBase.
        Dim eb As EditorBase = getActiveEditorBase()
        If eb IsNot Nothing Then
            eb.insertNewExpertRow()
        End If
    End Sub

    Private Sub USEREditierenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Dim fo As FolgeTextBox = getActiveFolgeTextBox()

    End Sub

    Private Sub MAKROToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MAKROToolStripMenuItem.Click

        ' Inserts an SPS row of the makro type into the active tab's editor. Without one, the
        ' click does nothing.
        Dim eb As EditorBase = getActiveEditorBase()
        If eb IsNot Nothing Then
            eb.insertSpsRow(SpsUnit.SpsTypes.makroType)
        End If
    End Sub

End Class
