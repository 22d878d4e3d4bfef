' Hosts a TriggerTextBox in a tab page and paints a line-number gutter beside it. The constructor
' creates the editor for the file, adds it to the page and applies the main form's font. setFont,
' resizing, vertical scrolling and every Paint event all call drawLineNumbers, so the gutter is
' repainted whenever the visible lines may have moved. Dirty state comes straight from the text
' box.
Imports System.Windows.Forms

Public Class TriggerTabPage
    Inherits BaseTabPage

    Public Sub New(ByVal aMainForm As MainFormExt, ByVal aFilename As String)
        MyBase.New()

        Me.mMainForm = aMainForm
        Me.mFileName = aFilename
        Me.ToolTipText = aFilename
        mTextBox = New TriggerTextBox(aMainForm, aFilename)
        Me.Controls.Add(Me.mTextBox)
        setFont(aMainForm.mFont)

    End Sub

    Overrides Sub setFont(ByVal aFont As Font)
        Me.mTextBox.Font = aFont
        Me.mTextBox.UpdateView()
        drawLineNumbers()
    End Sub

    Overrides Sub CommitFolgen()
    End Sub

    Overrides Function IsDirty() As Boolean
        Return mTextBox.isDirty
    End Function

    Public Sub drawLineNumbers()
        ' Nothing is drawn when the AvalonEdit setting is on or while a highlighting pass has
        ' suppressed redraw.
        If Not Globals.mMDIParent.mSettings._avalonedit AndAlso Not BaseTextBox.mIsHighlighting Then
            Dim myGraphics As Graphics = Me.CreateGraphics()
            Dim firstLineY As Single = mTextBox.getFirstCharPos()
            Dim lineHeight As Single = mTextBox.getLineHeight()
            ' getFirstCharPos is negative once scrolled, so negating the ratio gives the first
            ' visible row. For example, firstLineY = -45 and lineHeight = 15 give firstLine 3,
            ' posY = -45 + 15*3 = 0, and with a height of 300, countLines = (300+45)/15 = 23.
            Dim firstLine As Integer = firstLineY / lineHeight * -1
            Dim countLines As Integer = (Me.mTextBox.Height - firstLineY) / lineHeight
            ' Runs before the gutter rectangle below reads mTextWidth.Width.
            handleSizeChanged(myGraphics, countLines)
            Dim posY As Integer = firstLineY + lineHeight * firstLine
            Dim drawRectangle1 As New Rectangle(0, 0, mTextWidth.Width, Me.Height)
            myGraphics.FillRectangle(Brushes.Cornsilk, drawRectangle1)
            ' Row numbers are 1-based, so the example above draws 4 through 24, one lineHeight
            ' apart from the top of the page.
            For i As Integer = firstLine To countLines
                myGraphics.DrawString(i + 1, mTextBox.Font, Brushes.Black, 0, posY)
                posY = posY + lineHeight
            Next
            myGraphics.Dispose()
        End If
    End Sub

    Private Sub MakroTabPage_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.SizeChanged
        drawLineNumbers()
    End Sub

    Private Sub MakroTextBox_VScroll(ByVal sender As Object, ByVal e As System.EventArgs) Handles mTextBox.VScroll
        drawLineNumbers()
    End Sub

    Private Sub MakroTabPage_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        drawLineNumbers()
    End Sub

    Overrides Function getFileType() As FileTypes
        Return FileTypes.fileTypeTrigger
    End Function

End Class
