Imports System.IO
Imports System.ComponentModel
Imports System.Globalization

Partial Public Class MDIParent1
    Inherits System.Windows.Forms.Form

    Friend LogText As New TextBox
    Friend logOnlyText As New TextBox

    Private Const mViewerExe As String = "FendaLor.exe"

    ''' <summary>
    ''' Runs on every Application.Idle, registered in the constructor before InitializeComponent, so
    ''' the enabled state of the main menu is refreshed after each burst of messages and follows
    ''' whichever child window is active.
    ''' </summary>
    Private Sub OnIdle(ByVal sender As Object, ByVal e As EventArgs)
        EnableMainMenuItems()
    End Sub

    ''' <summary>
    ''' IntPtr.Size reports the size of a pointer in the running process: 8 in a 64-bit process and
    ''' 4 in a 32-bit one, whatever the operating system is.
    ''' </summary>
    Private Function is64bit() As Boolean
        Return IntPtr.Size = 8
    End Function

    ''' <summary>
    ''' Applies the English ("en") resources of the designer to every menu and toolbar item.
    ''' </summary>
    Private Sub TranslateMenu()
        ' ComponentResourceManager reads the resources that the designer stored for MDIParent1;
        ' asking for the "en" culture uses the English satellite resources, and any key missing
        ' there falls back to the neutral resources.
        Dim lRes As New ComponentResourceManager(GetType(MDIParent1))
        Dim lEn As New CultureInfo("en")
        translateItems(MenuStrip.Items, lRes, lEn)
        translateItems(ToolS.Items, lRes, lEn)
    End Sub

    ''' <summary>
    ''' Walks the collection recursively, so submenus and drop-down buttons at any depth are
    ''' translated as well as the top-level items.
    ''' </summary>
    Private Sub translateItems(ByVal aItems As ToolStripItemCollection, ByVal aRes As ComponentResourceManager, ByVal aCulture As CultureInfo)
        For Each lItem As ToolStripItem In aItems
            ' Resource keys are built from the item name (for example "<name>.Text"), so unnamed
            ' items have no keys and are skipped.
            If lItem.Name <> "" Then aRes.ApplyResources(lItem, lItem.Name, aCulture)
            If TypeOf lItem Is ToolStripDropDownItem Then translateItems(CType(lItem, ToolStripDropDownItem).DropDownItems, aRes, aCulture)
        Next
    End Sub

    ''' <summary>
    ''' Fanuc programs get the Fanuc commands and blocks, all other files the VKRC ones; the SPS
    ''' items are usable in the files that take SPS rows.
    ''' </summary>
    Private Sub SetButtons(ByVal aFileType As FileTypes)
        ' The toolbox may not exist yet, and it is then simply not updated.
        If mToolBox IsNot Nothing Then mToolBox.SetButtons(aFileType)
        Dim lFanuc As Boolean = (aFileType = FileTypes.fileTypeFProg)
        showhideVkrcItems(Not lFanuc)
        showhideFanucItems(lFanuc)
        ' Example: a fileTypeFProg file shows the Fanuc items, hides the VKRC items, disables the
        ' VKRC macro items (FProg is not among the four types listed) and loads the Fanuc SPS
        ' items.
        enableVkrcMakroItems(aFileType = FileTypes.fileTypeFolge Or aFileType = FileTypes.fileTypeSchritt Or _
                             aFileType = FileTypes.fileTypeTrigger Or aFileType = FileTypes.fileTypeVkrcMakro)
        If lFanuc Then
            setSpsBaustItemsF()
        Else
            setSpsBaustItems()
        End If
    End Sub

    ''' <summary>
    ''' Opens an unpacked archive folder, a zip or a single program file (in the "Dateien ohne
    ''' Archiv" window); gated by the trial check like every other open path.
    ''' </summary>
    Public Sub openFile(ByVal aFileName As String)
        ' A False result from readBlock ends the call before any window is counted or any path is
        ' checked.
        If Not readBlock() Then Return
        ' The window limit is checked before the path, so once ten or more child windows are open
        ' even a folder or zip is refused.
        If MdiChildren.Length > 9 Then
            MsgBox(MDManyArc)
        ElseIf Directory.Exists(aFileName) Then
            openArchiv(aFileName)
        ElseIf Not File.Exists(aFileName) Then
            MsgBox(MDInvalidFile & aFileName)
        ElseIf Path.GetExtension(aFileName).ToLower = ".zip" Then
            OpenZip(aFileName)
        Else
            ' All single files share one window: an existing one is reused and a new one is
            ' created only when none is found.
            Dim lMain As MainFormExt = findStrKeinArchivWindow()
            If lMain Is Nothing Then
                lMain = New MainFormExt(mSettings.mFont, "", "", mSettings.LangTextQuelle, "")
                lMain.MdiParent = Me
                lMain.Show()
            End If
            lMain.Activate()
            ' The folder is stored before the tab is added, so it is kept even if adding the tab
            ' fails.
            mSettings.LastOpenFileFolder = Path.GetDirectoryName(aFileName)
            lMain.addTab(aFileName)
        End If
    End Sub

    Private Sub openFileRcVkrc()
        ÖffnenDateiToolStripMenuItem_Click(RepairDownloadToolStripMenuItem, EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' Shows the licence id, the computer id and the trial period; the check itself stays in
    ''' readBlock.
    ''' </summary>
    Private Sub Lizenzdaten()
        ' An empty mRobotId means no valid licence was found, and the id line is then replaced by
        ' the no-licence text.
        Dim lText As String = If(mRobotId = "", MDNoValidLicence, MDValidLicense & mRobotId)
        ' The period shown always runs from Einstieg to exactly 365 days later, whatever licence
        ' state was found.
        lText &= vbCrLf & "ID: " & getHomeId() & vbCrLf & mSettings.Einstieg.ToShortDateString & " - " & mSettings.Einstieg.AddDays(365).ToShortDateString
        MsgBox(lText, MsgBoxStyle.Information, LizenzdatenToolStripMenuItem1.Text)
    End Sub

    ''' <summary>
    ''' Copies the chosen licence file to the program's data folder and reports the licence state.
    ''' </summary>
    Private Sub LizenzdateiWählen()
        Dim lDlg As New OpenFileDialog
        lDlg.Filter = "Lizenzdatei (*.lic)|*.lic|Alle Dateien (*.*)|*.*"
        ' On cancel nothing is copied and the licence state is not checked again.
        If lDlg.ShowDialog(Me) <> Windows.Forms.DialogResult.OK Then Return
        Try
            ' The file keeps its own name and overwrites a file of that name. A failed copy only
            ' shows the message, and getLastInput still runs afterwards, so the state is reported
            ' from whatever is already in the folder.
            File.Copy(lDlg.FileName, Path.Combine(mAppStorePath, Path.GetFileName(lDlg.FileName)), True)
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
        getLastInput()
    End Sub

#Region "Menu handlers"
    ''' <summary>
    ''' Each motion and wait item below passes its own movTypes value to insertKrcUnit and does
    ''' nothing else.
    ''' </summary>
    Private Sub PTPToolStripMenuItem1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles PTPToolStripMenuItem1.Click
        insertKrcUnit(MovUnitKrc.movTypes.Ptp)
    End Sub

    Private Sub LINToolStripMenuItem1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles LINToolStripMenuItem1.Click
        insertKrcUnit(MovUnitKrc.movTypes.Lin)
    End Sub

    Private Sub CIRCToolStripMenuItem1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CIRCToolStripMenuItem1.Click
        insertKrcUnit(MovUnitKrc.movTypes.Circ)
    End Sub

    Private Sub SPLINEBlockToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles SPLINEBlockToolStripMenuItem.Click
        insertKrcUnit(MovUnitKrc.movTypes.Spline)
    End Sub

    Private Sub WAITToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles WAITToolStripMenuItem.Click
        insertKrcUnit(MovUnitKrc.movTypes.Wait)
    End Sub

    Private Sub WAITFORToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles WAITFORToolStripMenuItem.Click
        insertKrcUnit(MovUnitKrc.movTypes.Waitfor)
    End Sub

    Private Sub PTPA20ToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles PTPA20ToolStripMenuItem.Click
        insertKrcUnit(MovUnitKrc.movTypes.PtpA20)
    End Sub

    Private Sub LINA20ToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles LINA20ToolStripMenuItem.Click
        insertKrcUnit(MovUnitKrc.movTypes.LinA20)
    End Sub

    Private Sub CIRCA20ToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CIRCA20ToolStripMenuItem.Click
        insertKrcUnit(MovUnitKrc.movTypes.CircA20)
    End Sub

    Private Sub LINA20SwToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles LINA20SwToolStripMenuItem.Click
        insertKrcUnit(MovUnitKrc.movTypes.LinA20Sw)
    End Sub

    Private Sub CIRCA20SwToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CIRCA20SwToolStripMenuItem.Click
        insertKrcUnit(MovUnitKrc.movTypes.CircA20Sw)
    End Sub

    Private Sub LINA20OffToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles LINA20OffToolStripMenuItem.Click
        insertKrcUnit(MovUnitKrc.movTypes.LinA20Off)
    End Sub

    Private Sub CIRCA20OffToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CIRCA20OffToolStripMenuItem.Click
        insertKrcUnit(MovUnitKrc.movTypes.CircA20Off)
    End Sub

    Private Sub btRueckgaengig_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btRueckgaengig.Click
        Undo()
    End Sub

    Private Sub btWiederholen_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btWiederholen.Click
        Redo()
    End Sub

    ''' <summary>
    ''' As the editors' context item "Ändern…": the editors that expose handleDoubleClick. The KRC
    ''' editor is no EditorBase and is taken as insertKrcUnit takes it.
    ''' </summary>
    Private Sub ÄndernToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ÄndernToolStripMenuItem.Click
        ' lEditor is declared as Object, so handleDoubleClick is bound at run time. The TypeOf
        ' test limits the call to the four editor classes, and any other editor, or none, does
        ' nothing.
        Dim lEditor As Object = getActiveEditorBase()
        If lEditor Is Nothing Then lEditor = getActiveKrcTextBox()
        If TypeOf lEditor Is FolgeTextBox OrElse TypeOf lEditor Is FolgeTextBoxF OrElse TypeOf lEditor Is MakroTextBox OrElse TypeOf lEditor Is FolgeTextBoxKrc Then
            lEditor.handleDoubleClick()
        End If
    End Sub

    Private Sub BewegungUmdrehenToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BewegungUmdrehenToolStripMenuItem.Click
        Dim lEditor As EditorBase = getActiveEditorBase()
        ' TypeOf on Nothing is False, so this also does nothing when no editor is active.
        If TypeOf lEditor Is FolgeTextBox OrElse TypeOf lEditor Is FolgeTextBoxF Then lEditor.BewegungUmdrehen()
    End Sub

    Private Sub E1KalibrierungToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles E1KalibrierungToolStripMenuItem.Click
        Dim lMain As MainFormExt = TryCast(ActiveMdiChild, MainFormExt)
        If lMain IsNot Nothing Then lMain.Kalibrierung()
    End Sub

    Private Sub BaseToolVerschiebungToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BaseToolVerschiebungToolStripMenuItem.Click
        Dim lMain As MainFormExt = TryCast(ActiveMdiChild, MainFormExt)
        ' The shift needs an archive, so a window without an archive type, such as the single-file
        ' window, gets only the message.
        If lMain Is Nothing OrElse lMain.mArchivType = ArchivTypes.None Then
            MsgBox(MDBaseTool)
            Return
        End If
        ' This call is also late bound. Each list type has its own shift routine, and ABB lists
        ' are handled only by their own dialog.
        Dim lList As Object = getActiveDatListCtrl()
        If TypeOf lList Is DatListCtrl Then
            lList.ToolBaseVerschiebung(lMain)
        ElseIf TypeOf lList Is DatListCtrlF Then
            lList.ToolBaseVerschiebungF(lMain)
        ElseIf TypeOf lList Is DatListCtrlAbb Then
            Dim lDlg As New BaseToolDlgAbb(lMain)
            lDlg.ShowDialog()
        End If
    End Sub

    Private Sub AutoTestToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles AutoTestToolStripMenuItem.Click
        Dim lTest As New Automatic_Test
    End Sub

    Private Sub BedienungsanleitungToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BedienungsanleitungToolStripMenuItem.Click
        Try
            Dim lProc As New clsProcessEx
            ' The manual is looked up in the program folder. Any failure to start it, such as a
            ' missing file, only shows the exception text.
            lProc.StartEx(Path.Combine(Application.StartupPath, MDManual))
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub SaveAsFileToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles SaveAsFileToolStripMenuItem.Click
        Dim lBox As BaseTextBox = getActiveBaseTextBox()
        If lBox Is Nothing Then Return
        ' The notice appears once; the setting is then stored as True, so later Save As calls go
        ' straight to the dialog.
        If Not mSettings.ShowSpeichernUnter Then
            MsgBox(MDSpUnter)
            mSettings.ShowSpeichernUnter = True
        End If
        Dim lDlg As New SaveFileDialog
        lDlg.InitialDirectory = Path.GetDirectoryName(lBox.mFilename)
        lDlg.FileName = Path.GetFileName(lBox.mFilename)
        lDlg.Filter = "Roboter Programme (*.src;*.ls)|*.src;*.ls|Alle Dateien (*.*)|*.*"
        If lDlg.ShowDialog(Me) <> Windows.Forms.DialogResult.OK Then Return
        ' Because of AndAlso, the question is asked only when SaveAs reports success. Opening goes
        ' through openFile, so the licence check and the window limit apply again.
        If lBox.SaveAs(lDlg.FileName) AndAlso MsgBox(MDJetztOeffnen, MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then openFile(lDlg.FileName)
    End Sub

    ''' <summary>
    ''' A new Folge, Up or Makro from the templates beside the program, as the macro imports of the
    ''' project trees make them.
    ''' </summary>
    Private Sub NeuToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles NeuToolStripMenuItem.Click
        Dim lMain As MainFormExt = TryCast(ActiveMdiChild, MainFormExt)
        If lMain Is Nothing Then Return
        Dim lFanuc As Boolean = (lMain.mArchivType = ArchivTypes.Fanuc)
        Dim lDlg As NewFileDlg = If(lFanuc, New NewFileDlgF(lMain), New NewFileDlg(lMain))
        If lDlg.ShowDialog() <> Windows.Forms.DialogResult.OK Then Return
        Dim lStem As String = lDlg.LbFilename.Text
        Dim lDest As String = lDlg.TbPfad.Text
        If lFanuc Then
            ' The same number string is used in the file name and is also passed to copyRenameF.
            Dim lNum As String = fill3(lDlg.TbZiffern.Text)
            If lDlg.RbArchiv.Checked Then lDest = Path.Combine(lDest, "english")
            ' The destination has no extension while the template is copied; ".ls" is added only
            ' afterwards for the tab.
            lDest = Path.Combine(lDest, lStem & lNum)
            If Not copyRenameF(Path.Combine(Application.StartupPath, "VorlageMakro001"), lDest, lNum, lDlg.TbComment.Text) Then Return
            lDest &= ".ls"
        Else
            ' Only an archive destination gets the KRC\R1 subfolder. Stem "Folge" uses Folgen,
            ' "Up" uses UPs, and any other stem uses Makros.
            If lDlg.RbArchiv.Checked Then lDest = Path.Combine(lDest, "KRC\R1\" & If(lStem = "Folge", "Folgen", If(lStem = "Up", "UPs", "Makros")))
            lDest = Path.Combine(lDest, lStem & lDlg.TbZiffern.Text)
            ' Only Makro templates depend on the version, and only its first character counts:
            ' version "2.1" selects the template VorlageMakro2.
            Dim lVorlage As String = Path.Combine(Application.StartupPath, "Vorlage" & lStem & If(lStem = "Makro", Strings.Left(lDlg.TbVersion.Text, 1), ""))
            If Not copyRenameVkrc(lVorlage, lDest, lDlg.TbZiffern.Text, lDlg.TbVersion.Text, lDlg.TbComment.Text) Then Return
            lDest &= ".src"
        End If
        lMain.addTab(lDest)
        ' The project tree is refreshed only in windows that have one.
        If lMain.mProjectTree IsNot Nothing Then lMain.updateProjectTree()
    End Sub

    ''' <summary>
    ''' Writes the point list of the active program to the temp folder and starts the viewer with
    ''' it; the viewer's title names the program, as selViewPoint looks for it.
    ''' </summary>
    Private Sub VisualisierungToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles VisualisierungToolStripMenuItem.Click
        Dim lList As Object = getActiveDatListCtrl()
        Dim lBox As BaseTextBox = getActiveBaseTextBox()
        ' A text box and a KRC, Fanuc or KRC-text point list are needed; ABB lists and other
        ' windows simply return.
        If lBox Is Nothing OrElse Not (TypeOf lList Is DatListCtrl OrElse TypeOf lList Is DatListCtrlF OrElse TypeOf lList Is DatListCtrlKrc) Then Return
        ' The DirectX notice is shown again on each visualization until its check box is ticked.
        If Not mSettings.DirectXDlg Then
            Dim lDxDlg As New DirectXInstallDlg
            lDxDlg.ShowDialog()
            mSettings.DirectXDlg = lDxDlg.CheckBox1.Checked
        End If
        ' Example: "Main.SRC" becomes main.src in the system temp folder, with main.dat beside it.
        Dim lSrc As String = Path.Combine(Path.GetTempPath(), Path.GetFileName(lBox.mFilename).ToLower)
        Dim lDat As String = Path.ChangeExtension(lSrc, ".dat")
        ' DatListCtrl writes the .dat path and the other lists write the .src path, but the viewer
        ' is always given the .dat path. A False result means nothing is started.
        If Not lList.SaveForVisualize(If(TypeOf lList Is DatListCtrl, lDat, lSrc)) Then Return
        Try
            Dim lProc As New clsProcessEx
            ' The path is wrapped in quotes so that a temp folder containing spaces reaches the
            ' viewer as one argument.
            lProc.StartEx(Path.Combine(Application.StartupPath, mViewerExe), """" & lDat & """")
        Catch ex As Exception
            MsgBox(MDVisualErr & vbNewLine & ex.Message)
        End Try
    End Sub
#End Region

End Class
