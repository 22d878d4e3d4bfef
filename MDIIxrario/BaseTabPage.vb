''' <summary>
''' Abstract tab page that hosts one editor text box, an optional split container and a reference to
''' its main form. Derived pages override the empty hooks for setup, commit, value calculation and
''' dirty tracking, and must supply font handling and their file type. handleSizeChanged places the
''' text box to the right of a row-number gutter, while enter and click events forward to the MDI
''' parent, the main form and the text box.
''' </summary>
Public MustInherit Class BaseTabPage
    Inherits System.Windows.Forms.TabPage
    Public mFileName As String
    Public mTextWidth As SizeF
    Public WithEvents mTextBox As BaseTextBox
    Public WithEvents mSplitContainer As SplitContainer
    Public mMainForm As MainFormExt


    Public Sub New()
        MyBase.new()
    End Sub

    Public Overridable Sub initControls()
    End Sub

    Public Overridable Sub CommitFolgen()
    End Sub

    Public Overridable Sub calValues()
    End Sub

    ''' <summary>
    ''' Default for pages with nothing to save; derived pages report unsaved changes here.
    ''' </summary>
    Public Overridable Function IsDirty() As Boolean
        Return False
    End Function

    ''' <summary>
    ''' Does nothing for pages without a text box.
    ''' </summary>
    Public Sub Save()
        If mTextBox IsNot Nothing Then
            mTextBox.Save()
        End If
    End Sub

    Public MustOverride Sub setFont(ByVal aFont As Font)
    Public MustOverride Function getFileType() As FileTypes

    Private Sub InitializeComponent()
        Me.SuspendLayout()
        Me.ResumeLayout(False)

    End Sub

    ''' <summary>
    ''' Reserves a left gutter as wide as the row number aRowNum + 1 in the text box font and fills
    ''' the rest with the text box. Example: a 24 px gutter in a 400 px panel gives x=24 and width
    ''' 376.
    ''' </summary>
    Public Sub handleSizeChanged(ByVal gc As Graphics, ByVal aRowNum As Integer)
        If mTextBox IsNot Nothing Then
            Dim mainRectangle As Rectangle
            mainRectangle = Me.DisplayRectangle
            Dim rowNumTextWidth As SizeF = gc.MeasureString((aRowNum + 1).ToString, mTextBox.Font)
            If rowNumTextWidth.Width <> mTextWidth.Width Then
                mTextWidth = rowNumTextWidth
            End If
            ' Inside a split container the text box fills the first panel, so that panel's client
            ' size replaces the page's display rectangle.
            If mSplitContainer IsNot Nothing Then
                mainRectangle.Height = mSplitContainer.Panel1.ClientSize.Height
                mainRectangle.Width = mSplitContainer.Panel1.ClientSize.Width
            End If
            Dim mainSize As Size = New Size(mainRectangle.Width - mTextWidth.Width, mainRectangle.Height)
            Dim mainPoint As Point = New Point(mTextWidth.Width, 0)
            mTextBox.Location = mainPoint
            mTextBox.Size = mainSize
        End If
    End Sub
    Private Sub BaseTabPage_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Enter
        mMDIParent.DirectCallMenuControl(0)
        ' TypeOf is False when mTextBox is Nothing, so pages without an editor clear the cursor
        ' position in the status bar.
        If TypeOf mTextBox Is BaseTextBox Then
            mTextBox.UpdateFileVersion()
        Else
            mMDIParent.ToolStripStatusCursorPos.Text = ""
        End If

    End Sub

    ''' <summary>
    ''' A click on the page itself makes it the active tab before selecting the text row at the
    ''' click point; clicks in the split panel only select the row.
    ''' </summary>
    Private Sub CommonTabPage_MouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseClick
        If mTextBox IsNot Nothing Then
            mTextBox.mMainForm.activeTabChanged(Me)
            mTextBox.selectFullRow(e.Location)
        End If
    End Sub

    Private Sub SplitContainer_MouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles mSplitContainer.Panel1.MouseClick
        If mTextBox IsNot Nothing Then
            mTextBox.selectFullRow(e.Location)
        End If

    End Sub
End Class
