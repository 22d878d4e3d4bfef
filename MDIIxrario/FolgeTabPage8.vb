''' <summary>
''' Tab page that pairs a FolgeTextBox8 with the inherited controls, and builds those controls
''' through initControls once the text box exists. Font changes and commits refresh the text box and
''' then redraw the line numbers. calValues stores an undo snapshot of both source and data file
''' before recalculating, then refreshes the data list and marks the text box dirty.
''' </summary>
Public Class FolgeTabPage8
    Inherits FolgeTabPage5


    Public Sub New()

    End Sub

    Public Sub New(ByVal aMainForm As MainFormExt, ByVal aFilename As String)

        mMainForm = aMainForm
        Text = System.IO.Path.GetFileName(aFilename)
        mFileName = aFilename
        ToolTipText = aFilename
        mTextBox = New FolgeTextBox8(aMainForm, aFilename)

        initControls()

    End Sub

    Private Sub DatListCtrl_BeforeDatFileChanged()
        ' Runs before the data file changes, so the text box can record an undo step while the old
        ' state still exists.
        mTextBox.SaveUndo()
    End Sub

    Public Overrides Sub setFont(ByVal aFont As Font)
        mTextBox.Font = aFont
        mTextBox.UpdateView()
        drawLineNumbers()
    End Sub

    Public Overrides Sub CommitFolgen()

        ' A pending edit (mLastModifiedRow other than -1) is committed only while the SPS display
        ' menu item is unchecked; in every other case the view is just refreshed.
        If Not mTextBox.mLastModifiedRow = -1 And Not mMDIParent.SPSAnzeigenToolStripMenuItem.Checked Then
            mTextBox.Commit(True)
        Else
            mTextBox.UpdateView()
        End If

        drawLineNumbers()

    End Sub

    Private Sub handleSizeChanged(ByVal gc As System.Drawing.Graphics, ByVal aRowNum As Integer)

        Dim myRectangle As Rectangle
        myRectangle = mSplitContainer.Panel1.DisplayRectangle

        ' The row-number column is as wide as aRowNum measured in the text box font; the text box
        ' is moved right by that width and narrowed to fill the rest of Panel1.
        Dim aNewSize As SizeF = gc.MeasureString(aRowNum, mTextBox.Font)
        If aNewSize.Width <> mTextWidth.Width Then
            mTextWidth = aNewSize
        End If

        Dim aNewFTBSize As System.Drawing.Size = New System.Drawing.Size(CInt(myRectangle.Width - mTextWidth.Width), myRectangle.Height)
        Dim aNewFTBLoc As Point = New Point(CInt(mTextWidth.Width), 0)

        mTextBox.Location = aNewFTBLoc
        mTextBox.Size = aNewFTBSize

    End Sub

    Public Overrides Sub calValues()

        ' Copies are pushed before mDatFile.calValues changes the data, so the undo unit holds the
        ' state from before the recalculation.
        Dim aSrcUnit As SrcUnit = mTextBox.mSrcUnit.copySrcUnit
        Dim aDatFile As SrcUnit = mTextBox.mDatFile.mSrcUnit.copySrcUnit
        Dim aUnit As New UndoUnit(aSrcUnit, aDatFile)
        mTextBox.mUndoBuffer.LimitedPush(aUnit)

        mTextBox.mDatFile.calValues()
        mDatListCtrl.updateView()
        mTextBox.setDirtyFlag()

    End Sub

End Class
