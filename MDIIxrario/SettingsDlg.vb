''' <summary>
''' Edits the settings of the main window that the program reads. OK writes them into
''' mSettings; they are stored when the program ends, and the language, the window memory and
''' the SPS block lists take effect at the next start.
''' </summary>
Public Class SettingsDlg

    Private mSettings As MySettings
    ''' <summary>
    ''' mFont holds the chosen font until OK; BtFont_Click replaces it, and only OK_Button_Click
    ''' hands it on to mSettings.
    ''' </summary>
    Private mFont As Font
    ''' <summary>
    ''' Each box is the one addPfad returned for its path, and OK_Button_Click reads its text back
    ''' into the matching setting.
    ''' </summary>
    Private mTbTemp, mTbDoku, mTbVwAbbDoku, mTbAbbDoku, mTbSpsBausteine, mTbSpsBausteineF As TextBox

    Public Sub New(ByVal aParent As MDIParent1)
        InitializeComponent()
        mSettings = aParent.mSettings
        Dim en As Boolean = mSettings.English
        ' When English is off, the designer's texts stay as they are; only these captions are
        ' replaced.
        If en Then
            Text = "Settings"
            LbSprache.Text = "Language"
            LbNeustart.Text = "(after a restart)"
            LbSchrift.Text = "Font"
            CbFensterMerken.Text = "Remember windows and reopen them at start"
            CbDoublClickDialog.Text = "No hint on double-click (until restart)"
            CbDirektuebersetzen.Text = "Translate a line directly when leaving it"
            CbUebersetzenLang.Text = "Insert long texts when translating"
            GbPfade.Text = "Files"
            Cancel_Button.Text = "Cancel"
        End If
        ' The buttons show the language in use now; a new choice is stored only by OK.
        RbEnglish.Checked = en
        RbDeutsch.Checked = Not en
        mFont = mSettings.mFont
        LbFontName.Text = mFont.Name & " " & mFont.SizeInPoints
        CbFensterMerken.Checked = mSettings.FensterMerken
        CbDoublClickDialog.Checked = mSettings.DoublClickDialog
        CbDirektuebersetzen.Checked = mSettings.Direktuebersetzen
        CbUebersetzenLang.Checked = mSettings.UebersetzenLang
        ' Each addPfad call appends one label, one text box and one button to TlpPfade, so the
        ' order of these calls is the order of the path entries. True gives a folder browser,
        ' False a file dialog.
        mTbTemp = addPfad(If(en, "Working folder", "Arbeitsverzeichnis"), mSettings.TempFolder, True)
        mTbDoku = addPfad(If(en, "Word template", "Word-Vorlage"), mSettings.DokuPath, False)
        mTbVwAbbDoku = addPfad(If(en, "VW ABB guidelines folder", "Ordner VW-ABB-Richtlinien"), mSettings.VWAbbDokuPath, True)
        mTbAbbDoku = addPfad(If(en, "ABB RAPID manual", "ABB RAPID-Handbuch"), mSettings.AbbDokuPath, False)
        mTbSpsBausteine = addPfad(If(en, "SPS blocks VKRC", "SPS-Bausteine VKRC"), mSettings.SpsBausteine, False)
        mTbSpsBausteineF = addPfad(If(en, "SPS blocks Fanuc", "SPS-Bausteine Fanuc"), mSettings.SpsBausteineF, False)
    End Sub

    Private Function addPfad(ByVal aText As String, ByVal aPfad As String, ByVal aFolder As Boolean) As TextBox
        Dim lTb As New TextBox With {.Text = aPfad, .Dock = DockStyle.Fill}
        Dim lBt As New Button With {.Text = "...", .Size = New Size(30, 22)}
        ' The lambda captures this call's lTb and aFolder, so each "..." button edits only its own
        ' text box.
        AddHandler lBt.Click, Sub() waehlePfad(lTb, aFolder)
        TlpPfade.Controls.Add(New Label With {.Text = aText, .AutoSize = True, .Anchor = AnchorStyles.Left})
        TlpPfade.Controls.Add(lTb)
        TlpPfade.Controls.Add(lBt)
        Return lTb
    End Function

    Private Sub waehlePfad(ByVal aTb As TextBox, ByVal aFolder As Boolean)
        If aFolder Then
            ' The browser starts at the current text. If the user cancels, the text box keeps its
            ' old value.
            Dim lDlg As New FolderBrowserDialog With {.SelectedPath = aTb.Text}
            If lDlg.ShowDialog(Me) = DialogResult.OK Then aTb.Text = lDlg.SelectedPath
        Else
            ' With CheckFileExists off, a path to a file that does not exist yet can still be
            ' chosen.
            Dim lDlg As New OpenFileDialog With {.FileName = aTb.Text, .CheckFileExists = False}
            If lDlg.ShowDialog(Me) = DialogResult.OK Then aTb.Text = lDlg.FileName
        End If
    End Sub

    Private Sub BtFont_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BtFont.Click
        ' The dialog opens with the current font. Cancel leaves mFont and the label unchanged.
        Dim lDlg As New FontDialog With {.Font = mFont}
        If lDlg.ShowDialog(Me) = DialogResult.OK Then
            mFont = lDlg.Font
            LbFontName.Text = mFont.Name & " " & mFont.SizeInPoints
        End If
    End Sub

    Private Sub OK_Button_Click(ByVal sender As Object, ByVal e As EventArgs) Handles OK_Button.Click
        ' All values are written together only here; closing the dialog any other way leaves
        ' mSettings as it was. DialogResult OK tells the caller the user accepted.
        mSettings.English = RbEnglish.Checked
        mSettings.mFont = mFont
        mSettings.FensterMerken = CbFensterMerken.Checked
        mSettings.DoublClickDialog = CbDoublClickDialog.Checked
        mSettings.Direktuebersetzen = CbDirektuebersetzen.Checked
        mSettings.UebersetzenLang = CbUebersetzenLang.Checked
        mSettings.TempFolder = mTbTemp.Text
        mSettings.DokuPath = mTbDoku.Text
        mSettings.VWAbbDokuPath = mTbVwAbbDoku.Text
        mSettings.AbbDokuPath = mTbAbbDoku.Text
        mSettings.SpsBausteine = mTbSpsBausteine.Text
        mSettings.SpsBausteineF = mTbSpsBausteineF.Text
        DialogResult = DialogResult.OK
        Close()
    End Sub

End Class
