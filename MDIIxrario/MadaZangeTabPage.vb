''' <summary>
''' Shows one tab that loads a configuration file from an unzipped folder into a
''' MadaZangePropertyClass and displays two of its lists, mIbusZangeDatas and mZangeDatas, in two
''' side-by-side group boxes. Each list gets a combo box numbered from 1, one item per entry.
''' Selecting an item stores that number in mIbsZangeNo or mZangeNo and calls updateControls, which
''' refills both groups from the stored numbers, whichever combo changed. The constructor must
''' create every text box before it sets the initial selections, because setting SelectedItem raises
''' the change event that writes into them.
''' </summary>
Public Class MadaZangeTabPage
    Inherits TabPage

    Public mZangePropertyClass As MadaZangePropertyClass
    Private mZangeNo As Integer = 1
    Private mIbsZangeNo As Integer = 1
    Private mZangeFileName As String

    Private mTypTb As MyTextBox
    Private mAAufTb As MyTextBox
    Private mAZuTb As MyTextBox
    Private mANameAufTb As MyTextBox
    Private mANameKlem1Tb As MyTextBox
    Private mANameZuTb As MyTextBox
    Private mANameKlem2Tb As MyTextBox
    Private mEAufTb As MyTextBox
    Private mEZuTb As MyTextBox
    Private mENameAufTb As MyTextBox
    Private mENameKlem1Tb As MyTextBox
    Private mENameZuTb As MyTextBox
    Private mENameKlem2Tb As MyTextBox
    Private mIbsSegmentTb As MyTextBox
    Private mIbsTeilnehmerTb As MyTextBox
    Private mIbsModeTb As MyTextBox
    Private mIbsNameTb As MyTextBox

    Friend WithEvents CoZangeNo As System.Windows.Forms.ComboBox
    Friend WithEvents CoIbsZangeNo As System.Windows.Forms.ComboBox

    Public Sub New(ByVal unzippedFolder As String)
        Text = "Zange"
        mZangeFileName = unzippedFolder + "\KRC\R1\System\$config.dat"
        mZangePropertyClass = New MadaZangePropertyClass(mZangeFileName)

        'IBS-Zange
        Dim ibsZangeLabel As New Label
        ibsZangeLabel.Text = "Ibus Zange"
        ibsZangeLabel.ForeColor = Color.Black
        ibsZangeLabel.AutoSize = True
        ibsZangeLabel.Location = New Point(10, 16)
        Controls.Add(ibsZangeLabel)

        Controls.Add(CoIbsZangeNo)
        CoIbsZangeNo = New ComboBox
        CoIbsZangeNo.Size = New Size(40, 16)
        CoIbsZangeNo.Location = New Point(100, 8)

        For i As Integer = 0 To mZangePropertyClass.mIbusZangeDatas.Count - 1
            CoIbsZangeNo.Items.Add(i + 1)
        Next
        Controls.Add(CoIbsZangeNo)

        Dim mGBIbsZange As New GroupBox
        mGBIbsZange.Text = MyLocals.MZTPIZange
        mGBIbsZange.Location = New Point(10, 40)
        mGBIbsZange.Size = New Size(220, 150)
        Controls.Add(mGBIbsZange)

        Dim IbsSegmentLabel As New Label
        IbsSegmentLabel.Text = MyLocals.MZTPSegment
        IbsSegmentLabel.ForeColor = Color.Black
        IbsSegmentLabel.AutoSize = True
        IbsSegmentLabel.Location = New Point(10, 15)
        mGBIbsZange.Controls.Add(IbsSegmentLabel)

        mIbsSegmentTb = New MyTextBox
        mIbsSegmentTb.Location = New Point(80, 15)
        mIbsSegmentTb.Size = New Size(40, 16)
        mGBIbsZange.Controls.Add(mIbsSegmentTb)

        Dim IbsTeilnehmerLabel As New Label
        IbsTeilnehmerLabel.Text = MyLocals.MZTPTeiln
        IbsTeilnehmerLabel.ForeColor = Color.Black
        IbsTeilnehmerLabel.AutoSize = True
        IbsTeilnehmerLabel.Location = New Point(10, 40)
        mGBIbsZange.Controls.Add(IbsTeilnehmerLabel)

        mIbsTeilnehmerTb = New MyTextBox
        mIbsTeilnehmerTb.Location = New Point(80, 40)
        mIbsTeilnehmerTb.Size = New Size(40, 16)
        mGBIbsZange.Controls.Add(mIbsTeilnehmerTb)


        Dim IbsModeLabel As New Label
        IbsModeLabel.ForeColor = Color.Black
        IbsModeLabel.Text = "IBS-Mode"
        IbsModeLabel.AutoSize = True
        IbsModeLabel.Location = New Point(10, 65)
        mGBIbsZange.Controls.Add(IbsModeLabel)

        mIbsModeTb = New MyTextBox
        mIbsModeTb.Location = New Point(80, 65)
        mIbsModeTb.Size = New Size(80, 16)
        mGBIbsZange.Controls.Add(mIbsModeTb)

        Dim IbsNameLabel As New Label
        IbsNameLabel.Text = "Name"
        IbsNameLabel.ForeColor = Color.Black
        IbsNameLabel.AutoSize = True
        IbsNameLabel.Location = New Point(10, 90)
        mGBIbsZange.Controls.Add(IbsNameLabel)

        mIbsNameTb = New MyTextBox
        mIbsNameTb.Location = New Point(10, 115)
        mIbsNameTb.Size = New Size(200, 16)
        mGBIbsZange.Controls.Add(mIbsNameTb)

        'Zange
        Dim label1 As New Label
        label1.Text = MyLocals.MZTPZange
        label1.ForeColor = Color.Black
        label1.AutoSize = True
        label1.Location = New Point(250, 16)
        Controls.Add(label1)

        CoZangeNo = New ComboBox
        CoZangeNo.Size = New Size(40, 16)
        CoZangeNo.Location = New Point(340, 8)
        For i As Integer = 0 To mZangePropertyClass.mZangeDatas.Count - 1
            CoZangeNo.Items.Add(i + 1)
        Next

        Controls.Add(CoZangeNo)

        Dim mGBZange As New GroupBox
        mGBZange.Text = MyLocals.MZTPZange
        mGBZange.Location = New Point(250, 40)
        mGBZange.Size = New Size(210, 260)
        Controls.Add(mGBZange)

        Dim loc1 As New Label
        loc1.Text = "Typ"
        loc1.ForeColor = Color.Black
        loc1.Location = New Drawing.Size(90, 15)
        loc1.AutoSize = True
        mGBZange.Controls.Add(loc1)

        mTypTb = New MyTextBox
        mTypTb.Location = New Point(140, 15)
        mTypTb.Size = New Size(40, 16)
        mGBZange.Controls.Add(mTypTb)

        mAAufTb = New MyTextBox
        mAAufTb.Location = New Point(10, 40)
        mAAufTb.Size = New Size(40, 16)
        mGBZange.Controls.Add(mAAufTb)

        mANameAufTb = New MyTextBox
        mANameAufTb.Location = New Point(60, 40)
        mANameAufTb.Size = New Size(120, 16)
        mGBZange.Controls.Add(mANameAufTb)

        Dim loc3 As New Label
        loc3.Text = MyLocals.MBTPOut
        loc3.ForeColor = Color.Black
        loc3.Location = New Point(10, 65)
        loc3.AutoSize = True
        mGBZange.Controls.Add(loc3)

        mANameKlem1Tb = New MyTextBox
        mANameKlem1Tb.Location = New Point(60, 65)
        mANameKlem1Tb.Size = New Size(120, 16)
        mGBZange.Controls.Add(mANameKlem1Tb)

        mAZuTb = New MyTextBox
        mAZuTb.Location = New Point(10, 90)
        mAZuTb.Size = New Size(40, 16)
        mGBZange.Controls.Add(mAZuTb)

        mANameZuTb = New MyTextBox
        mANameZuTb.Location = New Point(60, 90)
        mANameZuTb.Size = New Size(120, 16)
        mGBZange.Controls.Add(mANameZuTb)

        mANameKlem2Tb = New MyTextBox
        mANameKlem2Tb.Location = New Point(60, 115)
        mANameKlem2Tb.Size = New Size(120, 16)
        mGBZange.Controls.Add(mANameKlem2Tb)

        mEAufTb = New MyTextBox
        mEAufTb.Location = New Point(10, 145)
        mEAufTb.Size = New Size(40, 16)
        mGBZange.Controls.Add(mEAufTb)

        mENameAufTb = New MyTextBox
        mENameAufTb.Location = New Point(60, 145)
        mENameAufTb.Size = New Size(120, 16)
        mGBZange.Controls.Add(mENameAufTb)

        Dim loc2 As New Label
        loc2.Text = MyLocals.MBTPIn
        loc2.ForeColor = Color.Black
        loc2.Location = New Point(10, 170)
        loc2.AutoSize = True
        mGBZange.Controls.Add(loc2)

        mENameKlem1Tb = New MyTextBox
        mENameKlem1Tb.Location = New Point(60, 170)
        mENameKlem1Tb.Size = New Size(120, 16)
        mGBZange.Controls.Add(mENameKlem1Tb)

        mEZuTb = New MyTextBox
        mEZuTb.Location = New Point(10, 195)
        mEZuTb.Size = New Size(40, 16)
        mGBZange.Controls.Add(mEZuTb)

        mENameZuTb = New MyTextBox
        mENameZuTb.Location = New Point(60, 195)
        mENameZuTb.Size = New Size(120, 16)
        mGBZange.Controls.Add(mENameZuTb)

        mENameKlem2Tb = New MyTextBox
        mENameKlem2Tb.Location = New Point(60, 220)
        mENameKlem2Tb.Size = New Size(120, 16)
        mGBZange.Controls.Add(mENameKlem2Tb)


        CoZangeNo.SelectedItem = CoZangeNo.Items.Item(0)
        CoIbsZangeNo.SelectedItem = CoZangeNo.Items.Item(0)

    End Sub

    Private Sub CoIbsZangeNo_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CoIbsZangeNo.SelectedIndexChanged
        mIbsZangeNo = CoIbsZangeNo.SelectedItem
        updateControls()
    End Sub

    Private Sub CoZangeNo_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CoZangeNo.SelectedIndexChanged
        mZangeNo = CoZangeNo.SelectedItem
        updateControls()
    End Sub
    Private Sub updateControls()
        With mZangePropertyClass
            mTypTb.Text = .mZangeDatas(mZangeNo - 1)(0)
            mAAufTb.Text = .mZangeDatas(mZangeNo - 1)(1)
            mAZuTb.Text = .mZangeDatas(mZangeNo - 1)(2)
            mANameAufTb.Text = .mZangeDatas(mZangeNo - 1)(5)
            mANameKlem1Tb.Text = .mZangeDatas(mZangeNo - 1)(6)
            mANameZuTb.Text = .mZangeDatas(mZangeNo - 1)(7)
            mANameKlem2Tb.Text = .mZangeDatas(mZangeNo - 1)(8)

            mEAufTb.Text = .mZangeDatas(mZangeNo - 1)(3)
            mEZuTb.Text = .mZangeDatas(mZangeNo - 1)(4)
            mENameAufTb.Text = .mZangeDatas(mZangeNo - 1)(5)
            mENameKlem1Tb.Text = .mZangeDatas(mZangeNo - 1)(9)
            mENameZuTb.Text = .mZangeDatas(mZangeNo - 1)(7)
            mENameKlem2Tb.Text = .mZangeDatas(mZangeNo - 1)(10)

            mIbsSegmentTb.Text = .mIbusZangeDatas(mIbsZangeNo - 1)(0)
            mIbsTeilnehmerTb.Text = .mIbusZangeDatas(mIbsZangeNo - 1)(1)
            mIbsModeTb.Text = .mIbusZangeDatas(mIbsZangeNo - 1)(2)
            mIbsNameTb.Text = .mIbusZangeDatas(mIbsZangeNo - 1)(3)
        End With
   End Sub
End Class
