' Routes menu and toolbar clicks on the MDI parent to the active child editor, its project tree or
' text box, or to settings and external processes. Most handlers read ActiveMdiChild as a
' MainFormExt and do nothing when no child is open; a non-null child of another type makes
' DirectCast throw. The import handlers also cast the editor's project tree to one concrete tree
' class, so they work only when the open editor carries that class. Shared state sits in mSettings
' (temp folder, direct translation, unit insertion, sync scrolling), or in the INI file for the
' temp folder in USB mode, and several handlers overwrite or toggle it. External tools and manuals
' start through clsProcessEx, and their exceptions are caught and shown in a message box.
Imports System.Windows.Forms
Imports ICSharpCode.SharpZipLib.Zip
Imports System.IO

Partial Public Class MDIParent1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Parameterless delegate type: any Sub with no arguments can be bound to it.
    ''' </summary>
    Public Delegate Sub CopyCoordsSetEventHandler()

    ''' <summary>
    ''' Same shape as CopyCoordsSetEventHandler: no arguments, no return value.
    ''' </summary>
    Public Delegate Sub CopyPointsFSetEventHandler()

    ''' <summary>
    ''' Has no Handles clause, so it runs only for menu items attached to it with AddHandler. The
    ''' clicked item's caption is the value passed on.
    ''' </summary>
    Private Sub FanucSpsHandler_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If TypeOf sender Is ToolStripMenuItem Then
            ' DirectCast returns Nothing when no child is open, which the next check handles; any
            ' other child type throws InvalidCastException here.
            Dim currentActive As MainFormExt = DirectCast(Me.ActiveMdiChild, MainFormExt)
            If currentActive IsNot Nothing Then
                ' The item's Text is inserted as is, so the menu caption must match the row name
                ' the editor expects.
                currentActive.insertFanucRow(CType(sender, ToolStripMenuItem).Text)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same pattern as FanucSpsHandler_Click, but the caption goes to insertSpsBaust; it also needs
    ''' AddHandler wiring, having no Handles clause.
    ''' </summary>
    Private Sub SpsBaustHandler_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If TypeOf sender Is ToolStripMenuItem Then
            Dim currentActive As MainFormExt = DirectCast(Me.ActiveMdiChild, MainFormExt)
            If currentActive IsNot Nothing Then
                currentActive.insertSpsBaust(CType(sender, ToolStripMenuItem).Text)
            End If
        End If
    End Sub

    Private Sub QuelleÄndernToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles QuelleÄndernToolStripMenuItem.Click
        Me.selectSpsBst()
    End Sub

    ''' <summary>
    ''' Opens the block file path from mSettings.SpsBausteine with clsProcessEx.
    ''' </summary>
    Private Sub BausteineEditierenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BausteineEditierenToolStripMenuItem.Click
        Dim pExt As clsProcessEx = New clsProcessEx
        Try
            pExt.StartEx(mSettings.SpsBausteine)
        Catch ex As Exception
            ' Start failures, such as a missing file or no associated program, are shown with the
            ' MDVisualErr prefix instead of propagating.
            MsgBox(MDVisualErr & vbNewLine & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Lets the user pick the working folder. In USB mode the value lives in the INI file;
    ''' otherwise it lives in mSettings.TempFolder.
    ''' </summary>
    Private Sub TempArbeitsverzeichnisToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim currentTempP As String = ""
        If Me.mIsUsb Then
            currentTempP = Globals.readIniSetting(Me.mSettingTempFolder)
            ' An empty INI entry means nothing was stored yet, so the current mTempPathVkrc is
            ' offered instead.
            If currentTempP = "" Then
                currentTempP = mTempPathVkrc
            End If
        Else
            currentTempP = mSettings.TempFolder
        End If
        Dim folderDlg As New System.Windows.Forms.FolderBrowserDialog
        folderDlg.Description = "Please Select a Working Folder"
        folderDlg.ShowNewFolderButton = True
        ' With Desktop as root, SelectedPath still preselects the current folder when it lies
        ' under that root.
        folderDlg.RootFolder = System.Environment.SpecialFolder.Desktop
        folderDlg.SelectedPath = currentTempP
        ' On Cancel nothing changes, neither the field nor the stored setting.
        If (folderDlg.ShowDialog() = DialogResult.OK) Then
            ' mTempPathVkrc is updated in both modes, so later code in this session sees the new
            ' folder right away.
            mTempPathVkrc = folderDlg.SelectedPath
            ' Writes back to the same store it was read from, keeping the INI and settings paths
            ' apart.
            If mIsUsb Then
                Globals.writeIniSetting(Me.mSettingTempFolder, mTempPathVkrc)
            Else
                mSettings.TempFolder = mTempPathVkrc
            End If
        End If
    End Sub

    Private Sub PozesspunkteKopierenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ProzesspunkteKopierenToolStripMenuItem.Click
        Dim currTextEditor As MainFormExt = DirectCast(Me.ActiveMdiChild, MainFormExt)
        If currTextEditor IsNot Nothing Then
            currTextEditor.copyProcessPoints()
        End If
    End Sub

    Private Sub BausteineEditierenVFANUCToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BausteineEditierenVFANUCToolStripMenuItem.Click
        Dim pExt As clsProcessEx = New clsProcessEx
        Try
            ' Same as BausteineEditierenToolStripMenuItem_Click, but opens the path in
            ' mSettings.SpsBausteineF.
            pExt.StartEx(mSettings.SpsBausteineF)
        Catch ex As Exception
            MsgBox(MDVisualErr & vbNewLine & ex.Message)
        End Try
    End Sub

    Private Sub QuelleÄndernVFANUCToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles QuelleÄndernVFANUCToolStripMenuItem.Click
        Me.selectSpsBstF()
    End Sub

    Private Sub Argnamedtwaehlen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ArgnamedtWählenVFANUCToolStripMenuItem.Click
        Dim currTextEditor As MainFormExt = DirectCast(Me.ActiveMdiChild, MainFormExt)
        If currTextEditor IsNot Nothing Then
            currTextEditor.SelectFanucArgname()
        End If
    End Sub

    ''' <summary>
    ''' With an editor open this only reports that the feature is unavailable; with none open it
    ''' does nothing at all.
    ''' </summary>
    Private Sub IOReflisteToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IOReflisteToolStripMenuItem.Click
        Dim currTextEditor As MainFormExt = DirectCast(Me.ActiveMdiChild, MainFormExt)
        If currTextEditor IsNot Nothing Then
            MsgBox("Feature steht in dieser Version nicht zur Verfügung")
        End If
    End Sub

    ''' <summary>
    ''' Delegates entirely to openFileRcVkrc; it does not require an open editor.
    ''' </summary>
    Private Sub RepairDownloadToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RepairDownloadToolStripMenuItem.Click
        Me.openFileRcVkrc()
    End Sub

    Private Sub MakroReflisteToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MakroReflisteToolStripMenuItem.Click
        Dim currTextEditor As MainFormExt = DirectCast(Me.ActiveMdiChild, MainFormExt)
        If currTextEditor IsNot Nothing Then
            MsgBox("Feature steht in dieser Version nicht zur Verfügung")
        End If
    End Sub

    Private Sub UpReflisteToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UpReflisteToolStripMenuItem.Click
        Dim currTextEditor As MainFormExt = DirectCast(Me.ActiveMdiChild, MainFormExt)
        If currTextEditor IsNot Nothing Then
            MsgBox("Feature steht in dieser Version nicht zur Verfügung")
        End If
    End Sub

    ''' <summary>
    ''' Asks for a source file and hands its path to the project tree for conversion; Cancel leaves
    ''' everything untouched.
    ''' </summary>
    Private Sub ImportVKRC2VKRC4ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ImportVKRC2VKRC4ToolStripMenuItem.Click
        Dim currTextEditor As MainFormExt = DirectCast(Me.ActiveMdiChild, MainFormExt)
        If currTextEditor IsNot Nothing Then
            Dim OpenFileDialog As New OpenFileDialog
            ' The filter lists *.src first, so that is the default; the second entry allows any
            ' file.
            OpenFileDialog.Filter = "Roboter Programme (*.src)|*.src|Alle Dateien (*.*)|*.*"
            If OpenFileDialog.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                ' CType needs mProjectTree to be a ProjectTree; an editor carrying another tree
                ' type makes this throw InvalidCastException.
                CType(currTextEditor.mProjectTree, ProjectTree).import2ToVkrc4(OpenFileDialog.FileName)
            End If
        End If
    End Sub

    Private Sub ImportVKRC4VKRC2ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ImportVKRC4VKRC2ToolStripMenuItem.Click
        Dim currTextEditor As MainFormExt = DirectCast(Me.ActiveMdiChild, MainFormExt)
        If currTextEditor IsNot Nothing Then
            Dim OpenFileDialog As New OpenFileDialog
            OpenFileDialog.Filter = "Roboter Programme (*.src)|*.src|Alle Dateien (*.*)|*.*"
            If OpenFileDialog.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                ' Same flow as the import above, calling the reverse conversion on the same
                ' ProjectTree cast.
                CType(currTextEditor.mProjectTree, ProjectTree).import4ToVkrc2(OpenFileDialog.FileName)
            End If
        End If
    End Sub

    ''' <summary>
    ''' getActiveBaseTextBox returns Nothing when no text box is active, and then nothing happens.
    ''' </summary>
    Private Sub PunkteBereinigenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PunkteBereinigenToolStripMenuItem.Click
        Dim txtBox As BaseTextBox = getActiveBaseTextBox()
        If txtBox IsNot Nothing Then
            txtBox.punkteBereinigen()
        End If
    End Sub

    ''' <summary>
    ''' Each click flips mSettings.Direktuebersetzen and sets the button's CheckState in the same
    ''' branch, so the two always change together.
    ''' </summary>
    Private Sub ToolStripButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtDirektuebersetzen.Click
        If mSettings.Direktuebersetzen Then
            BtDirektuebersetzen.CheckState = Windows.Forms.CheckState.Checked
            mSettings.Direktuebersetzen = False
        Else
            BtDirektuebersetzen.CheckState = Windows.Forms.CheckState.Unchecked
            mSettings.Direktuebersetzen = True
        End If
    End Sub

    ''' <summary>
    ''' Works on the active text box only; no MainFormExt cast is involved.
    ''' </summary>
    Private Sub FanucPunkteNummerierenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FanucPunkteNummerierenToolStripMenuItem.Click
        Dim txtBox As BaseTextBox = getActiveBaseTextBox()
        If txtBox IsNot Nothing Then
            txtBox.punkteNummerieren()
        End If
    End Sub

    Private Sub QuelleÄndernToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles QuelleÄndernToolStripMenuItem1.Click
        Dim CurrTextEditor As MainFormExt = DirectCast(Me.ActiveMdiChild, MainFormExt)
        If CurrTextEditor IsNot Nothing Then
            CurrTextEditor.selectLangTextQuelle()
        End If
    End Sub

    Private Sub ExportierenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExportierenToolStripMenuItem.Click
        Dim CurrTextEditor As MainFormExt = DirectCast(Me.ActiveMdiChild, MainFormExt)
        If CurrTextEditor IsNot Nothing Then
            CurrTextEditor.saveLangtexte()
        End If
    End Sub

    Private Sub HinzufügenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HinzufügenToolStripMenuItem.Click
        Dim CurrTextEditor As MainFormExt = DirectCast(Me.ActiveMdiChild, MainFormExt)
        If CurrTextEditor IsNot Nothing Then
            CurrTextEditor.addLangtexte()
        End If
    End Sub

    Private Sub ABBRapidDokuToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ABBRapidDokuToolStripMenuItem.Click
        ' Hands a web address to Process.Start, which opens it with the system's default handler
        ' for that address.
        System.Diagnostics.Process.Start("http://developercenter.robotstudio.com/index.aspx?devcenter=devcentermanualstore")
    End Sub

    ''' <summary>
    ''' Has no Handles clause, so it runs only if attached with AddHandler.
    ''' </summary>
    Private Sub MakroVKRCFANUCÜbersetzenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim txtBox As BaseTextBox = getActiveBaseTextBox()
        ' TypeOf is False for Nothing, so this acts as the null check for a missing text box.
        If TypeOf txtBox Is BaseTextBox Then
            txtBox.translateVkrcFanuc()
        End If
    End Sub

    Private Sub MakroAusTXTToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MakroAusTXTToolStripMenuItem.Click
        Dim CurrTextEditor As MainFormExt = DirectCast(Me.ActiveMdiChild, MainFormExt)
        If CurrTextEditor IsNot Nothing Then
            ' Needs the editor's tree to be a ProjectTree; the import itself runs inside that
            ' tree.
            CType(CurrTextEditor.mProjectTree, ProjectTree).importTxtMakroKuka()
        End If
    End Sub

    Private Sub VorwärtsNavigierenF4ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles VorwärtsNavigierenF4ToolStripMenuItem.Click
        Dim CurrTextEditor As MainFormExt = DirectCast(Me.ActiveMdiChild, MainFormExt)
        If CurrTextEditor IsNot Nothing Then
            CurrTextEditor.goForward()
        End If
    End Sub

    Private Sub RückwärtsNavigierenF3ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RückwärtsNavigierenF3ToolStripMenuItem.Click
        Dim CurrTextEditor As MainFormExt = DirectCast(Me.ActiveMdiChild, MainFormExt)
        If CurrTextEditor IsNot Nothing Then
            CurrTextEditor.goBack()
        End If
    End Sub

    Private Sub VKRCFANUCMakroToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles VKRCFANUCMakroToolStripMenuItem.Click
        Dim CurrTextEditor As MainFormExt = DirectCast(Me.ActiveMdiChild, MainFormExt)
        If CurrTextEditor IsNot Nothing Then
            ' Unlike the other imports, this casts to ProjectTreeF, so it only works when the open
            ' editor carries that tree type.
            CType(CurrTextEditor.mProjectTree, ProjectTreeF).importVkrcToFanuc1()
        End If
    End Sub

    Private Sub FanucMakroToVKRCToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FanucMakroToVKRCToolStripMenuItem.Click
        Dim CurrTextEditor As MainFormExt = DirectCast(Me.ActiveMdiChild, MainFormExt)
        If CurrTextEditor IsNot Nothing Then
            ' Casts to ProjectTree again, the counterpart of the ProjectTreeF import above.
            CType(CurrTextEditor.mProjectTree, ProjectTree).importFanucToVkrc1()
        End If
    End Sub

    ''' <summary>
    ''' Both license entries delegate straight to methods of this form and need no open editor.
    ''' </summary>
    Private Sub LizenzdatenToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LizenzdatenToolStripMenuItem1.Click
        Lizenzdaten()
    End Sub

    Private Sub LizenzdateiWählenToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LizenzdateiWählenToolStripMenuItem1.Click
        LizenzdateiWählen()
    End Sub

    Private Sub VKRCToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles VKRCToolStripMenuItem.Click

        Dim myInfo As ProcessStartInfo = New ProcessStartInfo

        ' Execute the process.
        Dim appPath As String = (Application.StartupPath)
        ' The manual path is resolved relative to the program's start folder; if
        ' MDManualToolBaseVkrc is itself an absolute path, Path.Combine returns it unchanged.
        appPath = Path.Combine(appPath, MDManualToolBaseVkrc)
        Try
            Dim tstPE As New clsProcessEx
            ' Any start error is caught below and shown without a prefix.
            tstPE.StartEx(appPath)
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub FANUCToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FANUCToolStripMenuItem.Click
        Dim myInfo As ProcessStartInfo = New ProcessStartInfo
        ' Execute the process.
        Dim appPath As String = (Application.StartupPath)
        ' Same resolution as the manual handler above, using MDManualToolBaseFanuc.
        appPath = Path.Combine(appPath, MDManualToolBaseFanuc)
        Try
            Dim tstPE As New clsProcessEx
            tstPE.StartEx(appPath)
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The toolbar back and forward buttons call the same editor methods as the F3/F4 menu entries.
    ''' </summary>
    Private Sub BtZurueck_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtZurueck.Click
        Dim CurrTextEditor As MainFormExt = DirectCast(Me.ActiveMdiChild, MainFormExt)
        If CurrTextEditor IsNot Nothing Then
            CurrTextEditor.goBack()
        End If
    End Sub

    Private Sub BtVorw_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtVorw.Click
        Dim CurrTextEditor As MainFormExt = DirectCast(Me.ActiveMdiChild, MainFormExt)
        If CurrTextEditor IsNot Nothing Then
            CurrTextEditor.goForward()
        End If
    End Sub

    ''' <summary>
    ''' License check is done by getLastInput, with no editor required.
    ''' </summary>
    Private Sub LizenzPrüfenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LizenzPrüfenToolStripMenuItem.Click
        getLastInput()
    End Sub

    ''' <summary>
    ''' The two unit buttons only set mSettings.InsertUnits: this one to True, the other to False.
    ''' </summary>
    Private Sub ToolStripButtonInsertUnits_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtInsertUnits.Click
        mSettings.InsertUnits = True
    End Sub

    Private Sub ToolStripButtonAddUnits_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtAddUnits.Click
        mSettings.InsertUnits = False
    End Sub

    Private Sub EinstellungenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EinstellungenToolStripMenuItem.Click
        ' The form passes itself into the settings dialog; ShowDialog blocks until the dialog
        ' closes.
        Dim settingsDlg As New SettingsDlg(Me)
        settingsDlg.ShowDialog()
    End Sub

    ''' <summary>
    ''' Repeats the editor's last command; with no open child nothing happens.
    ''' </summary>
    Private Sub ToolStripLastCommand_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtLastCommand.Click
        Dim CurrTextEditor As MainFormExt = DirectCast(Me.ActiveMdiChild, MainFormExt)
        If CurrTextEditor IsNot Nothing Then
            CurrTextEditor.lastCommand()
        End If
    End Sub

    Public Sub QuelleÖffnenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles QuelleÖffnenToolStripMenuItem.Click
        Dim CurrTextEditor As MainFormExt = DirectCast(Me.ActiveMdiChild, MainFormExt)
        If CurrTextEditor IsNot Nothing Then
            CurrTextEditor.openLangtextFile()
        End If
    End Sub

    ''' <summary>
    ''' Goes through the editor's mLangTexteTree rather than through the editor itself.
    ''' </summary>
    Public Sub QuelleExternOeffnenMit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles QuelleExternÖffnenMitToolStripMenuItem.Click
        Dim CurrTextEditor As MainFormExt = DirectCast(Me.ActiveMdiChild, MainFormExt)
        If CurrTextEditor IsNot Nothing Then
            CurrTextEditor.mLangTexteTree.openExternWith()
        End If
    End Sub

    ''' <summary>
    ''' Flips mSettings.SyncScrolling through mMDIParent, and the button's CheckState mirrors the
    ''' new value: Checked when True.
    ''' </summary>
    Private Sub BtEdit2Sync_Click(sender As Object, e As EventArgs) Handles BtEdit2Sync.Click
        If Not mMDIParent.mSettings.SyncScrolling Then
            BtEdit2Sync.CheckState = Windows.Forms.CheckState.Checked
            mMDIParent.mSettings.SyncScrolling = True
        Else
            BtEdit2Sync.CheckState = Windows.Forms.CheckState.Unchecked
            mMDIParent.mSettings.SyncScrolling = False
        End If
    End Sub

    Private Sub QuelleErneutLadenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles QuelleErneutLadenToolStripMenuItem.Click
        Dim CurrTextEditor As MainFormExt = DirectCast(Me.ActiveMdiChild, MainFormExt)
        If CurrTextEditor IsNot Nothing Then
            ' Reloads the source through the editor's mLangTexteTree.
            CurrTextEditor.mLangTexteTree.reload()

            Dim qua3 As EulerQuaternion = New EulerQuaternion

        End If
    End Sub

    ''' <summary>
    ''' Translates all files through the active editor; with no child open nothing runs.
    ''' </summary>
    Private Sub AllesÜbersetzenToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AllesÜbersetzenToolStripMenuItem1.Click
        Dim CurrTextEditor As MainFormExt = DirectCast(Me.ActiveMdiChild, MainFormExt)
        If CurrTextEditor IsNot Nothing Then
            CurrTextEditor.alleDateienUebersetzen()
        End If
    End Sub

    ''' <summary>
    ''' The four INI menu entries each call a different select method on the active editor.
    ''' </summary>
    Private Sub UserIniFile7ParameterToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UserIniFile7ParameterToolStripMenuItem.Click
        Dim CurrTextEditor As MainFormExt = DirectCast(Me.ActiveMdiChild, MainFormExt)
        If CurrTextEditor IsNot Nothing Then
            CurrTextEditor.selectUserIniFile7()
        End If
    End Sub

    Private Sub UserIniFile10ParameterToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UserIniFile10ParameterToolStripMenuItem.Click
        Dim CurrTextEditor As MainFormExt = DirectCast(Me.ActiveMdiChild, MainFormExt)
        If CurrTextEditor IsNot Nothing Then
            CurrTextEditor.selectUserIniFile10()
        End If
    End Sub

    Private Sub MakroUserRIniFile10ParameterToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MakroUserRIniFile10ParameterToolStripMenuItem.Click
        Dim CurrTextEditor As MainFormExt = DirectCast(Me.ActiveMdiChild, MainFormExt)
        If CurrTextEditor IsNot Nothing Then
            CurrTextEditor.selectMakroUserRIniFile8()
        End If
    End Sub

    Private Sub MakroUserSIniFile10ParameterToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MakroUserSIniFile10ParameterToolStripMenuItem.Click
        Dim CurrTextEditor As MainFormExt = DirectCast(Me.ActiveMdiChild, MainFormExt)
        If CurrTextEditor IsNot Nothing Then
            CurrTextEditor.selectMakroUserSIniFile8()
        End If
    End Sub

    ''' <summary>
    ''' Opens a comparison of the two editors last selected by clicking.
    ''' </summary>
    Private Sub ToolStripButton1_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton1.Click
        ' TypeOf is False for Nothing, so both editors must have been selected; And evaluates both
        ' tests, which is harmless here.
        If TypeOf mFirstActiveEditor Is EditorBase And TypeOf mSecondActiveEditor Is EditorBase Then
            Dim CompDlg As New CompareDlg(mFirstActiveEditor, mSecondActiveEditor)
            ' Show is modeless, so the comparison window stays open while the main window remains
            ' usable.
            CompDlg.Show()
        Else
            MsgBox("Zuerst mit Click zwei Folgen wählen")
        End If
    End Sub
End Class
