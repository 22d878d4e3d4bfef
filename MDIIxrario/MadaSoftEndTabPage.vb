' Builds a tab page that shows soft-end and torque-monitoring values in text boxes, laid out in
' two side-by-side group boxes. The constructor first creates a MadaSoftEndPropertyClass from the
' unzipped folder. It then copies that object's properties into the boxes while it builds each
' row, so the page shows the values the object holds at construction time. The left group has
' twelve rows, A1 to A12, each with a negative and a positive box. The right group has six rows,
' A1 to A6, with two boxes each. The constructor only copies values into the boxes and never reads
' them back.
Imports System.Windows.Forms

''' <summary>
''' Derives directly from TabPage, so it can be added to any TabControl; MadaTabPage creates one and
''' adds it to its own tab control.
''' </summary>
Public Class MadaSoftEndTabPage
    Inherits TabPage

    ''' <summary>
    ''' Negative-column boxes for rows A1 to A12 in the left group at x=30. Each shows the
    ''' SOFTN_ENDnn property whose suffix matches its row number.
    ''' </summary>
    Private TBSoftNA1 As MyTextBox
    Private TBSoftNA2 As MyTextBox
    Private TBSoftNA3 As MyTextBox
    Private TBSoftNA4 As MyTextBox
    Private TBSoftNA5 As MyTextBox
    Private TBSoftNA6 As MyTextBox
    Private TBSoftNA7 As MyTextBox
    Private TBSoftNA8 As MyTextBox
    Private TBSoftNA9 As MyTextBox
    Private TBSoftNA10 As MyTextBox
    Private TBSoftNA11 As MyTextBox
    Private TBSoftNA12 As MyTextBox
    ''' <summary>
    ''' Positive-column boxes for rows A1 to A12 at x=90. They are filled from the SOFTP_ENDnn
    ''' properties with the same suffix as the row.
    ''' </summary>
    Private TBSoftPA1 As MyTextBox
    Private TBSoftPA2 As MyTextBox
    Private TBSoftPA3 As MyTextBox
    Private TBSoftPA4 As MyTextBox
    Private TBSoftPA5 As MyTextBox
    Private TBSoftPA6 As MyTextBox
    Private TBSoftPA7 As MyTextBox
    Private TBSoftPA8 As MyTextBox
    Private TBSoftPA9 As MyTextBox
    Private TBSoftPA10 As MyTextBox
    Private TBSoftPA11 As MyTextBox
    Private TBSoftPA12 As MyTextBox

    ''' <summary>
    ''' First-column boxes of the right group for rows A1 to A6, filled from TORQMON_DEF1 to
    ''' TORQMON_DEF6.
    ''' </summary>
    Private TBMonA1 As MyTextBox
    Private TBMonA2 As MyTextBox
    Private TBMonA3 As MyTextBox
    Private TBMonA4 As MyTextBox
    Private TBMonA5 As MyTextBox
    Private TBMonA6 As MyTextBox
    ''' <summary>
    ''' Second-column boxes of the right group, filled from TORQMON_COM_DEF1 to TORQMON_COM_DEF6 for
    ''' the same rows.
    ''' </summary>
    Private TBMonComA1 As MyTextBox
    Private TBMonComA2 As MyTextBox
    Private TBMonComA3 As MyTextBox
    Private TBMonComA4 As MyTextBox
    Private TBMonComA5 As MyTextBox
    Private TBMonComA6 As MyTextBox

    ''' <summary>
    ''' Public, so any holder of the page can reach the same instance whose values filled the boxes.
    ''' </summary>
    Public mSoftEndPropertyClass As MadaSoftEndPropertyClass

    ''' <summary>
    ''' The folder goes straight to the property object. That object must be created before the With
    ''' blocks below read from it, or every box would read through Nothing.
    ''' </summary>
    Public Sub New(ByVal unzippedFolder As String)
        ' Caption shown on the tab itself once the page sits in a TabControl.
        Me.Text = "Soft/End"
        mSoftEndPropertyClass = New MadaSoftEndPropertyClass(unzippedFolder)

        ' The left group is 160 wide starting at x=10, so it ends at 170, ten pixels before the
        ' right group at x=180. It is 340 high, so the last row at y=315 plus the 16-pixel box
        ' height (331) still fits inside it.
        Dim lGroupBox As GroupBox = New GroupBox
        lGroupBox.Text = MyLocals.MSETPSoftEnd
        lGroupBox.Location = New System.Drawing.Point(10, 15)
        lGroupBox.Size = New System.Drawing.Size(160, 340)
        Me.Controls.Add(lGroupBox)

        ' Column headers sit at y=17, above the first row at y=40. Their x positions (30 and 90)
        ' match the two text-box columns, so each header lines up with its column.
        Dim lLabel As Label = New System.Windows.Forms.Label()
        lLabel.Text = "Negativ"
        lLabel.ForeColor = Color.Black
        lLabel.Location = New System.Drawing.Point(30, 17)
        lLabel.AutoSize = True
        lGroupBox.Controls.Add(lLabel)
        ' Reassigning lLabel is fine because the group box's Controls collection already holds the
        ' previous label. The variable only points at the label currently being set up.
        lLabel = New System.Windows.Forms.Label()
        lLabel.Text = "Positiv"
        lLabel.ForeColor = Color.Black
        lLabel.Location = New System.Drawing.Point(90, 17)
        lLabel.AutoSize = True
        lGroupBox.Controls.Add(lLabel)
        ' Size is a structure, so each assignment to a box's Size copies it, and changing lSize
        ' later would not resize boxes already created. A width of 50 leaves ten pixels between
        ' the box at x=30 (ending at 80) and the box at x=90.
        Dim lSize As Size = New System.Drawing.Size(50, 16)
        ' Row labels in the left group start at x=2 so that texts like A10 fit before the boxes at
        ' x=30. The right group uses a literal x=10 instead of this variable.
        Dim lLeft As Integer = 2

        ' Every row follows the same pattern: a label at lLeft, then the negative box and the
        ' positive box at the same y. Rows step by 25 pixels, so row n sits at y = 15 + 25n: A1 at
        ' 40, A5 at 140, A12 at 315. A new row needs both this step and a taller group.
        With mSoftEndPropertyClass
            lLabel = New System.Windows.Forms.Label()
            lLabel.Text = "A1"
            lLabel.ForeColor = Color.Black
            lLabel.Location = New System.Drawing.Point(lLeft, 40)
            lLabel.AutoSize = True
            lGroupBox.Controls.Add(lLabel)
            ' Inside the With block a leading dot reads from mSoftEndPropertyClass. Text is
            ' assigned once from the property and is not bound to it, so later changes on either
            ' side do not reach the other.
            TBSoftNA1 = New MyTextBox
            TBSoftNA1.Text = .SOFTN_END01
            TBSoftNA1.Location = New System.Drawing.Point(30, 40)
            TBSoftNA1.Size = lSize
            lGroupBox.Controls.Add(TBSoftNA1)
            TBSoftPA1 = New MyTextBox
            TBSoftPA1.Text = .SOFTP_END01
            TBSoftPA1.Location = New System.Drawing.Point(90, 40)
            TBSoftPA1.Size = lSize
            lGroupBox.Controls.Add(TBSoftPA1)

            lLabel = New System.Windows.Forms.Label()
            lLabel.Text = "A2"
            lLabel.ForeColor = Color.Black
            lLabel.Location = New System.Drawing.Point(lLeft, 65)
            lLabel.AutoSize = True
            lGroupBox.Controls.Add(lLabel)
            ' Same row layout as A1 moved down 25 pixels; the label, the box pair and the property
            ' suffix all change together.
            TBSoftNA2 = New MyTextBox
            TBSoftNA2.Text = .SOFTN_END02
            TBSoftNA2.Location = New System.Drawing.Point(30, 65)
            TBSoftNA2.Size = lSize
            lGroupBox.Controls.Add(TBSoftNA2)
            TBSoftPA2 = New MyTextBox
            TBSoftPA2.Text = .SOFTP_END02
            TBSoftPA2.Location = New System.Drawing.Point(90, 65)
            TBSoftPA2.Size = lSize
            lGroupBox.Controls.Add(TBSoftPA2)

            lLabel = New System.Windows.Forms.Label()
            lLabel.Text = "A3"
            lLabel.ForeColor = Color.Black
            lLabel.Location = New System.Drawing.Point(lLeft, 90)
            lLabel.AutoSize = True
            lGroupBox.Controls.Add(lLabel)
            TBSoftNA3 = New MyTextBox
            TBSoftNA3.Text = .SOFTN_END03
            TBSoftNA3.Location = New System.Drawing.Point(30, 90)
            TBSoftNA3.Size = lSize
            lGroupBox.Controls.Add(TBSoftNA3)
            TBSoftPA3 = New MyTextBox
            TBSoftPA3.Text = .SOFTP_END03
            TBSoftPA3.Location = New System.Drawing.Point(90, 90)
            TBSoftPA3.Size = lSize
            lGroupBox.Controls.Add(TBSoftPA3)

            lLabel = New System.Windows.Forms.Label()
            lLabel.Text = "A4"
            lLabel.ForeColor = Color.Black
            lLabel.Location = New System.Drawing.Point(lLeft, 115)
            lLabel.AutoSize = True
            lGroupBox.Controls.Add(lLabel)
            TBSoftNA4 = New MyTextBox
            TBSoftNA4.Text = .SOFTN_END04
            TBSoftNA4.Location = New System.Drawing.Point(30, 115)
            TBSoftNA4.Size = lSize
            lGroupBox.Controls.Add(TBSoftNA4)
            TBSoftPA4 = New MyTextBox
            TBSoftPA4.Text = .SOFTP_END04
            TBSoftPA4.Location = New System.Drawing.Point(90, 115)
            TBSoftPA4.Size = lSize
            lGroupBox.Controls.Add(TBSoftPA4)

            lLabel = New System.Windows.Forms.Label()
            lLabel.Text = "A5"
            lLabel.ForeColor = Color.Black
            lLabel.Location = New System.Drawing.Point(lLeft, 140)
            lLabel.AutoSize = True
            lGroupBox.Controls.Add(lLabel)
            TBSoftNA5 = New MyTextBox
            TBSoftNA5.Text = .SOFTN_END05
            TBSoftNA5.Location = New System.Drawing.Point(30, 140)
            TBSoftNA5.Size = lSize
            lGroupBox.Controls.Add(TBSoftNA5)
            TBSoftPA5 = New MyTextBox
            TBSoftPA5.Text = .SOFTP_END05
            TBSoftPA5.Location = New System.Drawing.Point(90, 140)
            TBSoftPA5.Size = lSize
            lGroupBox.Controls.Add(TBSoftPA5)

            lLabel = New System.Windows.Forms.Label()
            lLabel.Text = "A6"
            lLabel.ForeColor = Color.Black
            lLabel.Location = New System.Drawing.Point(lLeft, 165)
            lLabel.AutoSize = True
            lGroupBox.Controls.Add(lLabel)
            TBSoftNA6 = New MyTextBox
            TBSoftNA6.Text = .SOFTN_END06
            TBSoftNA6.Location = New System.Drawing.Point(30, 165)
            TBSoftNA6.Size = lSize
            lGroupBox.Controls.Add(TBSoftNA6)
            TBSoftPA6 = New MyTextBox
            TBSoftPA6.Text = .SOFTP_END06
            TBSoftPA6.Location = New System.Drawing.Point(90, 165)
            TBSoftPA6.Size = lSize
            lGroupBox.Controls.Add(TBSoftPA6)

            lLabel = New System.Windows.Forms.Label()
            lLabel.Text = "A7"
            lLabel.ForeColor = Color.Black
            lLabel.Location = New System.Drawing.Point(lLeft, 190)
            lLabel.AutoSize = True
            lGroupBox.Controls.Add(lLabel)
            TBSoftNA7 = New MyTextBox
            TBSoftNA7.Text = .SOFTN_END07
            TBSoftNA7.Location = New System.Drawing.Point(30, 190)
            TBSoftNA7.Size = lSize
            lGroupBox.Controls.Add(TBSoftNA7)
            TBSoftPA7 = New MyTextBox
            TBSoftPA7.Text = .SOFTP_END07
            TBSoftPA7.Location = New System.Drawing.Point(90, 190)
            TBSoftPA7.Size = lSize
            lGroupBox.Controls.Add(TBSoftPA7)

            lLabel = New System.Windows.Forms.Label()
            lLabel.Text = "A8"
            lLabel.ForeColor = Color.Black
            lLabel.Location = New System.Drawing.Point(lLeft, 215)
            lLabel.AutoSize = True
            lGroupBox.Controls.Add(lLabel)
            TBSoftNA8 = New MyTextBox
            TBSoftNA8.Text = .SOFTN_END08
            TBSoftNA8.Location = New System.Drawing.Point(30, 215)
            TBSoftNA8.Size = lSize
            lGroupBox.Controls.Add(TBSoftNA8)
            TBSoftPA8 = New MyTextBox
            TBSoftPA8.Text = .SOFTP_END08
            TBSoftPA8.Location = New System.Drawing.Point(90, 215)
            TBSoftPA8.Size = lSize
            lGroupBox.Controls.Add(TBSoftPA8)

            lLabel = New System.Windows.Forms.Label()
            lLabel.Text = "A9"
            lLabel.ForeColor = Color.Black
            lLabel.Location = New System.Drawing.Point(lLeft, 240)
            lLabel.AutoSize = True
            lGroupBox.Controls.Add(lLabel)
            TBSoftNA9 = New MyTextBox
            TBSoftNA9.Text = .SOFTN_END09
            TBSoftNA9.Location = New System.Drawing.Point(30, 240)
            TBSoftNA9.Size = lSize
            lGroupBox.Controls.Add(TBSoftNA9)
            TBSoftPA9 = New MyTextBox
            TBSoftPA9.Text = .SOFTP_END09
            TBSoftPA9.Location = New System.Drawing.Point(90, 240)
            TBSoftPA9.Size = lSize
            lGroupBox.Controls.Add(TBSoftPA9)

            ' From A10 on, the property suffix has two digits without padding (END10). Rows A1 to
            ' A9 use a leading zero (END01 to END09), so the suffix always matches the row number.
            lLabel = New System.Windows.Forms.Label()
            lLabel.Text = "A10"
            lLabel.ForeColor = Color.Black
            lLabel.Location = New System.Drawing.Point(lLeft, 265)
            lLabel.AutoSize = True
            lGroupBox.Controls.Add(lLabel)
            TBSoftNA10 = New MyTextBox
            TBSoftNA10.Text = .SOFTN_END10
            TBSoftNA10.Location = New System.Drawing.Point(30, 265)
            TBSoftNA10.Size = lSize
            lGroupBox.Controls.Add(TBSoftNA10)
            TBSoftPA10 = New MyTextBox
            TBSoftPA10.Text = .SOFTP_END10
            TBSoftPA10.Location = New System.Drawing.Point(90, 265)
            TBSoftPA10.Size = lSize
            lGroupBox.Controls.Add(TBSoftPA10)

            lLabel = New System.Windows.Forms.Label()
            lLabel.Text = "A11"
            lLabel.ForeColor = Color.Black
            lLabel.Location = New System.Drawing.Point(lLeft, 290)
            lLabel.AutoSize = True
            lGroupBox.Controls.Add(lLabel)
            TBSoftNA11 = New MyTextBox
            TBSoftNA11.Text = .SOFTN_END11
            TBSoftNA11.Location = New System.Drawing.Point(30, 290)
            TBSoftNA11.Size = lSize
            lGroupBox.Controls.Add(TBSoftNA11)
            TBSoftPA11 = New MyTextBox
            TBSoftPA11.Text = .SOFTP_END11
            TBSoftPA11.Location = New System.Drawing.Point(90, 290)
            TBSoftPA11.Size = lSize
            lGroupBox.Controls.Add(TBSoftPA11)

            ' Last row of the left group at y=315. The group height of 340 only leaves room up to
            ' here, so moving this row down needs a taller group.
            lLabel = New System.Windows.Forms.Label()
            lLabel.Text = "A12"
            lLabel.ForeColor = Color.Black
            lLabel.Location = New System.Drawing.Point(lLeft, 315)
            lLabel.AutoSize = True
            lGroupBox.Controls.Add(lLabel)
            TBSoftNA12 = New MyTextBox
            TBSoftNA12.Text = .SOFTN_END12
            TBSoftNA12.Location = New System.Drawing.Point(30, 315)
            TBSoftNA12.Size = lSize
            lGroupBox.Controls.Add(TBSoftNA12)
            TBSoftPA12 = New MyTextBox
            TBSoftPA12.Text = .SOFTP_END12
            TBSoftPA12.Location = New System.Drawing.Point(90, 315)
            TBSoftPA12.Size = lSize
            lGroupBox.Controls.Add(TBSoftPA12)
        End With

        ' The right group reuses the lGroupBox variable; the left group stays in Me.Controls. At
        ' 240 high it fits six rows ending at 165 + 16 = 181.
        lGroupBox = New GroupBox
        lGroupBox.Text = MyLocals.MSETPDrehm
        lGroupBox.Location = New System.Drawing.Point(180, 15)
        lGroupBox.Size = New System.Drawing.Size(160, 240)
        Me.Controls.Add(lGroupBox)

        ' Header texts here come from MyLocals, while the left group's headers are fixed strings.
        ' The x positions 30 and 90 again match the two box columns.
        lLabel = New System.Windows.Forms.Label()
        lLabel.Text = MyLocals.MSETPProgram
        lLabel.ForeColor = Color.Black
        lLabel.Location = New System.Drawing.Point(30, 17)
        lLabel.AutoSize = True
        lGroupBox.Controls.Add(lLabel)
        lLabel = New System.Windows.Forms.Label()
        lLabel.Text = MyLocals.MSETPKommando
        lLabel.ForeColor = Color.Black
        lLabel.Location = New System.Drawing.Point(90, 17)
        lLabel.AutoSize = True
        lGroupBox.Controls.Add(lLabel)

        ' Uses the same 25-pixel row step and the shared lSize as the left group. The labels start
        ' at x=10, and only rows A1 to A6 exist, so there are no fields for A7 onward.
        With mSoftEndPropertyClass
            lLabel = New System.Windows.Forms.Label()
            lLabel.Text = "A1"
            lLabel.ForeColor = Color.Black
            lLabel.Location = New System.Drawing.Point(10, 40)
            lLabel.AutoSize = True
            lGroupBox.Controls.Add(lLabel)
            TBMonA1 = New MyTextBox
            ' The first column reads TORQMON_DEF1. These suffixes have no leading zero, unlike the
            ' SOFTN_END and SOFTP_END properties.
            TBMonA1.Text = .TORQMON_DEF1
            TBMonA1.Location = New System.Drawing.Point(30, 40)
            TBMonA1.Size = lSize
            lGroupBox.Controls.Add(TBMonA1)
            TBMonComA1 = New MyTextBox
            ' The second column for the same row reads TORQMON_COM_DEF1; both boxes share y=40
            ' with the row label.
            TBMonComA1.Text = .TORQMON_COM_DEF1
            TBMonComA1.Location = New System.Drawing.Point(90, 40)
            TBMonComA1.Size = lSize
            lGroupBox.Controls.Add(TBMonComA1)

            lLabel = New System.Windows.Forms.Label()
            lLabel.Text = "A2"
            lLabel.ForeColor = Color.Black
            lLabel.Location = New System.Drawing.Point(10, 65)
            lLabel.AutoSize = True
            lGroupBox.Controls.Add(lLabel)
            TBMonA2 = New MyTextBox
            TBMonA2.Text = .TORQMON_DEF2
            TBMonA2.Location = New System.Drawing.Point(30, 65)
            TBMonA2.Size = lSize
            lGroupBox.Controls.Add(TBMonA2)
            TBMonComA2 = New MyTextBox
            TBMonComA2.Text = .TORQMON_COM_DEF2
            TBMonComA2.Location = New System.Drawing.Point(90, 65)
            TBMonComA2.Size = lSize
            lGroupBox.Controls.Add(TBMonComA2)

            lLabel = New System.Windows.Forms.Label()
            lLabel.Text = "A3"
            lLabel.ForeColor = Color.Black
            lLabel.Location = New System.Drawing.Point(10, 90)
            lLabel.AutoSize = True
            lGroupBox.Controls.Add(lLabel)
            TBMonA3 = New MyTextBox
            TBMonA3.Text = .TORQMON_DEF3
            TBMonA3.Location = New System.Drawing.Point(30, 90)
            TBMonA3.Size = lSize
            lGroupBox.Controls.Add(TBMonA3)
            TBMonComA3 = New MyTextBox
            TBMonComA3.Text = .TORQMON_COM_DEF3
            TBMonComA3.Location = New System.Drawing.Point(90, 90)
            TBMonComA3.Size = lSize
            lGroupBox.Controls.Add(TBMonComA3)

            lLabel = New System.Windows.Forms.Label()
            lLabel.Text = "A4"
            lLabel.ForeColor = Color.Black
            lLabel.Location = New System.Drawing.Point(10, 115)
            lLabel.AutoSize = True
            lGroupBox.Controls.Add(lLabel)
            TBMonA4 = New MyTextBox
            TBMonA4.Text = .TORQMON_DEF4
            TBMonA4.Location = New System.Drawing.Point(30, 115)
            TBMonA4.Size = lSize
            lGroupBox.Controls.Add(TBMonA4)
            TBMonComA4 = New MyTextBox
            TBMonComA4.Text = .TORQMON_COM_DEF4
            TBMonComA4.Location = New System.Drawing.Point(90, 115)
            TBMonComA4.Size = lSize
            lGroupBox.Controls.Add(TBMonComA4)

            lLabel = New System.Windows.Forms.Label()
            lLabel.Text = "A5"
            lLabel.ForeColor = Color.Black
            lLabel.Location = New System.Drawing.Point(10, 140)
            lLabel.AutoSize = True
            lGroupBox.Controls.Add(lLabel)
            TBMonA5 = New MyTextBox
            TBMonA5.Text = .TORQMON_DEF5
            TBMonA5.Location = New System.Drawing.Point(30, 140)
            TBMonA5.Size = lSize
            lGroupBox.Controls.Add(TBMonA5)
            TBMonComA5 = New MyTextBox
            TBMonComA5.Text = .TORQMON_COM_DEF5
            TBMonComA5.Location = New System.Drawing.Point(90, 140)
            TBMonComA5.Size = lSize
            lGroupBox.Controls.Add(TBMonComA5)

            lLabel = New System.Windows.Forms.Label()
            lLabel.Text = "A6"
            lLabel.ForeColor = Color.Black
            lLabel.Location = New System.Drawing.Point(10, 165)
            lLabel.AutoSize = True
            lGroupBox.Controls.Add(lLabel)
            ' Last row of the right group at y=165. The pattern stops at six rows, even though the
            ' left group has twelve.
            TBMonA6 = New MyTextBox
            TBMonA6.Text = .TORQMON_DEF6
            TBMonA6.Location = New System.Drawing.Point(30, 165)
            TBMonA6.Size = lSize
            lGroupBox.Controls.Add(TBMonA6)
            TBMonComA6 = New MyTextBox
            TBMonComA6.Text = .TORQMON_COM_DEF6
            TBMonComA6.Location = New System.Drawing.Point(90, 165)
            TBMonComA6.Size = lSize
            lGroupBox.Controls.Add(TBMonComA6)
        End With
    End Sub

End Class
