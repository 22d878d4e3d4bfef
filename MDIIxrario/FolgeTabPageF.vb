' A tab page for one file that stacks a FolgeTextBoxF above a DatListCtrlF in a horizontal split
' and paints line numbers into the upper panel. Line numbers are redrawn after font changes,
' scrolling, splitter moves and upper-panel paints. They are skipped while highlighting runs or
' when the avalonedit setting is on. Dirty-state, calValues and commit calls go to the text box.
Imports System.Windows.Forms

Public Class FolgeTabPageF 
    Inherits BaseTabPage

    Public mDatListCtrl As DatListCtrlF

    Public Sub New(aMainForm As MainFormExt, aFilename As String)
        MyBase.New()
        mMainForm = aMainForm
        mFileName = aFilename
        ToolTipText = aFilename
        Text = System.IO.Path.GetFileName(aFilename)

        mSplitContainer = New SplitContainer
        mSplitContainer.Dock = DockStyle.Fill
        mSplitContainer.Orientation = Orientation.Horizontal
        Controls.Add(mSplitContainer)

        mTextBox = New FolgeTextBoxF(aMainForm, aFilename)
        mSplitContainer.Panel1.Controls.Add(mTextBox)

        mDatListCtrl = New DatListCtrlF(mTextBox)
        mDatListCtrl.Dock = DockStyle.Fill
        mSplitContainer.Panel2.Controls.Add(mDatListCtrl)

        mTextBox.mDatListCtrl = mDatListCtrl
        
        ' A box that reports mCleared is marked dirty so the page counts as unsaved from the
        ' start.
        If mTextBox.mCleared Then
            mTextBox.setDirtyFlag()
        End If

    End Sub

    Public Overrides Sub setFont(aFont As System.Drawing.Font)
        mTextBox.Font = aFont
        mTextBox.UpdateView()
        drawLineNumbers()
    End Sub


    Private Sub drawLineNumbers()
        If Not Globals.mMDIParent.mSettings._avalonedit AndAlso Not BaseTextBox.mIsHighlighting Then
            Using g As System.Drawing.Graphics = mSplitContainer.Panel1.CreateGraphics()
            Dim yStart As Single, firstLine As Integer, lastLine As Integer
            Dim lh As Single
            Dim linePos As Integer

            yStart = mTextBox.getFirstCharPos()
            lh = mTextBox.getLineHeight()
            ' Example: yStart -45 and lh 15 give firstLine 3; with height 300, lastLine is
            ' CInt(345/15) = 23. linePos is -45 + 15*3 = 0, so "4" is drawn at the top.
            firstLine = CInt(-yStart / lh)
            lastLine = CInt((mTextBox.Height - yStart) / lh)

            ' Runs before mTextWidth is read on the next lines, which gives the gutter width.
            handleSizeChanged(g, lastLine)
            linePos = CInt(yStart + lh * firstLine)
            Dim wholeRect As New Rectangle(0, 0, CInt(mTextWidth.Width), Me.Height)
            ' Clears the gutter so numbers left from an earlier scroll position are painted over.
            g.FillRectangle(System.Drawing.Brushes.Cornsilk, wholeRect)
            Dim i As Integer
            For i = firstLine To lastLine
                g.DrawString(CStr(i + 1), mTextBox.Font, Brushes.Black, 0, linePos)
                linePos = CInt(linePos + lh)
            Next i
            End Using
        End If
    End Sub

    Public Overrides Sub calValues()
        CType(mTextBox, FolgeTextBoxF).calValues()
    End Sub

    Private Sub FolgeTabPage_VScroll(ByVal sender As Object, ByVal e As EventArgs) Handles mTextBox.VScroll
        If BaseTextBox.mIsHighlighting = False Then
            drawLineNumbers()
        End If
    End Sub

    Public Overrides Sub CommitFolgen()
        mTextBox.Commit(True)
    End Sub

    Private Sub FolgeTabPage_Paint(sender As Object, e As System.EventArgs) Handles Me.Paint
    End Sub

    Private Sub FolgeTabPage_SplitterMoved(sender As Object, e As System.EventArgs) Handles mSplitContainer.SplitterMoved
        If TypeOf mTextBox Is FolgeTextBoxF Then
            drawLineNumbers()
        End If
    End Sub

    Private Sub hSplitter_Paint(sender As Object, e As System.Windows.Forms.PaintEventArgs) Handles mSplitContainer.Panel1.Paint
        If TypeOf mTextBox Is FolgeTextBoxF Then
            ' A Static local in an instance method lives per page, so each page sets its splitter
            ' to 80% of its height only on its first paint.
            Static once As Boolean = True
            If once Then
                mSplitContainer.SplitterDistance = CInt(Me.Height * 8 / 10)
                once = False
            End If
            drawLineNumbers()
        End If
    End Sub

    Public Overrides Function IsDirty() As Boolean
        Return mTextBox.isDirty
    End Function

    Public Overrides Function getFileType() As FileTypes
        Return FileTypes.fileTypeFProg
    End Function
End Class
