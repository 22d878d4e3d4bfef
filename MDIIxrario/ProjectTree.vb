''' <summary>
''' Shows the unzipped archive at mMainForm.mUnzippedPath as a folder tree, labels program files
''' with their &amp;COMMENT text, and carries out the context-menu file operations: open as a type,
''' rename, duplicate, version stamping and imports into KRC\R1. File labels carry a "
''' &lt;comment&gt;" suffix, so any code that turns a node back into a disk path cuts the text at "
''' &lt;". Rename, duplicate and the imports share mDefRegEx and setNewDefNo to renumber DEF header
''' lines. checkVersion prompts once per file until mAbweichendeVersStated is set. Imports first
''' copy a template through Globals.copyRenameVkrc, then fill the new .src through SrcUnit and save
''' it.
''' </summary>
Public Class ProjectTree
    Inherits BaseProjectTree
    ''' <summary>
    ''' When True, AddDirectories leaves out every file whose upper-cased name contains none of
    ''' .SRC, .MOV, .SYS or .MOD, so .dat files and any other files disappear together;
    ''' cmHideFiles_Click flips it and rebuilds the tree.
    ''' </summary>
    Private mHideDatFiles As Boolean = False
    ''' <summary>
    ''' Once True, checkVersion returns at once for every further file, so the mismatch dialog stops
    ''' appearing; Cancel and the "do for all" choice set it, and nothing in this class sets it back
    ''' to False.
    ''' </summary>
    Private mAbweichendeVersStated As Boolean = False
    ''' <summary>
    ''' Matches definition headers such as "DEF UP", "DEFDAT FOLGE" or "DEFFCT INT MAKRO" with any
    ''' whitespace between the words; callers test it against the upper-cased line, so the file's
    ''' own casing does not matter, and every matching line is handed to setNewDefNo.
    ''' </summary>
    Private mDefRegEx As System.Text.RegularExpressions.Regex = New System.Text.RegularExpressions.Regex("(DEFFCT\s+INT\s+MAKRO|DEF\s+UP|DEFDAT\s+UP|DEFDAT\s+FOLGE|DEF\s+FOLGE)")

    ''' <summary>
    ''' Adds three entries to the inherited "open as" drop-down, each bound to a handler that passes
    ''' one fixed FileTypes value to mMainForm.addTab, and then places that drop-down in the node
    ''' context menu.
    ''' </summary>
    Public Sub New(ByVal aMainForm As MainFormExt)
        MyBase.New(aMainForm)
        Me.tsOeffnenAls.Text = MyLocals.PTOpenAs
        Dim tsiFolge As System.Windows.Forms.ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()   'Menüpunkt "Öffnen als VKRC-Folge"
        tsiFolge.Text = "VKRC-Folge"
        Dim tsiFolgeKrc As System.Windows.Forms.ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()   'Menüpunkt "Öffnen als KRC-Folge"
        tsiFolgeKrc.Text = "KRC-Folge"
        Dim tsiMakroKrc As System.Windows.Forms.ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()   'Menüpunkt "Öffnen als KRC-Makro"
        tsiMakroKrc.Text = "KRC-Programm"

        Me.tsOeffnenAls.DropDownItems.Add(tsiFolge)
        Me.tsOeffnenAls.DropDownItems.Add(tsiFolgeKrc)
        Me.tsOeffnenAls.DropDownItems.Add(tsiMakroKrc)

        AddHandler tsiFolge.Click, AddressOf Me.cmOeffnenFolge_Click
        AddHandler tsiFolgeKrc.Click, AddressOf Me.cmOeffnenFolgeKrc_Click
        AddHandler tsiMakroKrc.Click, AddressOf Me.cmOeffnenKrc_Click

        ' Insert at index 1 puts the drop-down directly after the first existing context-menu
        ' item, so the inherited menu must already hold at least one item or Insert throws
        ' ArgumentOutOfRangeException.
        Me.ContextMenuStrip.Items.Insert(1, tsOeffnenAls)
    End Sub
    Private Sub cmOeffnenFolge_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The three handlers differ only in the FileTypes value they pass to addTab: VKRC
        ' sequence, KRC sequence or KRC program.
        mMainForm.addTab(FileTypes.fileTypeFolge)
    End Sub
    Private Sub cmOeffnenFolgeKrc_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        mMainForm.addTab(FileTypes.fileTypeFolgeKrc)
    End Sub
    Private Sub cmOeffnenKrc_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        mMainForm.addTab(FileTypes.fileTypeKrc)
    End Sub
    ''' <summary>
    ''' Enables or disables the context-menu items to match the clicked node: a node without
    ''' children is treated as a file, a node with children as a folder.
    ''' </summary>
    Private Sub OnSelectNode(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles MyBase.NodeMouseClick
        Dim tn As System.Windows.Forms.TreeNode
        tn = Me.SelectedNode
        If tn IsNot Nothing Then
            ' An empty folder also has no child nodes, so it gets the same enabled items as a
            ' file.
            If tn.Nodes.Count = 0 Then
                tsOeffnen.Enabled = True
                tsExtOeffnen.Enabled = True
                tsOeffnenAls.Enabled = True
                tsExtOeffnenMit.Enabled = True
                tsLoeschen.Enabled = True
                ' Duplicate and Rename stay available only for names of the up<n>.src,
                ' folge<n>.src or makro<n>.src kind; for example "Up12.src <Greifer>" is cut to
                ' "Up12.src" and matches, while "Up.src" (no digits) and "Folge3.dat" do not.
                If isFolgeUpMakro(tn.Text) Then
                    tsDuplizieren.Enabled = True
                    tsRename.Enabled = True
                Else
                    tsDuplizieren.Enabled = False
                    tsRename.Enabled = False
                End If
            Else
                ' A node with children is the root or a folder, so every file action is switched
                ' off.
                tsOeffnen.Enabled = False
                tsExtOeffnen.Enabled = False
                tsOeffnenAls.Enabled = False
                tsExtOeffnenMit.Enabled = False
                tsDuplizieren.Enabled = False
                tsRename.Enabled = False
                tsLoeschen.Enabled = False
            End If

        End If
    End Sub
    ''' <summary>
    ''' Rebuilds the whole tree from disk. The root node's text is the full unzipped path, so every
    ''' descendant's FullPath, joined with the TreeView separator "\", is a real file-system path.
    ''' BeginUpdate and EndUpdate keep the control from redrawing during the rebuild.
    ''' </summary>
    Public Overrides Sub RefreshTree()
        Me.BeginUpdate()
        Me.Nodes.Clear()
        ' Folder nodes use image 0, or 1 when selected; AddDirectories gives program files image 3
        ' and all other files image 2.
        Dim tn As New System.Windows.Forms.TreeNode(mMainForm.mUnzippedPath, 0, 1)
        Me.Nodes.Add(tn)

        ' AddDirectories reads the entire folder hierarchy below the root; ShowR1Folder then opens
        ' the KRC and KRC\R1 levels so the robot folders are visible straight away.
        AddDirectories(tn)
        ShowR1Folder(tn)
        Me.EndUpdate()
    End Sub
    ''' <summary>
    ''' Expands tn and, among its direct children, the one whose text is exactly "KRC"
    ''' (case-sensitive), then that node's child "R1". Each of these is reread with AddDirectories
    ''' before it is expanded, and Expand also raises OnBeforeExpand, which rereads their children
    ''' again.
    ''' </summary>
    Public Sub ShowR1Folder(ByVal tn As System.Windows.Forms.TreeNode)
        'Expand tree until R1
        tn.Expand()
        Dim n As System.Windows.Forms.TreeNode
        For Each n In tn.Nodes
            If n.Text = "KRC" Then
                AddDirectories(n)
                n.Expand()
                For Each m As System.Windows.Forms.TreeNode In n.Nodes
                    If m.Text = "R1" Then
                        AddDirectories(m)
                        m.Expand()
                    End If
                Next
            End If
        Next
    End Sub
    ''' <summary>
    ''' Reports whether a node label names a numbered Up, Folge or Makro source file.
    ''' </summary>
    Private Function isFolgeUpMakro(ByVal aPath As String) As Boolean
        ' The label may end in " <comment>"; i > 0 cuts at that separator but keeps a name that
        ' begins with " <".
        Dim i As Integer = aPath.IndexOf(" <")
        If i > 0 Then
            aPath = aPath.Substring(0, i)
        End If
        ' The pattern is not anchored and is applied to lower-case text, so it matches anywhere in
        ' the name; "MyUp3.SRC" matches as well.
        Dim defRegEx As System.Text.RegularExpressions.Regex = New System.Text.RegularExpressions.Regex("up\d+\.src|folge\d+\.src|makro\d+\.src")
        If Not defRegEx.IsMatch(aPath.ToLower) Then
            Return False
        Else
            Return True
        End If
    End Function
    ''' <summary>
    ''' Replaces tn's children with the current disk contents: first one node per subfolder, each
    ''' filled by recursion, then the files in sorted order, each labelled with its &amp;COMMENT
    ''' text.
    ''' </summary>
    Public Sub AddDirectories(ByVal tn As System.Windows.Forms.TreeNode)
        tn.Nodes.Clear() 'clear the tree
        Dim fullPath As String = tn.FullPath
        ' The " <comment>" suffix only appears on file labels. When this method runs on a file
        ' node (OnBeforeExpand calls it for every child), cutting the suffix leaves the file's own
        ' path, which fails the Directory test below, so nothing is added.
        Dim i As Integer = tn.FullPath.IndexOf(" <")
        If i > 0 Then
            fullPath = tn.FullPath.Substring(0, i)
        End If

        Dim srcDir As String = fullPath
        Dim dirList As System.Collections.ObjectModel.ReadOnlyCollection(Of String)
        Dim fileList As System.Collections.ObjectModel.ReadOnlyCollection(Of String)
        ' A file path lacks the Directory attribute and adds nothing. A missing path reports all
        ' attribute bits (-1) and passes the test, but then GetFiles throws and the Catch returns
        ' early.
        Dim myDirectoryInfo As System.IO.DirectoryInfo = New System.IO.DirectoryInfo(srcDir)
        'If we can find anything at srcDir:
        If (myDirectoryInfo.Attributes And System.IO.FileAttributes.Directory) Then
            'Try to use normal methods to populate directory and file lists
            Dim dirInfo As System.IO.DirectoryInfo()
            Dim fileInfo As System.IO.FileInfo()
            Try
                fileInfo = myDirectoryInfo.GetFiles()
                dirInfo = myDirectoryInfo.GetDirectories()
            Catch ex As Exception
                ' tn was already cleared at the top, so an unreadable folder is shown with no
                ' children.
                Return 'We can't get access to that node--to be expected 'Tnformation display of name is not required
            End Try

            For Each dirInfo0 As System.IO.DirectoryInfo In dirInfo
                Dim tn0 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode(dirInfo0.Name, 0, 1)
                tn.Nodes.Add(tn0) 'Add the node to the current one
                ' The recursion reads the entire subtree at once rather than one level at a time,
                ' so a refresh costs one directory listing per folder below tn.
                AddDirectories(tn0) 'recurse this method with a new node to continue down the tree
            Next

            ' The names are joined with CrLf and split on Cr only, so every piece after the first
            ' starts with Lf and the last piece is empty; for example "a.src\r\nb.dat\r\n" gives
            ' "a.src", "\nb.dat" and "\n". The Trim and the empty-name check below remove the
            ' leftovers.
            Dim newList As String = ""
            For Each fileInfo0 As System.IO.FileInfo In fileInfo
                newList = newList + fileInfo0.Name + vbCrLf
            Next

            Dim sortList() As String
            sortList = newList.Split(ControlChars.Cr)
            'Try to sort the array
            Try
                ' NaturalComparer decides the order; if it throws, the list keeps the order
                ' GetFiles returned.
                Array.Sort(sortList, New NaturalComparer(NaturalComparerOptions.None))
            Catch ex As Exception
                'If we can't sort, we really doesn't have to worry
            End Try

            'Now we will fill the tree view with the subdirectories and files (But not their subdirectories and files) 
            For Each apath As String In sortList
                ' Removes the Lf left by the split; the type test uses the upper-cased name from
                ' before any comment is appended.
                apath = apath.Trim
                Dim testapath As String = apath.ToUpper
                Dim tn0 As System.Windows.Forms.TreeNode
                ' Contains, not EndsWith, is used, so a name such as "x.src.bak" also counts as a
                ' source file and gets its comment read.
                If testapath.Contains(".SRC") Or testapath.Contains(".DAT") Then
                    ' The file path is built from tn.FullPath; tn is the root or a folder, whose
                    ' labels carry no suffix, so the path points at the real file.
                    fullPath = System.IO.Path.Combine(tn.FullPath, apath)
                    Dim dirinf As System.IO.DirectoryInfo = New IO.DirectoryInfo(srcDir)
                    ' getComment returns "" when the file has no &COMMENT line or cannot be
                    ' opened, so such files keep their bare name.
                    Dim comment As String = getComment(fullPath).Trim
                    If Not comment = "" Then
                        ' Produces labels such as "Folge3.src <Greifer auf>"; the " <" separator
                        ' is what isFolgeUpMakro and AddDirectories cut at when they turn a label
                        ' back into a path.
                        apath = apath + " <" + comment + ">"
                    End If
                End If
                ' Empty entries, such as the final piece left by the Cr split, produce no node.
                If Not apath = "" Then 'Could have been deleted by getcomment
                    ' The test uses testapath, so the appended comment cannot change a file's
                    ' category; program files always get a node, all other files only while
                    ' mHideDatFiles is False.
                    If testapath.Contains(".SRC") Or testapath.Contains(".MOV") Or testapath.Contains(".SYS") Or testapath.Contains(".MOD") Then
                        tn0 = New System.Windows.Forms.TreeNode(apath, 3, 3)
                        tn.Nodes.Add(tn0)
                    Else
                        If Not mHideDatFiles Then
                            tn0 = New System.Windows.Forms.TreeNode(apath, 2, 2)
                            tn.Nodes.Add(tn0)
                        End If
                    End If
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Before a node opens, each of its children is rebuilt from disk, so the grandchildren that
    ''' become visible match the current folder contents; the expanding node's own child list is not
    ''' rebuilt.
    ''' </summary>
    Protected Overrides Sub OnBeforeExpand(ByVal tvcea As System.Windows.Forms.TreeViewCancelEventArgs)
        MyBase.OnBeforeExpand(tvcea)
        Me.BeginUpdate()
        Dim tn As System.Windows.Forms.TreeNode
        For Each tn In tvcea.Node.Nodes
            AddDirectories(tn)
        Next
        Me.EndUpdate()
    End Sub
    ''' <summary>
    ''' Chooses the version text expected for the archive type and checks every .src and .dat file
    ''' under the fixed KRC\R1 folders against it. None and Krc archives return at once. Types not
    ''' listed leave searchVersion as "", and since every string starts with "", no file counts as a
    ''' mismatch, although the folders are still walked. The result is True on every path.
    ''' </summary>
    Public Overrides Function checkVersions() As Boolean
        Dim searchVersion As String = ""
        Select Case mMainForm.mArchivType
            Case Globals.ArchivTypes.None
                Return True
            Case Globals.ArchivTypes.Krc
                Return True
            Case Globals.ArchivTypes.VKRC3
                searchVersion = mMainForm.mVwSrcVersion
            Case Globals.ArchivTypes.VKRC5
                searchVersion = mMainForm.mVwSrcVersion
            Case Globals.ArchivTypes.VKRC8
                searchVersion = mMainForm.mVwSrcVersion
            Case Globals.ArchivTypes.VKRC83
                searchVersion = mMainForm.mVwSrcVersion
        End Select
        Dim unzippedPath As String = mMainForm.mUnzippedPath
        ' The five subfolders are walked recursively one after another; a folder that does not
        ' exist is skipped inside checkPathVersions.
        checkPathVersions(searchVersion, unzippedPath & "\KRC\R1\Folgen")
        checkPathVersions(searchVersion, unzippedPath & "\KRC\R1\Makros")
        checkPathVersions(searchVersion, unzippedPath & "\KRC\R1\UPs")
        checkPathVersions(searchVersion, unzippedPath & "\KRC\R1\VW_User")
        checkPathVersions(searchVersion, unzippedPath & "\KRC\R1\System")
        Return True
    End Function
    ''' <summary>
    ''' Depth-first walk: the files of aPath are checked first, then each subfolder through
    ''' recursion; only the .src and .dat extensions are matched, case-insensitively, and a file is
    ''' compared only while no earlier answer has set mAbweichendeVersStated.
    ''' </summary>
    Public Function checkPathVersions(ByVal aArchivVersion As String, ByVal aPath As String) As Boolean
        Dim srcDir As String = aPath
        ' Attributes reads as -1 when the path does not exist, and the test below then skips the
        ' folder entirely.
        Dim myDirectoryInfo As System.IO.DirectoryInfo = New System.IO.DirectoryInfo(srcDir)
        'If we can find anything at srcDir:
        If Not myDirectoryInfo.Attributes = -1 Then
            'Try to use normal methods to populate directory and file lists
            Dim dirInfo As System.IO.DirectoryInfo()
            Dim fileInfo As System.IO.FileInfo()
            Try
                fileInfo = myDirectoryInfo.GetFiles()
                dirInfo = myDirectoryInfo.GetDirectories()
            Catch ex As Exception
                ' An unreadable folder ends this level of the walk; the caller goes on with its
                ' next folder.
                Exit Function 'We can't get access to that node--to be expected 'Tnformation display of name is not required
            End Try

            For Each fileInfo0 As System.IO.FileInfo In fileInfo
                If fileInfo0.Extension.ToLower = ".src" Or fileInfo0.Extension.ToLower = ".dat" Then
                    checkVersion(aArchivVersion, fileInfo0.FullName)
                End If
            Next

            For Each dirInfo0 As System.IO.DirectoryInfo In dirInfo
                checkPathVersions(aArchivVersion, dirInfo0.FullName)
            Next
        End If
    End Function
    ''' <summary>
    ''' Same walk as checkPathVersions, but every .src and .dat file found gets its TPVW_VERSION
    ''' line overwritten with aArchivVersion, without asking.
    ''' </summary>
    Public Sub setPathVersions(ByVal aArchivVersion As String, ByVal aPath As String)
        Dim srcDir As String = aPath
        Dim myDirectoryInfo As System.IO.DirectoryInfo = New System.IO.DirectoryInfo(srcDir)
        'If we can find anything at srcDir:
        If Not myDirectoryInfo.Attributes = -1 Then
            'Try to use normal methods to populate directory and file lists
            Dim dirInfo As System.IO.DirectoryInfo()
            Dim fileInfo As System.IO.FileInfo()
            Try
                fileInfo = myDirectoryInfo.GetFiles()
                dirInfo = myDirectoryInfo.GetDirectories()
            Catch ex As Exception
                Return 'We can't get access to that node--to be expected 'Tnformation display of name is not required
            End Try

            For Each fileInfo0 As System.IO.FileInfo In fileInfo
                If fileInfo0.Extension.ToLower = ".src" Or fileInfo0.Extension.ToLower = ".dat" Then
                    setTpvwVersion(fileInfo0.FullName, aArchivVersion)
                End If
            Next

            For Each dirInfo0 As System.IO.DirectoryInfo In dirInfo
                setPathVersions(aArchivVersion, dirInfo0.FullName)
            Next
        End If
    End Sub
    ''' <summary>
    ''' Covers the same five KRC\R1 subfolders that checkVersions checks.
    ''' </summary>
    Public Sub setVersionToAll(ByVal aVersion As String)
        Dim unzippedPath As String = mMainForm.mUnzippedPath
        setPathVersions(aVersion, unzippedPath & "\KRC\R1\Folgen")
        setPathVersions(aVersion, unzippedPath & "\KRC\R1\Makros")
        setPathVersions(aVersion, unzippedPath & "\KRC\R1\UPs")
        setPathVersions(aVersion, unzippedPath & "\KRC\R1\VW_User")
        setPathVersions(aVersion, unzippedPath & "\KRC\R1\System")
    End Sub
    ''' <summary>
    ''' Compares one file's TPVW version with the archive's: a file matches when its trimmed version
    ''' starts with aArchivVersion, e.g. archive "8.3" accepts "8.3.12" but not "5.4". On a mismatch
    ''' the dialog decides: Cancel stops all further prompts, Yes stamps this file with the archive
    ''' version, and Retry stamps every file in the five folders with this file's version
    ''' (tpvwVersion) and stops prompting. Any other result leaves the file unchanged.
    ''' </summary>
    Public Function checkVersion(ByVal aArchivVersion As String, ByVal aFileName As String) As Boolean
        If Not mAbweichendeVersStated Then
            Dim tpvwVersion As String = Globals.getTPVWVersion(aFileName)
            If Not tpvwVersion.Trim.StartsWith(aArchivVersion) Then
                ' The dialog shows the path relative to the unzipped folder; this assumes
                ' aFileName starts with mUnzippedPath, which holds for the paths checkPathVersions
                ' builds.
                Dim i As Integer = mMainForm.mUnzippedPath.Length
                Dim dlg As VersionCheckDlg = New VersionCheckDlg
                dlg.LbFilename.Text = aFileName.Substring(i)
                dlg.LbArchivvers.Text = aArchivVersion
                dlg.LbDateivers.Text = tpvwVersion
                Dim res As System.Windows.Forms.DialogResult = dlg.ShowDialog()
                If res = System.Windows.Forms.DialogResult.Cancel Then
                    mAbweichendeVersStated = True
                ElseIf res = Windows.Forms.DialogResult.Yes Then
                    setTpvwVersion(aFileName, aArchivVersion)
                ElseIf res = Windows.Forms.DialogResult.Retry Then 'Do for all
                    ' This rewrites files in the middle of the running checkPathVersions walk,
                    ' files already checked included; the flag set next turns every later
                    ' checkVersion call into a no-op.
                    setVersionToAll(tpvwVersion)
                    mAbweichendeVersStated = True
                End If
            End If
        End If
    End Function
    ''' <summary>
    ''' Rewrites aFilename in place: every line starting with "&amp;COMMENT " is replaced by the new
    ''' comment, and every DEF header line gets its number changed to newNo. With no comment line,
    ''' one is inserted before the first line containing "DEF" or "&amp;PARAM". Reading and writing
    ''' both use Encoding.Default, so the text round-trips through the same code page. Any error
    ''' closes the open streams, shows the message and returns False.
    ''' </summary>
    Public Overrides Function setComment(ByVal aFilename As String, ByVal newNo As String, ByVal aComment As String) As Boolean
        Dim commentTag As String = "&COMMENT "
        Dim foundComment As Boolean = False
        Dim fs1 As System.IO.FileStream = Nothing
        Dim sr As System.IO.StreamReader = Nothing
        Dim sw As System.IO.StreamWriter = Nothing
        Dim lines As List(Of String) = New List(Of String)
        Dim line As String = ""
        Dim insertRegEx As System.Text.RegularExpressions.Regex
        Dim i As Integer
        Try
            fs1 = New System.IO.FileStream(aFilename, System.IO.FileMode.Open)
            sr = New System.IO.StreamReader(fs1, System.Text.Encoding.Default)
            While sr.Peek <> -1
                line = sr.ReadLine
                ' The tag includes a trailing space and must start in the first column, so a bare
                ' "&COMMENT" line or an indented one is not replaced, and a second comment line is
                ' added later.
                If line.StartsWith(commentTag) Then
                    line = commentTag + aComment
                    foundComment = True
                End If
                If mDefRegEx.IsMatch(line.ToUpper) Then
                    setNewDefNo(newNo, line)
                End If
                lines.Add(line)
            End While
            sr.Close()
            fs1.Close()
            ' The match is case-sensitive and unanchored. If no line matches, the For loop ends
            ' with i equal to lines.Count, so Insert appends the comment at the end; for an empty
            ' file i is 0 and the comment becomes the only line.
            If Not foundComment Then
                commentTag = commentTag + aComment
                insertRegEx = New System.Text.RegularExpressions.Regex("DEF|&PARAM")
                For i = 0 To lines.Count - 1
                    If insertRegEx.IsMatch(lines(i)) Then
                        Exit For
                    End If
                Next
                lines.Insert(i, commentTag)
            End If
            ' Overwrites the original file with the collected lines; every line, the last one
            ' included, ends with CrLf.
            sw = New System.IO.StreamWriter(aFilename, False, System.Text.Encoding.Default)
            For Each line In lines
                sw.WriteLine(line)
            Next
            sw.Close()
            Return True
        Catch ex As Exception
            If fs1 IsNot Nothing Then
                fs1.Close()
            End If
            If sr IsNot Nothing Then
                sr.Close()
            End If
            If sw IsNot Nothing Then
                sw.Close()
            End If
            MsgBox(ex.Message)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Returns the text after "&amp;COMMENT" on the first line whose trimmed form starts with it,
    ''' e.g. "&amp;COMMENT Greifer" gives " Greifer" with its leading space; AddDirectories trims
    ''' it. Leading blanks are allowed here, unlike in setComment. Any I/O error returns "".
    ''' </summary>
    Public Overrides Function getComment(ByVal aFilename As String) As String
        Dim commentTag As String = "&COMMENT"
        Dim fs1 As System.IO.FileStream
        Dim sr As System.IO.StreamReader
        Dim comment As String = ""
        Try
            fs1 = New System.IO.FileStream(aFilename, System.IO.FileMode.Open, System.IO.FileAccess.Read)
            sr = New System.IO.StreamReader(fs1, System.Text.Encoding.Default)
            Dim line As String
            Dim foundComment As Boolean = False
            Do Until sr.Peek = -1 Or foundComment
                line = sr.ReadLine
                If line.Trim.StartsWith(commentTag) Then
                    comment = line.Substring(commentTag.Length)
                    foundComment = True
                End If
            Loop
            sr.Close()
            fs1.Close()
        Catch ex As Exception
            Return ""
        End Try
        Return comment
    End Function

    ''' <summary>
    ''' Gives a program a new number and comment, and does the same for its .dat partner unless the
    ''' path contains "makro". Returns 0 when the target did not exist, 1 when an existing target
    ''' was deleted first, and 2 when the user refused to overwrite or the target could not be
    ''' deleted; in that case nothing changes.
    ''' </summary>
    Public Overrides Function rename2(ByVal aFilename As String, ByVal newNumbers As String, ByVal newComment As String) As Integer
        Dim destPath As String
        Dim i As Integer
        Dim Ziffern As String = "0123456789"
        Dim result As Integer = 0

        destPath = aFilename
        Dim newFileName As String = ""
        ' Index of the first character of the file name, after the last "\" or "/"; with neither
        ' separator it is 0.
        Dim numberIndex As Integer = Math.Max(destPath.LastIndexOf("\"), destPath.LastIndexOf("/")) + 1
        ' Copies the name up to its first digit: for "...\Folge12.src" newFileName becomes
        ' "Folge", and with newNumbers "7" plus the last four characters it becomes "Folge7.src".
        ' The extension is assumed to be three characters.
        For i = numberIndex To destPath.Length - 1
            If Ziffern.Contains(CChar(destPath(i))) Then
                Exit For
            End If
            newFileName = newFileName + destPath(i)
        Next
        newFileName = newFileName + newNumbers
        newFileName = newFileName + destPath.Substring(destPath.Length - 4, 4)
        ' When the path already contains the new name (the number is unchanged), the clash check
        ' is skipped.
        If Not destPath.Contains(newFileName) Then
            Dim shortFileName As String = destPath.Substring(numberIndex)
            ' Replace swaps every occurrence of the old short name in the path for the new one.
            Dim destPath2 As String = destPath.Replace(shortFileName, newFileName)
            Dim fs1 As System.IO.FileStream
            Dim clash As Boolean = False
            ' Existence is tested by opening the file. Any failure to open it, a missing file
            ' included, counts as no clash and the rename goes ahead.
            Try
                fs1 = New System.IO.FileStream(destPath2, System.IO.FileMode.Open)
                fs1.Close()
                clash = True
                Dim res As MsgBoxResult = MsgBox(MyLocals.PTFileExists1 + vbCrLf + _
                                                 destPath2 + vbCrLf + MyLocals.PTFileExists2, MsgBoxStyle.YesNo)
                If res = MsgBoxResult.No Then
                    Return 2
                Else
                    ' An open editor tab on the target is closed before the file is deleted.
                    If destPath2.ToLower.EndsWith(".src") Then
                        mMainForm.removeTab(destPath2)
                    End If
                    System.IO.File.Delete(destPath2)
                    ' Except for macros, the .dat partner of the target is deleted as well. The
                    ' path was lower-cased and every ".src" in it is replaced, so the delete uses
                    ' a lower-case path.
                    If Not destPath2.ToLower.Contains("makro") Then
                        destPath2 = destPath2.ToLower.Replace(".src", ".dat")
                        System.IO.File.Delete(destPath2)
                    End If
                    result = 1
                End If
            Catch ex As Exception
                ' clash is True only when the failure happened after the target was found, while
                ' asking or deleting, so the rename stops with 2 before anything is changed.
                If clash Then
                    MsgBox(ex.Message)
                    Return 2
                End If
            End Try
        End If

        ' The comment and DEF numbers are written into the source while it still has its old name,
        ' and the file is renamed only if that write succeeded.
        If setComment(destPath, newNumbers, newComment) Then
            Try
                If Not destPath.ToLower.Contains(newFileName.ToLower) Then
                    ' RenameFile takes a bare file name, so the file stays in its folder.
                    My.Computer.FileSystem.RenameFile(destPath, newFileName)
                End If
                'rename dat file
                If Not destPath.ToLower.Contains("makro") Then
                    ' The .dat partner is found by swapping the last four characters and receives
                    ' the same comment and number. If it is missing, setComment shows the error,
                    ' returns False, and the .dat rename is skipped.
                    destPath = destPath.Substring(0, destPath.Length - 4) + ".dat"
                    If setComment(destPath, newNumbers, newComment) Then
                        newFileName = newFileName.Substring(0, newFileName.Length - 4) + ".dat"
                        If Not destPath.ToLower.Contains(newFileName.ToLower) Then
                            My.Computer.FileSystem.RenameFile(destPath, newFileName)
                        End If
                    End If
                End If
            Catch ex As Exception
                MsgBox(ex.Message)
            End Try
        End If

        Return result
    End Function

    ''' <summary>
    ''' Writes a copy of aFilename under a new number with a new comment and renumbered DEF lines.
    ''' The return value follows rename2: 0 if the target did not exist, 1 if the user agreed to
    ''' overwrite it, 2 if the user refused. Only the given file is written; no .dat partner is
    ''' copied here.
    ''' </summary>
    Public Overrides Function duplicate(ByVal aFilename As String, ByVal newNumbers As String, ByVal newComment As String) As Integer
        Dim destPath As String = ""
        Dim i As Integer
        Dim Ziffern As String = "0123456789"
        Dim defNr As String = ""
        Dim result As Integer = 0

        ' Finds the first digit of the file name. For "C:\A\Up12.src" with newNumbers "30", i
        ' stops at "1" and destPath becomes "C:\A\Up30.src". With no digit in the name, i ends at
        ' the string's length, so "Makro.src" with "5" becomes "Makro.src5.src".
        Dim numberIndex As Integer = Math.Max(aFilename.LastIndexOf("\"), aFilename.LastIndexOf("/")) + 1
        For i = numberIndex To aFilename.Length - 1
            If Ziffern.Contains(CChar(aFilename(i))) Then
                Exit For
            End If
        Next
        destPath = aFilename.Substring(0, i)
        destPath = destPath + newNumbers
        destPath = destPath + aFilename.Substring(aFilename.Length - 4, 4)

        ' Collects the digits that now follow the prefix, i.e. the leading digits of newNumbers:
        ' "30" gives "30", "3a" gives "3". This value, not newNumbers, goes into the DEF lines.
        For i = i To destPath.Length - 1
            If Not Ziffern.Contains(destPath(i)) Then
                Exit For
            End If
            defNr = defNr + destPath(i)
        Next

        'destPath in edit mit vorhandener Nummer
        If destPath.ToLower.EndsWith(".src") Then
            ' A .src target that opens is an existing file: No returns 2, Yes closes its tab and
            ' sets result 1, and the file is truncated later by FileMode.Create. A failure to open
            ' is swallowed and the copy goes ahead with result 0.
            Try
                Dim fs1 As System.IO.FileStream = New System.IO.FileStream(destPath, System.IO.FileMode.Open)
                fs1.Close()
                Dim res As MsgBoxResult = MsgBox(MyLocals.PTFileExists1 + vbCrLf + _
                                                 destPath + vbCrLf + MyLocals.PTFileExists2, MsgBoxStyle.YesNo)
                If res = MsgBoxResult.No Then
                    Return 2
                Else
                    If destPath.ToLower.EndsWith(".src") Then
                        mMainForm.removeTab(destPath)
                    End If
                    result = 1
                End If
            Catch ex As Exception
            End Try
        End If

        Dim lines As List(Of String) = New List(Of String)
        Try
            Dim fs2 As System.IO.FileStream = New System.IO.FileStream(aFilename, System.IO.FileMode.Open, System.IO.FileAccess.Read)
            Dim sr As System.IO.StreamReader = New System.IO.StreamReader(fs2, System.Text.Encoding.Default)
            Dim line As String
            Dim foundComment As Boolean = False
            While sr.Peek <> -1
                line = sr.ReadLine
                ' Unlike setComment, the tag needs no trailing space, and a missing comment is
                ' inserted before the first line starting with "&PARAM"; without such a line, no
                ' comment is added.
                If line.StartsWith("&COMMENT") Then
                    line = "&COMMENT " + newComment
                    foundComment = True
                End If
                If mDefRegEx.IsMatch(line.ToUpper) Then
                    setNewDefNo(defNr, line)
                End If
                lines.Add(line)
            End While
            sr.Close()
            fs2.Close()
            If Not foundComment Then
                For i = 0 To lines.Count - 1
                    If lines(i).StartsWith("&PARAM") Then
                        lines.Insert(i, "&COMMENT " + newComment)
                        Exit For
                    End If
                Next
            End If

            ' FileMode.Create truncates an existing target. Errors are only shown, and result is
            ' still returned as if the copy had succeeded.
            Dim fs As System.IO.FileStream = New System.IO.FileStream(destPath, System.IO.FileMode.Create)
            Dim sw As System.IO.StreamWriter = New System.IO.StreamWriter(fs, System.Text.Encoding.Default)
            For Each line In lines
                sw.WriteLine(line)
            Next
            sw.Close()
            fs.Close()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

        Return result
    End Function
    ''' <summary>
    ''' Joins every digit in the line into one string and replaces that string with newNo: "DEF
    ''' UP12( )" gives "12" and becomes "DEF UP7( )" for newNo "7". Digits that are not contiguous,
    ''' e.g. "DEF FOLGE12 ( ) ;3" giving "123", are not found, and the line stays as it is. A line
    ''' with no digits makes String.Replace receive an empty search string, which throws
    ''' ArgumentException into the caller's Catch.
    ''' </summary>
    Private Sub setNewDefNo(ByVal newNo As String, ByRef aLine As String)
        Dim defNoInLine As String = ""
        Dim Ziffern As String = "0123456789"
        For j = 0 To aLine.Length - 1
            If Ziffern.Contains(CChar(aLine(j))) Then
                defNoInLine = defNoInLine + aLine(j)
            End If
        Next
        aLine = aLine.Replace(defNoInLine, newNo)
    End Sub

    ''' <summary>
    ''' Toggles hiding of non-program files, mirrors the state in the clicked item's check mark and
    ''' rebuilds the tree so the change shows.
    ''' </summary>
    Private Sub cmHideFiles_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        mHideDatFiles = Not mHideDatFiles
        If mHideDatFiles Then
            CType(sender, System.Windows.Forms.ToolStripMenuItem).Checked = True
        Else
            CType(sender, Windows.Forms.ToolStripMenuItem).Checked = False
        End If
        RefreshTree()
    End Sub
    Private Sub ProjectTree_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        ' Enter opens the selected item as a generic file; when addTab reports failure, the tree
        ' is reread from disk.
        If e.KeyChar = ControlChars.Cr Then
            If Not mMainForm.addTab(FileTypes.fileTypeElse) Then
                RefreshTree()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Sets the "&amp;PARAM TPVW_VERSION = &lt;version&gt;" line in a .src or .dat file. The
    ''' default "?" means the main form's current source version is used. Every line containing that
    ''' parameter is replaced; with none, the line goes in front of the first line starting with
    ''' "DEF". mDirtyArchiv is set after every successful write, even when no line changed.
    ''' </summary>
    Private Sub setTpvwVersion(ByVal aFilename As String, Optional ByVal aVersion As String = "?")
        Dim comparedLine As Boolean = False
        Dim version As String
        If aVersion = "?" Then
            version = mMainForm.getVwSrcVersion
        Else
            version = aVersion
        End If
        Try
            Dim fs1 As System.IO.FileStream = New System.IO.FileStream(aFilename, System.IO.FileMode.Open)
            Dim sr As System.IO.StreamReader = New System.IO.StreamReader(fs1, System.Text.Encoding.Default)
            Dim om As List(Of String) = New List(Of String)
            Dim lines As List(Of String) = New List(Of String)
            Dim newLine As String
            While sr.Peek <> -1
                om.Add(sr.ReadLine)
            End While
            sr.Close()
            fs1.Close()

            Dim line As String = ""
            Dim newTPVW_Version As String = "&PARAM TPVW_VERSION = " + version
            For Each oldLine As String In om
                If oldLine.Contains("&PARAM TPVW_VERSION") Then
                    line = newTPVW_Version
                    comparedLine = True
                Else
                    line = oldLine
                End If
                lines.Add(line)
            Next

            Dim tpToInsert As Boolean = False
            Dim i As Integer
            ' tpToInsert is needed because a For loop that ends without Exit For leaves i at
            ' lines.Count; without a DEF line the file is written back without a version line.
            If Not comparedLine Then
                'TPVW_VERSION einfügen
                For i = 0 To lines.Count - 1
                    If lines(i).StartsWith("DEF") Then
                        tpToInsert = True
                        Exit For
                    End If
                Next
                If tpToInsert Then
                    lines.Insert(i, newTPVW_Version)
                End If
            End If
            Dim sw As System.IO.StreamWriter = New System.IO.StreamWriter(aFilename, False, System.Text.Encoding.Default)
            For Each line In lines
                sw.WriteLine(line)
            Next
            sw.Close()
            mMainForm.mDirtyArchiv = True
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Builds a macro file from translated Fanuc lines. A template chosen by the first character of
    ''' aVersion ("3", "5" or "8") is copied and renamed into KRC\R1\Makros, its .src is loaded and
    ''' its SPS units are cleared, and each line becomes a new unit. Recognised lines are written
    ''' with setShortSpsRow; every other line except &amp;COMMENT becomes a comment unit reading "--
    ''' ??? &lt;line&gt; --", so it stays visible in the result. The file is then saved, opened in a
    ''' tab and the tree refreshed.
    ''' </summary>
    Private Sub importFanucToVkrc2(ByVal makroLines As List(Of String), ByVal aVersion As String, ByVal aDestFilename As String, ByVal ziffern As String, ByVal aComment As String)
        Dim line As String = ""
        Try
            Dim vorlagePath As String = System.Windows.Forms.Application.StartupPath
            If aVersion.StartsWith("3") Then
                vorlagePath = System.IO.Path.Combine(vorlagePath, "VorlageMakro3")
            ElseIf aVersion.StartsWith("5") Then
                vorlagePath = System.IO.Path.Combine(vorlagePath, "VorlageMakro5")
            ElseIf aVersion.StartsWith("8") Then
                vorlagePath = System.IO.Path.Combine(vorlagePath, "VorlageMakro8")
            Else
                MsgBox("Keine gültige Vorlage verfügbar")
                Return
            End If
            Dim destPath As String = mMainForm.mUnzippedPath
            destPath = System.IO.Path.Combine(destPath, "KRC\R1\Makros")
            destPath = System.IO.Path.Combine(destPath, aDestFilename)
            ' copyRenameVkrc creates the new files from the template; when it reports failure
            ' nothing else happens.
            If Not Globals.copyRenameVkrc(vorlagePath, destPath, ziffern, aVersion, aComment) Then
                Return
            End If
            destPath = destPath & ".src"
            Dim makro As SrcUnit = New SrcUnit(destPath, destPath)

            ' ArchivTypes values are compared by their order; anything ranked below VKRC2 is
            ' refused.
            If mMainForm.mArchivType < Globals.ArchivTypes.VKRC2 Then
                MsgBox("Fanuc Import geht nur bei VKRC2 oder VKRC4 Archiv")
                Return
            End If

            Dim sps As SpsUnit = New SpsUnit(Nothing, mMainForm, mMainForm.mArchivType)
            Dim aMakroUnit As MakroUnit = New MakroUnit(makro, mMainForm, mMainForm.mArchivType)
            aMakroUnit.clearSps()

            Dim newSpsUnit As SrcUnit
            ' New units go in front of the last two units of the loaded macro, and the index
            ' advances after each insert so the lines keep their order.
            Dim newIndex As Integer = aMakroUnit.mSrcUnit.mSrcUnits.Count - 2
            For Each line In makroLines
                Dim spsType As SpsUnit.SpsTypes = aMakroUnit.mSpsUnit.getSpsTypeM(line)
                If spsType >= 0 Then
                    newSpsUnit = aMakroUnit.insertSpsUnit(spsType, newIndex)
                    ' When insertSpsUnit returns Nothing, the TypeOf test fails, so the line is
                    ' dropped and the index does not move.
                    If TypeOf (newSpsUnit) Is SrcUnit Then
                        ' One SpsUnit helper is reused for all lines; pointing its mSrcUnit at the
                        ' new unit before each call decides where that row's text is written.
                        sps.mSrcUnit = newSpsUnit
                        sps.setShortSpsRow(line)
                        newIndex = newIndex + 1
                    End If
                Else
                    If Not line.StartsWith("&COMMENT") Then
                        newSpsUnit = aMakroUnit.insertSpsUnit(SpsUnit.SpsTypes.commentType, newIndex)
                        sps.mSrcUnit = newSpsUnit
                        sps.handleSpsRowM("-- ??? " + line + " --")
                        newIndex = newIndex + 1
                    End If
                End If
            Next
            makro.SaveMe()
            mMainForm.addTab(destPath)
            mMainForm.updateProjectTree()
        Catch ex As Exception
            ' The line being processed when the error happened is added to the message.
            MsgBox(ex.Message + ": " + line)
        End Try
    End Sub
    ''' <summary>
    ''' Asks for a Fanuc .ls file, refuses files with a line starting "KOMMENTAR", translates the
    ''' file with FanucVkrcTranslator, and shows NewFileDlg fixed to an archive macro, with the
    ''' comment and number filled in; on OK, importFanucToVkrc2 writes "Makro&lt;number&gt;".
    ''' </summary>
    Public Sub importFanucToVkrc1()
        Dim ofd As OpenFileDialog = New OpenFileDialog
        If Not Globals.mMDIParent.mSettings.LastOpenFileFolder = "" Then
            ofd.InitialDirectory = Globals.mMDIParent.mSettings.LastOpenFileFolder
        Else
            ofd.InitialDirectory = My.Computer.FileSystem.SpecialDirectories.MyDocuments
        End If
        ofd.Filter = "Fanuc Makros (*.ls)|*.ls|Alle Dateien (*.*)|*.*"
        If ofd.ShowDialog(Me) = DialogResult.OK Then
            ' The chosen folder is stored in the settings so the next dialog opens there.
            Globals.mMDIParent.mSettings.LastOpenFileFolder = System.IO.Path.GetDirectoryName(ofd.FileName)

            If isGerman(ofd.FileName) Then
                MsgBox(MyLocals.FTBEnglish)
                Return
            End If

            Dim translator As FanucVkrcTranslator = New FanucVkrcTranslator(ofd.FileName)

            Dim dlg As NewFileDlg = New NewFileDlg(mMainForm)
            dlg.Text = "Import VKRC Makro from Fanuc"
            dlg.RbArchiv.Checked = True
            dlg.RbEigeneDateien.Enabled = False
            dlg.RbFolge.Enabled = False
            dlg.RbUp.Enabled = False
            dlg.RbMakro.Enabled = False
            dlg.RbMakro.Checked = True
            dlg.TbComment.Text = translator.mProgUnit.getComment
            dlg.TbPfad.Text = mMainForm.mUnzippedPath
            ' Leading zeros are stripped from the digits getTxtMakroNums returns: "007" becomes
            ' "7", and "000" runs the loop to the end and becomes "".
            Dim aName As String = getTxtMakroNums(ofd.FileName)
            Dim i As Integer
            For i = 0 To aName.Length - 1
                If Not aName(i) = "0" Then
                    Exit For
                End If
            Next
            aName = aName.Substring(i)
            dlg.TbZiffern.Text = aName
            Dim shortName As String = ""
            If (dlg.ShowDialog() = DialogResult.OK) Then
                shortName = "Makro" & dlg.TbZiffern.Text
                Dim destPath As String = dlg.TbPfad.Text
                ' The Fanuc file is translated only after the user confirms the dialog.
                Dim makroText As List(Of String) = translator.translate
                importFanucToVkrc2(makroText, dlg.TbVersion.Text, shortName, dlg.TbZiffern.Text, dlg.TbComment.Text)
            End If
        End If
    End Sub
    ''' <summary>
    ''' True when any line starts with "KOMMENTAR" in the first column (case-sensitive). On a read
    ''' error the message is shown and False is returned, so the import goes on.
    ''' </summary>
    Private Function isGerman(ByVal aFilename As String) As Boolean
        Dim result As Boolean = False
        Try
            Dim fs1 As System.IO.FileStream = New System.IO.FileStream(aFilename, System.IO.FileMode.Open, System.IO.FileAccess.Read)
            Dim sr As System.IO.StreamReader = New System.IO.StreamReader(fs1, System.Text.Encoding.Default)
            While sr.Peek <> -1
                Dim lin As String = sr.ReadLine()
                If lin.StartsWith("KOMMENTAR") Then
                    result = True
                    Exit While
                End If
            End While
            sr.Close()
            fs1.Close()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
        Return result
    End Function
    ''' <summary>
    ''' Converts a copied VKRC4 source to VKRC2 form in place: DEF lines get the number from the
    ''' file name, the version line gets the archive version, the 8-suffixed commands and RobWzg
    ''' lose their VKRC4 names, "Base=&lt;n&gt; " is removed before SPSTrig, "13: Base=, 14:
    ''' &lt;n&gt;, 15:" collapses to "13:", and fields 16 to 21 move down by two.
    ''' </summary>
    Private Sub importSrc4ToVkrc2(ByVal aFilename As String)
        Dim defNr As String = getDefNr(aFilename)
        Dim archivVersion As String = mMainForm.getVwSrcVersion
        Dim regexSps As System.Text.RegularExpressions.Regex = New System.Text.RegularExpressions.Regex("Base=\d+\s+SPSTrig=")
        ' Matches the VKRC4 group "13: Base=, 14: <digits>, 15:" with optional blanks, which is
        ' reduced to "13:".
        Dim regexRest As System.Text.RegularExpressions.Regex = New System.Text.RegularExpressions.Regex("13\: Base\=,\s*14:\s*\d+,\s*15\:")

        Try
            Dim fs1 As System.IO.FileStream = New System.IO.FileStream(aFilename, System.IO.FileMode.Open)
            Dim sr As System.IO.StreamReader = New System.IO.StreamReader(fs1, System.Text.Encoding.Default)
            Dim om As List(Of String) = New List(Of String)
            Dim lines As List(Of String) = New List(Of String)
            Dim newLine As String
            While sr.Peek <> -1
                om.Add(sr.ReadLine)
            End While
            sr.Close()
            fs1.Close()

            Dim line As String = ""
            For Each oldLine As String In om
                If mDefRegEx.IsMatch(oldLine.ToUpper) Then
                    setNewDefNo(defNr, oldLine)
                End If

                If oldLine.Contains("&PARAM TPVW_VERSION") Then
                    oldLine = "&PARAM TPVW_VERSION = " + archivVersion
                End If
                line = oldLine.Replace("% RobWzg=", "% Wzg=")
                oldLine = line.Replace(": RobWzg=", ": Wzg=")
                line = oldLine.Replace("%CMOVE8", "%CMOVE")
                oldLine = line.Replace("%CSUCHEN8", "%CSUCHEN")

                If regexSps.IsMatch(oldLine) Then
                    oldLine = regexSps.Replace(oldLine, "SPSTrig=")
                End If

                If regexRest.IsMatch(oldLine) Then
                    oldLine = regexRest.Replace(oldLine, "13:")
                End If

                ' The renumbering runs upward (16 to 14 first, then 17, 18 and so on), so each
                ' field moves only once: 18 becomes 16 only after the original 16 has already
                ' become 14. In reverse order an original 18 would end up as 14.
                line = oldLine.Replace(", 16:", ", 14:")
                oldLine = line.Replace(", 17:", ", 15:")
                line = oldLine.Replace(", 18:", ", 16:")
                oldLine = line.Replace(", 19:", ", 17:")
                line = oldLine.Replace(", 20:", ", 18:")
                oldLine = line.Replace(", 21:", ", 19:")
                line = oldLine.Replace("C_PTP C_VEL", "C_PTP")
                lines.Add(line)
            Next

            Dim sw As System.IO.StreamWriter = New System.IO.StreamWriter(aFilename, False, System.Text.Encoding.Default)
            For Each line In lines
                sw.WriteLine(line)
            Next
            sw.Close()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' The reverse of importSrc4ToVkrc2: tool and command names get their VKRC4 forms, "Base=0 " is
    ''' put before every SPSTrig, fields 14 to 19 move up by two, "13: Base=0 SPSTrig=" is expanded
    ''' to "13: Base=, 14:0, 15: SPSTrig=", and C_PTP gets C_VEL.
    ''' </summary>
    Private Sub importSrcToVkrc4(ByVal aFilename As String)
        Dim defNr As String = getDefNr(aFilename)
        Dim archivVersion As String = mMainForm.getVwSrcVersion
        Dim defaultBase As String = "0"

        Try
            Dim fs1 As System.IO.FileStream = New System.IO.FileStream(aFilename, System.IO.FileMode.Open)
            Dim sr As System.IO.StreamReader = New System.IO.StreamReader(fs1, System.Text.Encoding.Default)
            Dim om As List(Of String) = New List(Of String)
            Dim lines As List(Of String) = New List(Of String)
            Dim newLine As String
            While sr.Peek <> -1
                om.Add(sr.ReadLine)
            End While
            sr.Close()
            fs1.Close()

            Dim line As String = ""
            For Each oldLine As String In om
                If mDefRegEx.IsMatch(oldLine.ToUpper) Then
                    setNewDefNo(defNr, oldLine)
                End If

                If oldLine.Contains("&PARAM TPVW_VERSION") Then
                    oldLine = "&PARAM TPVW_VERSION = " + archivVersion
                End If
                line = oldLine.Replace("% Wzg=", "% RobWzg=")
                oldLine = line.Replace(": Wzg=", ": RobWzg=")
                line = oldLine.Replace("%CMOVE", "%CMOVE8")
                oldLine = line.Replace("%CSUCHEN", "%CSUCHEN8")
                line = oldLine.Replace("SPSTrig=", "Base=" + defaultBase + " SPSTrig=")
                ' The upward shift starts with the highest field (19 to 21) so no field is moved
                ' twice, and it runs before the "13:" expansion so the 14 and 15 inserted there
                ' are not shifted.
                oldLine = line.Replace(", 19:", ", 21:")
                line = oldLine.Replace(", 18:", ", 20:")
                oldLine = line.Replace(", 17:", ", 19:")
                line = oldLine.Replace(", 16:", ", 18:")
                oldLine = line.Replace(", 15:", ", 17:")
                line = oldLine.Replace(", 14:", ", 16:")
                oldLine = line.Replace("13: Base=" + defaultBase + " SPSTrig=", "13: Base=, 14:0, 15: SPSTrig=")
                line = oldLine.Replace("C_PTP", "C_PTP C_VEL")
                lines.Add(line)
            Next

            Dim sw As System.IO.StreamWriter = New System.IO.StreamWriter(aFilename, False, System.Text.Encoding.Default)
            For Each line In lines
                sw.WriteLine(line)
            Next
            sw.Close()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Copies a text file line by line in the default code page; every line, the last one included,
    ''' is written with the platform newline, so line endings become CrLf. Errors are only shown,
    ''' and the caller goes on.
    ''' </summary>
    Private Sub copyFile(ByVal aSrcPath As String, ByVal aDestPath As String)
        'Make a copy
        Try
            Dim fs1 As System.IO.FileStream = New System.IO.FileStream(aSrcPath, System.IO.FileMode.Open, System.IO.FileAccess.Read)
            Dim sr As System.IO.StreamReader = New System.IO.StreamReader(fs1, System.Text.Encoding.Default)
            Dim fs2 As System.IO.FileStream = New System.IO.FileStream(aDestPath, System.IO.FileMode.Create)
            Dim sw As System.IO.StreamWriter = New System.IO.StreamWriter(fs2, System.Text.Encoding.Default)
            Dim line As String
            While sr.Peek <> -1
                line = sr.ReadLine
                sw.WriteLine(line) 'Output doesn't work if there are too much data
            End While
            sr.Close()
            fs1.Close()
            sw.Close()
            fs2.Close()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True only when aDestPath exists and the user declines to overwrite it. A file that
    ''' cannot be opened, or the user's consent, gives False, which the import loops read as "go
    ''' ahead and write".
    ''' </summary>
    Private Function isExisting(ByVal aDestPath As String) As Boolean
        Dim result As Boolean = True
        Try
            Dim fs1 As System.IO.FileStream = New System.IO.FileStream(aDestPath, System.IO.FileMode.Open)
            fs1.Close()
            If MsgBox("Datei ist bereits vorhanden" + vbCrLf + "Soll die Datei überschrieben werden?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                Return False
            End If
        Catch ex As Exception
            result = False
        End Try
        Return result
    End Function
    ''' <summary>
    ''' Takes the first "&lt;digits&gt;.src" in the name and collects every digit from that position
    ''' to the end, e.g. "C:\R1\Folge12.src" gives "12". Digits earlier in the path are ignored, and
    ''' a name without that pattern gives "".
    ''' </summary>
    Private Function getDefNr(ByVal aFilename As String) As String
        Dim Ziffern As String = "0123456789"
        Dim defNr As String = ""
        Dim regEx As System.Text.RegularExpressions.Regex = New System.Text.RegularExpressions.Regex("\d+\.src")
        Dim match As System.Text.RegularExpressions.Match = regEx.Match(aFilename.ToLower)
        If match.Success Then
            Dim startIndex As Integer = match.Index
            For i = startIndex To aFilename.Length - 1
                If Ziffern.Contains(CChar(aFilename(i))) Then
                    defNr = defNr + aFilename(i)
                End If
            Next
        End If
        Return defNr
    End Function
    ''' <summary>
    ''' Builds KRC\R1\Makros\&lt;letters before the first digit&gt;&lt;number&gt;.src. For
    ''' "MakroSps15" with newDefNr "20" this gives "MakroSps20.src"; with "" the original digits and
    ''' anything after them are kept ("MakroSps15.src"); a name without digits simply gets newDefNr
    ''' appended.
    ''' </summary>
    Private Function createNewMakroPath(ByVal aFilename As String, ByVal newDefNr As String) As String
        Dim Ziffern As String = "0123456789"
        Dim i As Integer
        Dim destPath As String = mMainForm.mUnzippedPath
        Dim shortName As String = System.IO.Path.GetFileNameWithoutExtension(aFilename)
        destPath = System.IO.Path.Combine(destPath, "KRC\R1\Makros")
        Dim hasFound As Boolean = False
        destPath = destPath + "\"
        For i = 0 To shortName.Length - 1
            If Not Ziffern.Contains(CChar(shortName(i))) Then
                destPath = destPath + shortName(i)
            Else
                hasFound = True
                Exit For
            End If
        Next
        If Not hasFound Then
            destPath = destPath + newDefNr
        Else
            If newDefNr = "" Then
                For i = i To shortName.Length - 1
                    destPath = destPath + shortName(i)
                Next
            Else
                destPath = destPath & newDefNr
            End If
        End If
        destPath = destPath + ".src"
        Return destPath
    End Function
    ''' <summary>
    ''' Maps a source file to its place in the archive by type: Folge files to
    ''' KRC\R1\Folgen\Folge&lt;n&gt;.src, Up files to KRC\R1\UPs\Up&lt;n&gt;.src, and every macro
    ''' kind through createNewMakroPath. An empty newDefNr takes the number from the file name, so
    ''' "D:\x\Up7.src" maps to "&lt;unzipped&gt;\KRC\R1\UPs\Up7.src".
    ''' </summary>
    Private Function createVkrcDestPath(ByVal aFilename As String, ByVal newDefNr As String) As String
        Dim fileType As FileTypes = Globals.getFileType(aFilename)
        Dim destPath As String = mMainForm.mUnzippedPath

        If newDefNr = "" Then 'rufende Maske fragen
            newDefNr = getDefNr(aFilename)
        End If
        Select Case fileType
            Case FileTypes.fileTypeFolge
                destPath = System.IO.Path.Combine(mMainForm.mUnzippedPath, "KRC\R1\Folgen")
                destPath = destPath + "\Folge" + newDefNr + ".src"
            Case FileTypes.fileTypeUp
                destPath = System.IO.Path.Combine(mMainForm.mUnzippedPath, "KRC\R1\UPs")
                destPath = destPath + "\Up" + newDefNr + ".src"
            Case FileTypes.fileTypeVkrcMakro
                destPath = createNewMakroPath(aFilename, newDefNr)
            Case FileTypes.fileTypeSchritt
                destPath = createNewMakroPath(aFilename, newDefNr)
            Case FileTypes.fileTypeMakroSps
                destPath = createNewMakroPath(aFilename, newDefNr)
            Case FileTypes.fileTypeTrigger
                destPath = createNewMakroPath(aFilename, newDefNr)
            ' For other types the message is shown and an empty path is returned.
            Case Else
                MsgBox("Datei ist keine Folge, Up oder Makro")
                destPath = ""
        End Select
        Return destPath
    End Function
    ''' <summary>
    ''' Imports a VKRC4 file into this archive as VKRC2. Each loop pass computes a target; if it is
    ''' free or may be overwritten, the file is copied and converted, the .dat partner of non-macro
    ''' targets is copied with the archive version, and the result is opened in a tab. If the target
    ''' exists and must be kept, DefNrDlg asks for another number and the loop tries again; Cancel
    ''' or an empty target path ends it.
    ''' </summary>
    Public Sub import4ToVkrc2(ByVal aFilename As String)
        Dim destPath As String = ""
        Dim destPath2 As String = ""
        Dim defNr As String = ""
        Dim cancelPressed As Boolean = False

        ' Archive types are compared by enum order, so every type ranked below VKRC4 is refused.
        If Globals.getArchivType(aFilename) < Globals.ArchivTypes.VKRC4 Then
            MsgBox("Datei ist nicht VKRC4")
            Return
        End If

        Do 'Dialog for definition number
            destPath = createVkrcDestPath(aFilename, defNr)
            If destPath = "" Then Return
            If Not isExisting(destPath) Then
                copyFile(aFilename, destPath)
                importSrc4ToVkrc2(destPath)
                ' Macro targets lie under KRC\R1\Makros and have no .dat partner copied; only the
                ' version line of the copied .dat is touched, its other content is left as is.
                If Not destPath.ToLower.Contains("makros") Then
                    destPath2 = System.IO.Path.ChangeExtension(destPath, ".dat")
                    ' aFilename now names the .dat; this is safe because cancelPressed ends the
                    ' loop right after.
                    aFilename = System.IO.Path.ChangeExtension(aFilename, ".dat")
                    copyFile(aFilename, destPath2)
                    setTpvwVersion(destPath2)
                End If
                RefreshTree()
                mMainForm.mActiveMainTabControl.addTab(destPath, FileTypes.fileTypeElse)
                cancelPressed = True
            Else
                Dim dlg As DefNrDlg = New DefNrDlg
                Dim result As System.Windows.Forms.DialogResult = dlg.ShowDialog
                If result = System.Windows.Forms.DialogResult.OK Then
                    defNr = dlg.TextBox1.Text
                Else
                    cancelPressed = True
                End If
            End If
        Loop Until cancelPressed
    End Sub
    ''' <summary>
    ''' Mirror of import4ToVkrc2 for the other direction: only files whose archive type is VKRC5,
    ''' VKRC3 or VKRC34 are accepted, and importSrcToVkrc4 converts the copy.
    ''' </summary>
    Public Sub import2ToVkrc4(ByVal aFilename As String)
        Dim destPath As String = ""
        Dim destPath2 As String = ""
        Dim defNr As String = ""
        Dim cancelPressed As Boolean = False

        Dim aType As Globals.ArchivTypes = Globals.getArchivType(aFilename)
        If Not (aType = Globals.ArchivTypes.VKRC5) And Not (aType = Globals.ArchivTypes.VKRC3) And Not (aType = Globals.ArchivTypes.VKRC34) Then
            MsgBox("Datei ist nicht VKRC2")
            Return
        End If

        Do 'Dialog for definition number
            destPath = createVkrcDestPath(aFilename, defNr)
            If destPath = "" Then Return
            If Not isExisting(destPath) Then
                copyFile(aFilename, destPath)
                importSrcToVkrc4(destPath)
                If Not destPath.ToLower.Contains("makros") Then
                    destPath2 = System.IO.Path.ChangeExtension(destPath, ".dat")
                    aFilename = System.IO.Path.ChangeExtension(aFilename, ".dat")
                    copyFile(aFilename, destPath2)
                    setTpvwVersion(destPath2)
                End If
                RefreshTree()
                mMainForm.mActiveMainTabControl.addTab(destPath, FileTypes.fileTypeElse)
                cancelPressed = True
            Else
                Dim dlg As DefNrDlg = New DefNrDlg
                Dim result As System.Windows.Forms.DialogResult = dlg.ShowDialog
                If result = System.Windows.Forms.DialogResult.OK Then
                    defNr = dlg.TextBox1.Text
                Else
                    cancelPressed = True
                End If
            End If
        Loop Until cancelPressed
    End Sub
    ''' <summary>
    ''' Reads a KUKA text macro into plain SPS lines: each line is trimmed, &amp;ACCESS, "DEF MAKRO"
    ''' and "END" lines are dropped, and lines holding "{VW_USER:" keep only the text between that
    ''' tag and the first "}". Unlike the other readers, this StreamReader has no explicit encoding
    ''' and uses its UTF-8 default.
    ''' </summary>
    Private Function prepareTxtMakroLines(ByVal aFilename As String) As List(Of String)
        Dim result As List(Of String) = New List(Of String)
        Try
            Dim fs1 As System.IO.FileStream = New System.IO.FileStream(aFilename, System.IO.FileMode.Open, System.IO.FileAccess.Read)
            Dim sr As System.IO.StreamReader = New System.IO.StreamReader(fs1)
            Dim line As String
            While sr.Peek <> -1
                line = sr.ReadLine()
                line = line.Trim
                If Not line.Contains("&ACCESS") AndAlso Not line.Contains("DEF MAKRO") AndAlso Not line = "END" Then
                    If line.Contains("{VW_USER:") Then
                        Dim i As Integer = line.IndexOf("{VW_USER:")
                        Dim j As Integer = line.IndexOf("}")
                        ' 9 is the length of "{VW_USER:", so i moves to the first character after
                        ' the tag: "x {VW_USER:abc}" yields "abc". After Trim, a line that starts
                        ' with the tag has i = 0 and is dropped, as is a line whose first "}"
                        ' comes before the tag.
                        If i > 0 Then
                            i = i + 9
                            If j > i Then
                                Dim aLine As String = line.Substring(i, j - i)
                                result.Add(aLine)
                            End If
                        End If
                    Else
                        result.Add(line)
                    End If
                End If
            End While
            sr.Close()
            fs1.Close()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

        Return result
    End Function
    ''' <summary>
    ''' Returns the part of the name before its first digit, e.g. "MakroSps015" gives "MakroSps"; a
    ''' name without digits is returned whole.
    ''' </summary>
    Private Function getShortNameWithoutNums(ByVal aFilename As String) As String
        Dim Ziffern As String = "0123456789"
        Dim firstNumPos As Integer = aFilename.Length

        Dim i As Integer
        Dim shortNameWithoutNum As String = ""

        For i = 0 To aFilename.Length - 1
            If Ziffern.Contains(CChar(aFilename(i))) Then
                Exit For
            End If
            shortNameWithoutNum = shortNameWithoutNum + aFilename(i)
        Next
        Return shortNameWithoutNum
    End Function
    ''' <summary>
    ''' Asks for a text macro, prepares its lines, and shows NewFileDlg fixed to a macro, with the
    ''' name prefix, comment and number filled in; on OK, importTxtMakroKuka2 builds
    ''' "&lt;prefix&gt;&lt;number&gt;" under the chosen path.
    ''' </summary>
    Public Sub importTxtMakroKuka()
        Dim ofd As OpenFileDialog = New OpenFileDialog
        If Not Globals.mMDIParent.mSettings.LastOpenFileFolder = "" Then
            ofd.InitialDirectory = Globals.mMDIParent.mSettings.LastOpenFileFolder
        Else
            ofd.InitialDirectory = My.Computer.FileSystem.SpecialDirectories.MyDocuments
        End If
        ofd.Filter = "Text Makros (*.txt)|*.txt|Alle Dateien (*.*)|*.*"
        If ofd.ShowDialog(Me) = DialogResult.OK Then
            Globals.mMDIParent.mSettings.LastOpenFileFolder = System.IO.Path.GetDirectoryName(ofd.FileName)

            Dim makroLines As List(Of String) = prepareTxtMakroLines(ofd.FileName)

            Dim dlg As NewFileDlg = New NewFileDlg(mMainForm)
            dlg.Text = "Import Makro from TXT"
            If TypeOf mMainForm Is MainFormExt Then
                ' The archive option is preselected only for VKRC5, VKRC8 and types ranked at or
                ' above VKRC33.
                If mMainForm.mArchivType >= Globals.ArchivTypes.VKRC2 Then
                    If mMainForm.mArchivType = Globals.ArchivTypes.VKRC5 Then
                        dlg.RbArchiv.Checked = True
                    ElseIf mMainForm.mArchivType = Globals.ArchivTypes.VKRC8 Then
                        dlg.RbArchiv.Checked = True
                    ElseIf mMainForm.mArchivType >= Globals.ArchivTypes.VKRC33 Then
                        dlg.RbArchiv.Checked = True
                    End If
                End If
            End If
            dlg.LbFilename.Text = getShortNameWithoutNums(System.IO.Path.GetFileNameWithoutExtension(ofd.FileName))
            dlg.RbEigeneDateien.Enabled = False
            dlg.RbFolge.Enabled = False
            dlg.RbUp.Enabled = False
            dlg.RbMakro.Enabled = False
            dlg.RbMakro.Checked = True
            dlg.TbComment.Text = getComment(makroLines)
            ' With validation off, the digits field does not hold the focus when its content is
            ' invalid.
            dlg.TbZiffern.CausesValidation = False
            dlg.TbPfad.Text = mMainForm.mUnzippedPath
            dlg.TbZiffern.Text = getTxtMakroNums(ofd.FileName)
            Dim shortName As String = ""
            Dim destPath As String = ""
            If (dlg.ShowDialog() = DialogResult.OK) Then
                shortName = dlg.LbFilename.Text + dlg.TbZiffern.Text
                Dim inArchive As Boolean = dlg.RbEigeneDateien.Checked
                destPath = dlg.TbPfad.Text
                importTxtMakroKuka2(makroLines, dlg.TbVersion.Text, destPath, shortName, dlg.TbZiffern.Text, dlg.TbComment.Text)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Returns the trimmed text after the first "&amp;COMMENT" line of an already-read list (8 is
    ''' the length of "&amp;COMMENT"), or "" when there is none.
    ''' </summary>
    Private Overloads Function getComment(ByVal aLines As List(Of String)) As String
        Dim x As String
        For Each x In aLines
            If x.StartsWith("&COMMENT") Then
                Return x.Substring(8).Trim
            End If
        Next
        Return ""
    End Function
    ''' <summary>
    ''' Finds the unit whose start line reads "Trigger &lt;trigNo&gt; ... %VTRIGGER" and sets
    ''' trigUnitIndex to the position just after it. With no match the index is -1 and the returned
    ''' unit is simply the last one examined (Nothing for an empty list), so callers must check the
    ''' index, not the unit.
    ''' </summary>
    Private Function getTrigSrcUnit(ByVal srcUnits As List(Of SrcUnitBase), ByVal trigNo As String, ByRef trigUnitIndex As Integer) As SrcUnit
        trigUnitIndex = -1
        Dim destTriggerUnit As SrcUnit = Nothing
        Dim regEx As System.Text.RegularExpressions.Regex = New System.Text.RegularExpressions.Regex("Trigger " & trigNo & ".*%VTRIGGER")
        For i = 0 To srcUnits.Count - 1
            destTriggerUnit = CType(srcUnits(i), SrcUnit)
            If regEx.IsMatch(destTriggerUnit.mStartLine) Then
                trigUnitIndex = i + 1
                Exit For
            End If
        Next
        Return destTriggerUnit
    End Function
    ''' <summary>
    ''' Fills a trigger macro template: the existing trigger SPS are cleared, and the insertion
    ''' point is set just after the unit whose start line contains "MAKRO ANFANG" (0 if there is
    ''' none). Trigger lines are numbered 1, 2, ... in order and written into the matching trigger
    ''' unit of the template; the insertion point then moves below that unit so the SPS lines that
    ''' follow land under it. A trigger with no template unit is skipped but still counted.
    ''' </summary>
    Private Sub createTriggerFile(ByVal aDestPath As String, ByVal txtMakroLines As List(Of String))
        Dim row As String = ""
        Dim rowIndex As Integer = 0
        Dim trigRegex As System.Text.RegularExpressions.Regex = New System.Text.RegularExpressions.Regex("Trigger\s*(\d+|\?)")
        Dim trigNo As Integer = 1

        Try
            Dim makro As SrcUnit = New SrcUnit(aDestPath, aDestPath)
            Dim sps As SpsUnit = New SpsUnit(Nothing, mMainForm, makro.mArchivType)
            Dim rowNr As Integer = 0
            sps.clearTriggerSps(makro.mSrcUnits)
            sps.mGap1 = "      "
            For Each aa As SrcUnit In makro.mSrcUnits
                If aa.mStartLine.ToUpper.Contains("MAKRO ANFANG") Then
                    rowIndex = rowNr + 1
                    Exit For
                End If
                rowNr = rowNr + 1
            Next
            Dim newSpsUnit As SrcUnit
            For rowNr = 0 To txtMakroLines.Count - 1
                Dim spsType As SpsUnit.SpsTypes = sps.getSpsTypeM(txtMakroLines(rowNr))
                If spsType <> -1 Then
                    If spsType = SpsUnit.SpsTypes.trigger Then
                        Dim prevRowIndex As Integer = rowIndex
                        Dim destTriggerUnit As SrcUnit = getTrigSrcUnit(makro.mSrcUnits, trigNo, rowIndex)
                        If rowIndex = -1 Then
                            rowIndex = prevRowIndex
                        Else
                            sps.mSrcUnit = destTriggerUnit
                            sps.handleTriggerRow(txtMakroLines(rowNr), trigNo)
                        End If
                        trigNo = trigNo + 1
                    ElseIf spsType = SpsUnit.SpsTypes.makroanfang Then
                    ElseIf spsType >= 0 And spsType <> SpsUnit.SpsTypes.leerType Then
                        newSpsUnit = New SrcUnit("dummy")
                        newSpsUnit.mEndLine = "     ;ENDFOLD"
                        newSpsUnit.mSpsType = spsType
                        makro.mSrcUnits.Insert(rowIndex, newSpsUnit)
                        sps.mSrcUnit = newSpsUnit
                        sps.handleSpsRowS(txtMakroLines(rowNr))
                        rowIndex = rowIndex + 1
                    End If
                End If
            Next
            makro.SaveMe()
        Catch ex As Exception
            MsgBox(ex.Message + ": " + row)
        End Try
    End Sub
    ''' <summary>
    ''' Fills a step macro template: the template's first SCHRITT unit is removed and its position
    ''' kept as the insertion point. Each SCHRITT line of the text becomes a SchrittUnit inserted
    ''' there in order, and each recognised SPS line after it becomes a child unit of that step.
    ''' </summary>
    Private Sub createSchrittFile(ByVal aDestPath As String, ByVal txtMakroLines As List(Of String))
        Dim aLine As String = ""
        Dim schrittRegex As System.Text.RegularExpressions.Regex = New System.Text.RegularExpressions.Regex("SCHRITT\s*(\d+|\?)")
        Dim actSchritt As SchrittUnit = Nothing
        Dim pos As Integer = -1
        Try
            Dim makro As SrcUnit = New SrcUnit(aDestPath, aDestPath)
            Dim rowNr As Integer = 0
            Dim aa As SrcUnit
            For Each aa In makro.mSrcUnits
                If schrittRegex.IsMatch(aa.mStartLine) Then
                    If pos = -1 Then
                        pos = rowNr
                    End If
                    ' Exit For must follow Remove, because changing the list inside For Each makes
                    ' the enumerator throw on the next step. Without a SCHRITT unit, pos stays -1
                    ' and the first Insert throws, which the Catch reports with the current line.
                    makro.mSrcUnits.Remove(aa)
                    Exit For
                End If
                rowNr = rowNr + 1
            Next

            Dim sps As SpsUnit = New SpsUnit(Nothing, mMainForm, makro.mArchivType)
            sps.mIsMakroStep = True
            ' These writes change the main form's shared I/O settings (switch configuration and a
            ' step limit of 1000), not only this import.
            mMainForm.mIoSettings.mSwitchCon = sps.getSchwitchCon(makro.mSrcUnits)
            mMainForm.mIoSettings.mMaxStep = 1000
            sps.mGap1 = "      "
            For rowNr = 0 To txtMakroLines.Count - 1
                aLine = txtMakroLines(rowNr)
                If schrittRegex.IsMatch(aLine) Then
                    ' SCHRITT lines that contain "Makro" (case-sensitive) create no step and are
                    ' not treated as SPS lines either.
                    If Not aLine.Contains("Makro") Then
                        actSchritt = New SchrittUnit(aLine, mMainForm, makro.mArchivType)
                        makro.mSrcUnits.Insert(pos, actSchritt.mSrcUnit)
                        pos = pos + 1
                    End If
                Else
                    Dim spsType As SpsUnit.SpsTypes = sps.getSpsTypeM(aLine)
                    If spsType >= 0 Then
                        If actSchritt Is Nothing Then
                            ' An SPS line before any step aborts the whole build before SaveMe, so
                            ' the file keeps the template content written by copyRenameVkrc.
                            Throw New Exception("Sps ohne Schritt")
                        Else
                            Dim newSpsUnit As SrcUnit = New SrcUnit("dummy")
                            newSpsUnit.mEndLine = "      ;ENDFOLD"
                            newSpsUnit.mSpsType = spsType
                            actSchritt.mSrcUnit.mSrcUnits.Add(newSpsUnit)
                            sps.mSrcUnit = newSpsUnit
                            sps.handleSpsRowS(aLine)
                        End If
                    End If
                End If
            Next
            makro.SaveMe()
        Catch ex As Exception
            MsgBox(ex.Message + ": " + aLine)
        End Try
    End Sub
    ''' <summary>
    ''' Fills a plain macro template: existing SPS are cleared and each recognised line becomes a
    ''' unit inserted in front of the last two units, in order; unrecognised lines are dropped.
    ''' aMakroUnit's own SpsUnit classifies each line, and the separate sps helper writes it.
    ''' </summary>
    Private Sub createMakroFile(ByVal aDestPath As String, ByVal txtMakroLines As List(Of String))
        Dim aLine As String = ""
        Try
            Dim makro As SrcUnit = New SrcUnit(aDestPath, aDestPath)
            Dim sps As SpsUnit = New SpsUnit(Nothing, mMainForm, mMainForm.mArchivType)
            sps.renewRx()
            Dim aMakroUnit As MakroUnit = New MakroUnit(makro, mMainForm, mMainForm.mArchivType)
            aMakroUnit.clearSps()

            Dim newIndex As Integer = aMakroUnit.mSrcUnit.mSrcUnits.Count - 2
            For Each aLine In txtMakroLines
                Dim spsType As SpsUnit.SpsTypes = aMakroUnit.mSpsUnit.getSpsTypeM(aLine)
                If spsType >= 0 Then
                    Dim newSpsUnit As SrcUnit = aMakroUnit.insertSpsUnit(spsType, newIndex)
                    If TypeOf (newSpsUnit) Is SrcUnit Then
                        sps.mSrcUnit = newSpsUnit
                        sps.handleSpsRowM(aLine)
                        newIndex = newIndex + 1
                    End If
                End If
            Next
            makro.SaveMe()
        Catch ex As Exception
            MsgBox(ex.Message + ": " + aLine)
        End Try
    End Sub
    ''' <summary>
    ''' Chooses the template from the name first (makrosps, makrostep, makrotrigger) and otherwise
    ''' from the first character of aVersion, creates the files with copyRenameVkrc, then fills the
    ''' .src with the builder for that kind. For example "MakroStep12" with version "8.x" uses
    ''' VorlageMakrostep, lands in KRC\R1\Makros and is built by createSchrittFile.
    ''' </summary>
    Private Sub importTxtMakroKuka2(ByVal txtMakroLines As List(Of String), ByVal aVersion As String, _
                                    ByVal aDestPath As String, ByVal aDestFilename As String, _
                                    ByVal ziffern As String, ByVal aComment As String)
        Try
            Dim vorlagePath As String = System.Windows.Forms.Application.StartupPath
            If aDestFilename.ToLower.Contains("makrosps") Then
                vorlagePath = System.IO.Path.Combine(vorlagePath, "VorlageMakrosps")
            ElseIf aDestFilename.ToLower.Contains("makrostep") Then
                vorlagePath = System.IO.Path.Combine(vorlagePath, "VorlageMakrostep")
            ElseIf aDestFilename.ToLower.Contains("makrotrigger") Then
                vorlagePath = System.IO.Path.Combine(vorlagePath, "VorlageMakrotrigger")
            ElseIf aVersion.StartsWith("3") Then
                vorlagePath = System.IO.Path.Combine(vorlagePath, "VorlageMakro3")
            ElseIf aVersion.StartsWith("5") Then
                vorlagePath = System.IO.Path.Combine(vorlagePath, "VorlageMakro5")
            ElseIf aVersion.StartsWith("8") Then
                vorlagePath = System.IO.Path.Combine(vorlagePath, "VorlageMakro8")
            Else
                MsgBox("Keine gültige Vorlage verfügbar")
                Return
            End If

            ' Only names containing "makro" go into the archive's KRC\R1\Makros folder; any other
            ' name is placed directly under aDestPath.
            If aDestFilename.ToLower.Contains("makro") Then
                aDestPath = System.IO.Path.Combine(aDestPath, "KRC\R1\Makros")
            End If
            aDestPath = System.IO.Path.Combine(aDestPath, aDestFilename)
            If Not Globals.copyRenameVkrc(vorlagePath, aDestPath, ziffern, aVersion, aComment) Then
                Return
            End If
            aDestPath = aDestPath & ".src"

            If mMainForm.mArchivType < Globals.ArchivTypes.VKRC2 Then
                MsgBox("Import geht nur bei VKRC2 oder VKRC4 Archiv")
                Return
            End If
            ' makrosps and the default case both use createMakroFile; the two differ only in the
            ' template copied above.
            If aDestPath.ToLower.Contains("makrosps") Then
                createMakroFile(aDestPath, txtMakroLines)
            ElseIf aDestPath.ToLower.Contains("makrostep") Then
                createSchrittFile(aDestPath, txtMakroLines)
            ElseIf aDestPath.ToLower.Contains("makrotrigger") Then
                createTriggerFile(aDestPath, txtMakroLines)
            Else
                createMakroFile(aDestPath, txtMakroLines)
            End If
            mMainForm.addTab(aDestPath)
            mMainForm.updateProjectTree()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
End Class
