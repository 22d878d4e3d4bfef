' Refreshes the MDI parent's menus and toolbar buttons so they match the current state: how many
' child windows are open, the active child's archive type and navigation history, the active tab
' page and its text box, and the user settings. EnableMainMenuItems, or DirectCallMenuControl
' which forwards to it, is the entry point: it reads the child count into mRemainingChilds, passes
' the active MainFormExt to one of the archive-menu routines, then derives the edit, save, undo
' and redo states from the active tab page. It finishes with SetButtons. The mIsCommitting flag
' overrides most of this work: the archive and list-view controls are disabled and SetButtons gets
' FileTypes.noteditable. enableVkrcMakroItems switches the whole group of VKRC macro-command items
' with one flag.
Imports System.Data.OleDb
Imports System.Globalization.CultureInfo

Imports System.Drawing.Printing

Imports Microsoft.Win32
Imports ICSharpCode

Imports MDIIxrario.MyLocals
Imports MDIIxrario.MconStringConst

Partial Public Class MDIParent1
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Applies the menu layout for a child that has an archive, choosing a branch by mArchivType.
    ''' If the value matches none of the branches, every item keeps its previous state except the
    ''' archive save items and the two KRC visibility lines at the end.
    ''' </summary>
    Private Sub SetArchivMenuWithArchiv(ByVal aChildWin As MainFormExt)
        SaveAsArchivToolStripMenuItem.Enabled = True
        ' "Save archive" is offered only while the child reports unsaved archive changes, but
        ' "Save archive as" is always available here.
        If aChildWin.mDirtyArchiv Then
            Me.ArchivSpeichernToolStripMenuItem.Enabled = True
        Else
            Me.ArchivSpeichernToolStripMenuItem.Enabled = False
        End If

        ' VKRC5 and VKRC34 share one layout, which matches the VA branch except for the import
        ' direction: here only the VKRC4-to-VKRC2 import is shown.
        If aChildWin.mArchivType = ArchivTypes.VKRC5 Or aChildWin.mArchivType = ArchivTypes.VKRC34 Then
            NeuToolStripMenuItem.Enabled = True
            BefehleToolStripMenuItem.Enabled = True
            VFanucBefehleToolStripMenuItem.Enabled = False
            E1KalibrierungToolStripMenuItem.Enabled = True

            MadaToolStripMenuItem.Enabled = True
            WordExportToolStripMenuItem.Enabled = True

            Me.KRCBefehleToolStripMenuItem.Enabled = False
            Me.KRCTechnologieToolStripMenuItem.Enabled = False

            Me.UserIniFile7ParameterToolStripMenuItem.Visible = True
            Me.UserIniFile10ParameterToolStripMenuItem.Visible = True
            Me.MakroUserRIniFile10ParameterToolStripMenuItem.Visible = True
            Me.MakroUserSIniFile10ParameterToolStripMenuItem.Visible = True
            Me.ArgnamedtWählenVFANUCToolStripMenuItem.Visible = False

            Me.UpReflisteToolStripMenuItem.Enabled = True
            Me.MakroReflisteToolStripMenuItem.Enabled = True
            Me.IOReflisteToolStripMenuItem.Enabled = True
            Me.ProzesspunkteKopierenToolStripMenuItem.Enabled = True

            Me.ImportVKRC2VKRC4ToolStripMenuItem.Visible = False
            Me.ImportVKRC4VKRC2ToolStripMenuItem.Visible = True
            Me.MakroAusTXTToolStripMenuItem.Visible = True

            Me.VKRCFANUCMakroToolStripMenuItem.Visible = False
            Me.FanucMakroToVKRCToolStripMenuItem.Visible = True

        ElseIf aChildWin.mArchivType >= 128 Then                        '-----------VA---------------
            ' Any type value of 128 or more is handled as VA; for example, 130 lands here. Because
            ' the VKRC5/VKRC34 test runs first, those two types never reach this branch whatever
            ' their numeric values are. VA shows only the VKRC2-to-VKRC4 import.
            NeuToolStripMenuItem.Enabled = True
            BefehleToolStripMenuItem.Enabled = True
            VFanucBefehleToolStripMenuItem.Enabled = False
            E1KalibrierungToolStripMenuItem.Enabled = True

            MadaToolStripMenuItem.Enabled = True
            WordExportToolStripMenuItem.Enabled = True

            Me.KRCBefehleToolStripMenuItem.Enabled = False
            Me.KRCTechnologieToolStripMenuItem.Enabled = False

            Me.UserIniFile7ParameterToolStripMenuItem.Visible = True
            Me.UserIniFile10ParameterToolStripMenuItem.Visible = True
            Me.MakroUserRIniFile10ParameterToolStripMenuItem.Visible = True
            Me.MakroUserSIniFile10ParameterToolStripMenuItem.Visible = True
            Me.ArgnamedtWählenVFANUCToolStripMenuItem.Visible = False

            Me.UpReflisteToolStripMenuItem.Enabled = True
            Me.MakroReflisteToolStripMenuItem.Enabled = True
            Me.IOReflisteToolStripMenuItem.Enabled = True
            Me.ProzesspunkteKopierenToolStripMenuItem.Enabled = True

            Me.ImportVKRC2VKRC4ToolStripMenuItem.Visible = True
            Me.ImportVKRC4VKRC2ToolStripMenuItem.Visible = False
            Me.MakroAusTXTToolStripMenuItem.Visible = True

            Me.VKRCFANUCMakroToolStripMenuItem.Visible = False
            Me.FanucMakroToVKRCToolStripMenuItem.Visible = True


        ElseIf aChildWin.mArchivType = ArchivTypes.Krc Then

            ' KRC archives cannot create new items or use the generic command menus. They get the
            ' KRC command and technology menus instead, and all reference lists, point copying and
            ' conversion items are turned off.
            NeuToolStripMenuItem.Enabled = False
            BefehleToolStripMenuItem.Enabled = False
            VFanucBefehleToolStripMenuItem.Enabled = False
            E1KalibrierungToolStripMenuItem.Enabled = False

            MadaToolStripMenuItem.Enabled = True
            WordExportToolStripMenuItem.Enabled = True

            Me.KRCBefehleToolStripMenuItem.Enabled = True
            Me.KRCTechnologieToolStripMenuItem.Enabled = True

            Me.UserIniFile7ParameterToolStripMenuItem.Visible = True
            Me.UserIniFile10ParameterToolStripMenuItem.Visible = True
            Me.MakroUserRIniFile10ParameterToolStripMenuItem.Visible = True
            Me.MakroUserSIniFile10ParameterToolStripMenuItem.Visible = True
            Me.ArgnamedtWählenVFANUCToolStripMenuItem.Visible = False

            Me.UpReflisteToolStripMenuItem.Enabled = False
            Me.MakroReflisteToolStripMenuItem.Enabled = False
            Me.IOReflisteToolStripMenuItem.Enabled = False
            Me.ProzesspunkteKopierenToolStripMenuItem.Enabled = False

            Me.ImportVKRC2VKRC4ToolStripMenuItem.Visible = False
            Me.ImportVKRC4VKRC2ToolStripMenuItem.Visible = False
            Me.MakroAusTXTToolStripMenuItem.Visible = False
            Me.VKRCFANUCMakroToolStripMenuItem.Visible = False
            Me.FanucMakroToVKRCToolStripMenuItem.Visible = False

        ElseIf aChildWin.mArchivType = ArchivTypes.Fanuc Then

            ' Fanuc is the only branch that enables VFanucBefehle, shows the Fanuc argument-name
            ' selection and shows the VKRC-to-FANUC macro conversion, while hiding the opposite
            ' conversion.
            NeuToolStripMenuItem.Enabled = True
            BefehleToolStripMenuItem.Enabled = True
            VFanucBefehleToolStripMenuItem.Enabled = True
            E1KalibrierungToolStripMenuItem.Enabled = True

            MadaToolStripMenuItem.Enabled = True
            WordExportToolStripMenuItem.Enabled = True

            Me.KRCBefehleToolStripMenuItem.Enabled = False
            Me.KRCTechnologieToolStripMenuItem.Enabled = False

            Me.UserIniFile7ParameterToolStripMenuItem.Visible = True
            Me.UserIniFile10ParameterToolStripMenuItem.Visible = True
            Me.MakroUserRIniFile10ParameterToolStripMenuItem.Visible = True
            Me.MakroUserSIniFile10ParameterToolStripMenuItem.Visible = True
            Me.ArgnamedtWählenVFANUCToolStripMenuItem.Visible = True

            Me.UpReflisteToolStripMenuItem.Enabled = True
            Me.MakroReflisteToolStripMenuItem.Enabled = True
            Me.IOReflisteToolStripMenuItem.Enabled = True
            Me.ProzesspunkteKopierenToolStripMenuItem.Enabled = True

            Me.ImportVKRC2VKRC4ToolStripMenuItem.Visible = False
            Me.ImportVKRC4VKRC2ToolStripMenuItem.Visible = False
            Me.MakroAusTXTToolStripMenuItem.Visible = False
            Me.VKRCFANUCMakroToolStripMenuItem.Visible = True
            Me.FanucMakroToVKRCToolStripMenuItem.Visible = False

        ElseIf aChildWin.mArchivType = ArchivTypes.Abb Then
            ' ABB archives have every command, export, reference-list and conversion item disabled
            ' or hidden. Only the four user ini-file parameter items stay visible.
            NeuToolStripMenuItem.Enabled = False
            BefehleToolStripMenuItem.Enabled = False
            VFanucBefehleToolStripMenuItem.Enabled = False
            E1KalibrierungToolStripMenuItem.Enabled = False

            MadaToolStripMenuItem.Enabled = False
            WordExportToolStripMenuItem.Enabled = False

            Me.KRCBefehleToolStripMenuItem.Enabled = False
            Me.KRCTechnologieToolStripMenuItem.Enabled = False

            Me.UserIniFile7ParameterToolStripMenuItem.Visible = True
            Me.UserIniFile10ParameterToolStripMenuItem.Visible = True
            Me.MakroUserRIniFile10ParameterToolStripMenuItem.Visible = True
            Me.MakroUserSIniFile10ParameterToolStripMenuItem.Visible = True
            Me.ArgnamedtWählenVFANUCToolStripMenuItem.Visible = False

            Me.UpReflisteToolStripMenuItem.Enabled = False
            Me.MakroReflisteToolStripMenuItem.Enabled = False
            Me.IOReflisteToolStripMenuItem.Enabled = False
            Me.ProzesspunkteKopierenToolStripMenuItem.Enabled = False

            Me.ImportVKRC2VKRC4ToolStripMenuItem.Visible = False
            Me.ImportVKRC4VKRC2ToolStripMenuItem.Visible = False
            Me.MakroAusTXTToolStripMenuItem.Visible = False
            Me.VKRCFANUCMakroToolStripMenuItem.Visible = False
            Me.FanucMakroToVKRCToolStripMenuItem.Visible = False
        End If
        ' The KRC menus are shown only when the branch above enabled them, so a disabled KRC item
        ' is also hidden rather than greyed out.
        Me.KRCBefehleToolStripMenuItem.Visible = Me.KRCBefehleToolStripMenuItem.Enabled
        Me.KRCTechnologieToolStripMenuItem.Visible = Me.KRCTechnologieToolStripMenuItem.Enabled
    End Sub

    ''' <summary>
    ''' Public wrapper that passes its optional argument straight to EnableMainMenuItems.
    ''' </summary>
    Public Sub DirectCallMenuControl(Optional ByVal addRemoveWindow As Integer = 0)
        EnableMainMenuItems(addRemoveWindow)
    End Sub
    '-----------------------------------------------------------------------
    '   Beginn EnableMainMenuItems
    '-----------------------------------------------------------------------
    Public Sub EnableMainMenuItems(Optional ByVal addRemoveWindow As Integer = 0)

        ' Choosing a licence file is blocked while mIsUsb is set.
        If mIsUsb Then
            LizenzdateiWählenToolStripMenuItem1.Enabled = False
        Else
            LizenzdateiWählenToolStripMenuItem1.Enabled = True
        End If

        ' These two items are hidden on every refresh, so Enabled changes made later in the
        ' archive routines do not make VFanucBefehle visible.
        VFanucBefehleToolStripMenuItem.Visible = False
        ContentsToolStripMenuItem.Visible = False

        ' The child count is cached in mRemainingChilds for the tests below. Cascade and tile need
        ' at least two windows, so a single child disables them.
        mRemainingChilds = Me.MdiChildren.Length
        If mRemainingChilds > 1 Then
            CascadeToolStripMenuItem.Enabled = True
            TileVerticalToolStripMenuItem.Enabled = True
            TileHorizontalToolStripMenuItem.Enabled = True
        Else
            CascadeToolStripMenuItem.Enabled = False
            TileVerticalToolStripMenuItem.Enabled = False
            TileHorizontalToolStripMenuItem.Enabled = False
        End If

        ' The toolbar check states mirror mSettings on every refresh, so the buttons follow
        ' settings changed elsewhere.
        If mSettings.SyncScrolling Then
            BtEdit2Sync.CheckState = CheckState.Checked
        Else
            BtEdit2Sync.CheckState = CheckState.Unchecked
        End If

        ' This button's check state is the inverse of the setting: Direktuebersetzen = True leaves
        ' it unchecked.
        If mSettings.Direktuebersetzen Then
            BtDirektuebersetzen.CheckState = CheckState.Unchecked
        Else
            BtDirektuebersetzen.CheckState = CheckState.Checked
        End If

        If mSettings.UebersetzenLang Then
            BtUebersetzenLang.CheckState = CheckState.Checked
        Else
            BtUebersetzenLang.CheckState = CheckState.Unchecked
        End If

        ' InsertUnits and AddUnits form an exclusive pair: exactly one of them is checked,
        ' depending on mSettings.InsertUnits.
        If mSettings.InsertUnits Then
            BtInsertUnits.CheckState = CheckState.Checked
            BtAddUnits.CheckState = CheckState.Unchecked
        Else
            BtInsertUnits.CheckState = CheckState.Unchecked
            BtAddUnits.CheckState = CheckState.Checked
        End If

        ' Stays noteditable unless a BaseTabPage is active and supplies its own file type for
        ' SetButtons.
        Dim theFileType As FileTypes = FileTypes.noteditable

        If mRemainingChilds > 0 Then

            If TypeOf Me.ActiveMdiChild Is MainFormExt Then
                Dim activChild As MainFormExt = DirectCast(ActiveMdiChild, MainFormExt)

                If TypeOf activChild Is MainFormExt Then

                    ' The back and forward buttons are available only when the child's history
                    ' stacks hold entries.
                    If activChild.mGoBackStack.Count > 0 Then
                        BtZurueck.Enabled = True
                    Else
                        BtZurueck.Enabled = False
                    End If

                    If activChild.mGoFwdStack.Count > 0 Then
                        BtVorw.Enabled = True
                    Else
                        BtVorw.Enabled = False
                    End If

                    ' The active child's path information is refreshed on every menu update.
                    activChild.updatePathInfo()

                    ' During a commit, the archive menus are disabled instead of reflecting the
                    ' active child, and the second-editor, search and close items keep their
                    ' previous state.
                    If mIsCommitting = False Then

                        '-----------------------------------------------------------
                        'Archivtyp in den entprechenden Menüpunkten reflektieren
                        '-----------------------------------------------------------
                        If activChild.mArchivType = ArchivTypes.None Then ' kein Archivtyp
                            ' ArchivTypes.None selects the layout for a child without an archive.
                            SetArchivMenuWitoutArchiv(activChild)
                        Else
                            SetArchivMenuWithArchiv(activChild)
                        End If

                        ' If Panel2's first control is a MainTabControl, the second editor counts
                        ' as not open. It can be opened only when that control has more than one
                        ' tab page: with 1 page it is disabled, with 2 it is enabled. Any other
                        ' first control means the second editor is showing, so it is checked and
                        ' enabled.
                        If activChild.SplitContainer1.Panel2.Controls.Count > 0 Then
                            If TypeOf activChild.SplitContainer1.Panel2.Controls(0) Is MainTabControl Then
                                ZweiterReiterToolStripMenuItem.Checked = False
                                BtEditorZwei.Checked = False

                                If DirectCast(activChild.SplitContainer1.Panel2.Controls(0), MainTabControl).TabPages.Count > 1 Then
                                    ZweiterReiterToolStripMenuItem.Enabled = True
                                    BtEditorZwei.Enabled = True
                                Else
                                    ZweiterReiterToolStripMenuItem.Enabled = False
                                    BtEditorZwei.Enabled = False
                                End If
                            Else
                                ZweiterReiterToolStripMenuItem.Checked = True
                                BtEditorZwei.Checked = True
                                ZweiterReiterToolStripMenuItem.Enabled = True
                                BtEditorZwei.Enabled = True
                            End If
                        End If

                        CloseAllToolStripMenuItem.Enabled = True
                        LangtexteToolStripMenuItem.Enabled = True

                        BtSearch.Enabled = True
                        SuchenToolStripMenuItem.Enabled = True

                        AllesÜbersetzenToolStripMenuItem1.Enabled = True
                    Else
                        DisableArchivMenues()
                    End If
                End If
            End If
        Else
            ' With no children left, the archive menus are disabled and the status bar shows
            ' EBReady.
            DisableArchivMenues()
            ToolStripStatusLabel.Text = EBReady
        End If

        ' Opening or unpacking another archive is allowed only below ten children: at 9 the items
        ' are enabled, at 10 they are disabled. The two conditions cover every count.
        If mRemainingChilds < 10 Then
            ÖffnenArchivToolStripMenuItem.Enabled = True
            BtEntpacken.Enabled = True
            EntpackenArchivToolStripMenuItem.Enabled = True
        ElseIf mRemainingChilds > 9 Then
            ÖffnenArchivToolStripMenuItem.Enabled = False
            BtEntpacken.Enabled = False
            EntpackenArchivToolStripMenuItem.Enabled = False
        End If

        Dim atabPage As TabPage = getActiveTabPage()

        ' While committing, the active data list view is disabled and the status shows MDLauft,
        ' and the edit menu items are left as they were.
        If mIsCommitting Then   ' kein Zugriff auf ActiveMdiChild
            Dim view As ListView = Me.getActiveDatListCtrl
            If TypeOf view Is ListView Then
                view.Enabled = False
            End If
            ToolStripStatusLabel.Text = MDLauft
        ElseIf atabPage Is Nothing Then ' Es gibt kein aktives TabPage
            ' With no active tab page, or with a Mada page below, the edit menu items are
            ' disabled.
            DisableEditMenuItems()
        Else
            If TypeOf atabPage Is MadaTabPage Then
                DisableEditMenuItems()

            Else
                Dim activeTextBox As BaseTextBox = Nothing
                If TypeOf atabPage Is BaseTabPage Then  ' hier findet die ganze Arbeit statt

                    ' The page supplies both the text box that drives the edit state and the file
                    ' type that is later passed to SetButtons.
                    activeTextBox = DirectCast(atabPage, BaseTabPage).mTextBox
                    theFileType = DirectCast(atabPage, BaseTabPage).getFileType
                    If TypeOf activeTextBox Is BaseTextBox Then

                        ' The status bar takes the text box's own status text, replacing anything
                        ' written earlier in this refresh.
                        ToolStripStatusLabel.Text = activeTextBox.mStatusText

                        ' Saving a file is enabled only while the text box reports unsaved
                        ' changes.
                        If activeTextBox.isDirty Then
                            Me.SaveFileToolStripMenuItem.Enabled = True
                            SaveFileToolStripButton.Enabled = True
                        Else
                            Me.SaveFileToolStripMenuItem.Enabled = False
                            SaveFileToolStripButton.Enabled = False
                        End If

                        EnableEditMenuItems()

                        ' Undo is available when either a named undo action exists or the undo
                        ' buffer still holds entries. Redo below follows the same two-step test.
                        If activeTextBox.UndoActionName <> "" Then
                            Me.UndoToolStripMenuItem.Enabled = True
                            Me.btRueckgaengig.Enabled = True
                        Else
                            If activeTextBox.mUndoBuffer.Count > 0 Then
                                Me.UndoToolStripMenuItem.Enabled = True
                                btRueckgaengig.Enabled = True
                            Else
                                Me.UndoToolStripMenuItem.Enabled = False
                                btRueckgaengig.Enabled = False
                            End If
                        End If

                        If activeTextBox.RedoActionName <> "" Then
                            Me.RedoToolStripMenuItem.Enabled = True
                            btWiederholen.Enabled = True
                        Else
                            If activeTextBox.mRedoBuffer.Count > 0 Then
                                Me.RedoToolStripMenuItem.Enabled = True
                                btWiederholen.Enabled = True
                            Else
                                Me.RedoToolStripMenuItem.Enabled = False
                                btWiederholen.Enabled = False
                            End If
                        End If
                    End If

                    ' Re-enables the data list view, which may have been disabled by a commit in
                    ' an earlier refresh.
                    Dim view As ListView = Me.getActiveDatListCtrl
                    If TypeOf view Is ListView Then
                        view.Enabled = True
                    End If

                End If
            End If
        End If
        ' A commit forces the non-editable button layout, whatever page is active.
        If mIsCommitting Then
            SetButtons(FileTypes.noteditable)
        Else
            SetButtons(theFileType)

        End If
    End Sub

    ''' <summary>
    ''' Sets the same enabled state on every VKRC macro-command item, including the SPS jump and
    ''' label entries, so the group is always switched together.
    ''' </summary>
    Private Sub enableVkrcMakroItems(ByVal state As Boolean)

        MAKROToolStripMenuItem.Enabled = state
        ZangeToolStripMenuItem.Enabled = state
        MAKROSchleifeToolStripMenuItem.Enabled = state
        AToolStripMenuItem.Enabled = state
        MToolStripMenuItem.Enabled = state
        FToolStripMenuItem.Enabled = state
        IToolStripMenuItem.Enabled = state
        BinToolStripMenuItem.Enabled = state
        TToolStripMenuItem.Enabled = state
        TSTOPToolStripMenuItem.Enabled = state
        VergleichToolStripMenuItem.Enabled = state
        PulsToolStripMenuItem.Enabled = state
        WarteBisToolStripMenuItem.Enabled = state
        WarteZeitToolStripMenuItem.Enabled = state
        VerriegelungToolStripMenuItem.Enabled = state
        VerriegelungAUSToolStripMenuItem.Enabled = state
        IBusAlternativToolStripMenuItem.Enabled = state
        AnaKonstToolStripMenuItem.Enabled = state
        AnaVpropToolStripMenuItem.Enabled = state
        AnaToolStripMenuItem.Enabled = state
        SPSKommentarToolStripMenuItem.Enabled = state

        SpsSprungToolStripMenuItem.Enabled = state
        SpsMarkeToolStripMenuItem.Enabled = state

    End Sub
End Class
