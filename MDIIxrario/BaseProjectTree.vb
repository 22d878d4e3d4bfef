' Abstract tree view for browsing an unzipped archive, whose leaf nodes stand for files and may
' show a ' <...>' suffix after the name. The constructor takes the main form, derives the archive
' name and builds one context menu. The menu handlers turn the selected leaf's FullPath into a
' file path, mapping it through getFanucPath for Fanuc archives. Rename and duplicate split the
' node text into prefix and number and fill a DuplicateDlg. They then call the subclass's rename2
' or duplicate; when that returns below 2, they refresh this tree and the main form's
' language-text tree and mark the archive dirty.
Option Explicit On
Option Strict On
Imports System.Text.RegularExpressions

Public MustInherit Class BaseProjectTree
    Inherits TreeView
    ''' <summary>
    ''' Set once in the constructor from the main form's unzip path.
    ''' </summary>
    Public mZipname As String = ""
    ''' <summary>
    ''' The handlers call back into this form for open tabs, dirty flags, saving, the archive type
    ''' and the language-text tree.
    ''' </summary>
    Public mMainForm As MainFormExt
    ''Contextmenu für ProjectTree
    Public tsOeffnen As New ToolStripMenuItem
    Public tsExtOeffnen As New ToolStripMenuItem
    Public tsOeffnenAls As New ToolStripMenuItem
    Public tsExtOeffnenMit As New ToolStripMenuItem
    Public tsDuplizieren As New ToolStripMenuItem
    Public tsRename As New ToolStripMenuItem
    Public tsLoeschen As New ToolStripMenuItem

    ''' <summary>
    ''' rename1 shows the returned comment trimmed in the dialog, and cmDuplizieren_Click shows it
    ''' unchanged.
    ''' </summary>
    Public MustOverride Function getComment(ByVal aFilename As String) As String
    Public MustOverride Function setComment(ByVal aFilename As String, ByVal aComment As String, ByVal newNo As String) As Boolean
    ''' <summary>
    ''' rename1 treats a result below 2 as success and only then refreshes the trees and marks the
    ''' archive dirty.
    ''' </summary>
    Public MustOverride Function rename2(ByVal aFilename As String, ByVal newNumbers As String, ByVal newComment As String) As Integer

    Public Sub New(ByVal aMainForm As MainFormExt)
        mMainForm = aMainForm
        Me.Font = mMainForm.mFont
        ' mZipname is the last segment of mUnzippedPath. For example, "C:\arch\robot1" gives
        ' "robot1". A path without a separator gives the whole string.
        Dim ende As Integer = Math.Max(mMainForm.mUnzippedPath.LastIndexOf("\"), mMainForm.mUnzippedPath.LastIndexOf("/"))
        mZipname = mMainForm.mUnzippedPath.Substring(ende + 1)
        ''Kontextmenü zusammenbauen
        tsOeffnen.Text = PTOpen
        AddHandler tsOeffnen.Click, AddressOf Me.cmOeffnen_Click
        tsExtOeffnen.Text = PTExtOpen
        AddHandler tsExtOeffnen.Click, AddressOf Me.cmExernOeffnen_Click
        tsExtOeffnenMit.Text = PTExtOpenWith
        AddHandler tsExtOeffnenMit.Click, AddressOf Me.cmExernOeffnenMit_Click
        tsDuplizieren.Text = PTDuplicate
        AddHandler tsDuplizieren.Click, AddressOf Me.cmDuplizieren_Click
        tsRename.Text = PTRename
        AddHandler tsRename.Click, AddressOf Me.cmRename_Click
        tsLoeschen.Text = PTDelete
        AddHandler tsLoeschen.Click, AddressOf Me.cmDelete_Click

        Dim CMS As New ContextMenuStrip
        CMS.Items.Add(tsOeffnen)
        CMS.Items.Add(tsExtOeffnen)
        CMS.Items.Add(tsExtOeffnenMit)
        CMS.Items.Add(tsDuplizieren)
        CMS.Items.Add(tsRename)
        CMS.Items.Add(tsLoeschen)

        ' Every item acts on SelectedNode, not on a node passed in, so the selection decides which
        ' file is affected.
        Me.ContextMenuStrip = CMS
          
        ' Images get indexes 0 to 3 in the order added: closed folder, open folder, document, then
        ' the FOLGE resource.
        ImageList = New ImageList
        With ImageList.Images()
            .Add(My.Resources.CLSDFOLD)
            .Add(My.Resources.OPENFOLD)
            .Add(My.Resources.DOC)
            .Add(My.Resources.FOLGE)
        End With
      
    End Sub

    ''' <summary>
    ''' The base version only shows a message, but rename and duplicate call RefreshTree after
    ''' success, so subclasses must override it to rebuild the tree.
    ''' </summary>
    Public Overridable Sub RefreshTree()
        MsgBox("RefreshTree() in BaseProjectTree Aufgerufen")
        'muss in abgeleiteter Klasse überschrieben werden
    End Sub

    Public Overridable Function checkVersions() As Boolean
    End Function
    ''
    ''ContextmenuHandler
    ''
    Private Sub cmOeffnen_Click(ByVal sender As Object, _
                                ByVal e As System.EventArgs)
        ' Ignores the selected node and asks the main form to add a tab for the generic file type.
        mMainForm.addTab(FileTypes.fileTypeElse)
    End Sub
    Private Sub cmExernOeffnen_Click(ByVal sender As Object, _
                                ByVal e As System.EventArgs)
        Dim lNode As TreeNode = Me.SelectedNode
        If Not (lNode Is Nothing) Then
            ' Only leaves, that is nodes without children, are treated as files; folder nodes are
            ' ignored.
            If (lNode.Nodes.Count = 0) Then
                ' FullPath joins node texts with the tree's PathSeparator. Cutting at the first '
                ' <' drops the displayed suffix, so 'R1\Folgen\folge3.src <Greif>' gives
                ' 'R1\Folgen\folge3.src'. A match at index 0 counts as no suffix.
                Dim ende As Integer = lNode.FullPath.IndexOf(" <")
                Dim path As String = ""
                If ende > 0 Then
                    path = lNode.FullPath.Substring(0, ende)
                Else
                    path = lNode.FullPath
                End If
                If mMainForm.mArchivType = ArchivTypes.Fanuc Then
                    ' Fanuc leaves show display names, so the path is mapped to the real file name
                    ' before it is launched.
                    path = getFanucPath(path)
                End If
                Try
                    ' Any exception from the launch is shown in a message box instead of
                    ' propagating out of the click handler.
                    Dim laProcess As New clsProcessEx
                    laProcess.StartEx(path)
                Catch ex As Exception
                    MsgBox(ex.Message)
                End Try
            End If
        End If
    End Sub
    Private Sub cmExernOeffnenMit_Click(ByVal sender As Object, _
                                ByVal e As System.EventArgs)
        Dim lNode As TreeNode = Me.SelectedNode
        If Not (lNode Is Nothing) Then
            If (lNode.Nodes.Count = 0) Then
                Dim ende As Integer = lNode.FullPath.IndexOf(" <")
                Dim path As String = ""
                If ende > 0 Then
                    path = lNode.FullPath.Substring(0, ende)
                Else
                    path = lNode.FullPath
                End If
                If mMainForm.mArchivType = ArchivTypes.Fanuc Then
                    path = getFanucPath(path)
                End If
                Dim laStartInfo As New ProcessStartInfo
                ' RUNDLL32 with shell32.dll,OpenAs_RunDLL opens the Windows 'Open with' chooser
                ' for the given path.
                laStartInfo.FileName = "RUNDLL32.EXE"
                laStartInfo.Arguments = "shell32.dll,OpenAs_RunDLL " + path
                Try
                    Process.Start(laStartInfo)
                Catch ex As Exception
                    MsgBox(ex.Message)
                End Try
            End If
        End If
    End Sub

    ''' <summary>
    ''' Validates the selected leaf, asks for a new number and comment in a DuplicateDlg, then
    ''' delegates the actual rename to rename2.
    ''' </summary>
    Private Sub rename1()
        Dim lNode As TreeNode = Me.SelectedNode
        If Not (lNode Is Nothing) Then
            If (lNode.Nodes.Count = 0) Then
                Dim path As String = ""
                Dim ende As Integer = lNode.FullPath.IndexOf(" <")
                If ende > 0 Then
                    path = lNode.FullPath.Substring(0, ende)
                Else
                    path = lNode.FullPath
                End If
                ' The check is case-insensitive and matches substrings anywhere in the path, so
                ' any folder or file name containing 'ups', 'folgen' or 'makros' passes.
                Dim lRegex As New Regex("ups|folgen|makros")
                If Not lRegex.IsMatch(path.ToLower) Then
                    MsgBox(PTFolgenOnly)
                    Exit Sub
                End If
                ' This runs on the display path, before any Fanuc conversion.
                If path.ToLower.Contains("cell.src") Then
                    MsgBox("cell.src darf nicht umbenannt werden")
                    Exit Sub
                End If
                If mMainForm.mArchivType = ArchivTypes.Fanuc Then
                    path = getFanucPath(path)
                End If
                Dim laFiletype As FileTypes = getFileType(path)

                ' Fanuc programs are accepted by file type; all other files only if their path
                ' contains '.src'.
                If laFiletype <> FileTypes.fileTypeFProg AndAlso _
                Not path.ToLower.Contains(".src") Then
                    MsgBox(PTRenameSrcOnly)
                    Exit Sub
                End If

                ' A non-zero result from isOpen means the file is open, and the rename is refused.
                If mMainForm.isOpen(path) <> 0 Then
                    MsgBox(PTRenameSave)
                    Exit Sub
                End If

                'ermittelt die dateinummern
                Dim myNums As String = "0123456789"
                Dim root As String = "" 'dateivorsatz selbes wie alle
                Dim ret As String = ""
                Dim i As Integer = 0

                'Vorsatz trennen
                For i = 0 To lNode.Text.Length - 1
                    If myNums.Contains(lNode.Text.Chars(i)) Then Exit For
                    root = root + lNode.Text.Chars(i)
                Next
                'Dateinummer extrahieren
                For i = i To lNode.Text.Length - 1
                    If Not myNums.Contains(lNode.Text.Chars(i)) Then Exit For
                    ret = ret + lNode.Text.Chars(i)
                Next

                'modullnamen extrahieren
                Dim lText As String = ""
                ' The old name shown in the dialog is the text before '<', trimmed when assigned.
                ende = lNode.Text.IndexOf("<")
                If ende = -1 Then
                    lText = lNode.Text
                Else
                    lText = lNode.Text.Substring(0, ende)
                End If

                Dim oldComment As String = getComment(path)
                Dim myDup As New DuplicateDlg
                myDup.Text = "Umbenennen / Rename"
                myDup.TBFilenameOld.Text = lText.Trim
                myDup.TbFolgeNum.Text = ret
                myDup.LabelFilenameHeader.Text = root
                myDup.TbComment.Text = oldComment.Trim
                ' The extension label follows the file type: .ls for Fanuc programs, .src
                ' otherwise.
                If laFiletype = FileTypes.fileTypeFProg Then
                    myDup.LabelExt.Text = ".ls"
                Else
                    myDup.LabelExt.Text = ".src"
                End If
                If myDup.ShowDialog = Windows.Forms.DialogResult.OK Then
                    If rename2(path, myDup.TbFolgeNum.Text, myDup.TbComment.Text) < 2 Then
                        RefreshTree()
                        ' Fanuc programs reload the F variants of the macro and UP texts and other
                        ' files the non-F variants; the language tree is then redrawn.
                        If laFiletype = FileTypes.fileTypeFProg Then
                            mMainForm.mLangTexteTree.loadMakroTexteF()
                            mMainForm.mLangTexteTree.loadUpTexteF()
                        Else
                            mMainForm.mLangTexteTree.loadMakroTexte5()
                            mMainForm.mLangTexteTree.loadUpTexte()
                        End If
                        mMainForm.mLangTexteTree.RefreshTree()
                        ' Flags that the archive content has changed on disk.
                        mMainForm.mDirtyArchiv = True
                    End If
                End If
            End If
        End If
    End Sub
    Private Sub cmRename_Click(ByVal sender As Object, _
                               ByVal e As System.EventArgs)
        rename1()
    End Sub
    Private Sub cmDuplizieren_Click(ByVal sender As Object, _
                            ByVal e As System.EventArgs)
        Dim lNode As TreeNode = SelectedNode
        If Not (lNode Is Nothing) Then
            If (lNode.Nodes.Count = 0) Then
                Dim lParentNodeText As String = lNode.Parent.Text.ToLower
                Dim path As String = ""
                Dim ende As Integer = lNode.FullPath.IndexOf(" <")
                If ende > 0 Then
                    path = lNode.FullPath.Substring(0, ende)
                Else
                    path = lNode.FullPath
                End If
                Dim lRegex As New Regex("ups|folgen|makros")
                If Not lRegex.IsMatch(path.ToLower) Then
                    MsgBox(PTFolgenOnly)
                    Exit Sub
                End If
                If mMainForm.mArchivType = ArchivTypes.Fanuc Then
                    path = getFanucPath(path)
                End If
                Dim laFiletype As FileTypes = getFileType(path)

                If (laFiletype <> FileTypes.fileTypeFProg AndAlso _
                    Not path.ToLower.Contains(".src")) Then
                    MsgBox(PTDuplicateSrcOnly)
                    Exit Sub
                End If

                ' If the file has unsaved edits, Yes saves it first, No continues without saving
                ' and Cancel aborts the duplicate.
                If mMainForm.getDirtyFlag(path) = True Then
                    Dim result As MsgBoxResult = MsgBox(PTDuplicateSave, MsgBoxStyle.YesNoCancel)
                    If result = MsgBoxResult.Cancel Then
                        Exit Sub
                    ElseIf result = MsgBoxResult.Yes Then
                        mMainForm.saveFile(path)
                    End If
                End If

                'ermittelt die dateinummern
                Dim myNums As String = "0123456789"
                Dim ret As String = ""
                Dim i As Integer = 0

                ' i stops at the first digit, or at the text length if there is none.
                For i = 0 To lNode.Text.Length - 1
                    If myNums.Contains(lNode.Text.Chars(i)) Then Exit For
                Next
                ' rootName is the text before the first '.' when that dot comes before the first
                ' digit, else the text before the first digit. For example, 'folge12.src' gives
                ' 'folge' (digit at 5, dot at 7), while 'a.b3' gives 'a'.
                ende = lNode.Text.IndexOf(".")
                Dim rootName As String = ""
                If ende >= 0 AndAlso i > ende Then
                    rootName = lNode.Text.Substring(0, ende)
                Else
                    rootName = lNode.Text.Substring(0, i)
                End If

                ' Collects the digit run that starts at i, e.g. '12' from 'folge12.src'.
                For i = i To lNode.Text.Length - 1
                    If Not myNums.Contains(lNode.Text.Chars(i)) Then Exit For
                    ret = ret + lNode.Text.Chars(i)
                Next

                'modullnamen extrahieren
                Dim lText As String = ""
                ' The dialog shows the text before '<' as the old name, here without trimming.
                ende = lNode.Text.IndexOf("<")
                If ende = -1 Then
                    lText = lNode.Text
                Else
                    lText = lNode.Text.Substring(0, ende)
                End If


                Dim oldComment As String = getComment(path)

                Dim myDup As New DuplicateDlg
                myDup.TBFilenameOld.Text = lText
                myDup.TbFolgeNum.Text = ret
                myDup.LabelFilenameHeader.Text = rootName
                myDup.TbComment.Text = oldComment
                If laFiletype = FileTypes.fileTypeFProg Then
                    myDup.LabelExt.Text = ".ls"
                Else
                    myDup.LabelExt.Text = ".src"
                End If

                ' myBack stays 0 when no folder case below applies, which the later check still
                ' counts as success.
                Dim myBack As Integer = 0
                If myDup.ShowDialog = Windows.Forms.DialogResult.OK Then
                    ' Fanuc programs are duplicated as a single file.
                    If laFiletype = FileTypes.fileTypeFProg Then
                        myBack = duplicate(path, _
                                 myDup.TbFolgeNum.Text, _
                                 myDup.TbComment.Text)
                    Else
                        'ist eine Src Datei
                        If (path.ToLower.Contains("folgen") _
                            Or path.ToLower.Contains("ups")) Then
                            ' In 'folgen' or 'ups' folders, the selected file is duplicated and
                            ' then the file with the swapped extension is duplicated with the same
                            ' number and comment.
                            myBack = duplicate(path, _
                                                myDup.TbFolgeNum.Text, _
                                                myDup.TbComment.Text)
                            'Wenn fehler beim Datnamen kopieren aufgetreten
                            'ist wird auch nicht die .src nochmal kopiert
                            If myBack <> 2 Then
                                ' Replaces the last four characters: a path containing '.src' gets
                                ' '.dat', any other path gets '.src'.
                                If path.ToLower.Contains(".src") Then
                                    path = path.Substring(0, path.Length - 4)
                                    path = path + ".dat"
                                Else
                                    path = path.Substring(0, path.Length - 4)
                                    path = path + ".src"
                                End If
                                duplicate(path, _
                                         myDup.TbFolgeNum.Text, _
                                         myDup.TbComment.Text)
                            End If
                        ElseIf path.ToLower.Contains("makros") Then
                            ' Files in 'makros' are duplicated as a single file with no partner.
                            myBack = duplicate(path, _
                                         myDup.TbFolgeNum.Text, _
                                         myDup.TbComment.Text)
                        End If
                    End If

                    ' A result below 2 counts as success, so the trees are reloaded and the
                    ' archive is marked dirty.
                    If myBack < 2 Then
                        RefreshTree()
                        If laFiletype = FileTypes.fileTypeFProg Then
                            mMainForm.mLangTexteTree.loadMakroTexteF()
                            mMainForm.mLangTexteTree.loadUpTexteF()
                        Else
                            mMainForm.mLangTexteTree.loadMakroTexte5()
                            mMainForm.mLangTexteTree.loadUpTexte()
                        End If
                        mMainForm.mLangTexteTree.RefreshTree()
                        mMainForm.mDirtyArchiv = True
                    End If
                End If
            End If
        End If
    End Sub
    
    Private Sub cmDelete_Click(ByVal sender As Object, _
                               ByVal e As System.EventArgs)
        Dim lNode As TreeNode = SelectedNode
        If Not (lNode Is Nothing) Then
            If (lNode.Nodes.Count = 0) Then
                Dim lParentNodeText As String = lNode.Parent.Text.ToLower
                Dim path As String = ""
                Dim ende As Integer = lNode.FullPath.IndexOf(" <")
                If ende > 0 Then
                    path = lNode.FullPath.Substring(0, ende)
                Else
                    path = lNode.FullPath
                End If

                'Fürs Löschen werden die anzuzeigenden Dateinamen zu den richtigen
                'Dateinamen geändert
                If mMainForm.mArchivType = ArchivTypes.Fanuc Then
                    path = getFanucPath(path)
                End If

                ' The confirmation shows the resolved file path, and only OK proceeds.
                Dim antwort As MsgBoxResult = MsgBox(path, _
                                                     MsgBoxStyle.OkCancel, _
                                                    "Datei löschen")
                If antwort = MsgBoxResult.Ok Then
                    ' Deletion is refused while isOpen reports the file open.
                    If mMainForm.isOpen(path) <> 0 Then
                        MsgBox("Dateien vor dem Löschen schließen")

                    Else
                        Try
                            ' The file is deleted before its node is removed, so a failed delete
                            ' leaves the tree unchanged and only shows the error.
                            System.IO.File.Delete(path)
                            lNode.Remove()
                            mMainForm.mDirtyArchiv = True
                        Catch ex As Exception
                            MsgBox(ex.Message)
                        End Try
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns the last run of digits in the file name without its extension. For example,
    ''' 'txt_makro105.dat' gives '105' and 'mak12x34' gives '34', while a name without digits gives
    ''' an empty string.
    ''' </summary>
    Public Function getTxtMakroNums(ByVal aFilename As String) As String
        aFilename = System.IO.Path.GetFileNameWithoutExtension(aFilename)
        Dim myNums As String = "0123456789"
        Dim found As Boolean = False
        Dim ret As String = ""
        Dim i As Integer
        ' Scans from the end for the last digit.
        For i = aFilename.Length - 1 To 0 Step -1
            If myNums.Contains(aFilename.Chars(i)) Then
                found = True
                Exit For
            End If
        Next

        If found Then
            ' Walks back to the character before the digit run. If the name starts with that run,
            ' the loop finishes with i at -1.
            For i = i To 0 Step -1
                If Not myNums.Contains(aFilename.Chars(i)) Then Exit For
            Next

            ' Collects from the first digit of the run to the end. Only digits are appended, and
            ' none follow the last digit found.
            For i = i + 1 To aFilename.Length - 1
                If myNums.Contains(aFilename.Chars(i)) Then
                    ret = ret + aFilename.Chars(i)
                End If
            Next


        End If
        Return ret
    End Function
   
    ''' <summary>
    ''' Subclasses override this. Callers treat a result below 2 as success, and 2 as a failure that
    ''' also skips copying the partner file.
    ''' </summary>
    Public Overridable Function duplicate(ByVal aFilename As String, _
                                          ByVal newNumbers As String, _
                                          ByVal newComment As String) As Integer
        MsgBox("duplicate in BaseProjectTree aufgerufen!")
    End Function
End Class
