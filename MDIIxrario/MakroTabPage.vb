Public Class MakroTabPage
    Inherits BaseTabPage
    Public Overrides Function getFileType() As FileTypes
        Return FileTypes.fileTypeVkrcMakro
    End Function
    ''' <summary>
    ''' Builds the text box before calling setFont, since setFont and drawLineNumbers both read
    ''' mTextBox.
    ''' </summary>
    Public Sub New(ByRef aMainForm As MainFormExt, ByRef aFilename As String)
        mMainForm = aMainForm
        mFileName = aFilename
        ToolTipText = aFilename
        mTextBox = New MakroTextBox(aMainForm, aFilename)
        Controls.Add(mTextBox)


        setFont(aMainForm.mFont)

    End Sub

    Public Overloads Overrides Sub setFont(ByVal aFont As Font)
        mTextBox.Font = aFont
        mTextBox.UpdateView()
        drawLineNumbers()
    End Sub

    ''' <summary>
    ''' Left empty, so this page does nothing when the base class asks for a commit.
    ''' </summary>
    Public Overrides Sub CommitFolgen()
    End Sub

    Public Overrides Function IsDirty() As Boolean
        Return mTextBox.isDirty
    End Function

    ''' <summary>
    ''' Paints line numbers into a strip at the left of the page, unless the avalonedit setting is
    ''' on or highlighting is in progress; the paint, resize and scroll handlers below all call it.
    ''' </summary>
    Public Sub drawLineNumbers()
        If Not Globals.mMDIParent.mSettings._avalonedit Then
            If Not BaseTextBox.mIsHighlighting Then
                Dim g As Graphics
                Try
                    ' CreateGraphics can throw, for example when the control handle cannot be
                    ' made; the strip is then left unpainted until the next call.
                    g = CreateGraphics()
                Catch ex As Exception
                    Exit Sub
                End Try

                If Not g Is Nothing Then
                    Using g
                    Dim pos As Single = mTextBox.getFirstCharPos
                    Dim lineHeight As Single = mTextBox.getLineHeight
                    ' The first-character position is zero or negative once scrolled, so its
                    ' negation gives the first visible line: pos -40 and lineHeight 20 give fline
                    ' 2, and yPos 0 below.
                    Dim fline As Integer = -pos / lineHeight
                    Dim lline As Integer = (mTextBox.Height - pos) / lineHeight
                    handleSizeChanged(g, lline)
                    Dim yPos As Integer = pos + lineHeight * fline
                    Dim r As New Rectangle(0, 0, mTextWidth.Width, Me.Height)
                    g.FillRectangle(Brushes.Cornsilk, r)
                    For i = fline To lline
                        ' Lines are counted from 0 internally, so the label shows i + 1.
                        g.DrawString(i + 1, mTextBox.Font, Brushes.Black, 0, yPos)
                        yPos += lineHeight
                    Next i
                    End Using
                End If
            End If
        End If
    End Sub
    Private Sub MakroTabPage_SizeChanged(sender As Object, e As EventArgs) Handles Me.SizeChanged
        drawLineNumbers()
    End Sub
    Private Sub MakroTextBox_VScroll(sender As Object, e As EventArgs) Handles mTextBox.VScroll
        drawLineNumbers()
    End Sub
    Private Sub MakroTabPage_Paint(sender As Object, e As PaintEventArgs) Handles MyBase.Paint
        drawLineNumbers()
    End Sub

End Class
