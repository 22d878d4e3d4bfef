' Tab pages for program editors. FolgeTabPage paints line numbers for its text box into the left
' panel of its split container. It works out the visible lines from the text box's scroll offset
' and line height, and setFont redraws them after a font change. FolgeTabPageK is an abstract base
' that holds a DatListCtrlKrc and takes the main form in its constructor.
Imports System.Windows.Forms

Public Class FolgeTabPage
    Inherits BaseTabPage

    Public mDatListCtrl As DatListCtrl

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub drawLineNumbers()
        ' Skipped when the _avalonedit setting is on, and while highlighting is in progress.
        If Globals.mMDIParent.mSettings._avalonedit = False Then

            If Not BaseTextBox.mIsHighlighting Then
                Dim lGraphics As Drawing.Graphics = Me.mSplitContainer.Panel1.CreateGraphics

                Dim lFirstCharPos As Single = Me.mTextBox.getFirstCharPos
                Dim lLineheight As Single = Me.mTextBox.getLineHeight
                ' getFirstCharPos is negative once the text is scrolled. Example: -150 with a line
                ' height of 15 gives lFromline 10 and ypos -150 + 15 * 10 = 0, so the first label,
                ' 11, sits at the top. lToLine covers the text box height plus the scrolled part.
                Dim lFromline As Integer = CInt(-lFirstCharPos / lLineheight)
                Dim lToLine As Integer = CInt((Me.mTextBox.Height - lFirstCharPos) / lLineheight)
                Me.handleSizeChanged(lGraphics, lToLine)
                Dim ypos As Integer = CInt((lFirstCharPos + lLineheight * lFromline))

                Dim wrectangle As New Drawing.Rectangle(0, 0, CInt(Me.mTextWidth.Width), Me.Height)

                ' The margin is filled across mTextWidth's width before the numbers are drawn, so
                ' old numbers do not show through.
                lGraphics.FillRectangle(Drawing.Brushes.Cornsilk, wrectangle)

                For i As Integer = lFromline To lToLine
                    lGraphics.DrawString(CStr(i + 1), Me.mTextBox.Font, Drawing.Brushes.Black, 0, ypos)
                    ypos = CInt((ypos + lLineheight))
                Next i
                lGraphics.Dispose()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same drawing as drawLineNumbers, but without the setting and highlighting checks and without
    ''' handleSizeChanged.
    ''' </summary>
    Public Sub drawLineNumbersOnPaint(ByVal e As PaintEventArgs)
        Dim lGraphics As Drawing.Graphics = Me.mSplitContainer.Panel1.CreateGraphics

        Dim lFirstCharPos As Single = Me.mTextBox.getFirstCharPos
        Dim lLineheight As Single = Me.mTextBox.getLineHeight
        Dim lFromline As Integer = CInt(-lFirstCharPos / lLineheight)
        Dim lToLine As Integer = CInt((Me.mTextBox.Height - lFirstCharPos) / lLineheight)
        Dim ypos As Integer = CInt((lFirstCharPos + lLineheight * lFromline))

        Dim wrectangle As New Drawing.Rectangle(0, 0, CInt(Me.mTextWidth.Width), Me.Height)

        lGraphics.FillRectangle(Drawing.Brushes.Cornsilk, wrectangle)

        For i As Integer = lFromline To lToLine
            lGraphics.DrawString(CStr(i + 1), Me.mTextBox.Font, Drawing.Brushes.Black, 0, ypos)
            ypos = CInt((ypos + lLineheight))
        Next i
        lGraphics.Dispose()
    End Sub

    Public Overrides Sub setFont(ByVal aFont As System.Drawing.Font)
        Me.mTextBox.Font = aFont
        Dim dlistctrl As System.Windows.Forms.ListView = TryCast(Me.mDatListCtrl, System.Windows.Forms.ListView)
        ' The font is set, then the view is updated, then the line numbers are drawn, so the
        ' numbers are drawn only after the text box has taken the new font.
        Me.mTextBox.UpdateView()
        Me.drawLineNumbers()
    End Sub
    Public Overrides Function getFileType() As FileTypes
        Return FileTypes.fileTypeFolge
    End Function
End Class

Public MustInherit Class FolgeTabPageK
    Inherits BaseTabPage

    Public mDatListCtrl As DatListCtrlKrc

    Public Sub New(ByVal aMainForm As MainFormExt)
        Me.mMainForm = aMainForm
    End Sub
End Class
