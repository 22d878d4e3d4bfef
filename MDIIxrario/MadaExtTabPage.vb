''' <summary>
''' Builds a tab page titled "Ext" that shows the values loaded by a MadaExtPropertyClass as
''' labelled text boxes. The constructor creates the property object from the given folder path
''' first, because every box takes its starting text from one of that object's members. The boxes
''' sit in two group boxes side by side, an input group on the left and an output group on the
''' right, one row per value, each row an auto-sized label at x 10 and a 60 x 16 box at x 100. The
''' text is copied in once during construction, and nothing in this class writes edited text back
''' into the property object.
''' </summary>
Public Class MadaExtTabPage : Inherits TabPage
    ''' <summary>
    ''' Each field holds a box created in the constructor; a field reassigned to a later box leaves
    ''' the earlier box reachable only through the group box that contains it.
    ''' </summary>
    Private TBAntein As MyTextBox, TBSrb As MyTextBox, TBPType As MyTextBox, TBPFbit As MyTextBox
    Private TBPLen As MyTextBox, TBRFbit As MyTextBox, TBPOld As MyTextBox, TBBereit As MyTextBox
    Private TBPrMode As MyTextBox, TBSsMode As MyTextBox, TBActConf As MyTextBox, TBRk100 As MyTextBox
    Private TBWproz As MyTextBox, TBWslaw As MyTextBox, TBLpkt As MyTextBox, TBPf0 As MyTextBox
    Private TBSak As MyTextBox, TBInotAus As MyTextBox, TBExtStart As MyTextBox, TBIoActConf As MyTextBox
    Private TBMoveEnable As MyTextBox, TBDrivesOn As MyTextBox, TBDrivesOff As MyTextBox, TBIoAct As MyTextBox
    Private TBConfMess As MyTextBox

    ''' <summary>
    ''' Public so the owner of the tab can reach the loaded values; it is assigned in the
    ''' constructor before any box reads from it.
    ''' </summary>
    Public mExtPropertyClass As MadaExtPropertyClass
    ''' <summary>
    ''' The folder path goes unchanged to the MadaExtPropertyClass constructor; no checking of it
    ''' happens here.
    ''' </summary>
    Public Sub New(ByVal unzippedFolder As String)
        ' gSpacer is the y offset of the current row inside the input group; it grows by 25 after
        ' each row, so the ten input rows land at 20, 45, 70 and so on up to 245.
        Dim gSpacer As Integer = 20
        Me.Text = "Ext"
        ' Created before any control so that each box below can read its starting value from it.
        mExtPropertyClass = New MadaExtPropertyClass(unzippedFolder)

        Dim groupBox1 As New GroupBox()
        groupBox1.Text = MyLocals.METPInput
        groupBox1.Location = New System.Drawing.Point(10, 20)
        ' A 220-pixel width fits the label column plus a box running from x 100 to 160; a
        ' 350-pixel height fits the output group's thirteen rows, the last at y 320.
        groupBox1.Size = New System.Drawing.Size(220, 350)
        Me.Controls.Add(groupBox1)

        Dim label1 As New Label()
        label1.Text = "ANTEIN"
        label1.ForeColor = Color.Black
        label1.Location = New Point(10, gSpacer)
        label1.AutoSize = True
        groupBox1.Controls.Add(label1)

        ' Every row repeats this pattern: the label and box share one y, so label text wider than
        ' about 90 px would run under its box.
        TBAntein = New MyTextBox
        TBAntein.Location = New Point(100, gSpacer)
        TBAntein.Size = New Size(60, 16)
        TBAntein.Text = mExtPropertyClass.ANTEIN
        groupBox1.Controls.Add(TBAntein)
        ' Step to the next row; any row inserted in this group must also advance gSpacer, or it
        ' will sit on top of the row after it.
        gSpacer += 25

        label1 = New Label()
        label1.Text = "ANTAUS"
        label1.ForeColor = Color.Black
        label1.Location = New Point(10, gSpacer)
        label1.AutoSize = True
        groupBox1.Controls.Add(label1)

        ' The ANTAUS box is stored in the same field as the ANTEIN box; the ANTEIN box stays on
        ' the form because groupBox1 still holds it, but from here the field refers to the ANTAUS
        ' box.
        TBAntein = New MyTextBox
        TBAntein.Location = New Point(100, gSpacer)
        TBAntein.Size = New Size(60, 16)
        TBAntein.Text = mExtPropertyClass.ANTAUS
        groupBox1.Controls.Add(TBAntein)
        gSpacer += 25

        label1 = New Label()
        label1.Text = "SRB"
        label1.ForeColor = Color.Black
        label1.Location = New Point(10, gSpacer)
        label1.AutoSize = True
        groupBox1.Controls.Add(label1)

        TBSrb = New MyTextBox
        TBSrb.Location = New Point(100, gSpacer)
        TBSrb.Size = New Size(60, 16)
        TBSrb.Text = mExtPropertyClass.SRB
        groupBox1.Controls.Add(TBSrb)
        gSpacer += 25

        label1 = New Label()
        label1.Text = "P_TYPE"
        label1.ForeColor = Color.Black
        label1.Location = New Point(10, gSpacer)
        label1.AutoSize = True
        groupBox1.Controls.Add(label1)

        TBPType = New MyTextBox
        TBPType.Location = New Point(100, gSpacer)
        TBPType.Size = New Size(60, 16)
        TBPType.Text = mExtPropertyClass.P_TYPE
        groupBox1.Controls.Add(TBPType)
        gSpacer += 25

        label1 = New Label()
        label1.Text = "P_FBIT"
        label1.ForeColor = Color.Black
        label1.Location = New Point(10, gSpacer)
        label1.AutoSize = True
        groupBox1.Controls.Add(label1)

        TBPFbit = New MyTextBox
        TBPFbit.Location = New Point(100, gSpacer)
        TBPFbit.Size = New Size(60, 16)
        TBPFbit.Text = mExtPropertyClass.P_FBIT
        groupBox1.Controls.Add(TBPFbit)
        gSpacer += 25

        label1 = New Label()
        label1.Text = "P_LEN"
        label1.ForeColor = Color.Black
        label1.Location = New Point(10, gSpacer)
        label1.AutoSize = True
        groupBox1.Controls.Add(label1)

        TBPLen = New MyTextBox
        TBPLen.Location = New Point(100, gSpacer)
        TBPLen.Size = New Size(60, 16)
        TBPLen.Text = mExtPropertyClass.P_LEN
        groupBox1.Controls.Add(TBPLen)
        gSpacer += 25

        label1 = New Label()
        label1.Text = "EXT_START"
        label1.ForeColor = Color.Black
        label1.Location = New Point(10, gSpacer)
        label1.AutoSize = True
        groupBox1.Controls.Add(label1)

        TBExtStart = New MyTextBox
        TBExtStart.Location = New Point(100, gSpacer)
        TBExtStart.Size = New Size(60, 16)
        ' The label reads EXT_START while the value comes from EXTSTART; labels and property names
        ' are paired by hand in each row, not derived from each other.
        TBExtStart.Text = mExtPropertyClass.EXTSTART
        groupBox1.Controls.Add(TBExtStart)
        gSpacer += 25

        label1 = New Label()
        label1.Text = "MOVE_ENABLE"
        label1.ForeColor = Color.Black
        label1.Location = New Point(10, gSpacer)
        label1.AutoSize = True
        groupBox1.Controls.Add(label1)

        ' As with ANTAUS, the MOVE_ENABLE box is stored in TBPLen, so the field now refers to this
        ' box while the P_LEN box remains in groupBox1.
        TBPLen = New MyTextBox
        TBPLen.Location = New Point(100, gSpacer)
        TBPLen.Size = New Size(60, 16)
        TBPLen.Text = mExtPropertyClass.MOVEENABLE
        groupBox1.Controls.Add(TBPLen)
        gSpacer += 25

        label1 = New Label()
        label1.Text = "IO_AKTIV"
        label1.ForeColor = Color.Black
        label1.Location = New Point(10, gSpacer)
        label1.AutoSize = True
        groupBox1.Controls.Add(label1)

        TBIoAct = New MyTextBox
        TBIoAct.Location = New Point(100, gSpacer)
        TBIoAct.Size = New Size(60, 16)
        TBIoAct.Text = mExtPropertyClass.IOAKTIV
        groupBox1.Controls.Add(TBIoAct)
        gSpacer += 25

        label1 = New Label()
        label1.Text = "CONF_MESS"
        label1.ForeColor = Color.Black
        label1.Location = New Point(10, gSpacer)
        label1.AutoSize = True
        groupBox1.Controls.Add(label1)

        TBConfMess = New MyTextBox
        TBConfMess.Location = New Point(100, gSpacer)
        TBConfMess.Size = New Size(60, 16)
        ' CONF_MESS shows EXTQUITT; no gSpacer step follows because this is the last input row, at
        ' y 245.
        TBConfMess.Text = mExtPropertyClass.EXTQUITT
        groupBox1.Controls.Add(TBConfMess)

        ' groupBox2
        Dim groupBox2 As New GroupBox()
        groupBox2.Text = MyLocals.METPOutput
        ' x 250 leaves a 20 px gap after the input group, which spans x 10 to 230.
        groupBox2.Location = New System.Drawing.Point(250, 20)
        groupBox2.Size = New System.Drawing.Size(220, 350)
        Me.Controls.Add(groupBox2)

        ' Reset to the top for the output group; from here each row is placed at gSpacer plus a
        ' fixed multiple of 25 instead of stepping gSpacer, so gSpacer stays 20 for the rest of
        ' the constructor.
        gSpacer = 20
        label1 = New Label()
        label1.Text = "R_FBIT"
        label1.ForeColor = Color.Black
        label1.Location = New Point(10, gSpacer)
        label1.AutoSize = True
        groupBox2.Controls.Add(label1)

        TBRFbit = New MyTextBox
        TBRFbit.Location = New Point(100, gSpacer)
        TBRFbit.Size = New Size(60, 16)
        TBRFbit.Text = mExtPropertyClass.R_FBIT
        groupBox2.Controls.Add(TBRFbit)

        label1 = New Label()
        label1.Text = "P_OLD"
        label1.ForeColor = Color.Black
        ' The label sits at 20 + 25 = 45, one row below R_FBIT.
        label1.Location = New Point(10, gSpacer + 25)
        label1.AutoSize = True
        groupBox2.Controls.Add(label1)

        TBPOld = New MyTextBox
        ' The fixed 45 equals gSpacer + 25 only while gSpacer is 20; changing the reset value
        ' above moves the P_OLD label but not this box.
        TBPOld.Location = New Point(100, 45)
        TBPOld.Size = New Size(60, 16)
        TBPOld.Text = mExtPropertyClass.P_OLD
        groupBox2.Controls.Add(TBPOld)

        label1 = New Label()
        label1.Text = "BEREIT"
        label1.ForeColor = Color.Black
        label1.Location = New Point(10, gSpacer + 50)
        label1.AutoSize = True
        groupBox2.Controls.Add(label1)

        TBBereit = New MyTextBox
        TBBereit.Location = New Point(100, gSpacer + 50)
        TBBereit.Size = New Size(60, 16)
        TBBereit.Text = mExtPropertyClass.BEREIT
        groupBox2.Controls.Add(TBBereit)

        label1 = New Label()
        ' Labels RK23, RK8 and RK9 show PrMode, SSMode and ActConf; here the label text and the
        ' property name differ, so the property read is the only link to what each box holds.
        label1.Text = "RK23"
        label1.ForeColor = Color.Black
        label1.Location = New Point(10, gSpacer + 75)
        label1.AutoSize = True
        groupBox2.Controls.Add(label1)

        TBPrMode = New MyTextBox
        TBPrMode.Location = New Point(100, gSpacer + 75)
        TBPrMode.Size = New Size(60, 16)
        TBPrMode.Text = mExtPropertyClass.PrMode
        groupBox2.Controls.Add(TBPrMode)


        label1 = New Label()
        label1.Text = "RK8"
        label1.ForeColor = Color.Black
        label1.Location = New Point(10, gSpacer + 100)
        label1.AutoSize = True
        groupBox2.Controls.Add(label1)

        TBSsMode = New MyTextBox
        TBSsMode.Location = New Point(100, gSpacer + 100)
        TBSsMode.Size = New Size(60, 16)
        TBSsMode.Text = mExtPropertyClass.SSMode
        groupBox2.Controls.Add(TBSsMode)

        label1 = New Label()
        label1.ForeColor = Color.Black
        label1.Text = "RK9"
        label1.Location = New Point(10, gSpacer + 125)
        label1.AutoSize = True
        groupBox2.Controls.Add(label1)

        TBActConf = New MyTextBox
        TBActConf.Location = New Point(100, gSpacer + 125)
        TBActConf.Size = New Size(60, 16)
        TBActConf.Text = mExtPropertyClass.ActConf
        groupBox2.Controls.Add(TBActConf)

        label1 = New Label()
        label1.Text = "RK100"
        label1.ForeColor = Color.Black
        label1.Location = New Point(10, gSpacer + 150)
        label1.AutoSize = True
        groupBox2.Controls.Add(label1)

        TBRk100 = New MyTextBox
        ' Row offsets count up by 25 per row: RK100 is the seventh output row, at 20 + 150 = 170.
        TBRk100.Location = New Point(100, gSpacer + 150)
        TBRk100.Size = New Size(60, 16)
        TBRk100.Text = mExtPropertyClass.RK100
        groupBox2.Controls.Add(TBRk100)

        label1 = New Label()
        label1.Text = "WPROZ"
        label1.ForeColor = Color.Black
        label1.Location = New Point(10, gSpacer + 175)
        label1.AutoSize = True
        groupBox2.Controls.Add(label1)

        TBWproz = New MyTextBox
        TBWproz.Location = New Point(100, gSpacer + 175)
        TBWproz.Size = New Size(60, 16)
        TBWproz.Text = mExtPropertyClass.WPROZ
        groupBox2.Controls.Add(TBWproz)

        label1 = New Label()
        ' The label reads WSLAV, matching the property read below, while the field is named
        ' TBWslaw.
        label1.Text = "WSLAV"
        label1.ForeColor = Color.Black
        label1.Location = New Point(10, gSpacer + 200)
        label1.AutoSize = True
        groupBox2.Controls.Add(label1)

        TBWslaw = New MyTextBox
        TBWslaw.Location = New Point(100, gSpacer + 200)
        TBWslaw.Size = New Size(60, 16)
        TBWslaw.Text = mExtPropertyClass.WSLAV
        groupBox2.Controls.Add(TBWslaw)

        label1 = New Label()
        label1.Text = "LPKT"
        label1.ForeColor = Color.Black
        label1.Location = New Point(10, gSpacer + 225)
        label1.AutoSize = True
        groupBox2.Controls.Add(label1)

        TBLpkt = New MyTextBox
        TBLpkt.Location = New Point(100, gSpacer + 225)
        TBLpkt.Size = New Size(60, 16)
        TBLpkt.Text = mExtPropertyClass.LPKT
        groupBox2.Controls.Add(TBLpkt)

        label1 = New Label()
        label1.Text = "PF0"
        label1.ForeColor = Color.Black
        label1.Location = New Point(10, gSpacer + 250)
        label1.AutoSize = True
        groupBox2.Controls.Add(label1)

        TBPf0 = New MyTextBox
        TBPf0.Location = New Point(100, gSpacer + 250)
        TBPf0.Size = New Size(60, 16)
        TBPf0.Text = mExtPropertyClass.PF0
        groupBox2.Controls.Add(TBPf0)

        label1 = New Label()
        label1.Text = "SAK"
        label1.ForeColor = Color.Black
        label1.Location = New Point(10, gSpacer + 275)
        label1.AutoSize = True
        groupBox2.Controls.Add(label1)

        TBSak = New MyTextBox
        TBSak.Location = New Point(100, gSpacer + 275)
        TBSak.Size = New Size(60, 16)
        TBSak.Text = mExtPropertyClass.SAK
        groupBox2.Controls.Add(TBSak)

        label1 = New Label()
        label1.Text = "INotAus"
        label1.ForeColor = Color.Black
        ' Last output row: 20 + 300 = 320, and with the 16 px box it ends at 336, inside the 350
        ' px group; another row at 345 would extend past the group's height.
        label1.Location = New Point(10, gSpacer + 300)
        label1.AutoSize = True
        groupBox2.Controls.Add(label1)

        TBInotAus = New MyTextBox
        TBInotAus.Location = New Point(100, gSpacer + 300)
        TBInotAus.Size = New Size(60, 16)
        TBInotAus.Text = mExtPropertyClass.INotAus
        groupBox2.Controls.Add(TBInotAus)

    End Sub

End Class
