' Shows the program structure returned by AllScanner as a tree of file nodes. Each node is
' labelled with its upper-cased file name plus any &COMMENT text read from the file. The
' constructor sets up images and a context menu, then builds the tree through refreshTree, which
' is public and also runs from the Update menu entry. refreshTree adds one top-level node per
' sorted-list entry and hands each child item to addNode, which recurses; both call getComment, so
' every shown file is read on each refresh.
Option Strict On
Option Explicit On

Imports System.Collections
Imports System.IO

Public Class ProjectStructTree
    Inherits TreeView

#Region "Variables"

   ''' <summary>
   ''' Set once in the constructor; used to create the scanner and by the open entries.
   ''' </summary>
   Private mMainForm As MainFormExt

#End Region

    Public Sub New(ByVal aMainForm As MainFormExt)

        ' Images are added in a fixed order, so positions 0 to 3 are the closed folder, open
        ' folder, document and FOLGE images.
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

        ' Submenu grouping three open actions that differ only in the FileTypes value passed to
        ' the main form.
        Dim tsOpenAs As New ToolStripMenuItem
        tsOpenAs.Text = MyLocals.PTOpenAs

        Dim tsFolge As New ToolStripMenuItem
        tsFolge.Text = "VKRC-Folge"
        AddHandler tsFolge.Click, AddressOf cmOeffnenFolge_Click

        Dim tsFolgeKrc As New ToolStripMenuItem
        tsFolgeKrc.Text = "KRC-Folge"
        AddHandler tsFolgeKrc.Click, AddressOf cmOeffnenFolgeKrc_Click

        Dim tsKrc As New ToolStripMenuItem
        tsKrc.Text = "KRL-Programm"
        AddHandler tsKrc.Click, AddressOf cmOeffnenKrc_Click

        tsOpenAs.DropDownItems.Add(tsFolge)
        tsOpenAs.DropDownItems.Add(tsFolgeKrc)
        tsOpenAs.DropDownItems.Add(tsKrc)

        mRootCm.items.Add(tsOpenAs)

        Dim tsExternOeffnen As New ToolStripMenuItem
        tsExternOeffnen.Text = MyLocals.PTExtOpen
        mRootCm.items.Add(tsExternOeffnen)
        AddHandler tsExternOeffnen.Click, AddressOf cmExernOeffnen_Click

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

#Region "contextMenu"

    Private Sub cmAktualisieren_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        refreshTree()

    End Sub

#End Region

    ''' <summary>
    ''' Adds one node for aStructItem and then recurses through its subItems with no depth limit.
    ''' For example, "C:\prog\main.src" with comment "Start" gets the label "MAIN &lt;Start&gt;".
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

    Public Sub refreshTree()

        ' Saved so the cursor can be put back both on the early exit and after the Try block.
        Dim currentCursor As Cursor = Me.Cursor

        Try

            Me.Cursor = Cursors.WaitCursor
            ' BeginUpdate holds off repainting while nodes are added; each path out of the method
            ' calls the matching EndUpdate.
            Me.BeginUpdate()

            Me.Nodes.Clear()

            Dim mScanner As New AllScanner(mMainForm)
            Dim count As Integer = 0
            Dim mSortedList As SortedList = Nothing

            mSortedList = mScanner.getProgStruct(count)

            ' A Nothing list leaves the tree empty, since nodes were already cleared; the cursor
            ' is restored here because Exit Sub skips the restore at the end.
            If mSortedList Is Nothing Then
                Me.EndUpdate()
                Me.Cursor = currentCursor
                Exit Sub
            End If

            Dim zeichen As String = ""
            Dim d As DictionaryEntry

            ' SortedList enumerates in key order, so top-level nodes follow the scanner's keys.
            For Each d In mSortedList
                zeichen = CType(d.Value, AllScanner.StructItem).mName

                Dim tmpComment As String = getComment(zeichen)
                Dim mText As String = Path.GetFileNameWithoutExtension(zeichen).ToUpper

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

#Region " CommentRead "

    ''' <summary>
    ''' Returns the text after the first line whose trimmed form starts with "&amp;COMMENT " (space
    ''' included), trimmed, or an empty string when no line matches or the file cannot be read.
    ''' Example: "  &amp;COMMENT Start  " trims to "&amp;COMMENT Start", and Substring(9) gives
    ''' "Start". A line of just "&amp;COMMENT" never matches, because Trim removes the space the
    ''' prefix needs.
    ''' </summary>
    Private Function getComment(ByVal aFilename As String) As String

        Dim tmpLine As String
        Dim tmpComment As String = "&COMMENT "

        Dim myStream As FileStream = Nothing
        Dim strmReader As StreamReader

        Dim gefundenerKommentar As String = ""

        Try

            ' FileShare.ReadWrite lets the file be read while another process has it open for
            ' writing.
            myStream = New FileStream(aFilename, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
            strmReader = New StreamReader(myStream, System.Text.Encoding.Default)
            Dim foundText As Boolean = False

            ' Stops at end of stream (Peek returns -1) or after the first match, so later comment
            ' lines are ignored.
            Do Until strmReader.Peek = -1 Or foundText
                tmpLine = strmReader.ReadLine()
                If tmpLine.Trim().StartsWith(tmpComment) Then
                    gefundenerKommentar = tmpLine.Trim().Substring(tmpComment.Length)
                    foundText = True
                End If
            Loop

            strmReader.Close()
            myStream.Close()

        Catch ex As Exception
            If myStream IsNot Nothing Then myStream.Close()
            ' Only the failing file name goes to the console; the caller just gets no comment.
            Console.WriteLine(aFilename)
            Return ""
        End Try

        Return gefundenerKommentar.Trim()

    End Function


#End Region


    Private Sub cmOeffnen_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        mMainForm.addTabbyStruct(FileTypes.fileTypeElse)

    End Sub

    Private Sub cmOeffnenFolge_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        mMainForm.addTabbyStruct(FileTypes.fileTypeFolge)

    End Sub

    Private Sub cmOeffnenFolgeKrc_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        mMainForm.addTabbyStruct(FileTypes.fileTypeFolgeKrc)

    End Sub

    Private Sub cmOeffnenKrc_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        mMainForm.addTabbyStruct(FileTypes.fileTypeKrc)

    End Sub

    ''' <summary>
    ''' Passes the selected node's stored path to clsProcessEx.StartEx and shows any failure in a
    ''' message box; does nothing with no selection.
    ''' </summary>
    Private Sub cmExernOeffnen_Click(ByVal sender As Object, ByVal e As System.EventArgs)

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

    Private Sub cmExternOeffnenMit_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim tmpNode As StructTreeNode = CType(Me.SelectedNode, StructTreeNode)

        If Not tmpNode Is Nothing Then

            ' RUNDLL32 with shell32's OpenAs_RunDLL shows the Windows "Open with" dialog; the path
            ' is appended directly after the entry-point name.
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


End Class
