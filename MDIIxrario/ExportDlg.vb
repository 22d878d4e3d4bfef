''' <summary>
''' Asks for the parts and title data of the Word export of an archive. OK stores them in the
''' settings: ExportTeile gets 1 Folgen, 2 Ups, 4 Langtexte (E/A), 8 Makros, 16 Maschinendaten,
''' 32 Programmstruktur; DokuPath is the Word template (empty: blank document).
''' </summary>
Public Class ExportDlg
    Inherits System.Windows.Forms.Form

    Friend WithEvents CBFolgen As New CheckBox
    Friend WithEvents CBUps As New CheckBox
    Friend WithEvents CBLangtexte As New CheckBox
    Friend WithEvents CBMakros As New CheckBox
    Friend WithEvents CBMada As New CheckBox
    Friend WithEvents CBStruktur As New CheckBox
    Friend WithEvents CbKoordinaten As New CheckBox
    Friend WithEvents TbErsteller As New TextBox
    Friend WithEvents TbAnlage As New TextBox
    Friend WithEvents TbStation As New TextBox
    Friend WithEvents TbApplikation As New TextBox
    Friend WithEvents TbVorlage As New TextBox
    Friend WithEvents BtVorlage As New Button
    Friend WithEvents OK_Button As New Button
    Friend WithEvents Cancel_Button As New Button
    ''' <summary>
    ''' Array index i is the bit position 1 &lt;&lt; i in ExportTeile, both when the boxes are
    ''' loaded in the constructor and when they are stored by OK_Button_Click, so reordering the
    ''' array changes which bit each box reads and writes.
    ''' </summary>
    Private mParts As CheckBox()

    Public Sub New(ByVal aZipname As String)
        Dim s As MySettings = Globals.mMDIParent.mSettings
        Me.Text = "Export: " & aZipname
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.StartPosition = FormStartPosition.CenterParent
        Me.ClientSize = New Size(420, 330)
        Dim y As Integer = 10
        ' Each row holds the label text, the text box and its stored value; y grows by 28 per row,
        ' so the five rows sit at 10, 38, 66, 94 and 122, and y ends at 150.
        For Each aRow As Object() In New Object()() {
                New Object() {EACreator, TbErsteller, s.ExportErsteller}, New Object() {EAPlant, TbAnlage, s.ExportAnlage},
                New Object() {EAStation, TbStation, s.ExportStation}, New Object() {EAFunction, TbApplikation, s.ExportApplikation},
                New Object() {"Vorlage", TbVorlage, s.DokuPath}}
            Dim aLabel As New Label
            aLabel.Text = CStr(aRow(0))
            aLabel.SetBounds(10, y + 3, 90, 20)
            CType(aRow(1), TextBox).SetBounds(100, y, 270, 20)
            CType(aRow(1), TextBox).Text = CStr(aRow(2))
            Me.Controls.AddRange(New Control() {aLabel, CType(aRow(1), TextBox)})
            y += 28
        Next
        BtVorlage.Text = "..."
        ' y - 29 = 121 puts the browse button beside the template box of the last row (y = 122).
        BtVorlage.SetBounds(375, y - 29, 35, 22)
        mParts = New CheckBox() {CBFolgen, CBUps, CBLangtexte, CBMakros, CBMada, CBStruktur}
        Dim aNames As String() = {"Folgen", "Ups", "Langtexte (E/A)", "Makros", "Maschinendaten", "Programmstruktur"}
        For i As Integer = 0 To mParts.Length - 1
            mParts(i).Text = aNames(i)
            mParts(i).Checked = (s.ExportTeile And (1 << i)) <> 0
            ' Two columns of 200 px and rows of 26 px: i Mod 2 picks the column and i \ 2 the row,
            ' so i = 3 lands at x = 210, y = 176, and the three rows fill 150 to 202.
            mParts(i).SetBounds(10 + (i Mod 2) * 200, y + (i \ 2) * 26, 190, 22)
        Next
        CbKoordinaten.Text = "Koordinaten"
        CbKoordinaten.Checked = s.ExportKoordinaten
        ' y + 78 = 228 is the fourth row below the three rows of part boxes.
        CbKoordinaten.SetBounds(10, y + 78, 190, 22)
        OK_Button.Text = "OK"
        OK_Button.SetBounds(250, 295, 75, 25)
        Cancel_Button.Text = "Abbrechen"
        Cancel_Button.SetBounds(335, 295, 75, 25)
        ' Cancel closes the dialog through its DialogResult; OK has none, so its handler sets
        ' DialogResult itself, and AcceptButton routes Enter to that handler.
        Cancel_Button.DialogResult = DialogResult.Cancel
        Me.AcceptButton = OK_Button
        Me.CancelButton = Cancel_Button
        Me.Controls.AddRange(mParts)
        Me.Controls.AddRange(New Control() {CbKoordinaten, BtVorlage, OK_Button, Cancel_Button})
    End Sub

    Private Sub BtVorlage_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BtVorlage.Click
        Dim aDlg As New OpenFileDialog
        aDlg.Filter = "Word (*.doc;*.docx;*.dot;*.dotx)|*.doc;*.docx;*.dot;*.dotx|Alle Dateien (*.*)|*.*"
        ' Starting from the current text preselects the file, and cancelling the file dialog
        ' leaves the text unchanged.
        aDlg.FileName = TbVorlage.Text
        If aDlg.ShowDialog(Me) = DialogResult.OK Then TbVorlage.Text = aDlg.FileName
    End Sub

    Private Sub OK_Button_Click(ByVal sender As Object, ByVal e As EventArgs) Handles OK_Button.Click
        Dim s As MySettings = Globals.mMDIParent.mSettings
        ' Cleared first so that unchecked parts drop out; only the bits of checked boxes are ORed
        ' back in.
        s.ExportTeile = 0
        For i As Integer = 0 To mParts.Length - 1
            If mParts(i).Checked Then s.ExportTeile = s.ExportTeile Or (1 << i)
        Next
        s.ExportKoordinaten = CbKoordinaten.Checked
        s.ExportErsteller = TbErsteller.Text
        s.ExportAnlage = TbAnlage.Text
        s.ExportStation = TbStation.Text
        s.ExportApplikation = TbApplikation.Text
        s.DokuPath = TbVorlage.Text.Trim
        ' The message only warns; the settings stay stored and the dialog still closes with OK.
        If s.ExportTeile = 0 Then MsgBox(EDNothing)
        Me.DialogResult = DialogResult.OK
    End Sub
End Class
