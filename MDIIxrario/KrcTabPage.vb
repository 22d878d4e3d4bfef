Public Class KrcTabPage
    Inherits BaseTabPage

    Public Sub New(ByRef aMainForm As MainFormExt, aFilename As String)
        MyBase.New()
        mMainForm = aMainForm
        mFileName = aFilename
        ToolTipText = aFilename

        mTextBox = New KrcTextBox(aMainForm, aFilename)
        ' The box has its window already (highlightAll in its constructor asks for its Handle). Mono
        ' moves it onto the page on Controls.Add only if the page has its window by then; a tab added
        ' behind others got that from drawLineNumbers, never moved the box, and showed no text.
        CreateHandle()
        Controls.Add(mTextBox)

    End Sub

    Public Overrides Sub setFont(aFont As System.Drawing.Font)
        mTextBox.SetFont(aFont)
        drawLineNumbers()
    End Sub

    Public Overrides Function IsDirty() As Boolean
        Return mTextBox.isDirty
    End Function

    ''' <summary>
    ''' This file type has nothing to commit, so the call does nothing.
    ''' </summary>
    Public Overrides Sub CommitFolgen()
    End Sub

    Public Sub drawLineNumbers()
        If Not Globals.mMDIParent.mSettings._avalonedit AndAlso Not BaseTextBox.mIsHighlighting Then
            ' Numbers draw straight onto the tab page, and lastLine counts the page height, not
            ' the text box height.
            Dim g As System.Drawing.Graphics = Me.CreateGraphics()
            Dim yStart As Single, firstLine As Integer, lastLine As Integer
            Dim lh As Single
            Dim linePos As Integer

            yStart = mTextBox.getFirstCharPos()
            lh = mTextBox.getLineHeight()
            firstLine = CInt(-yStart / lh)
            lastLine = CInt((Me.Height - yStart) / lh)

            handleSizeChanged(g, lastLine)
            linePos = CInt(yStart + lh * firstLine)
            Dim wholeRect As New Rectangle(0, 0, CInt(mTextWidth.Width), Me.Height)
            g.FillRectangle(System.Drawing.Brushes.Cornsilk, wholeRect)
            Dim i As Integer
            For i = firstLine To lastLine
                g.DrawString(CStr(i + 1), mTextBox.Font, Brushes.Black, 0, linePos)
                linePos = CInt(linePos + lh)
            Next i
            g.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' A resize changes how many lines fit, so the numbers are drawn again.
    ''' </summary>
    Private Sub CommonTabPage_SizeChanged(sender As Object, e As System.EventArgs) Handles Me.SizeChanged
        drawLineNumbers()
    End Sub

    Private Sub InitializeComponent()
        Me.SuspendLayout()
        ' 
        ' KrcTabPage
        ' 
        Me.ResumeLayout(False)

    End Sub

    ''' <summary>
    ''' A repaint wipes the hand-drawn numbers, so they are drawn again here.
    ''' </summary>
    Private Sub CommonTabPage_Paint(sender As Object, e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        drawLineNumbers()
    End Sub

    Public Overrides Function getFileType() As FileTypes
        Return FileTypes.fileTypeKrc
    End Function
End Class
