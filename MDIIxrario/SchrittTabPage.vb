''' <summary>
''' Hosts one SchrittTextBox for a file and paints line numbers into the page's left margin. The
''' constructor builds the text box from the main form and file name, then applies the main form's
''' font. The font change refreshes the text box view and redraws the numbers. Numbers are also
''' redrawn on every resize, vertical scroll and paint, but only when the avalonedit setting is off
''' and highlighting is not running. The dirty state comes from the text box.
''' </summary>
Public Class SchrittTabPage
    Inherits BaseTabPage

    Public Sub New(ByVal aMainForm As MainFormExt, ByVal aFilename As String)
        MyBase.new()

        mMainForm = aMainForm
        mFileName = aFilename
        ToolTipText = aFilename
        mTextBox = New SchrittTextBox(aMainForm, aFilename)
        Me.Controls.Add(mTextBox)
        ' This must follow creating mTextBox, because setFont writes to it.
        setFont(aMainForm.mFont)
    End Sub

    Public Overrides Sub setFont(ByVal aFont As Font)
        mTextBox.Font = aFont
        mTextBox.UpdateView()
        drawLineNumbers()
    End Sub

    Public Overrides Sub CommitFolgen()
    End Sub

    Public Overrides Function IsDirty() As Boolean
        Return (mTextBox.isDirty)
    End Function

    Public Sub drawLineNumbers()
        ' When either condition fails, nothing is drawn and the margin keeps its old contents.
        If Globals.mMDIParent.mSettings._avalonedit = False AndAlso BaseTextBox.mIsHighlighting = False Then
            ' Drawing through CreateGraphics is not kept by the control, so each scroll, resize
            ' and paint draws the numbers again.
            Using g As Graphics = CreateGraphics()
            Dim firstPos As Single = mTextBox.getFirstCharPos()
            Dim lineHeight As Single = mTextBox.getLineHeight()
            ' firstPos is zero or negative once scrolled, so negating it gives the count of lines
            ' above the view. CInt rounds to the nearest value, so a half-hidden line may be
            ' counted as visible.
            Dim ersteZeile As Integer = CInt(-firstPos / lineHeight)
            ' With height 300, firstPos -45 and lineHeight 15, this gives (300 + 45) / 15 = 23.
            Dim letzteZeile As Integer = CInt((mTextBox.Height - firstPos) / lineHeight)
            ' This call runs before mTextWidth is read for the margin rectangle.
            handleSizeChanged(g, letzteZeile)
            ' Top of the first visible line: -45 + 15 * 3 = 0.
            Dim currentPos As Integer = CInt(firstPos + lineHeight * ersteZeile)
            Dim Color1 As New Rectangle(0, 0, CInt(mTextWidth.Width), Me.Height)
            ' Filling the margin first covers the numbers from the previous scroll position.
            g.FillRectangle(Brushes.Cornsilk, Color1)
            For i As Integer = ersteZeile To letzteZeile
                ' Numbers are shown 1-based.
                g.DrawString(CStr(i + 1), mTextBox.Font, Brushes.Black, 0.0F, CSng(currentPos))
                currentPos = CInt(currentPos + lineHeight)
            Next
            End Using
        End If
    End Sub

    Private Sub MakroTabPage_SizeChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Me.SizeChanged
        drawLineNumbers()
    End Sub

    Private Sub MakroTextBox_VScroll(ByVal sender As Object, ByVal e As EventArgs) Handles mTextBox.VScroll
        drawLineNumbers()
    End Sub

    Private Sub MakroTabPage_Paint(ByVal sender As Object, ByVal e As PaintEventArgs) Handles Me.Paint
        drawLineNumbers()
    End Sub

    Public Overrides Function getFileType() As FileTypes
        Return FileTypes.fileTypeSchritt
    End Function
End Class
