''' <summary>
''' The "Lastdaten" page shows one payload entry at a time, chosen in the combo box, plus the arm
''' load.
''' </summary>
Public Class MadaLoadPageF
    Inherits TabPage
    ''' <summary>
    ''' Kept from the constructor argument, which is also the file handed to MasterCountLimits.
    ''' </summary>
    Private mFilename As String
    ''' <summary>
    ''' Holds the payload list and the arm load. Both are read as strings and parsed for display.
    ''' </summary>
    Private mMasterCountLimits As MasterCountLimits

    ''' <summary>
    ''' The text box fields let the selection handler rewrite each box every time the combo box
    ''' changes. mTbArmload is the exception and is filled only in the constructor.
    ''' </summary>
    Private mTbBezeichnung As TextBox
    Private mTbGewicht As TextBox
    Private mTbMittex As TextBox
    Private mTbMittey As TextBox
    Private mTbMittez As TextBox
    Private mTbMomentx As TextBox
    Private mTbMomenty As TextBox
    Private mTbMomentz As TextBox
    Private mTbArmload As TextBox

    ''' <summary>
    ''' WithEvents is required for the Handles clause on the selection handler. Without it that
    ''' handler would not be wired to the combo box.
    ''' </summary>
    Friend WithEvents mCoBox As ComboBox

    Public Sub New(aFilename As String)
        ' MasterCountLimits is built first because the arm load and the combo items read from it
        ' later in this constructor.
        mMasterCountLimits = New MasterCountLimits(aFilename)
        Me.Text = "Lastdaten"
        mFilename = aFilename
        mCoBox = New ComboBox
        ' The combo box sits at y=10, above the first data row at y=35, in the same x=120 column
        ' as the text boxes.
        mCoBox.Size = New Size(130, 16)
        mCoBox.Location = New Point(120, 10)
        Me.Controls.Add(mCoBox)

        ' Labels and text boxes share this width of 100. Labels at x=5 end at x=105, leaving 15 px
        ' before the boxes at x=120. The boxes end at x=220, so unit labels at x=230 sit 10 px to
        ' their right.
        Dim tbsize As New Size(100, 16)
        ' Bezeichnung
        Dim lab As New Label
        lab.Text = "Bezeichnung"
        lab.ForeColor = Color.Black
        lab.Size = tbsize
        ' Rows are 25 px apart, running 35, 60, …, 210. The arm load row at 250 leaves a 40 px gap
        ' to set it apart from the payload fields.
        lab.Location = New Point(5, 35)
        Me.Controls.Add(lab)
        lab = New Label
        lab.ForeColor = Color.Black
        lab.Text = "Gewicht"
        lab.Size = tbsize
        lab.Location = New Point(5, 60)
        Me.Controls.Add(lab)
        lab = New Label
        lab.ForeColor = Color.Black
        lab.Text = "Abweichung X"
        lab.Size = tbsize
        lab.Location = New Point(5, 85)
        Me.Controls.Add(lab)
        lab = New Label
        lab.ForeColor = Color.Black
        lab.Text = "Abweichung Y"
        lab.Size = tbsize
        lab.Location = New Point(5, 110)
        Me.Controls.Add(lab)
        lab = New Label
        lab.Text = "Abweichung Z"
        lab.ForeColor = Color.Black
        lab.Size = tbsize
        lab.Location = New Point(5, 135)
        Me.Controls.Add(lab)
        lab = New Label
        lab.ForeColor = Color.Black
        lab.Text = "Massenträgheit X"
        lab.Size = tbsize
        lab.Location = New Point(5, 160)
        Me.Controls.Add(lab)
        lab = New Label
        lab.ForeColor = Color.Black
        lab.Text = "Massenträgheit Y"
        lab.Size = tbsize
        lab.Location = New Point(5, 185)
        Me.Controls.Add(lab)
        lab = New Label
        lab.ForeColor = Color.Black
        lab.Text = "Massenträgheit Z"
        lab.Size = tbsize
        lab.Location = New Point(5, 210)
        Me.Controls.Add(lab)
        lab = New Label
        lab.ForeColor = Color.Black
        lab.Text = "Armload"
        lab.Size = tbsize
        lab.Location = New Point(5, 250)
        Me.Controls.Add(lab)


        mTbBezeichnung = New TextBox
        mTbBezeichnung.Size = tbsize
        mTbBezeichnung.Location = New Point(120, 35)
        Me.Controls.Add(mTbBezeichnung)

        mTbGewicht = New TextBox
        mTbGewicht.Size = tbsize
        mTbGewicht.Location = New Point(120, 60)
        Me.Controls.Add(mTbGewicht)
        lab = New Label
        ' Unit labels use AutoSize, so their width follows the text, which matters for the longer
        ' "kgf*cm*s^2".
        lab.Text = "kg"
        lab.AutoSize = True
        lab.Location = New Point(230, 60)
        Me.Controls.Add(lab)

        mTbMittex = New TextBox
        mTbMittex.Size = tbsize
        mTbMittex.Location = New Point(120, 85)
        Me.Controls.Add(mTbMittex)
        lab = New Label
        lab.Text = "cm"
        lab.AutoSize = True
        lab.Location = New Point(230, 85)
        Me.Controls.Add(lab)

        mTbMittey = New TextBox
        mTbMittey.Size = tbsize
        mTbMittey.Location = New Point(120, 110)
        Me.Controls.Add(mTbMittey)
        lab = New Label
        lab.Text = "cm"
        lab.AutoSize = True
        lab.Location = New Point(230, 110)
        Me.Controls.Add(lab)

        mTbMittez = New TextBox
        mTbMittez.Size = tbsize
        mTbMittez.Location = New Point(120, 135)
        Me.Controls.Add(mTbMittez)
        lab = New Label
        lab.Text = "cm"
        lab.AutoSize = True
        lab.Location = New Point(230, 135)
        Me.Controls.Add(lab)

        mTbMomentx = New TextBox
        mTbMomentx.Size = tbsize
        mTbMomentx.Location = New Point(120, 160)
        Me.Controls.Add(mTbMomentx)

        ' Masseträgheitsmoment Kg auf KgProCmProSQ umrechnen
        lab = New Label
        ' This unit matches the division by 980 in the selection handler.
        lab.Text = "kgf*cm*s^2"
        lab.AutoSize = True
        lab.Location = New Point(230, 160)
        Me.Controls.Add(lab)

        mTbMomenty = New TextBox
        mTbMomenty.Size = tbsize
        mTbMomenty.Location = New Point(120, 185)
        Me.Controls.Add(mTbMomenty)
        lab = New Label
        lab.Text = "kgf*cm*s^2"
        lab.AutoSize = True
        lab.Location = New Point(230, 185)
        Me.Controls.Add(lab)

        mTbMomentz = New TextBox
        mTbMomentz.Size = tbsize
        ' mTbMomentz gets its size and location here but is added to Controls only after the arm
        ' load controls. It still appears in the y=210 row, because placement comes from Location.
        mTbMomentz.Location = New Point(120, 210)
        lab = New Label
        lab.Text = "kgf*cm*s^2"
        lab.AutoSize = True
        lab.Location = New Point(230, 210)
        Me.Controls.Add(lab)

        ' Armload
        mTbArmload = New TextBox
        mTbArmload.Size = tbsize
        mTbArmload.Location = New Point(120, 250)
        ' The arm load does not depend on the selected payload and is set only once.
        Dim armload As Double = parseDouble(mMasterCountLimits.mMaxArmload)
        ' Formatting uses the current culture's decimal separator and always shows two decimals.
        ' For example, 7.5 is shown as "7.50".
        mTbArmload.Text = String.Format("{0:0.00}", armload)
        Me.Controls.Add(mTbArmload)
        lab = New Label
        lab.Text = "kg"
        lab.AutoSize = True
        lab.Location = New Point(230, 250)
        Me.Controls.Add(lab)

        ' This must stay before SelectedIndex is set, so the box is on the page when the handler
        ' first writes into it.
        Me.Controls.Add(mTbMomentz)

        ' Combo item i stands for mPayloadDatas(i). The label counts from 1.
        For i As Integer = 0 To mMasterCountLimits.mPayloadDatas.Count - 1
            ' The + is evaluated before &, so i=0 gives "Payload 1". Writing ("Payload " & i) + 1
            ' would not give this label.
            mCoBox.Items.Add("Payload " & i + 1)
        Next
        ' Setting the index raises SelectedIndexChanged, which fills the fields before the
        ' constructor returns, so all text boxes must already exist here. With no payloads nothing
        ' is selected and the fields stay empty.
        If mCoBox.Items.Count > 0 Then
            ' A payload value that fails to parse here shows its message box while the page is
            ' still being built.
            mCoBox.SelectedIndex = 0
        End If
    End Sub

    ''' <summary>
    ''' Each selection copies the chosen payload's stored strings into the boxes. The name is copied
    ''' as is, and the numbers are parsed and shown with two decimals.
    ''' </summary>
    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mCoBox.SelectedIndexChanged
        ' SelectedIndex is used directly as the list index.
        Dim pld As payloaddata = mMasterCountLimits.mPayloadDatas(mCoBox.SelectedIndex)
        ' The name is set outside the Try, so it is updated even when a numeric field fails to
        ' parse.
        mTbBezeichnung.Text = pld.mPBez
        ' A value that fails to parse shows its message. Boxes after the failing one keep their
        ' previous text.
        Try
            ' One variable is reused for every field. Only the three inertia values below are
            ' scaled; weight and offsets are shown as parsed.
            Dim kgproFact As Double = parseDouble(pld.mPGew)
            mTbGewicht.Text = String.Format("{0:0.00}", kgproFact)
            kgproFact = parseDouble(pld.mP_X)
            mTbMittex.Text = String.Format("{0:0.00}", kgproFact)
            kgproFact = parseDouble(pld.mP_Y)
            mTbMittey.Text = String.Format("{0:0.00}", kgproFact)
            kgproFact = parseDouble(pld.mP_Z)
            mTbMittez.Text = String.Format("{0:0.00}", kgproFact)
            ' 980 is taken as g in cm/s², which turns the stored inertia into the kgf*cm*s^2 shown
            ' in the label. For example, 4900 is shown as 4.90... rather, 4900 / 980 = 5.00.
            kgproFact = parseDouble(pld.mPIX) / 980
            mTbMomentx.Text = String.Format("{0:0.00}", kgproFact)
            kgproFact = parseDouble(pld.mPIY) / 980
            mTbMomenty.Text = String.Format("{0:0.00}", kgproFact)
            kgproFact = parseDouble(pld.mPIZ) / 980
            mTbMomentz.Text = String.Format("{0:0.00}", kgproFact)
        Catch ex As Exception
            ' MsgBox is modal, so the handler waits here until the message is dismissed.
            MsgBox(ex.Message)
        End Try

    End Sub
End Class
