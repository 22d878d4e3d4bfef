' Builds a tab page that shows a robot's calibration values for six axes in three group boxes,
' filled from a .cal file in an unzipped archive. The constructor lays out the boxes and calls
' loadData to parse the file into the public string arrays. It then selects tool 1, which fires
' the combo handler; the handler sets mToolNo and calls setData to copy the arrays into the text
' boxes. The first and third groups show one value per axis, while the middle group shows the
' mCDTData row for the tool picked in the combo. The archive type decides which file is read and
' which section names and captions are used.
Imports System.Windows.Forms.TabPage
Imports System.IO

Public Class MadaCalTabPage
    Inherits TabPage

    ''' <summary>
    ''' Characters accepted as part of a number by getCdtDataIndex and getValue: digits, minus sign,
    ''' decimal point and upper-case E for an exponent. Any other character ends the number.
    ''' </summary>
    Private ziffern As String = "-.E0123456789"

    Private mFevAchse1Tb As MyTextBox
    Private mFevAchse2Tb As MyTextBox
    Private mFevAchse3Tb As MyTextBox
    Private mFevAchse4Tb As MyTextBox
    Private mFevAchse5Tb As MyTextBox
    Private mFevAchse6Tb As MyTextBox

    ''' <summary>
    ''' Declared WithEvents so the Handles clause on ComboBox1_SelectedIndexChanged is wired to it;
    ''' its items are the integers 1 to 32, one per tool.
    ''' </summary>
    Friend WithEvents mToolCo As ComboBox

    Private mCDTAchse1Tb As MyTextBox
    Private mCDTAchse2Tb As MyTextBox
    Private mCDTAchse3Tb As MyTextBox
    Private mCDTAchse4Tb As MyTextBox
    Private mCDTAchse5Tb As MyTextBox
    Private mCDTAchse6Tb As MyTextBox

    Private mCalDifAchse1Tb As MyTextBox
    Private mCalDifAchse2Tb As MyTextBox
    Private mCalDifAchse3Tb As MyTextBox
    Private mCalDifAchse4Tb As MyTextBox
    Private mCalDifAchse5Tb As MyTextBox
    Private mCalDifAchse6Tb As MyTextBox

    ''' <summary>
    ''' Raw text of the six axis values per section, exactly as cut from the file; index 0 is axis
    ''' 1. Entries the file never sets stay Nothing and show as empty text boxes.
    ''' </summary>
    Public mFevData(5) As String
    ''' <summary>
    ''' One row per tool, where row = tool number minus 1, so rows 0 to 31 cover the tools 1 to 32
    ''' offered by the combo; columns are axes 1 to 6.
    ''' </summary>
    Public mCDTData(31, 5) As String
    Public mCalDifData(5) As String
    ''' <summary>
    ''' Zero-based row of mCDTData currently shown; set only by the combo handler and read by
    ''' setData.
    ''' </summary>
    Private mToolNo As Integer

    Public Sub New(ByVal unzippedFolder As String, ByVal roboterSN As String, ByVal aArchivType As ArchivTypes)
        Me.Text = MCTPCal
        ' Size is a structure, so each text box receives its own copy; widening this local later
        ' affects only boxes created after the change.
        Dim mLabelSize As Size = New Size(80, 16)
        Dim mGroupBx As GroupBox
        mGroupBx = New GroupBox()
        ' The three archive types listed here use encoder captions, and every other type uses
        ' motor captions, matching the sections loadData searches for.
        If aArchivType = ArchivTypes.VKRC5 Or aArchivType = ArchivTypes.VKRC3 Or aArchivType = ArchivTypes.Krc Then
            mGroupBx.Text = "First Encoder Values"
        Else
            mGroupBx.Text = "Absolut Motor Values"
        End If
        mGroupBx.Location = New Point(10, 10)
        mGroupBx.Size = New Size(145, 240)
        Me.Controls.Add(mGroupBx)
        mFevAchse1Tb = New MyTextBox()
        mFevAchse1Tb.Size = mLabelSize
        mFevAchse1Tb.Location = New Point(60, 65)
        mGroupBx.Controls.Add(mFevAchse1Tb)
        mFevAchse2Tb = New MyTextBox()
        mFevAchse2Tb.Size = mLabelSize
        mFevAchse2Tb.Location = New Point(60, 90)
        mGroupBx.Controls.Add(mFevAchse2Tb)
        mFevAchse3Tb = New MyTextBox()
        mFevAchse3Tb.Size = mLabelSize
        mFevAchse3Tb.Location = New Point(60, 115)
        mGroupBx.Controls.Add(mFevAchse3Tb)
        mFevAchse4Tb = New MyTextBox()
        mFevAchse4Tb.Size = mLabelSize
        mFevAchse4Tb.Location = New Point(60, 140)
        mGroupBx.Controls.Add(mFevAchse4Tb)
        mFevAchse5Tb = New MyTextBox()
        mFevAchse5Tb.Size = mLabelSize
        mFevAchse5Tb.Location = New Point(60, 165)
        mGroupBx.Controls.Add(mFevAchse5Tb)
        mFevAchse6Tb = New MyTextBox()
        mFevAchse6Tb.Size = mLabelSize
        mFevAchse6Tb.Location = New Point(60, 190)
        mGroupBx.Controls.Add(mFevAchse6Tb)
        ' Adds the axis 1 to 6 captions at the same y positions as the text boxes above, so each
        ' caption sits beside its box.
        AddControlSet(mGroupBx)
        mGroupBx = New GroupBox()
        If aArchivType = ArchivTypes.VKRC5 Or aArchivType = ArchivTypes.VKRC3 Or aArchivType = ArchivTypes.Krc Then
            mGroupBx.Text = "Calib Difference Tool"
        Else
            mGroupBx.Text = "Motor Difference Tool"
        End If
        mGroupBx.Location = New Point(160, 10)
        mGroupBx.Size = New Size(145, 240)
        Me.Controls.Add(mGroupBx)
        Dim lLabel As Label = New Label()
        lLabel.Text = MCTPToolNum
        lLabel.ForeColor = Color.Black
        lLabel.AutoSize = True
        lLabel.Location = New Point(10, 40)
        mGroupBx.Controls.Add(lLabel)
        mToolCo = New ComboBox()
        mToolCo.Size = New Size(50, 16)
        mToolCo.Location = New Point(90, 40)
        mGroupBx.Controls.Add(mToolCo)
        Dim I As Integer
        ' Items are boxed Integers; the handler subtracts 1 from the selected one to get the
        ' mCDTData row.
        For I = 1 To 32
            mToolCo.Items.Add(I)
        Next
        mCDTAchse1Tb = New MyTextBox()
        mCDTAchse1Tb.Size = mLabelSize
        mCDTAchse1Tb.Location = New Point(60, 65)
        mGroupBx.Controls.Add(mCDTAchse1Tb)
        mCDTAchse2Tb = New MyTextBox()
        mCDTAchse2Tb.Size = mLabelSize
        mCDTAchse2Tb.Location = New Point(60, 90)
        mGroupBx.Controls.Add(mCDTAchse2Tb)
        mCDTAchse3Tb = New MyTextBox()
        mCDTAchse3Tb.Size = mLabelSize
        mCDTAchse3Tb.Location = New Point(60, 115)
        mGroupBx.Controls.Add(mCDTAchse3Tb)
        mCDTAchse4Tb = New MyTextBox()
        mCDTAchse4Tb.Size = mLabelSize
        mCDTAchse4Tb.Location = New Point(60, 140)
        mGroupBx.Controls.Add(mCDTAchse4Tb)
        mCDTAchse5Tb = New MyTextBox()
        mCDTAchse5Tb.Size = mLabelSize
        mCDTAchse5Tb.Location = New Point(60, 165)
        mGroupBx.Controls.Add(mCDTAchse5Tb)
        mCDTAchse6Tb = New MyTextBox()
        mCDTAchse6Tb.Size = mLabelSize
        mCDTAchse6Tb.Location = New Point(60, 190)
        mGroupBx.Controls.Add(mCDTAchse6Tb)
        AddControlSet(mGroupBx)
        mGroupBx = New GroupBox()
        mGroupBx.Text = "Calibration Difference"
        mGroupBx.Location = New Point(310, 10)
        mGroupBx.Size = New Size(165, 240)
        Me.Controls.Add(mGroupBx)
        ' The third group is 20 pixels wider than the others and its boxes are 100 instead of 80
        ' pixels wide.
        mLabelSize.Width = mLabelSize.Width + 20
        mCalDifAchse1Tb = New MyTextBox()
        mCalDifAchse1Tb.Size = mLabelSize
        mCalDifAchse1Tb.Location = New Point(60, 65)
        mGroupBx.Controls.Add(mCalDifAchse1Tb)
        mCalDifAchse2Tb = New MyTextBox()
        mCalDifAchse2Tb.Size = mLabelSize
        mCalDifAchse2Tb.Location = New Point(60, 90)
        mGroupBx.Controls.Add(mCalDifAchse2Tb)
        mCalDifAchse3Tb = New MyTextBox()
        mCalDifAchse3Tb.Size = mLabelSize
        mCalDifAchse3Tb.Location = New Point(60, 115)
        mGroupBx.Controls.Add(mCalDifAchse3Tb)
        mCalDifAchse4Tb = New MyTextBox()
        mCalDifAchse4Tb.Size = mLabelSize
        mCalDifAchse4Tb.Location = New Point(60, 140)
        mGroupBx.Controls.Add(mCalDifAchse4Tb)
        mCalDifAchse5Tb = New MyTextBox()
        mCalDifAchse5Tb.Size = mLabelSize
        mCalDifAchse5Tb.Location = New Point(60, 165)
        mGroupBx.Controls.Add(mCalDifAchse5Tb)
        mCalDifAchse6Tb = New MyTextBox()
        mCalDifAchse6Tb.Size = mLabelSize
        mCalDifAchse6Tb.Location = New Point(60, 190)
        mGroupBx.Controls.Add(mCalDifAchse6Tb)
        AddControlSet(mGroupBx)
        ' Data must be loaded before a tool is selected, because selecting fires the handler that
        ' copies the arrays into the text boxes.
        loadData(unzippedFolder, roboterSN, aArchivType)
        ' Selecting item 1 raises SelectedIndexChanged, which sets mToolNo to 0 and fills all
        ' three groups through setData.
        mToolCo.SelectedItem = 1
    End Sub

    ''' <summary>
    ''' Adds six captions at x 10 and y 65 to 190 in 25-pixel steps, the same rows the constructor
    ''' uses for each group's text boxes. It only adds labels and leaves the text boxes alone.
    ''' </summary>
    Public Sub AddControlSet(ByVal aControl As Control)
        Dim lLabel As Label = New Label()
        lLabel.ForeColor = Color.Black
        lLabel.Text = MCTPAchse & "1"
        lLabel.AutoSize = True
        lLabel.Location = New Point(10, 65)
        aControl.Controls.Add(lLabel)
        lLabel = New Label()
        lLabel.Text = MCTPAchse & "2"
        lLabel.ForeColor = Color.Black
        lLabel.AutoSize = True
        lLabel.Location = New Point(10, 90)
        aControl.Controls.Add(lLabel)
        lLabel = New Label()
        lLabel.Text = MCTPAchse & "3"
        lLabel.ForeColor = Color.Black
        lLabel.AutoSize = True
        lLabel.Location = New Point(10, 115)
        aControl.Controls.Add(lLabel)
        lLabel = New Label()
        lLabel.Text = MCTPAchse & "4"
        lLabel.ForeColor = Color.Black
        lLabel.AutoSize = True
        lLabel.Location = New Point(10, 140)
        aControl.Controls.Add(lLabel)
        lLabel = New Label()
        lLabel.Text = MCTPAchse & "5"
        lLabel.ForeColor = Color.Black
        lLabel.AutoSize = True
        lLabel.Location = New Point(10, 165)
        aControl.Controls.Add(lLabel)
        lLabel = New Label()
        lLabel.Text = MCTPAchse & "6"
        lLabel.ForeColor = Color.Black
        lLabel.AutoSize = True
        lLabel.Location = New Point(10, 190)
        aControl.Controls.Add(lLabel)
    End Sub

    ''' <summary>
    ''' Copies the loaded arrays into the 18 text boxes. Only the middle group depends on mToolNo,
    ''' so a call after a tool change refreshes that group while the others are rewritten with the
    ''' same text. Always returns True.
    ''' </summary>
    Public Function setData() As Boolean
        mFevAchse1Tb.Text = mFevData(0)
        mFevAchse2Tb.Text = mFevData(1)
        mFevAchse3Tb.Text = mFevData(2)
        mFevAchse4Tb.Text = mFevData(3)
        mFevAchse5Tb.Text = mFevData(4)
        mFevAchse6Tb.Text = mFevData(5)
        mCDTAchse1Tb.Text = mCDTData(mToolNo, 0)
        mCDTAchse2Tb.Text = mCDTData(mToolNo, 1)
        mCDTAchse3Tb.Text = mCDTData(mToolNo, 2)
        mCDTAchse4Tb.Text = mCDTData(mToolNo, 3)
        mCDTAchse5Tb.Text = mCDTData(mToolNo, 4)
        mCDTAchse6Tb.Text = mCDTData(mToolNo, 5)
        mCalDifAchse1Tb.Text = mCalDifData(0)
        mCalDifAchse2Tb.Text = mCalDifData(1)
        mCalDifAchse3Tb.Text = mCalDifData(2)
        mCalDifAchse4Tb.Text = mCalDifData(3)
        mCalDifAchse5Tb.Text = mCalDifData(4)
        mCalDifAchse6Tb.Text = mCalDifData(5)
        Return True
    End Function

    ''' <summary>
    ''' Reads the tool number from a section header and turns it into a zero-based mCDTData row. It
    ''' skips as many characters as aDifferenceName has, then any spaces, then collects characters
    ''' from ziffern until the first other one. For "[EncoderDifference for Tool 3]" the
    ''' 27-character prefix is skipped, the space is passed, "3" is collected and "]" stops it,
    ''' giving 3 - 1 = 2. If no number follows, Integer.Parse throws on the empty string.
    ''' </summary>
    Public Function getCdtDataIndex(ByVal aLine As String, ByVal aDifferenceName As String) As Integer
        Dim lStr As String = ""

        Dim I As Integer = aDifferenceName.Length
        For I = I To aLine.Length - 1
            If aLine(I) <> " " Then
                Exit For
            End If
        Next

        For I = I To aLine.Length - 1
            If ziffern.Contains(aLine(I)) = False Then
                Exit For
            End If
            lStr = lStr + aLine(I)
        Next
        Return Integer.Parse(lStr) - 1
    End Function


    ''' <summary>
    ''' Returns the number text after the key, assuming the line starts with name. Collection begins
    ''' at index name.Length and stops at the first character not in ziffern. For "Axis2=-1.25 ;x"
    ''' with name "Axis2=" the result is "-1.25"; with nothing numeric after the key it is an empty
    ''' string.
    ''' </summary>
    Public Function getValue(ByVal line As String, ByVal name As String) As String
        Dim tmp As String = ""
        Dim i As Integer

        i = name.Length
        For i = i To line.Length - 1
            If ziffern.Contains(line(i)) = False Then
                Exit For
            End If
            tmp = tmp + line(i)
        Next
        Return tmp
    End Function

    ''' <summary>
    ''' Picks the .cal path and section names from the archive type, then reads the file line by
    ''' line as a small state machine. A header line sets which of the three sections is current,
    ''' and each AxisN= line stores its value into that section's array. Any exception ends reading,
    ''' including a missing file, an invalid archive type or a bad tool header; values stored before
    ''' that point remain.
    ''' </summary>
    Public Function loadData(ByVal unzippedFolder As String, ByVal roboterSN As String, ByVal aArchivType As ArchivTypes) As Boolean
        Dim calFileName As String = unzippedFolder
        Dim lFevSection As String
        Dim lDiffSection As String
        Dim fileStream As FileStream = Nothing
        Dim streamReader As StreamReader
        Dim lLine As String
        Dim lData As String = ""
        Dim lFevFlag As Boolean = False
        Dim lDiffFlag As Boolean = False
        Dim lCalDiffFlag As Boolean = False
        Dim lToolNo As Integer = 0

        Try
            ' roboterSN names the file; each branch builds a path under the unzipped folder and
            ' sets the header prefixes for the first-values section and the per-tool difference
            ' sections.
            If aArchivType = ArchivTypes.Krc Or aArchivType = ArchivTypes.VKRC5 Or aArchivType = ArchivTypes.VKRC3 Then
                calFileName += "\C\KRC\Roboter\Ir_Spec\" + roboterSN + ".cal"
                lFevSection = "[FirstEncoderValues]"
                lDiffSection = "[EncoderDifference for Tool"
            ElseIf aArchivType >= 128 Then
                calFileName += "\C\KRC\Roboter\Rdc\" + roboterSN + ".cal"
                lFevSection = "[AbsolutMotorValues]"
                lDiffSection = "[MotorDifference for Tool"
            Else
                ' Types below 128 other than the three above have no file layout here; the throw
                ' lands in the Catch below, so nothing is loaded.
                Throw New Exception(MCTPInvalidArchiv)
            End If
            fileStream = New FileStream(calFileName, FileMode.Open, FileAccess.Read)
            streamReader = New StreamReader(fileStream)
            Do While streamReader.Peek <> -1
                lLine = streamReader.ReadLine
                ' Every header line resets the state, leaving at most one flag true; unrecognised
                ' headers clear all three, so the Axis lines under them are ignored.
                If lLine.Trim.StartsWith("[") Then
                    If lLine.Trim.StartsWith(lFevSection) Then
                        lFevFlag = True
                        lDiffFlag = False
                        lCalDiffFlag = False
                    ElseIf lLine.Trim.StartsWith(lDiffSection) Then
                        lFevFlag = False
                        lDiffFlag = True
                        lCalDiffFlag = False
                        ' This row is used by every Axis line until the next header. A row outside
                        ' 0 to 31 throws when the first Axis value of that section is stored.
                        lToolNo = getCdtDataIndex(lLine, lDiffSection)
                    ElseIf lLine.Trim.StartsWith("[CalibrationDifference]") Then
                        lFevFlag = False
                        lDiffFlag = False
                        lCalDiffFlag = True
                    Else
                        lFevFlag = False
                        lDiffFlag = False
                        lCalDiffFlag = False
                    End If

                ElseIf lLine.Trim.StartsWith("Axis1=") Then
                    ' Before the first recognised header all flags are false, so values found
                    ' there are parsed but discarded.
                    lData = getValue(lLine, "Axis1=")
                    If lFevFlag Then
                        mFevData(0) = lData
                    ElseIf lDiffFlag Then
                        mCDTData(lToolNo, 0) = lData
                    ElseIf lCalDiffFlag Then
                        mCalDifData(0) = lData
                    End If
                ElseIf lLine.Trim.StartsWith("Axis2=") Then
                    lData = getValue(lLine, "Axis2=")
                    If lFevFlag Then
                        mFevData(1) = lData
                    ElseIf lDiffFlag Then
                        mCDTData(lToolNo, 1) = lData
                    ElseIf lCalDiffFlag Then
                        mCalDifData(1) = lData
                    End If
                ElseIf lLine.Trim.StartsWith("Axis3=") Then
                    lData = getValue(lLine, "Axis3=")
                    If lFevFlag Then
                        mFevData(2) = lData
                    ElseIf lDiffFlag Then
                        mCDTData(lToolNo, 2) = lData
                    ElseIf lCalDiffFlag Then
                        mCalDifData(2) = lData
                    End If
                ElseIf lLine.Trim.StartsWith("Axis4=") Then
                    lData = getValue(lLine, "Axis4=")
                    If lFevFlag Then
                        mFevData(3) = lData
                    ElseIf lDiffFlag Then
                        mCDTData(lToolNo, 3) = lData
                    ElseIf lCalDiffFlag Then
                        mCalDifData(3) = lData
                    End If
                ElseIf lLine.Trim.StartsWith("Axis5=") Then
                    lData = getValue(lLine, "Axis5=")
                    If lFevFlag Then
                        mFevData(4) = lData
                    ElseIf lDiffFlag Then
                        mCDTData(lToolNo, 4) = lData
                    ElseIf lCalDiffFlag Then
                        mCalDifData(4) = lData
                    End If
                ElseIf lLine.Trim.StartsWith("Axis6=") Then
                    lData = getValue(lLine, "Axis6=")
                    If lFevFlag Then
                        mFevData(5) = lData
                    ElseIf lDiffFlag Then
                        mCDTData(lToolNo, 5) = lData
                    ElseIf lCalDiffFlag Then
                        mCalDifData(5) = lData
                    End If
                End If
            Loop
            streamReader.Close()
            fileStream.Close()
        Catch ex As Exception
            ' Closing the FileStream here releases the file handle; the exception is swallowed, so
            ' the page shows whatever was loaded before it.
            If fileStream IsNot Nothing Then fileStream.Close()

        End Try
        Return False
    End Function

    ''' <summary>
    ''' Maps the selected combo item (1 to 32) to a zero-based row and redisplays. SelectedItem is
    ''' an Object holding an Integer and is converted implicitly by the subtraction.
    ''' </summary>
    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles mToolCo.SelectedIndexChanged
        mToolNo = mToolCo.SelectedItem - 1
        setData()
    End Sub


End Class
