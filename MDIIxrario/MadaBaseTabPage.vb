''' <summary>
''' A tab page that loads base data from an unzipped folder through MadaBasePropertyClass and shows
''' it in text boxes built in code. The constructor creates the property class and keeps its
''' non-empty base entries. It then lays out two group boxes: one for base coordinates, chosen by
''' base number, and one for car coordinates, chosen by name. Last, it selects the first item in
''' each combo box, and the selection-changed handlers copy that entry's fields into the text boxes.
''' The two combo boxes are independent: CoBaseNr indexes mBaseDatas and CoFzgNull indexes
''' mFzgNullDatas, and this class only writes to the text boxes, never reading them back.
''' </summary>
Public Class MadaBaseTabPage
    Inherits TabPage

    'Contains all data of the base file
    Public mBasePropertyClass As MadaBasePropertyClass

    ''' <summary>
    ''' Text boxes for the base name and the six base coordinate values, filled by
    ''' updateBaseControls.
    ''' </summary>
    Dim TBBaseX, TBBaseY, TBBaseZ, TBBaseA, TBBaseB, TBBaseC, TBBaseName As MyTextBox
    ''' <summary>
    ''' Text boxes for the six car coordinate values, filled by updateFzgNullControls; the car
    ''' entry's name appears only in CoFzgNull.
    ''' </summary>
    Dim TBFrzgX, TBFrzgY, TBFrzgZ, TBFrzgA, TBFrzgB, TBFrzgC As MyTextBox

  
    ''' <summary>
    ''' Entries from skipEmptyBase, kept in the order they are added to CoBaseNr, so a combo index
    ''' is also an index into this list.
    ''' </summary>
    Private mBaseDatas As List(Of MadaBasePropertyClass.BaseData)
    ''' <summary>
    ''' WithEvents is needed for the Handles clauses on the selection-changed handlers below to bind
    ''' to these combo boxes.
    ''' </summary>
    Friend WithEvents CoBaseNr As ComboBox
    Friend WithEvents CoFzgNull As ComboBox

    Sub New(ByVal unzippedFolder As String)
        Me.Text = "Base" 'Tab name
        mBasePropertyClass = New MadaBasePropertyClass(unzippedFolder)

        ' Only these non-empty entries are offered, so CoBaseNr may list fewer bases than the file
        ' holds.
        Me.mBaseDatas = mBasePropertyClass.skipEmptyBase()

        '1. Column Base Coord
        Dim Largebox = New GroupBox
        Largebox.Text = MyLocals.MBTPBase
        Largebox.Location = New System.Drawing.Point(10, 15)
        Largebox.Size = New System.Drawing.Size(230, 260)
        Me.Controls.Add(Largebox)
        'Base-Coord-Nr
        Dim Lb = New Label
        Lb.Text = MyLocals.MBTPNum
        Lb.ForeColor = System.Drawing.Color.Black
        Lb.AutoSize = True
        Lb.Location = New System.Drawing.Point(10, 16)
        Largebox.Controls.Add(Lb)
        CoBaseNr = New ComboBox
        CoBaseNr.Size = New System.Drawing.Size(40, 16)
        CoBaseNr.Location = New System.Drawing.Point(60, 16)
        ' Items are the base numbers, added in list order; with no entries the combo box stays
        ' empty and nothing is selected later.
        For i = 0 To mBaseDatas.Count - 1
            CoBaseNr.Items.Add(mBaseDatas(i).mBaseNo)
        Next
        Largebox.Controls.Add(CoBaseNr)

        ' One size shared by every text box in both columns; Size is a structure, so each
        ' assignment copies it.
        Dim TBSize = New System.Drawing.Size(150, 16)
        'Base-Coord-Name
        Lb = New Label
        Lb.Text = "Name"
        Lb.ForeColor = System.Drawing.Color.Black
        Lb.AutoSize = True
        Lb.Location = New System.Drawing.Point(10, 50)
        Largebox.Controls.Add(Lb)
        TBBaseName = New MyTextBox
        TBBaseName.Location = New System.Drawing.Point(50, 50)
        TBBaseName.Size = TBSize
        Largebox.Controls.Add(TBBaseName)
        'Base-Coord-X
        Lb = New Label
        Lb.Text = "X"
        Lb.ForeColor = System.Drawing.Color.Black
        Lb.AutoSize = True
        Lb.Location = New System.Drawing.Point(10, 75)
        Largebox.Controls.Add(Lb)
        TBBaseX = New MyTextBox
        TBBaseX.Location = New System.Drawing.Point(50, 75)
        TBBaseX.Size = TBSize
        Largebox.Controls.Add(TBBaseX)
        'Base-Coord-Y
        Lb = New Label
        Lb.Text = "Y"
        Lb.ForeColor = System.Drawing.Color.Black
        Lb.AutoSize = True
        Lb.Location = New System.Drawing.Point(10, 100)
        Largebox.Controls.Add(Lb)
        TBBaseY = New MyTextBox
        TBBaseY.Location = New System.Drawing.Point(50, 100)
        TBBaseY.Size = TBSize
        Largebox.Controls.Add(TBBaseY)
        'Base-Coord-Z
        Lb = New Label
        Lb.Text = "Z"
        Lb.ForeColor = System.Drawing.Color.Black
        Lb.AutoSize = True
        Lb.Location = New System.Drawing.Point(10, 125)
        Largebox.Controls.Add(Lb)
        TBBaseZ = New MyTextBox
        TBBaseZ.Location = New System.Drawing.Point(50, 125)
        TBBaseZ.Size = TBSize
        Largebox.Controls.Add(TBBaseZ)
        'Base-Coord-A
        Lb = New Label
        Lb.Text = "A"
        Lb.ForeColor = System.Drawing.Color.Black
        Lb.AutoSize = True
        Lb.Location = New System.Drawing.Point(10, 150)
        Largebox.Controls.Add(Lb)
        TBBaseA = New MyTextBox
        TBBaseA.Location = New System.Drawing.Point(50, 150)
        TBBaseA.Size = TBSize
        Largebox.Controls.Add(TBBaseA)
        'Base-Coord-B
        Lb = New Label
        Lb.Text = "B"
        Lb.ForeColor = System.Drawing.Color.Black
        Lb.AutoSize = True
        Lb.Location = New System.Drawing.Point(10, 175)
        Largebox.Controls.Add(Lb)
        TBBaseB = New MyTextBox
        TBBaseB.Location = New System.Drawing.Point(50, 175)
        TBBaseB.Size = TBSize
        Largebox.Controls.Add(TBBaseB)
        'Base-Coord-C
        Lb = New Label
        Lb.Text = "C"
        Lb.ForeColor = System.Drawing.Color.Black
        Lb.AutoSize = True
        Lb.Location = New System.Drawing.Point(10, 200)
        Largebox.Controls.Add(Lb)
        TBBaseC = New MyTextBox
        TBBaseC.Location = New System.Drawing.Point(50, 200)
        TBBaseC.Size = TBSize
        Largebox.Controls.Add(TBBaseC)

        '2. Column carcoord
        Largebox = New GroupBox
        Largebox.Text = MyLocals.MBTPCarcoord
        Largebox.Location = New System.Drawing.Point(250, 15)
        Largebox.Size = New System.Drawing.Size(260, 260)
        Me.Controls.Add(Largebox)

        'Name
        Lb = New Label
        Lb.Text = "Name"
        Lb.ForeColor = System.Drawing.Color.Black
        Lb.AutoSize = True
        Lb.Location = New System.Drawing.Point(10, 16)
        Largebox.Controls.Add(Lb)
        CoFzgNull = New ComboBox
        CoFzgNull.Size = New System.Drawing.Size(200, 16)
        CoFzgNull.Location = New System.Drawing.Point(50, 16)

        ' Each item is a 1-based position, a colon and the entry name, for example the first entry
        ' named N becomes "1:N", while SelectedIndex stays 0-based.
        Dim FzgNullItem As String = ""
        For i = 0 To mBasePropertyClass.mFzgNullDatas.Count - 1
            FzgNullItem = (i + 1) & ":" & mBasePropertyClass.mFzgNullDatas(i).mFrzgNullName
            CoFzgNull.Items.Add(FzgNullItem)
        Next
        Largebox.Controls.Add(CoFzgNull)

        'Carcoord-X
        Lb = New Label
        Lb.Text = "X"
        Lb.ForeColor = System.Drawing.Color.Black
        Lb.AutoSize = True
        Lb.Location = New System.Drawing.Point(10, 75)
        Largebox.Controls.Add(Lb)
        TBFrzgX = New MyTextBox
        TBFrzgX.Location = New System.Drawing.Point(50, 75)
        TBFrzgX.Size = TBSize
        Largebox.Controls.Add(TBFrzgX)
        'Carcoord-Y
        Lb = New Label
        Lb.Text = "Y"
        Lb.ForeColor = System.Drawing.Color.Black
        Lb.AutoSize = True
        Lb.Location = New System.Drawing.Point(10, 100)
        Largebox.Controls.Add(Lb)
        TBFrzgY = New MyTextBox
        TBFrzgY.Location = New System.Drawing.Point(50, 100)
        TBFrzgY.Size = TBSize
        Largebox.Controls.Add(TBFrzgY)
        'Carcoord-Z
        Lb = New Label
        Lb.Text = "Z"
        Lb.ForeColor = System.Drawing.Color.Black
        Lb.AutoSize = True
        Lb.Location = New System.Drawing.Point(10, 125)
        Largebox.Controls.Add(Lb)
        TBFrzgZ = New MyTextBox
        TBFrzgZ.Location = New System.Drawing.Point(50, 125)
        TBFrzgZ.Size = TBSize
        Largebox.Controls.Add(TBFrzgZ)
        'Carcoord-A
        Lb = New Label
        Lb.Text = "A"
        Lb.ForeColor = System.Drawing.Color.Black
        Lb.AutoSize = True
        Lb.Location = New System.Drawing.Point(10, 150)
        Largebox.Controls.Add(Lb)
        TBFrzgA = New MyTextBox
        TBFrzgA.Location = New System.Drawing.Point(50, 150)
        TBFrzgA.Size = TBSize
        Largebox.Controls.Add(TBFrzgA)
        'Carcoord-B
        Lb = New Label
        Lb.Text = "B"
        Lb.ForeColor = System.Drawing.Color.Black
        Lb.AutoSize = True
        Lb.Location = New System.Drawing.Point(10, 175)
        Largebox.Controls.Add(Lb)
        TBFrzgB = New MyTextBox
        TBFrzgB.Location = New System.Drawing.Point(50, 175)
        TBFrzgB.Size = TBSize
        Largebox.Controls.Add(TBFrzgB)
        'Carcoord-C
        Lb = New Label
        Lb.Text = "C"
        Lb.ForeColor = System.Drawing.Color.Black
        Lb.AutoSize = True
        Lb.Location = New System.Drawing.Point(10, 200)
        Largebox.Controls.Add(Lb)
        TBFrzgC = New MyTextBox
        TBFrzgC.Location = New System.Drawing.Point(50, 200)
        TBFrzgC.Size = TBSize
        Largebox.Controls.Add(TBFrzgC)


        ' Selecting the first item raises SelectedIndexChanged, which fills the text boxes; this
        ' must run after all text boxes are created, or the handlers would write to Nothing.
        If CoBaseNr.Items.Count > 0 Then CoBaseNr.SelectedItem = CoBaseNr.Items(0)
        If CoFzgNull.Items.Count > 0 Then CoFzgNull.SelectedItem = CoFzgNull.Items(0)

    End Sub

    ''' <summary>
    ''' Runs on every change of the base number selection, including the initial one from the
    ''' constructor.
    ''' </summary>
    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CoBaseNr.SelectedIndexChanged
        updateBaseControls()
    End Sub
    ''' <summary>
    ''' Runs on every change of the car coordinate selection, including the initial one from the
    ''' constructor.
    ''' </summary>
    Private Sub ComboBox2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CoFzgNull.SelectedIndexChanged
        updateFzgNullControls()
    End Sub

    Private Sub updateBaseControls()
        ' With no base entries there is nothing to show, so the text boxes keep their empty text.
        If Me.CoBaseNr.Items.Count = 0 Then Return

        Dim BaseDataItem = mBaseDatas(Me.CoBaseNr.SelectedIndex)

        TBBaseName.Text = BaseDataItem.mBaseName
        TBBaseX.Text = BaseDataItem.mBaseDataX
        TBBaseY.Text = BaseDataItem.mBaseDataY
        TBBaseZ.Text = BaseDataItem.mBaseDataZ
        TBBaseA.Text = BaseDataItem.mBaseDataA
        TBBaseB.Text = BaseDataItem.mBaseDataB
        TBBaseC.Text = BaseDataItem.mBaseDataC

        ' Clears only the local reference; the entry stays in mBaseDatas.
        BaseDataItem = Nothing
    End Sub

    Private Sub updateFzgNullControls()
        ' The index is read before the empty check; it is only used once the check has passed.
        Dim i As Integer = CoFzgNull.SelectedIndex
        If CoFzgNull.Items.Count = 0 Then Exit Sub
        Dim BaseItem = mBasePropertyClass

        TBFrzgX.Text = BaseItem.mFzgNullDatas(i).mFrzgNullX
        TBFrzgY.Text = BaseItem.mFzgNullDatas(i).mFrzgNullY
        TBFrzgZ.Text = BaseItem.mFzgNullDatas(i).mFrzgNullZ
        TBFrzgA.Text = BaseItem.mFzgNullDatas(i).mFrzgNullA
        TBFrzgB.Text = BaseItem.mFzgNullDatas(i).mFrzgNullB
        TBFrzgC.Text = BaseItem.mFzgNullDatas(i).mFrzgNullC
        ' Clears only the local reference; mBasePropertyClass itself is unchanged.
        BaseItem = Nothing
    End Sub
End Class
