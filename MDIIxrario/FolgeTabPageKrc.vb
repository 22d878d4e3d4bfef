' Tab page for Krc files that stacks a FolgeTextBoxKrc above a DatListCtrlKrc in a horizontal
' split container. Edits flow both ways: text changes refresh the data list, and data list changes
' mark the text box dirty and refresh it. Line numbers are painted straight onto the upper panel,
' left of the text box. They are redrawn after resizing, scrolling, splitter moves, panel paints,
' font changes and commits. calValues does nothing here.
Partial Public Class FolgeTabPageKrc
    Inherits FolgeTabPageK

    Public Sub New(ByVal aMainForm As MainFormExt, ByRef aFilename As String)

        MyBase.New(aMainForm)

        mFileName = aFilename

        ToolTipText = aFilename
        Text = System.IO.Path.GetFileName(aFilename)

        mSplitContainer = New SplitContainer
        mSplitContainer.Dock = DockStyle.Fill
        mSplitContainer.Orientation = Orientation.Horizontal
        Me.Controls.Add(mSplitContainer)

        '***FOLGETEXTBOX***
        mTextBox = New FolgeTextBoxKrc(aMainForm, aFilename)
        mSplitContainer.Panel1.Controls.Add(mTextBox)

        mDatListCtrl = New DatListCtrlKrc(mTextBox)
        mDatListCtrl.Dock = DockStyle.Fill
        mSplitContainer.Panel2.Controls.Add(mDatListCtrl)

        mTextBox.mDatListCtrl = mDatListCtrl
        ' These handlers keep both views in step: a data file change marks the text dirty and
        ' redraws it, and any text change refreshes the list.
        AddHandler mDatListCtrl.DatFileChanged, AddressOf DatListCtrl_DatFileChanged
        AddHandler mTextBox.TextChanged, AddressOf krlTextBox_krlTextBoxChanged

    End Sub

    Public Overrides Sub setFont(ByVal aFont As Font)
        mTextBox.Font = aFont
        mTextBox.UpdateView()
        drawLineNumbers()
    End Sub

    Public Overrides Sub CommitFolgen()

        If mTextBox.isDirty And Not mMDIParent.SPSAnzeigenToolStripMenuItem.Checked Then
            mTextBox.Commit(True)
        Else
            mTextBox.UpdateView()
        End If
        drawLineNumbers()

    End Sub

    Public Overrides Sub calValues()
    End Sub

    Public Sub krlTextBox_krlTextBoxChanged()
        mDatListCtrl.updateView()
    End Sub
    Public Sub DatListCtrl_DatFileChanged()
        mTextBox.setDirtyFlag()
        mTextBox.UpdateView()
    End Sub


    Public Sub drawLineNumbers()

        ' Numbers are drawn only when the avalonedit setting is off, and are skipped while
        ' highlighting runs.
        If Not mMDIParent.mSettings._avalonedit AndAlso Not BaseTextBox.mIsHighlighting Then

            '*** Zeichnen der Zeilennummern ***
            Dim gc As Graphics = mSplitContainer.Panel1.CreateGraphics

            Dim MarginLeft As Single = CSng(mTextBox.getFirstCharPos())
            Dim aLineHeight As Single = CSng(mTextBox.getLineHeight())

            ' The first-character position is treated as the pixel offset of line one, negative
            ' once scrolled. E.g. offset -45 and line height 15 give start row CInt(45/15)=3, and
            ' for a 300-pixel box end row CInt(345/15)=23, so labels 4 to 24 are drawn.
            Dim aStartRowNum As Integer = CInt(-MarginLeft / aLineHeight)
            Dim aEndRowNum As Integer = CInt((mTextBox.Height - MarginLeft) / aLineHeight)

            handleSizeChanged(gc, aEndRowNum)

            ' Adding the skipped rows times the line height lines the first label up with its text
            ' line; with the numbers above, yPos is -45+15*3=0.
            Dim aYPos As Integer = CInt(MarginLeft + aLineHeight * aStartRowNum)
            Dim aRect As Rectangle = New Rectangle(0, 0, mTextWidth.Width, Me.Height)
            ' The strip is cleared first so old labels do not show through after a scroll.
            gc.FillRectangle(System.Drawing.Brushes.Cornsilk, aRect)

            For i As Integer = aStartRowNum To aEndRowNum Step 1
                gc.DrawString((i + 1).ToString, Me.mTextBox.Font, Brushes.Black, 0, aYPos)
                aYPos += aLineHeight
            Next
            gc.Dispose()

        End If

    End Sub

    Private Sub handleSizeChanged(ByVal gc As System.Drawing.Graphics, ByVal aRowNum As Integer)

        Dim myRectangle As Rectangle
        myRectangle = mSplitContainer.Panel1.DisplayRectangle

        ' The widest label drawn is aRowNum+1, so measuring that string makes the column fit every
        ' visible number.
        Dim aNewSize As SizeF = gc.MeasureString((aRowNum + 1).ToString, mTextBox.Font)
        If aNewSize.Width <> mTextWidth.Width Then
            mTextWidth = aNewSize
        End If

        Dim aNewFTBSize As System.Drawing.Size = New System.Drawing.Size(CInt(myRectangle.Width - mTextWidth.Width), myRectangle.Height)
        Dim aNewFTBLoc As Point = New Point(CInt(mTextWidth.Width), 0)

        mTextBox.Location = aNewFTBLoc
        mTextBox.Size = aNewFTBSize

    End Sub

    ''' <summary>
    ''' Drawing done through CreateGraphics is not kept by the control, so each event that may
    ''' repaint or move the view calls drawLineNumbers again.
    ''' </summary>
    Private Sub FolgeTabPage_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.SizeChanged
        drawLineNumbers()
    End Sub


    Private Sub FolgeTextBox_VScroll(ByVal sender As Object, ByVal e As System.EventArgs) Handles mTextBox.VScroll
        drawLineNumbers()
    End Sub


    Private Sub FolgeTabPage_SplitterMoved(ByVal sender As Object, ByVal e As System.EventArgs) Handles mSplitContainer.SplitterMoved
        If TypeOf mTextBox Is FolgeTextBoxKrc Then
            drawLineNumbers()
        End If
    End Sub

    Private Sub hSplitter_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles mSplitContainer.Panel1.Paint
        If TypeOf mTextBox Is FolgeTextBoxKrc Then
            drawLineNumbers()
        End If
    End Sub

    Public Overrides Function IsDirty() As Boolean
        Return mTextBox.isDirty
    End Function

    Public Overrides Function getFileType() As FileTypes
        Return FileTypes.fileTypeFolgeKrc
    End Function

End Class
