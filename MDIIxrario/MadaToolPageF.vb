' Shows the tool and frame entries that FanucTools loads from an unzipped folder, as a tab page
' with two side-by-side group boxes. The constructor fills each group with a combo box listing the
' entries as "n: name", plus six text boxes: X, Y and Z in mm, and W, P and R in degrees. Picking
' an entry stores its index in mToolNo or mFrameNo, and the matching update routine then copies
' that entry's six values into the boxes. The constructor's last two lines select index 0 in both
' combo boxes, which raises the handlers so the first tool and frame are shown as soon as the page
' is built.
Imports MDIIxrario.ToolBox
Imports ICSharpCode.SharpZipLib.Zip
Imports mainApp = MDIIxrario.GlobalVars

Public Class MadaToolPageF : Inherits TabPage

    ''' <summary>
    ''' Folder path handed to FanucTools; after construction nothing else in this class reads it.
    ''' </summary>
    Dim mUnzippedFolder As String
    ''' <summary>
    ''' Single source of the mTools and mFrames lists; both the combo boxes and the update routines
    ''' index into it.
    ''' </summary>
    Dim mFanucTools As FanucTools

    Sub New(unzippedFolder As String)
        Me.Text = "Tool"
        mUnzippedFolder = unzippedFolder
        ' Must be created before the loops below, because they read the tool and frame counts and
        ' names from it.
        mFanucTools = New FanucTools(mUnzippedFolder)

        Dim GBTool As New GroupBox
        GBTool.Text = "Tools"
        GBTool.Size = New Size(200, 200)
        GBTool.Location = New Point(5, 15)
        Me.Controls.Add(GBTool)

        ' Because CoTools is declared WithEvents, this assignment attaches the Handles handler.
        ' Adding items does not raise SelectedIndexChanged; only the index assignment at the end
        ' of the constructor does.
        CoTools = New ComboBox
        CoTools.Size = New Size(130, 16)
        CoTools.Location = New Point(50, 15)
        GBTool.Controls.Add(CoTools)

        Dim i = 0
        ' A tool at list index 0 named T becomes "1: T". Items are added in list order, so the
        ' combo box index always equals the mTools index the handler uses.
        For i = 0 To mFanucTools.mTools.Count - 1
            Dim item = CStr(i + 1)
            item = item & ": " & mFanucTools.mTools(i).name
            CoTools.Items.Add(item)
        Next

        Dim Llabel As Label
        Llabel = New Label
        Llabel.Text = "X"
        Llabel.AutoSize = True
        Llabel.Location = New Point(5, 40)
        GBTool.Controls.Add(Llabel)

        Llabel = New Label
        Llabel.Text = "Y"
        Llabel.AutoSize = True
        Llabel.Location = New Point(5, 65)
        GBTool.Controls.Add(Llabel)

        Llabel = New Label
        Llabel.Text = "Z"
        Llabel.AutoSize = True
        Llabel.Location = New Point(5, 90)
        GBTool.Controls.Add(Llabel)

        Llabel = New Label
        Llabel.Text = "W"
        Llabel.AutoSize = True
        Llabel.Location = New Point(5, 115)
        GBTool.Controls.Add(Llabel)

        Llabel = New Label
        Llabel.Text = "P"
        Llabel.AutoSize = True
        Llabel.Location = New Point(5, 140)
        GBTool.Controls.Add(Llabel)

        Llabel = New Label
        Llabel.Text = "R"
        Llabel.AutoSize = True
        Llabel.Location = New Point(5, 165)
        GBTool.Controls.Add(Llabel)

        ' Size is a structure, so each text box gets its own copy of this 80 by 16 value.
        Dim TextSize = New Size(80, 16)

        ' Rows sit 25 pixels apart, from y 40 to y 165. The axis label is at x 5, the box at x 50
        ' and the unit at x 140, so each box lines up with the label of the same height.
        TbToolx = New TextBox
        TbToolx.Location = New Point(50, 40)
        TbToolx.Size = TextSize
        GBTool.Controls.Add(TbToolx)
        Llabel = New Label
        Llabel.Text = "mm"
        Llabel.AutoSize = True
        Llabel.Location = New Point(140, 40)
        GBTool.Controls.Add(Llabel)

        TbTooly = New TextBox
        TbTooly.Location = New Point(50, 65)
        TbTooly.Size = TextSize
        GBTool.Controls.Add(TbTooly)
        Llabel = New Label
        Llabel.Text = "mm"
        Llabel.AutoSize = True
        Llabel.Location = New Point(140, 65)
        GBTool.Controls.Add(Llabel)

        TbToolz = New TextBox
        TbToolz.Location = New Point(50, 90)
        TbToolz.Size = TextSize
        GBTool.Controls.Add(TbToolz)
        Llabel = New Label
        Llabel.Text = "mm"
        Llabel.AutoSize = True
        Llabel.Location = New Point(140, 90)
        GBTool.Controls.Add(Llabel)

        TbToolw = New TextBox
        TbToolw.Location = New Point(50, 115)
        TbToolw.Size = TextSize
        GBTool.Controls.Add(TbToolw)
        Llabel = New Label
        Llabel.Text = "°"
        Llabel.AutoSize = True
        Llabel.Location = New Point(140, 115)
        GBTool.Controls.Add(Llabel)

        TbToolp = New TextBox
        TbToolp.Location = New Point(50, 140)
        TbToolp.Size = TextSize
        GBTool.Controls.Add(TbToolp)
        Llabel = New Label
        Llabel.Text = "°"
        Llabel.AutoSize = True
        Llabel.Location = New Point(140, 140)
        GBTool.Controls.Add(Llabel)

        TbToolr = New TextBox
        TbToolr.Location = New Point(50, 165)
        TbToolr.Size = TextSize
        GBTool.Controls.Add(TbToolr)
        ' This text is replaced by the R value once the final SelectedIndex assignment runs
        ' updateTool.
        TbToolr.Text = "Toolr"

        Llabel = New Label
        Llabel.Text = "°"
        Llabel.AutoSize = True
        Llabel.Location = New Point(140, 165)
        GBTool.Controls.Add(Llabel)

        ' At x 220 this group sits just right of the Tools group, which spans x 5 to 205, and uses
        ' the same row layout.
        Dim GBFrame As New GroupBox
        GBFrame.Text = "Frames"
        GBFrame.Size = New Size(200, 200)
        GBFrame.Location = New Point(220, 15)
        Me.Controls.Add(GBFrame)

        CoFrames = New ComboBox
        CoFrames.Size = New Size(130, 16)
        CoFrames.Location = New Point(50, 15)
        GBFrame.Controls.Add(CoFrames)

        i = 0
        ' Same numbering as the tool list, so the CoFrames index matches the mFrames index.
        For i = 0 To mFanucTools.mFrames.Count - 1
            Dim Item = CStr(i + 1)
            Item = Item & ": " & mFanucTools.mFrames(i).name
            CoFrames.Items.Add(Item)
        Next

        Llabel = New Label
        Llabel.Text = "X"
        Llabel.AutoSize = True
        Llabel.Location = New Point(5, 40)
        GBFrame.Controls.Add(Llabel)

        Llabel = New Label
        Llabel.Text = "Y"
        Llabel.AutoSize = True
        Llabel.Location = New Point(5, 65)
        GBFrame.Controls.Add(Llabel)

        Llabel = New Label
        Llabel.Text = "Z"
        Llabel.AutoSize = True
        Llabel.Location = New Point(5, 90)
        GBFrame.Controls.Add(Llabel)

        Llabel = New Label
        Llabel.Text = "W"
        Llabel.AutoSize = True
        Llabel.Location = New Point(5, 115)
        GBFrame.Controls.Add(Llabel)

        Llabel = New Label
        Llabel.Text = "P"
        Llabel.AutoSize = True
        Llabel.Location = New Point(5, 140)
        GBFrame.Controls.Add(Llabel)

        Llabel = New Label
        Llabel.Text = "R"
        Llabel.AutoSize = True
        Llabel.Location = New Point(5, 165)
        GBFrame.Controls.Add(Llabel)

        TbFramex = New TextBox
        TbFramex.Size = TextSize
        TbFramex.Location = New Point(50, 40)
        GBFrame.Controls.Add(TbFramex)
        Llabel = New Label
        Llabel.Text = "mm"
        Llabel.AutoSize = True
        Llabel.Location = New Point(140, 40)
        GBFrame.Controls.Add(Llabel)

        TbFramey = New TextBox
        TbFramey.Size = TextSize
        TbFramey.Location = New Point(50, 65)
        GBFrame.Controls.Add(TbFramey)
        Llabel = New Label
        Llabel.Text = "mm"
        Llabel.AutoSize = True
        Llabel.Location = New Point(140, 65)
        GBFrame.Controls.Add(Llabel)

        TbFramez = New TextBox
        TbFramez.Size = TextSize
        TbFramez.Location = New Point(50, 90)
        GBFrame.Controls.Add(TbFramez)
        Llabel = New Label
        Llabel.Text = "mm"
        Llabel.AutoSize = True
        Llabel.Location = New Point(140, 90)
        GBFrame.Controls.Add(Llabel)

        TbFramew = New TextBox
        TbFramew.Size = TextSize
        TbFramew.Location = New Point(50, 115)
        GBFrame.Controls.Add(TbFramew)
        Llabel = New Label
        Llabel.Text = "°"
        Llabel.AutoSize = True
        Llabel.Location = New Point(140, 115)
        GBFrame.Controls.Add(Llabel)

        TbFramep = New TextBox
        TbFramep.Size = TextSize
        TbFramep.Location = New Point(50, 140)
        GBFrame.Controls.Add(TbFramep)
        Llabel = New Label
        Llabel.Text = "°"
        Llabel.AutoSize = True
        Llabel.Location = New Point(140, 140)
        GBFrame.Controls.Add(Llabel)

        TbFramer = New TextBox
        TbFramer.Size = TextSize
        TbFramer.Location = New Point(50, 165)
        GBFrame.Controls.Add(TbFramer)
        Llabel = New Label
        Llabel.Text = "°"
        Llabel.AutoSize = True
        Llabel.Location = New Point(140, 165)
        GBFrame.Controls.Add(Llabel)

        ' Replaced by the frame's R value when CoFrames is set to index 0 below.
        TbFramer.Text = "framer"

        ' Must stay after every text box is created, since the handlers write into them straight
        ' away. Setting index 0 on an empty combo box throws ArgumentOutOfRangeException, so at
        ' least one tool and one frame must have been loaded.
        Me.CoTools.SelectedIndex = 0
        Me.CoFrames.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Index of the tool shown; only the CoTools handler sets it, so it always mirrors the combo
    ''' box selection.
    ''' </summary>
    Dim mToolNo As Integer
    ''' <summary>
    ''' Index of the frame shown; only the CoFrames handler sets it.
    ''' </summary>
    Dim mFrameNo As Integer

    ''' <summary>
    ''' Copies the six values of the tool at mToolNo into the tool boxes. mToolNo must be a valid
    ''' index into mTools, which holds as long as it comes from a non-empty CoTools selection.
    ''' </summary>
    Private Sub updateTool()
        TbToolx.Text = mFanucTools.mTools(mToolNo).x
        TbTooly.Text = mFanucTools.mTools(mToolNo).y
        TbToolz.Text = mFanucTools.mTools(mToolNo).z
        TbToolw.Text = mFanucTools.mTools(mToolNo).w
        TbToolp.Text = mFanucTools.mTools(mToolNo).p
        TbToolr.Text = mFanucTools.mTools(mToolNo).r
    End Sub

    ''' <summary>
    ''' Copies the six values of the frame at mFrameNo into the frame boxes, with the same index
    ''' rule as updateTool.
    ''' </summary>
    Private Sub updateFrame()
        TbFramex.Text = mFanucTools.mFrames(mFrameNo).x
        TbFramey.Text = mFanucTools.mFrames(mFrameNo).y
        TbFramez.Text = mFanucTools.mFrames(mFrameNo).z
        TbFramew.Text = mFanucTools.mFrames(mFrameNo).w
        TbFramep.Text = mFanucTools.mFrames(mFrameNo).p
        TbFramer.Text = mFanucTools.mFrames(mFrameNo).r
    End Sub

    ''' <summary>
    ''' Declared WithEvents so the Handles clauses below can bind to their SelectedIndexChanged
    ''' events.
    ''' </summary>
    Friend WithEvents CoTools As ComboBox
    Friend WithEvents CoFrames As ComboBox
    ''' <summary>
    ''' The shown code only writes to these boxes, so edits typed into them are not stored back into
    ''' mFanucTools.
    ''' </summary>
    Dim TbToolx As TextBox
    Dim TbTooly As TextBox
    Dim TbToolz As TextBox
    Dim TbToolw As TextBox
    Dim TbToolp As TextBox
    Dim TbToolr As TextBox

    Dim TbFramex As TextBox
    Dim TbFramey As TextBox
    Dim TbFramez As TextBox
    Dim TbFramew As TextBox
    Dim TbFramep As TextBox
    Dim TbFramer As TextBox

    ''' <summary>
    ''' Stores the new index before calling updateTool, because updateTool reads mToolNo rather than
    ''' taking the index as an argument.
    ''' </summary>
    Private Sub CoTools_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CoTools.SelectedIndexChanged
        mToolNo = CoTools.SelectedIndex
        updateTool()
    End Sub

    ''' <summary>
    ''' Same order as the tool handler: store mFrameNo first, then refresh the frame boxes from it.
    ''' </summary>
    Private Sub CoFrames_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CoFrames.SelectedIndexChanged
        mFrameNo = CoFrames.SelectedIndex
        updateFrame()
    End Sub

End Class
