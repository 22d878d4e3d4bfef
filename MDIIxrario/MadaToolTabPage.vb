''' <summary>
''' Builds a tab page that shows one tool's data at a time. The constructor loads the tool list
''' through MadaToolPropertyClass and fills a combo box with each tool's number. It then lays out
''' text boxes for the name, the TCP X/Y/Z/A/B/C values, the load X/Y/Z/A/B/C values and the Last,
''' LastX, LastY and LastZ values. Choosing a combo entry raises SelectedIndexChanged, which calls
''' updateControls to copy the matching list entry into the boxes. The combo items and mToolDatas
''' share one order, so the selected index is used directly as the list index.
''' </summary>
Public Class MadaToolTabPage
    Inherits TabPage
    ''' <summary>
    ''' Public, so other code can reach the property object built from the unzipped folder; it is
    ''' created once in the constructor.
    ''' </summary>
    Public mToolPropertyClass As MadaToolPropertyClass
    ''' <summary>
    ''' The constructor replaces this empty list with the result of skipEmptyTools. Its order must
    ''' stay in step with ComboBox1.Items, because updateControls indexes it with SelectedIndex.
    ''' </summary>
    Dim mToolDatas As New List(Of MadaToolPropertyClass.ToolData)

    ''' <summary>
    ''' Each value text box is only written by updateControls; the code here never reads any of them
    ''' back.
    ''' </summary>
    Dim TBName As MyTextBox
    Dim TBTcpX As MyTextBox
    Dim TBTcpY As MyTextBox
    Dim TBTcpZ As MyTextBox
    Dim TBTcpA As MyTextBox
    Dim TBTcpB As MyTextBox
    Dim TBTcpC As MyTextBox
    Dim TBLoadX As MyTextBox
    Dim TBLoadY As MyTextBox
    Dim TBLoadZ As MyTextBox
    Dim TBLoadA As MyTextBox
    Dim TBLoadB As MyTextBox
    Dim TBLoadC As MyTextBox
    Dim TBLast As MyTextBox
    Dim TBLastX As MyTextBox
    Dim TBLastY As MyTextBox
    Dim TBLastZ As MyTextBox

    ''' <summary>
    ''' Declared WithEvents, so the Handles clause on ComboBox1_SelectedIndexChanged attaches as
    ''' soon as the constructor assigns a new ComboBox.
    ''' </summary>
    Friend WithEvents ComboBox1 As Windows.Forms.ComboBox
    Sub New(ByVal unzippedFolder As String)
        MyBase.new()
        Me.Text = "Tool"

        ' Reads the tool data from the unzipped folder and keeps only what skipEmptyTools returns,
        ' so the picker lists just those tools.
        mToolPropertyClass = New MadaToolPropertyClass(unzippedFolder)
        mToolDatas = mToolPropertyClass.skipEmptyTools()

        Dim lb As Label
        lb = New Label
        lb.Text = MTTPTool
        lb.ForeColor = Color.Black
        lb.AutoSize = True
        lb.Location = New Point(10, 15)
        Me.Controls.Add(lb)

        ComboBox1 = New Windows.Forms.ComboBox
        ComboBox1.Size = New Size(40, 16)
        ComboBox1.Location = New Point(80, 15)
        ' Items are added in list order, so item i holds the tool number of mToolDatas(i), which
        ' is the one-to-one mapping updateControls depends on.
        For i = 0 To mToolDatas.Count - 1
            ComboBox1.Items.Add(mToolDatas.Item(i).mToolNo)
        Next
        Me.Controls.Add(ComboBox1)

        lb = New Label
        lb.Text = "Name"
        lb.ForeColor = Color.Black
        lb.Location = New Point(160, 15)
        lb.AutoSize = True
        Me.Controls.Add(lb)

        TBName = New MyTextBox
        TBName.Location = New Point(200, 15)
        TBName.Size = New Size(180, 16)
        Me.Controls.Add(TBName)

        ' A single shared size gives every value box 85 by 16 pixels, so the columns line up.
        Dim szYX As New Size(85, 16)

        Dim gb As GroupBox
        gb = New GroupBox
        gb.Text = "TCP"
        gb.Location = New Point(10, 40)
        gb.Size = New Size(180, 165)
        Me.Controls.Add(gb)

        lb = New Label
        lb.Text = "X"
        lb.ForeColor = Color.Black
        lb.Location = New Point(10, 15)
        lb.AutoSize = True
        gb.Controls.Add(lb)

        TBTcpX = New MyTextBox
        TBTcpX.Location = New Point(30, 15)
        TBTcpX.Size = szYX
        gb.Controls.Add(TBTcpX)

        lb = New Label
        lb.Text = "Y"
        lb.ForeColor = Color.Black
        lb.Location = New Point(10, 40)
        lb.AutoSize = True
        gb.Controls.Add(lb)

        TBTcpY = New MyTextBox
        TBTcpY.Location = New Point(30, 40)
        TBTcpY.Size = szYX
        gb.Controls.Add(TBTcpY)

        lb = New Label
        lb.Text = "Z"
        lb.ForeColor = Color.Black
        lb.Location = New Point(10, 65)
        lb.AutoSize = True
        gb.Controls.Add(lb)

        TBTcpZ = New MyTextBox
        TBTcpZ.Location = New Point(30, 65)
        TBTcpZ.Size = szYX
        gb.Controls.Add(TBTcpZ)

        lb = New Label
        lb.ForeColor = Color.Black
        lb.Text = "A"
        lb.Location = New Point(10, 90)
        lb.AutoSize = True
        gb.Controls.Add(lb)

        TBTcpA = New MyTextBox
        TBTcpA.Location = New Point(30, 90)
        TBTcpA.Size = szYX
        gb.Controls.Add(TBTcpA)

        lb = New Label
        lb.Text = "B"
        lb.ForeColor = Color.Black
        lb.Location = New Point(10, 115)
        lb.AutoSize = True
        gb.Controls.Add(lb)

        TBTcpB = New MyTextBox
        TBTcpB.Location = New Point(30, 115)
        TBTcpB.Size = szYX
        gb.Controls.Add(TBTcpB)

        lb = New Label
        lb.Text = "C"
        lb.ForeColor = Color.Black
        lb.Location = New Point(10, 140)
        lb.AutoSize = True
        gb.Controls.Add(lb)

        TBTcpC = New MyTextBox
        TBTcpC.Location = New Point(30, 140)
        TBTcpC.Size = szYX
        gb.Controls.Add(TBTcpC)

        ' gb is reused here, so the TCP boxes stay in the first group and every control added
        ' after this line goes into the Load group.
        gb = New GroupBox
        gb.Text = "Load"
        gb.Location = New Point(200, 40)
        gb.Size = New Size(280, 165)
        Me.Controls.Add(gb)

        lb = New Label
        lb.ForeColor = Color.Black
        lb.Text = "X"
        lb.Location = New Point(10, 15)
        lb.AutoSize = True
        gb.Controls.Add(lb)

        TBLoadX = New MyTextBox
        TBLoadX.Location = New Point(30, 15)
        TBLoadX.Size = szYX
        gb.Controls.Add(TBLoadX)

        lb = New Label
        lb.Text = "Y"
        lb.ForeColor = Color.Black
        lb.Location = New Point(10, 40)
        lb.AutoSize = True
        gb.Controls.Add(lb)

        TBLoadY = New MyTextBox
        TBLoadY.Location = New Point(30, 40)
        TBLoadY.Size = szYX
        gb.Controls.Add(TBLoadY)

        lb = New Label
        lb.Text = "Z"
        lb.ForeColor = Color.Black
        lb.Location = New Point(10, 65)
        lb.AutoSize = True
        gb.Controls.Add(lb)

        TBLoadZ = New MyTextBox
        TBLoadZ.Location = New Point(30, 65)
        TBLoadZ.Size = szYX
        gb.Controls.Add(TBLoadZ)

        lb = New Label
        lb.Text = "A"
        lb.ForeColor = Color.Black
        lb.Location = New Point(10, 90)
        lb.AutoSize = True
        gb.Controls.Add(lb)

        TBLoadA = New MyTextBox
        TBLoadA.Location = New Point(30, 90)
        TBLoadA.Size = szYX
        gb.Controls.Add(TBLoadA)

        lb = New Label
        lb.Text = "B"
        lb.ForeColor = Color.Black
        lb.Location = New Point(10, 115)
        lb.AutoSize = True
        gb.Controls.Add(lb)

        TBLoadB = New MyTextBox
        TBLoadB.Location = New Point(30, 115)
        TBLoadB.Size = szYX
        gb.Controls.Add(TBLoadB)

        lb = New Label
        lb.Text = "C"
        lb.ForeColor = Color.Black
        lb.Location = New Point(10, 140)
        lb.AutoSize = True
        gb.Controls.Add(lb)

        TBLoadC = New MyTextBox
        TBLoadC.Location = New Point(30, 140)
        TBLoadC.Size = szYX
        gb.Controls.Add(TBLoadC)

        ' Inside the Load group, xadd is the left edge of the second label column and yadd the
        ' left edge of its text boxes. This places Last and LastX to LastZ to the right of the X
        ' to C boxes, which end at 30 + 85 = 115 pixels.
        Dim xadd As Integer = 150
        Dim yadd As Integer = 180

        lb = New Label
        lb.Text = "Last"
        lb.ForeColor = Color.Black
        lb.Location = New Point(0 + xadd, 15)
        lb.AutoSize = True
        gb.Controls.Add(lb)

        TBLast = New MyTextBox
        TBLast.Location = New Point(0 + yadd, 15)
        TBLast.Size = szYX
        gb.Controls.Add(TBLast)

        lb = New Label
        lb.Text = "X"
        lb.ForeColor = Color.Black
        lb.Location = New Point(0 + xadd, 40)
        lb.AutoSize = True
        gb.Controls.Add(lb)

        TBLastX = New MyTextBox
        TBLastX.Location = New Point(0 + yadd, 40)
        TBLastX.Size = szYX
        gb.Controls.Add(TBLastX)

        lb = New Label
        lb.Text = "Y"
        lb.ForeColor = Color.Black
        lb.Location = New Point(0 + xadd, 65)
        lb.AutoSize = True
        gb.Controls.Add(lb)

        TBLastY = New MyTextBox
        TBLastY.Location = New Point(0 + yadd, 65)
        TBLastY.Size = szYX
        gb.Controls.Add(TBLastY)

        lb = New Label
        lb.Text = "Z"
        lb.ForeColor = Color.Black
        lb.Location = New Point(0 + xadd, 90)
        lb.AutoSize = True
        gb.Controls.Add(lb)

        TBLastZ = New MyTextBox
        TBLastZ.Location = New Point(0 + yadd, 90)
        TBLastZ.Size = szYX
        gb.Controls.Add(TBLastZ)

        ' Selecting the first item fires SelectedIndexChanged and fills the boxes. It must come
        ' after all text boxes are created, or updateControls would write to unset fields. With no
        ' tools the boxes stay empty.
        If ComboBox1.Items.Count > 0 Then
            ComboBox1.SelectedItem = ComboBox1.Items.Item(0)
        End If
    End Sub

    ''' <summary>
    ''' Every change of selection, whether by the user or by the constructor, refreshes all text
    ''' boxes.
    ''' </summary>
    Private Sub ComboBox1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox1.SelectedIndexChanged
        updateControls()
    End Sub
    Private Sub updateControls()
        ' Leaves the boxes untouched when the list is empty and there is no entry to index.
        If ComboBox1.Items.Count = 0 Then Return
        ' SelectedIndex doubles as the list index: picking the third tool number gives index 2 and
        ' reads mToolDatas(2).
        With mToolDatas(ComboBox1.SelectedIndex)
            TBName.Text = .mToolName
            TBTcpX.Text = .mTCPX
            TBTcpY.Text = .mTCPY
            TBTcpZ.Text = .mTCPZ
            TBTcpA.Text = .mTCPA
            TBTcpB.Text = .mTCPB
            TBTcpC.Text = .mTCPC
            TBLoadX.Text = .mLoadX
            TBLoadY.Text = .mLoadY
            TBLoadZ.Text = .mLoadZ
            TBLoadA.Text = .mLoadA
            TBLoadB.Text = .mLoadB
            TBLoadC.Text = .mLoadC
            TBLast.Text = .mLast
            TBLastX.Text = .mLastX
            TBLastY.Text = .mLastY
            TBLastZ.Text = .mLastZ
        End With

    End Sub

End Class
