' Tab page that hosts a SimTextBox and paints a line-number strip beside it, redrawn on resize, on
' the box's vertical scroll and on paint. Its file type reports the content as not editable.
Imports System.Windows.Forms.VisualStyles.VisualStyleElement

Public Class SimTabPage
    Inherits BaseTabPage

    Public Sub New(ByRef aMainForm As MainFormExt, ByVal aFilename As String)
        MyBase.New()
        mMainForm = aMainForm
        mFileName = aFilename
        mTextBox = New SimTextBox(aMainForm, aFilename)
        Controls.Add(mTextBox)
        setFont(aMainForm.mFont)
    End Sub
    Public Overrides Sub setFont(aFont As System.Drawing.Font)
        mTextBox.Font = aFont
        drawLineNumbers()
    End Sub
    Public Sub drawLineNumbers()
        ' Numbers are skipped with the AvalonEdit setting on, or while a text box is highlighting.
        If Globals.mMDIParent.mSettings._avalonedit = True Then
            Exit Sub
        End If
        If BaseTextBox.mIsHighlighting = True Then
            Exit Sub
        End If
        Dim txbGraphics As System.Drawing.Graphics = CreateGraphics()
        Dim yPos As Single = mTextBox.getFirstCharPos
        Dim LineHeight As Single = mTextBox.getLineHeight
        ' The first character's y is negative once scrolled. For example, yPos = -48 with
        ' LineHeight 16 gives first index 3, and with a height of 160, last index (160 + 48) / 16
        ' = 13.
        Dim firstVisibleIndex As Integer = yPos / LineHeight * -1
        Dim lastVisibleIndex As Integer = (mTextBox.Height - yPos) / LineHeight

        ' This runs before the fill below, which uses mTextWidth for the strip width.
        handleSizeChanged(txbGraphics, lastVisibleIndex)
        ' Places the first number at the top of the first visible line; numbers are 1-based (i +
        ' 1).
        Dim yPosInt As Integer = yPos + LineHeight * firstVisibleIndex
        Dim maxRect As New System.Drawing.Rectangle(0, 0, CInt(mTextWidth.Width), Height)
        txbGraphics.FillRectangle(Brushes.Cornsilk, maxRect)
        For i As Integer = firstVisibleIndex To lastVisibleIndex
            txbGraphics.DrawString(CStr(i + 1), mTextBox.Font, Brushes.Black, 0, yPosInt)
            yPosInt = yPosInt + LineHeight

        Next
        txbGraphics.Dispose()
    End Sub


    Private Sub SimTabPage_SizeChanged(sender As Object, e As System.EventArgs) Handles Me.SizeChanged
        drawLineNumbers()
    End Sub
    Private Sub SimTextBox_VSrcroll(sender As Object, e As System.EventArgs) Handles mTextBox.VScroll
        drawLineNumbers()
    End Sub
    Private Sub SimTextBox_Paint(sender As Object, e As System.EventArgs) Handles Me.Paint
        drawLineNumbers()
    End Sub

    Public Overrides Function getFileType() As FileTypes
        Return FileTypes.noteditable
    End Function
End Class
