''' <summary>
''' Builds a read-only tab page for an unpacked archive folder. The constructor stores the main form
''' and the folder path, then fills a Roboter box from MadaClassF with the name, type, E-number and
''' axis group list, while the version comes from the main form. Below that, a nested TabControl
''' receives a MadaMasterCountF, a MadaLoadPageF and a MadaToolPageF page, each built from the same
''' folder path. If a controller file is missing, the FileStream calls in MadaClassF throw out of
''' this constructor.
''' </summary>
Public Class MadaTabPageF
    Inherits BaseTabPage

    Public mTBRoboter As MyTextBox
    Public mTBTyp As MyTextBox
    Public mTBVersion As MyTextBox
    Public mTBRoboterSN As MyTextBox
    Private mTBRobType As MyTextBox
    Private mMadaClassF As MadaClassF

    Public Sub New(ByVal aMainForm As MainFormExt, ByVal archivPath As String)

        MyBase.New()
        mMainForm = aMainForm
        mFileName = archivPath

        ' This must follow the mFileName assignment, since MadaClassF reads all its files from
        ' that folder.
        mMadaClassF = New MadaClassF(mFileName)

        '  Roboter Box 
        Dim RobotSN_box As New GroupBox
        Dim lab As New Label


        RobotSN_box.Text = "Roboter"
        RobotSN_box.Size = New Size(500, 190)
        RobotSN_box.Location = New Point(5, 5)
        Me.Controls.Add(RobotSN_box)

        ' Linie 1 Roboter
        Dim normsize As New Size(400, 16)
        lab.Text = "Roboter"
        lab.ForeColor = Color.Black
        lab.Size = New Size(65, 16)
        lab.Location = New Point(5, 20)
        RobotSN_box.Controls.Add(lab)

        mTBRoboter = New MyTextBox
        mTBRoboter.Text = mMadaClassF.getRobName()
        mTBRoboter.Size = normsize
        mTBRoboter.Location = New Point(70, 20)
        ' The text boxes are disabled, so the values can be read but not edited.
        mTBRoboter.Enabled = False
        RobotSN_box.Controls.Add(mTBRoboter)

        ' Linie 2
        lab = New Label
        lab.Text = "Robotertyp"
        lab.ForeColor = Color.Black
        lab.Size = New Size(65, 16)
        lab.Location = New Point(5, 45)
        RobotSN_box.Controls.Add(lab)

        mTBTyp = New MyTextBox
        mTBTyp.Size = normsize
        mTBTyp.Location = New Point(70, 45)
        mTBTyp.Enabled = False
        mTBTyp.Text = mMadaClassF.getRobType()
        RobotSN_box.Controls.Add(mTBTyp)

        ' Linie 3
        lab = New Label
        lab.Text = "Version"
        lab.ForeColor = Color.Black
        lab.Size = New Size(65, 16)
        lab.Location = New Point(5, 70)
        RobotSN_box.Controls.Add(lab)

        Dim tb As New TextBox
        tb.Size = normsize
        tb.Location = New Point(70, 70)
        tb.Enabled = False
        tb.Text = mMainForm.mFanucVersion
        RobotSN_box.Controls.Add(tb)

        ' Linie 4 E-Nummer
        Dim fanucEnum As String = mMadaClassF.getAppAndEnum

        lab = New Label
        lab.Text = "E-Nummer"
        lab.ForeColor = Color.Black
        lab.Size = New Size(65, 16)
        lab.Location = New Point(5, 95)
        RobotSN_box.Controls.Add(lab)

        Dim tb1 As New TextBox
        tb1.Size = normsize
        tb1.Location = New Point(70, 95)
        tb1.Enabled = False
        tb1.Text = fanucEnum
        RobotSN_box.Controls.Add(tb1)

        ' Achsen-Gruppen
        lab = New Label
        lab.Text = "Gruppen"
        lab.ForeColor = Color.Black
        lab.Size = New Size(65, 16)
        lab.Location = New Point(5, 120)
        RobotSN_box.Controls.Add(lab)
        Dim Achsliste = New ListBox
        Achsliste.Size = New Size(400, 60)
        Achsliste.Location = New Point(70, 120)

        RobotSN_box.Controls.Add(Achsliste)

        ' Each entry comes from one NUM_AXES line found in SYMOTN.VA, in file order.
        Dim Gruppenliste As List(Of String) = mMadaClassF.getFanucAnzAchsen
        For Each Gruppe As String In Gruppenliste

            Achsliste.Items.Add(Gruppe)

        Next Gruppe

        ' TabControl
        Dim tc1 As New TabControl

        tc1.Size = New Size(500, 500)
        tc1.Location = New Point(5, 200)
        Me.Controls.Add(tc1)

        ' Mastervalues and limits
        Dim mastercount_p As New MadaMasterCountF(mFileName)
        tc1.TabPages.Add(mastercount_p)


        Dim royncontrol_p As New MadaLoadPageF(mFileName)
        tc1.TabPages.Add(royncontrol_p)

        Dim toolpage As New MadaToolPageF(mFileName)
        tc1.TabPages.Add(toolpage)


    End Sub

    ''' <summary>
    ''' Left empty, so font changes passed to this page have no effect.
    ''' </summary>
    Public Overrides Sub setFont(ByVal aFont As System.Drawing.Font)

    End Sub


    ''' <summary>
    ''' Always reports noteditable, whatever the archive contains.
    ''' </summary>
    Public Overrides Function getFileType() As FileTypes
        Return FileTypes.noteditable
    End Function


End Class
