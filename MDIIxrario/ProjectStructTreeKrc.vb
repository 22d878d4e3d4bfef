' Builds a third program structure tree, filled from AllScanner.getProgStructKrc and labelled with
' the text after a leading &COMMENT marker. The constructor sets up images and a four-entry
' context menu, then calls refreshTree. refreshTree clears and rebuilds the top-level nodes, and
' addNode recurses through each item's subItems. getComment runs once per node, so each refresh
' reads every shown file up to its comment line.
Option Strict On
Option Explicit On

Imports System.Collections
Imports System.IO

Public Class ProjectStructTreeKrc
    Inherits TreeView

#Region "Variables"

   ''' <summary>
   ''' Set once in the constructor; refreshTree needs it to build the scanner, and the Open entry
   ''' calls it.
   ''' </summary>
   Private mMainForm As MainFormExt

#End Region

    Public Sub New(ByVal aMainForm As MainFormExt)

        MyBase.New()

        ' Images are added at positions 0 to 3 in the order below; all nodes here pass 3 for both
        ' image arguments.
        Me.ImageList = New System.Windows.Forms.ImageList()

        With Me.ImageList.Images
            .Add(My.Resources.Resources.CLSDFOLD)
            .Add(My.Resources.Resources.OPENFOLD)
            .Add(My.Resources.Resources.DOC)
            .Add(My.Resources.Resources.FOLGE)
        End With

        mMainForm = aMainForm

      Dim mRootCm = New ContextMenuStrip

        Me.ContextMenuStrip = mRootCm

        Dim tsOpen As New ToolStripMenuItem
        tsOpen.Text = MyLocals.PTOpen
        mRootCm.Items.Add(tsOpen)
        AddHandler tsOpen.Click, AddressOf cmOeffnen_Click


        Dim tsExternOeffnen As New ToolStripMenuItem
        tsExternOeffnen.Text = MyLocals.PTExtOpen
        mRootCm.items.Add(tsExternOeffnen)
        AddHandler tsExternOeffnen.Click, AddressOf cmExternOeffnen_Click

        Dim tsExternOeffnenMit As New ToolStripMenuItem
        tsExternOeffnenMit.Text = MyLocals.PTExtOpenWith
        mRootCm.items.Add(tsExternOeffnenMit)
        AddHandler tsExternOeffnenMit.Click, AddressOf cmExternOeffnenMit_Click


        Dim tsAktualisieren As New ToolStripMenuItem
        tsAktualisieren.Text = MyLocals.PTUpdate
        mRootCm.items.Add(tsAktualisieren)
        AddHandler tsAktualisieren.Click, AddressOf cmAktualisieren_Click

        refreshTree()

    End Sub

    ''' <summary>
    ''' Private, so only the constructor and the Update menu entry rebuild the tree.
    ''' </summary>
    Private Sub refreshTree()

        Dim currentCursor As Cursor = Me.Cursor

        Try

            Me.Cursor = Cursors.WaitCursor
            ' BeginUpdate holds off repainting until the matching EndUpdate, which each exit path
            ' below calls.
            Me.BeginUpdate()

            Me.Nodes.Clear()

            Dim mScanner As New AllScanner(mMainForm)
            Dim count As Integer = 0
            Dim mSortedList As SortedList

            mSortedList = mScanner.getProgStructKrc(count)

            ' With no list, the cleared tree stays empty; the cursor is restored here since Exit
            ' Sub skips the line after the Try.
            If mSortedList Is Nothing Then
                Me.EndUpdate()
                Me.Cursor = currentCursor
                Exit Sub
            End If

            Dim zeichen As String = ""
            Dim mText As String = ""
            Dim tmpComment As String = ""
            Dim d As DictionaryEntry

            For Each d In mSortedList

                zeichen = CType(d.Value, AllScanner.StructItem).mName
                mText = Path.GetFileNameWithoutExtension(zeichen).ToUpper
                tmpComment = getComment(zeichen)

                If tmpComment <> "" Then
                    mText &= " <" + tmpComment + ">"
                End If

                Dim tmpNode As New StructTreeNode(zeichen, mText, 3, 3)
                Me.Nodes.Add(tmpNode)

                Dim sd As DictionaryEntry
                Dim aStructItem As AllScanner.StructItem = CType(d.Value, AllScanner.StructItem)

                For Each sd In aStructItem.subItems
                    addNode(tmpNode, CType(sd.Value, AllScanner.StructItem))
                Next

            Next

            Me.EndUpdate()

        Catch ex As Exception
            Me.EndUpdate()
        End Try

        Me.Cursor = currentCursor

    End Sub

    ''' <summary>
    ''' Recursive with no depth limit: adds one node for the item, then one subtree per subItems
    ''' entry, using the same label format as refreshTree.
    ''' </summary>
    Private Sub addNode(ByVal aNode As TreeNode, ByVal aStructItem As AllScanner.StructItem)

        Dim mText As String = Path.GetFileNameWithoutExtension(aStructItem.mName).ToUpper
        Dim tmpComment As String = getComment(aStructItem.mName)

        If tmpComment <> "" Then
            mText &= " <" + tmpComment + ">"
        End If

        Dim tmpNode As New StructTreeNode(aStructItem.mName, mText, 3, 3)
        aNode.Nodes.Add(tmpNode)

        For Each item As DictionaryEntry In aStructItem.subItems
            addNode(tmpNode, CType(item.Value, AllScanner.StructItem))
        Next

    End Sub

#Region "contextMenu"

    Private Sub cmAktualisieren_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        refreshTree()

    End Sub

    Private Sub cmOeffnen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        mMainForm.addTabbyStruct(FileTypes.fileTypeElse)

    End Sub


    Private Sub cmExternOeffnen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Dim tmpNode As StructTreeNode = CType(Me.SelectedNode, StructTreeNode)

        If Not tmpNode Is Nothing Then

            Try

                Dim l_proc As New clsProcessEx

                l_proc.StartEx(tmpNode.mPath)

            Catch ex As Exception
                MsgBox(ex.Message)
            End Try

        End If

    End Sub

    ''' <summary>
    ''' RUNDLL32 with shell32's OpenAs_RunDLL shows the Windows "Open with" dialog for the selected
    ''' node's path; nothing happens with no selection.
    ''' </summary>
    Private Sub cmExternOeffnenMit_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim tmpNode As StructTreeNode = CType(Me.SelectedNode, StructTreeNode)

        If Not tmpNode Is Nothing Then

            Dim p As New System.Diagnostics.ProcessStartInfo()
            p.FileName = "RUNDLL32.EXE"
            p.Arguments = "shell32.dll,OpenAs_RunDLL " + tmpNode.mPath

            Try

                System.Diagnostics.Process.Start(p)

            Catch ex As Exception
                MsgBox(ex.Message)
            End Try

        End If

    End Sub

#End Region

#Region " CommentRead "

    ''' <summary>
    ''' Returns what follows "&amp;COMMENT" on the first line whose trimmed form starts with it, or
    ''' an empty string when no line matches or the file cannot be read. Only leading whitespace is
    ''' removed before the cut, and the result is not trimmed. So "  &amp;COMMENT Start " in
    ''' main.src gives " Start ", and the label becomes "MAIN &lt; Start &gt;".
    ''' </summary>
    Private Function getComment(ByVal aFileName As String) As String

        Dim tmpLine As String
        Dim tmpComment As String = "&COMMENT"

        Dim myStream As FileStream = Nothing
        Dim strmReader As StreamReader
        Dim gefundenerKommentar As String = ""

        Try
            myStream = New FileStream(aFileName, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
            strmReader = New StreamReader(myStream, System.Text.Encoding.Default)
            Dim foundText As Boolean = False

            ' Reading stops at end of stream or at the first matching line; later &COMMENT lines
            ' are ignored.
            Do Until strmReader.Peek = -1 Or foundText
                tmpLine = strmReader.ReadLine()
                If tmpLine.Trim().StartsWith(tmpComment) Then
                    ' TrimStart removes the same leading whitespace as the Trim in the test, so
                    ' Substring(8) starts just after the marker.
                    gefundenerKommentar = tmpLine.TrimStart().Substring(tmpComment.Length)
                    foundText = True
                End If
            Loop

            strmReader.Close()
            myStream.Close()

        Catch ex As Exception
            ' Closing the FileStream on failure releases the file; the exception itself is
            ' discarded.
            If myStream IsNot Nothing Then myStream.Close()
            Return ""
        End Try

        Return gefundenerKommentar

    End Function

#End Region

End Class
