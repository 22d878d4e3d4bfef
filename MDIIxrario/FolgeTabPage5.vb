Partial Public Class FolgeTabPage5
    Inherits FolgeTabPage

    Public Sub New()
    End Sub

    ''' <summary>
    ''' The text box is created before initControls because initControls places it in the upper
    ''' panel and hands it to the DatListCtrl; the tooltip carries the full path while the tab title
    ''' shows only the file name.
    ''' </summary>
    Public Sub New(ByVal aMainForm As MainFormExt, ByVal aFilename As String)
        Me.mMainForm = aMainForm
        Me.mFileName = aFilename
        ToolTipText = aFilename
        Text = System.IO.Path.GetFileName(aFilename)
        mTextBox = New FolgeTextBox(aMainForm, aFilename)
        initControls()
    End Sub

    Public Overrides Sub initControls()
        mSplitContainer = New SplitContainer()
        mSplitContainer.Dock = DockStyle.Fill
        mSplitContainer.Orientation = Orientation.Horizontal
        Controls.Add(mSplitContainer)
        mSplitContainer.Panel1.Controls.Add(mTextBox)

        mDatListCtrl = New DatListCtrl(mTextBox)
        mDatListCtrl.Dock = DockStyle.Fill
        mSplitContainer.Panel2.Controls.Add(mDatListCtrl)

        ' Gives the text box a back reference, so the text box and the list each hold the other.
        mTextBox.mDatListCtrl = mDatListCtrl

        ' The list is filled once before the change handlers are attached.
        mDatListCtrl.updateView()
        AddHandler mDatListCtrl.DatFileChanged, AddressOf DatListCtrl_DatFileChanged
        AddHandler mDatListCtrl.BeforeDatFileChanged, AddressOf DatListCtrl_BeforeDatFileChanged

        If mTextBox.mCleared Then mTextBox.Commit(False)
    End Sub

    ''' <summary>
    ''' Runs before the list changes the dat file, so the text box keeps an undo state from before
    ''' the edit.
    ''' </summary>
    Private Sub DatListCtrl_BeforeDatFileChanged()
        mTextBox.SaveUndo()
    End Sub

    Public Overrides Sub CommitFolgen()
        ' Commits only when a row is recorded as modified (-1 means none) and the SPS menu item is
        ' unchecked; otherwise the view is just refreshed.
        If Not mTextBox.mLastModifiedRow = -1 And Not Globals.mMDIParent.SPSAnzeigenToolStripMenuItem.Checked Then
            mTextBox.Commit(True)
        Else
            mTextBox.UpdateView()
        End If
        Me.drawLineNumbers()
    End Sub

    Public Overrides Sub setFont(ByVal aFont As System.Drawing.Font)
        mTextBox.Font = aFont
        mTextBox.UpdateView()
        Me.drawLineNumbers()
    End Sub

    Public Overrides Sub calValues()
        ' Copies of both source units are pushed as one undo entry before the recalculation, so
        ' calValues can be undone.
        Dim aSrcUnit As SrcUnit = mTextBox.mSrcUnit.copySrcUnit()
        Dim aDatSrcUnit As SrcUnit = mTextBox.mDatFile.mSrcUnit.copySrcUnit()
        Dim aUndoUnit As New UndoUnit(aSrcUnit, aDatSrcUnit)
        mTextBox.mUndoBuffer.LimitedPush(aUndoUnit)

        mTextBox.mDatFile.calValues()
        mDatListCtrl.updateView()
        mTextBox.setDirtyFlag()
    End Sub

    Public Sub krlTextBox_krlTextBoxChanged()
        mDatListCtrl.updateView()
    End Sub

    Public Sub DatListCtrl_DatFileChanged()
        mTextBox.setDirtyFlag()
        ' A dat list edit marks the text dirty and commits it at once.
        Me.mTextBox.Commit(True)
    End Sub

    Public Sub FolgeTabPage_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.SizeChanged
        Me.drawLineNumbers()
    End Sub

    Public Sub FolgeTextBox_VScroll(ByVal sender As Object, ByVal e As System.EventArgs) Handles mTextBox.VScroll
        Me.drawLineNumbers()
    End Sub

    Public Sub FolgeTabPage_SplitterMoved(ByVal sender As Object, ByVal e As System.EventArgs) Handles mSplitContainer.SplitterMoved
        If TypeOf mTextBox Is FolgeTextBox Then Me.drawLineNumbers()
    End Sub

    Public Sub hSplitter_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles mSplitContainer.Panel1.Paint
        ' A Static local is kept per instance, so this setup runs on the first paint only; a
        ' height of 500 sets the splitter at 400, giving the text 80 percent.
        Static first As Boolean = True
        If first Then
            mSplitContainer.SplitterDistance = Me.Height * 8 / 10
            first = False
        End If
        drawLineNumbersOnPaint(e)

    End Sub

    Public Overrides Function IsDirty() As Boolean
        Return mTextBox.isDirty
    End Function

End Class
