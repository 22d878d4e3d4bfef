' Sets up a tab page for one file, with a text editor above a list control in a horizontal split
' and a line-number gutter painted over the editor panel. The constructor stores the main form and
' file name, creates the editor, and then calls initControls, which links the list and the editor
' to each other. Resize, scroll, splitter and paint events all call drawLineNumbers. That method
' works out which lines are visible from the editor's first-character offset and its line height.
Option Strict On
Option Explicit On

Imports System.Windows.Forms
Imports System.Drawing

Public Class AbbTabPage
    Inherits BaseTabPage

#Region "Members"
    Public mDatListCtrl As DatListCtrlAbb
#End Region

    Public Sub New(ByRef aMainForm As MainFormExt, ByVal aFilename As String)
        mMainForm = aMainForm
        mFileName = aFilename
        Me.ToolTipText = aFilename
        Me.mTextBox = New AbbTextBox(aMainForm, aFilename)
        initControls()
    End Sub

    Public Overrides Sub initControls()
        mSplitContainer = New SplitContainer
        mSplitContainer.Dock = DockStyle.Fill
        mSplitContainer.Orientation = Orientation.Horizontal
        Me.Controls.Add(mSplitContainer)
        mSplitContainer.Panel1.Controls.Add(mTextBox)

        mDatListCtrl = New DatListCtrlAbb(CType(mTextBox, AbbTextBox))
        mDatListCtrl.Dock = DockStyle.Fill
        mSplitContainer.Panel2.Controls.Add(mDatListCtrl)

        mTextBox.mDatListCtrl = Me.mDatListCtrl
        mDatListCtrl.updateView()
    End Sub

    Public Overrides Sub setFont(ByVal aFont As Font)
        mTextBox.SetFont(aFont)
        Me.drawLineNumbers()
    End Sub

    Public Overrides Function IsDirty() As Boolean
        Return mTextBox.isDirty
    End Function

    Public Sub drawLineNumbers()
        ' The gutter is drawn only when the avalonedit setting is off and no highlighting is
        ' running.
        If mMDIParent.mSettings._avalonedit = False AndAlso BaseTextBox.mIsHighlighting = False Then
            Dim g As Graphics = Me.mSplitContainer.Panel1.CreateGraphics()
            Dim firstCharPos As Single = mTextBox.getFirstCharPos()
            Dim LineHeight As Single = mTextBox.getLineHeight()
            ' Example: if firstCharPos is -45 and LineHeight is 15, the first visible line index
            ' is 3 and yPos becomes -45+45=0. With a Height of 300, lastVLine is (300+45)/15=23,
            ' so the labels 4 to 24 are drawn.
            Dim tmpFirstVLine As Integer = CInt(-firstCharPos / LineHeight)
            Dim lastVLine As Integer = CInt((Me.Height - firstCharPos) / LineHeight)
            handleSizeChanged(g, lastVLine)
            Dim yPos As Integer = CInt(firstCharPos + LineHeight * tmpFirstVLine)
            Dim r As New Rectangle(0, 0, CInt(mTextWidth.Width), Me.Height)
            g.FillRectangle(Brushes.Cornsilk, r)

            For i As Integer = tmpFirstVLine To lastVLine
                g.DrawString(CStr(i + 1), mTextBox.Font, Brushes.Black, 0.0F, yPos)
                yPos = CInt(yPos + LineHeight)
            Next
            ' The Graphics comes from CreateGraphics, so it has to be disposed here.
            g.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' This draws the same gutter without the settings check and takes its bottom line from the
    ''' editor's height, not the page's.
    ''' </summary>
    Sub drawLineNumbersOnPaint(ByVal e As PaintEventArgs)
        Dim g As Graphics = Me.mSplitContainer.Panel1.CreateGraphics()
        Dim firstCharPos As Single = mTextBox.getFirstCharPos()
        Dim LineHeight As Single = mTextBox.getLineHeight()
        Dim tmpFirstVLine As Integer = CInt(-firstCharPos / LineHeight)
        Dim lastVLine As Integer = CInt((mTextBox.Height - firstCharPos) / LineHeight)
        Dim yPos As Integer = CInt(firstCharPos + LineHeight * tmpFirstVLine)
        Dim r As New Rectangle(0, 0, CInt(mTextWidth.Width), Me.Height)
        g.FillRectangle(Brushes.Cornsilk, r)

        For i As Integer = tmpFirstVLine To lastVLine
            g.DrawString(CStr(i + 1), mTextBox.Font, Brushes.Black, 0.0F, yPos)
            yPos = CInt(yPos + LineHeight)
        Next
        g.Dispose()
    End Sub

    'Redraw the line numbers
    Private Sub AbbTabPage_SizeChanged(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.SizeChanged
        Me.drawLineNumbers()
    End Sub

    Sub AbbTabPage_VScroll(ByVal sender As Object, ByVal e As System.EventArgs) Handles mTextBox.VScroll
        Me.drawLineNumbers()
    End Sub

    Sub FolgeTabPage_SplitterMoved(ByVal sender As Object, ByVal e As System.EventArgs) Handles mSplitContainer.SplitterMoved
        If TypeOf Me.mTextBox Is FolgeTextBox Then
            Me.drawLineNumbers()
        End If
    End Sub

    Sub hSplitter_Paint(ByVal sender As Object, ByVal e As PaintEventArgs) Handles mSplitContainer.Panel1.Paint
        ' A Static local in an instance method is kept per instance, so each page sets its
        ' splitter once.
        Static firstTime As Boolean = True
        If firstTime = True Then
            ' Example: a page 500 pixels high gets a splitter distance of 400.
            Me.mSplitContainer.SplitterDistance = CInt(Me.Height * 8 / 10)
            firstTime = False
        End If
        Me.drawLineNumbers()
    End Sub

    Private Sub InitializeComponent()
        Me.SuspendLayout()
        'AbbTabPage
        Me.ResumeLayout(False)

    End Sub

    Public Overrides Function getFileType() As FileTypes
        Return FileTypes.fileTypeAbb
    End Function
End Class
