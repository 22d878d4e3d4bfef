' Builds a structure tree like ProjectStructTree, filled from AllScanner.getProgStructF, but its
' labels come from quoted text on lines mentioning COMMENT or KOMMENTAR. The constructor sets up
' images and the context menu, then calls refreshTree. refreshTree creates the top-level nodes and
' addNode recurses into each item's subItems. Each label is the upper-cased file name, followed by
' the collected comment in angle brackets when one was found.
Option Strict On
Option Explicit On

Imports System.Collections
Imports System.IO
Imports System.Text.RegularExpressions

Public Class ProjectStructTreeF
    Inherits TreeView

#Region "Variables"

   Private mMainForm As MainFormExt

#End Region

    Public Sub New(ByVal aMainForm As MainFormExt)

        MyBase.New()

        ' Positions 0 to 3 follow the order of the Add calls; nodes here pass 3 for both image
        ' arguments.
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

        ' This menu has no Open As submenu; Open always passes FileTypes.fileTypeElse.
        Dim tsOpen As New ToolStripMenuItem
        tsOpen.Text = MyLocals.PTOpen
        mRootCm.Items.Add(tsOpen)
        AddHandler tsOpen.Click, AddressOf cmOeffnen_Click


        Dim tsExternOeffnen As New ToolStripMenuItem
        tsExternOeffnen.Text = MyLocals.PTExtOpen
        mRootCm.items.Add(tsExternOeffnen)
        AddHandler tsExternOeffnen.Click, AddressOf cmExernOeffnen_Click

        Dim tsExternOeffnenMit As New ToolStripMenuItem
        tsExternOeffnenMit.Text = MyLocals.PTExtOpenWith
        mRootCm.items.Add(tsExternOeffnenMit)
        AddHandler tsExternOeffnenMit.Click, AddressOf cmExernOeffnenMit_Click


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
    ''' Adds a node for aStructItem under aNode and recurses through all its subItems with no depth
    ''' limit; each call opens the item's file once in getComment. Example: "D:\p\weld.dat" with
    ''' quoted comment "Naht" becomes "WELD &lt;Naht&gt;".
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

    ''' <summary>
    ''' Rebuilds the whole tree. Any exception is shown in a message box and partial nodes stay in
    ''' the tree.
    ''' </summary>
    Private Sub refreshTree()

        Dim currentCursor As Cursor = Me.Cursor

        Try

            Me.Cursor = Cursors.WaitCursor

            Me.BeginUpdate()

            Me.Nodes.Clear()

            Dim mScanner As New AllScanner(mMainForm)
            Dim count As Integer = 0
            Dim mSortedList As SortedList

            ' count starts at 0 and is passed to the scanner; its value is not read again here.
            mSortedList = mScanner.getProgStructF(count)

            ' A Nothing list leaves the tree cleared; the cursor is restored here because Exit Sub
            ' skips the restore after the Try.
            If mSortedList Is Nothing Then
                Me.EndUpdate()
                Me.Cursor = currentCursor
                Exit Sub
            End If

            Dim zeichen As String
            Dim txtLabel As String
            Dim tmpComment As String


            zeichen = ""
            txtLabel = ""
            tmpComment = ""

            Dim d As DictionaryEntry
            ' Entries come out in SortedList key order; each becomes a top-level node, with
            ' children added through addNode.
            For Each d In mSortedList

                zeichen = CType(d.Value, AllScanner.StructItem).mName
                txtLabel = Path.GetFileNameWithoutExtension(zeichen).ToUpper
                tmpComment = getComment(zeichen)

                If tmpComment <> "" Then
                    txtLabel &= " <" + tmpComment + ">"
                End If

                Dim tmpNode As New StructTreeNode(zeichen, txtLabel, 3, 3)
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
            MsgBox(ex.Message)
        End Try

        Me.Cursor = currentCursor

    End Sub

    Private Sub cmOeffnen_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        mMainForm.addTabbyStruct(FileTypes.fileTypeElse)

    End Sub

    ''' <summary>
    ''' Passes the selected node's path to clsProcessEx.StartEx; no selection means no action.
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

    Private Sub cmExernOeffnenMit_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim tmpNode As StructTreeNode = CType(Me.SelectedNode, StructTreeNode)

        If Not tmpNode Is Nothing Then

            ' RUNDLL32 with shell32's OpenAs_RunDLL shows the Windows "Open with" dialog for the
            ' selected node's path; errors go to a message box.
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

    ''' <summary>
    ''' Collects the characters between double quotes on each line that matches the regex. foundText
    ''' is never set inside the loop, so reading continues to end of file, and the quoted text of
    ''' all matching lines is joined with nothing between. Returns an empty string when nothing
    ''' matches or the file cannot be read.
    ''' </summary>
    Private Function getComment(ByVal aFilename As String) As String

        Dim i As Integer
        Dim tmpLine As String
        Dim ch As Char
        Dim tmpComment As String = "COMMENT|KOMMENTAR"

        Dim myStream As FileStream = Nothing
        Dim strmReader As StreamReader

        Dim ret As String = ""

        ' The pattern has no anchors: a line matches if COMMENT or KOMMENTAR appears anywhere in
        ' it, in exactly that case.
        Dim reg As Regex = New Regex(tmpComment)

        Try

            ' FileShare.ReadWrite permits reading a file that another process holds open for
            ' writing.
            myStream = New FileStream(aFilename, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
            strmReader = New StreamReader(myStream, System.Text.Encoding.Default)
            Dim foundText As Boolean = False

            Do Until strmReader.Peek = -1 Or foundText

                tmpLine = strmReader.ReadLine()

                If reg.IsMatch(tmpLine) Then

                    Dim open As Boolean = False

                    ' Each double quote toggles open, and characters are kept only while open, so
                    ' the quotes themselves are dropped. Example: ;COMMENT "Start" x "Ende" yields
                    ' StartEnde; an unclosed quote keeps everything to the end of the line.
                    For i = 0 To tmpLine.Length - 1

                        ch = tmpLine.Chars(i)

                        If ch = """" Then
                            If Not open Then
                                open = True
                            Else
                                open = False
                            End If
                        Else

                            If open Then
                                ret &= ch
                            End If

                        End If

                    Next

                End If

            Loop

            strmReader.Close()
            myStream.Close()

        Catch ex As Exception
            ' Errors are dropped without any output and give an empty comment.
            If myStream IsNot Nothing Then myStream.Close()
            Return ""
        End Try

        Return ret

    End Function

End Class
