Imports MDIIxrario.MDIExtender

Public Class CommonTabPage

    ''' <summary>
    ''' Each page hosts one CommonTextBox created for the same file name, which also serves as the
    ''' page tooltip.
    ''' </summary>
    Public Sub New(ByRef aMainForm As MainFormExt, ByVal aFilename As String)
        MyBase.New()
        mMainForm = aMainForm
        mFileName = aFilename
        ToolTipText = aFilename

        mTextBox = New CommonTextBox(aMainForm, aFilename)

        ' The box has its window already (highlightAll in its constructor asks for its Handle). Mono
        ' moves it onto the page on Controls.Add only if the page has its window by then; a tab added
        ' behind others got that from drawLineNumbers, never moved the box, and showed no text.
        CreateHandle()
        Controls.Add(mTextBox)
    End Sub

    Public Overrides Sub setFont(ByVal aFont As Font)
        mTextBox.SetFont(aFont)
        drawLineNumbers()
    End Sub

    Public Overrides Function IsDirty() As Boolean
        Return mTextBox.isDirty
    End Function

    Public Overrides Sub CommitFolgen()
    End Sub

    ''' <summary>
    ''' Line numbers are painted directly with CreateGraphics, so nothing persists. Drawing is
    ''' skipped in avalonedit mode and while highlighting is running.
    ''' </summary>
    Public Sub drawLineNumbers()
        If mMDIParent.mSettings._avalonedit Then Exit Sub

        If BaseTextBox.mIsHighlighting Then Exit Sub

        Dim targetContainer As Graphics = Me.CreateGraphics
        Dim charSpacing As Single = mTextBox.getFirstCharPos
        Dim fontSpacing As Single = mTextBox.getLineHeight
        ' The first character's position turns negative once the text is scrolled. For example, at
        ' -45 with 15 px lines, drawing starts at index 3, labelled "4".
        Dim anfangslinie As Integer = CInt(-charSpacing / fontSpacing)
        Dim endlinie As Integer = CInt((Me.Height - charSpacing) / fontSpacing)
        handleSizeChanged(targetContainer, endlinie)
        ' Aligns the first label with its text line: -45 + 15 * 3 = 0.
        Dim aPosition As Integer = CInt(charSpacing + (fontSpacing * anfangslinie))
        Dim rect As New Rectangle(0, 0, CInt(mTextWidth.Width), Me.Height)
        targetContainer.FillRectangle(Brushes.Cornsilk, rect)
        For i As Integer = anfangslinie To endlinie
            targetContainer.DrawString(CStr(1 + i), mTextBox.Font, Brushes.Black, 0, aPosition)
            ' The position is rounded on every step, so fractional line heights drift by at most
            ' one pixel per line.
            aPosition = CInt(aPosition + fontSpacing)
        Next
        targetContainer.Dispose()
    End Sub

    ''' <summary>
    ''' Resize and paint both redraw, because the numbers drawn with CreateGraphics are lost on
    ''' every repaint.
    ''' </summary>
    Private Sub CommonTabPage_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.SizeChanged
        drawLineNumbers()
    End Sub

    Private Sub CommonTabPage_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        drawLineNumbers()
    End Sub
    Public Overrides Function getFileType() As FileTypes
        Return FileTypes.fileTypeCommon
    End Function
End Class
