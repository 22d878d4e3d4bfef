' Builds a file tree over the unpacked project folder and edits the program files in it.
' RefreshTree lays out the root, and AddDirectories walks folders recursively, passing any folder
' named english to addEnglishDirectory, which sorts its files into Folgen, Ups and Makros groups.
' Each ".ls" file is labelled with the quoted text getComment reads from it. duplicate, setComment
' and rename2 rewrite the /PROG, FILE_NAME and COMMENT header lines to match a new number, and
' rename2 calls setComment before it renames the file. The import methods turn a VKRC .src macro
' into a new ".ls" file built from a template.
Imports System.IO
Imports System.Text.RegularExpressions

Public Class ProjectTreeF
	Inherits BaseProjectTree

	Public Sub New(ByVal aMainForm As MainFormExt)
		MyBase.New(aMainForm)
	End Sub


	''' <summary>
	''' The root text is the full unpacked path, because both directory builders use a node's
	''' FullPath as its folder path on disk.
	''' </summary>
	Public Overrides Sub RefreshTree()
		Me.BeginUpdate()
		'Clear all the nodes
		Me.Nodes.Clear()
		''Add a root tree node
		Dim root As New TreeNode(mMainForm.mUnzippedPath, 0, 1)
		Me.Nodes.Add(root)
		' With no english subfolder, the root itself is laid out as the english folder, with the
		' three group nodes directly under it.
		If Directory.Exists(mMainForm.mUnzippedPath & "\english") Then
			Me.AddDirectories(root)
		Else
			Me.addEnglishDirectory(root)
		End If
		' If AddDirectories ran above, the english node has already been built once;
		' showEnglishFolder clears it and builds it again before expanding it.
		Me.showEnglishFolder(root)

		Me.EndUpdate()
	End Sub

	Private Sub showEnglishFolder(ByVal tn As TreeNode)
		tn.Expand()
		Dim lTn As TreeNode
		For Each lTn In tn.Nodes
			' The comparison is case-insensitive, so "English" or "ENGLISH" is matched too.
			If lTn.Text.ToUpper = "ENGLISH" Then
				AddDirectories(lTn)
				lTn.Expand()
			End If
		Next
	End Sub

	''' <summary>
	''' Rebuilds the children of tn in this order: the groups Folgen, Ups and Makros, then the
	''' subfolders, which are expanded recursively, then the files that fit no group. tn.FullPath
	''' must be a real folder.
	''' </summary>
	Public Sub addEnglishDirectory(ByVal tn As TreeNode)
		' The patterns are tested against the upper-cased name and are not anchored. For example,
		' "Makro12.ls" becomes "MAKRO12.LS" and goes to Makros, while "DATA.LS" stays at the top
		' level.
		Dim regFolge As Regex = New Regex("FOLGE\d+\.LS")
		Dim regUp As Regex = New Regex("UP\d+\.LS")
		Dim regMakro As Regex = New Regex("MAKRO\d+\.LS")

		tn.Nodes.Clear()
		Dim lcurDir As String
		lcurDir = tn.FullPath

		Dim tnFolgen As New TreeNode("Folgen", 0, 1)
		Dim tnUps As New TreeNode("Ups", 0, 1)
		Dim tnMakros As New TreeNode("Makros", 0, 1)
		' The group nodes are added before anything is listed, so they appear even when empty and
		' stay above the subfolders.
		tn.Nodes.Add(tnFolgen)
		tn.Nodes.Add(tnUps)
		tn.Nodes.Add(tnMakros)

		Dim files As FileInfo()
		Dim dirs As DirectoryInfo()
		Dim dir As DirectoryInfo
		Dim lFileInfo As FileInfo

		lcurDir = lcurDir
		Dim di As New IO.DirectoryInfo(lcurDir)
		If (di.Attributes And FileAttributes.Directory) <> 0 Then

			' If listing fails, for example because access is denied, the method returns and
			' leaves only the three empty group nodes.
			Try
				files = di.GetFiles()
				dirs = di.GetDirectories()
			Catch lE As Exception
				Return
			End Try
			For Each dir In dirs
				Dim lTn As New TreeNode(dir.Name, 0, 1)
				tn.Nodes.Add(lTn)
				AddDirectories(lTn)
			Next dir
			Dim allFiles As String
			allFiles = ""
			Dim allFilesFolge As String
			allFilesFolge = ""
			Dim allFilesMakro As String
			allFilesMakro = ""
			Dim allFilesUp As String
			allFilesUp = ""
			For Each lFileInfo In files
				Dim lFileName As String
				lFileName = lFileInfo.Name.ToUpper
				' The first pattern that matches decides the group, in the order Folge, Makro, Up.
				If regFolge.IsMatch(lFileName) Then
					allFilesFolge &= lFileInfo.Name & vbCrLf
				ElseIf regMakro.IsMatch(lFileName) Then
					allFilesMakro &= lFileInfo.Name & vbCrLf
				ElseIf regUp.IsMatch(lFileName) Then
					allFilesUp &= lFileInfo.Name & vbCrLf
				Else
					allFiles &= lFileInfo.Name & vbCrLf
				End If
			Next lFileInfo
			' Splitting on CR LF leaves one empty last entry, which the empty check below skips.
			Dim filesSortedFolge() As String = allFilesFolge.Split(New String() {vbCrLf}, StringSplitOptions.None)
			Dim filesSortedUp() As String = allFilesUp.Split(New String() {vbCrLf}, StringSplitOptions.None)
			Dim filesSortedMakro() As String = allFilesMakro.Split(New String() {vbCrLf}, StringSplitOptions.None)
			Dim filesSorted() As String = allFiles.Split(New String() {vbCrLf}, StringSplitOptions.None)
			' Each group is sorted on its own, so the order within Folgen does not depend on the
			' other files.
			Array.Sort(filesSortedFolge, New NaturalComparer(NaturalComparerOptions.None))
			Array.Sort(filesSortedUp, New NaturalComparer(NaturalComparerOptions.None))
			Array.Sort(filesSortedMakro, New NaturalComparer(NaturalComparerOptions.None))
			Array.Sort(filesSorted, New NaturalComparer(NaturalComparerOptions.None))

			For Each File As String In filesSortedFolge
				Dim lComment As String
				File = File.Trim
				' Any name containing ".ls" in any case counts as a program file, and the file is
				' opened to read its comment, so the label becomes, for example, "MAKRO001.LS
				' <Pick part>".
				If File.ToLower.Contains(".ls") Then
					lcurDir = tn.FullPath
					lcurDir = Path.Combine(lcurDir, File)
					lComment = Me.getComment(lcurDir).Trim
					If lComment <> "" Then
						File = File & " <" & lComment & ">"
					End If
				End If
				If File <> "" Then
					If File.ToLower.Contains(".ls") Then
						Dim lTn As TreeNode
						' Image index 3 marks program files and 2 marks all other files; folder
						' nodes use 0 and 1.
						lTn = New TreeNode(File, 3, 3)
						tnFolgen.Nodes.Add(lTn)
					Else
						Dim lTn As TreeNode
						lTn = New TreeNode(File, 2, 2)
						tnFolgen.Nodes.Add(lTn)
					End If
				End If
			Next File
			' The Ups list is handled the same way as Folgen, except that its nodes go under
			' tnUps.
			For Each File As String In filesSortedUp
				Dim lComment As String
				File = File.Trim
				If File.ToLower.Contains(".ls") Then
					lcurDir = tn.FullPath
					lcurDir = Path.Combine(lcurDir, File)
					lComment = Me.getComment(lcurDir).Trim
					If lComment <> "" Then
						File = File & " <" & lComment & ">"
					End If
				End If
				If File <> "" Then
					If File.ToLower.Contains(".ls") Then
						Dim lTn As TreeNode
						lTn = New TreeNode(File, 3, 3)
						tnUps.Nodes.Add(lTn)
					Else
						Dim lTn As TreeNode
						lTn = New TreeNode(File, 2, 2)
						tnUps.Nodes.Add(lTn)
					End If
				End If
			Next File
			' The Makros list is handled the same way, under tnMakros.
			For Each File As String In filesSortedMakro
				Dim lComment As String
				File = File.Trim
				If File.ToLower.Contains(".ls") Then
					lcurDir = tn.FullPath
					lcurDir = Path.Combine(lcurDir, File)
					lComment = Me.getComment(lcurDir).Trim
					If lComment <> "" Then
						File = File & " <" & lComment & ">"
					End If
				End If
				If File <> "" Then
					If File.ToLower.Contains(".ls") Then
						Dim lTn As TreeNode
						lTn = New TreeNode(File, 3, 3)
						tnMakros.Nodes.Add(lTn)
					Else
						Dim lTn As TreeNode
						lTn = New TreeNode(File, 2, 2)
						tnMakros.Nodes.Add(lTn)
					End If
				End If
			Next File
			' Files matching no group are added directly under tn, after the subfolders.
			For Each File As String In filesSorted
				Dim lComment As String
				File = File.Trim
				If File.ToLower.Contains(".ls") Then
					lcurDir = tn.FullPath
					lcurDir = Path.Combine(lcurDir, File)
					lComment = Me.getComment(lcurDir).Trim
					If lComment <> "" Then
						File = File & " <" & lComment & ">"
					End If
				End If
				If File <> "" Then
					If File.ToLower.Contains(".ls") Then
						Dim lTn As TreeNode
						lTn = New TreeNode(File, 3, 3)
						tn.Nodes.Add(lTn)
					Else
						Dim lTn As TreeNode
						lTn = New TreeNode(File, 2, 2)
						tn.Nodes.Add(lTn)
					End If
				End If
			Next File
		End If
	End Sub

	'Add the child directories of for the current directory
	Public Sub AddDirectories(ByVal tn As TreeNode)

		' Any folder named english, at any depth, gets the grouped layout instead of a plain
		' listing.
		If tn.Text.ToUpper = "ENGLISH" Then
			addEnglishDirectory(tn)
			Return
		End If

		tn.Nodes.Clear()
		Dim lcurDir As String
		lcurDir = tn.FullPath
		' The path is cut at the first " <", so a trailing " <comment>" label is not taken as part
		' of the folder path. An index of 0 is ignored.
		Dim lIdx As Integer = tn.FullPath.IndexOf(" <")

		If lIdx > 0 Then
			lcurDir = tn.FullPath.Substring(0, lIdx)
		End If
		Dim files As FileInfo()
		Dim dirs As DirectoryInfo()
		Dim dir As DirectoryInfo
		Dim lFileInfo As FileInfo

		Dim di As New IO.DirectoryInfo(lcurDir)
		If (di.Attributes And FileAttributes.Directory) <> 0 Then

			Try
				files = di.GetFiles()
				dirs = di.GetDirectories()
			Catch lE As Exception
				Return
			End Try
			' Subfolders come first and are expanded to their full depth before this folder's
			' files are added.
			For Each dir In dirs
				Dim lTn As New TreeNode(dir.Name, 0, 1)
				tn.Nodes.Add(lTn)
				AddDirectories(lTn)
			Next dir
			Dim allFiles As String
			allFiles = ""
			For Each lFileInfo In files
				allFiles &= lFileInfo.Name & vbCrLf
			Next lFileInfo

			Dim filesSorted() As String = allFiles.Split(New String() {vbCrLf}, StringSplitOptions.None)
			Array.Sort(filesSorted, New NaturalComparer(NaturalComparerOptions.None))

			For Each File As String In filesSorted
				Dim lComment As String
				File = File.Trim
				' The comment is read from tn.FullPath joined with the bare file name, before the
				' label is extended.
				If File.ToUpper.Contains(".LS") Then
					lcurDir = tn.FullPath
					lcurDir = Path.Combine(lcurDir, File)
					lComment = Me.getComment(lcurDir).Trim
					If lComment <> "" Then
						File = File & " <" & lComment & ">"
					End If
				End If
				If File <> "" Then
					If File.ToUpper.Contains(".LS") Then
						Dim lTn As TreeNode
						lTn = New TreeNode(File, 3, 3)
						tn.Nodes.Add(lTn)
					Else
						Dim lTn As TreeNode
						lTn = New TreeNode(File, 2, 2)
						tn.Nodes.Add(lTn)
					End If
				End If

			Next File
		End If
	End Sub

	''' <summary>
	''' Reads up to three words separated by spaces from a /PROG line and rebuilds it with aname as
	''' the second word. For example, "/PROG  MAKRO001    Macro" with aname "MAKRO005" gives "/PROG
	''' MAKRO005    Macro". Anything after the third word is dropped.
	''' </summary>
	Private Function setProgname(ByVal aLine As String, ByVal aname As String) As String
		Dim value, lWord As String
		Dim words As New List(Of String)
		Dim j As Integer = 0
		For j = 0 To aLine.Length - 1
			If (CStr(aLine.Chars(j)) <> " ") Then
				Exit For
			End If
		Next j
		For j = j To aLine.Length - 1
			If (CStr(aLine.Chars(j)) = " ") Then
				Exit For
			End If
			lWord &= aLine.Chars(j)
		Next j
		If lWord <> "" Then
			words.Add(lWord)
		End If
		For j = j To aLine.Length - 1
			If (CStr(aLine.Chars(j)) <> " ") Then
				Exit For
			End If
		Next j
		lWord = ""
		For j = j To aLine.Length - 1
			If (CStr(aLine.Chars(j)) = " ") Then
				Exit For
			End If
			lWord &= aLine.Chars(j)
		Next j
		If lWord <> "" Then
			words.Add(lWord)
		End If
		For j = j To aLine.Length - 1
			If (CStr(aLine.Chars(j)) <> " ") Then
				Exit For
			End If
		Next j
		lWord = ""
		For j = j To aLine.Length - 1
			If (CStr(aLine.Chars(j)) = " ") Then
				Exit For
			End If
			lWord &= aLine.Chars(j)
		Next j
		' The third word is added even when it is empty, so the count is 3 whenever the first two
		' words exist, and the result then ends in four spaces.
		words.Add(lWord)
		value = "/PROG  " & aname
		If words.Count = 3 Then
			value &= "    " & words.Item(2)
		End If
		Return value

	End Function

	''Duplicate currently selected File
	Public Overrides Function duplicate(ByVal aFilename As String, ByVal newNumbers As String, ByVal newComment As String) As Integer
		' The result is 0 when the target did not exist, 1 when an existing target was
		' overwritten, and 2 when the user declines to overwrite.
		Dim retVal As Integer
		retVal = 0
		Dim Ziffern As String = "0123456789"
		Dim i As Integer
		Dim NewFileName As String = ""
		' Finds the first digit after the last backslash. If there is none, i ends at the length
		' of the name and the whole name is kept as the prefix.
		For i = aFilename.LastIndexOf("\") + 1 To aFilename.Length - 1
			If Ziffern.Contains(aFilename.Chars(i)) Then
				Exit For
			End If
		Next i
		'Next letters to progName
		NewFileName = aFilename.Substring(0, i)
		NewFileName &= newNumbers
		' The last three characters are taken as the extension. For example, "C:\p\MAKRO001.LS"
		' with "005" gives "C:\p\MAKRO005.LS".
		NewFileName &= aFilename.Substring(aFilename.Length - 3, 3)

		Dim NewProgname As String
		NewProgname = ""
		For i = i To NewFileName.Length - 1
			If Not Ziffern.Contains(NewFileName.Chars(i)) Then
				Exit For
			End If
			NewProgname &= NewFileName.Chars(i)
		Next i
		Try
			' Opening the file only tests whether it exists. When it does not, the exception skips
			' the prompt and retVal stays 0.
			Dim fs As New FileStream(NewFileName, FileMode.Open)
			fs.Close()
			If MsgBox(MyLocals.PTFileExists1 & vbCrLf & NewFileName & vbCrLf & MyLocals.PTFileExists2, MsgBoxStyle.YesNo) = MsgBoxResult.No Then
				Return 2
			End If

			' An open tab is closed for a ".ls" name in any case.
			If NewFileName.ToLower.EndsWith(".ls") Then
				Me.mMainForm.removeTab(NewFileName)
			End If
			retVal = 1
		Catch lE As Exception

		End Try
		' UprogName is the upper-cased new base name, such as "MAKRO005". It is written into the
		' /PROG and FILE_NAME headers.
		Dim UprogName As String = IO.Path.GetFileNameWithoutExtension(NewFileName).ToUpper
		Dim ifs As FileStream = Nothing
		Dim isr As StreamReader = Nothing
		Dim ofs As FileStream = Nothing
		Try
			ifs = New FileStream(aFilename, System.IO.FileMode.Open, System.IO.FileAccess.Read)
			isr = New StreamReader(ifs, System.Text.Encoding.Default)

			ofs = New FileStream(NewFileName, System.IO.FileMode.Create)
			Dim osr As New StreamWriter(ofs, System.Text.Encoding.Default)

			' Lines are copied one by one. Only lines that start with /PROG, FILE_NAME or COMMENT
			' are rewritten, and every other line is copied unchanged.
			While isr.Peek <> -1
				Dim lLine As String
				lLine = isr.ReadLine()
				If lLine.StartsWith("/PROG") Then
					lLine = setProgname(lLine, UprogName)
				ElseIf lLine.StartsWith("FILE_NAME") Then
					lLine = "FILE_NAME	= " & UprogName & ";"
				ElseIf lLine.StartsWith("COMMENT") Then
					lLine = "COMMENT		= """ & newComment & """;"
				End If
				osr.WriteLine(lLine)
			End While
			isr.Close()
			ifs.Close()
			osr.Close()
			ofs.Close()
		Catch lE As Exception
			If isr IsNot Nothing Then
				isr.Close()
			End If
			If ifs IsNot Nothing Then
				ifs.Close()
			End If
			If ofs IsNot Nothing Then
				ofs.Close()
			End If
			' Read and write errors are only shown to the user, and the code already in retVal is
			' still returned.
			MsgBox(lE.Message)
		End Try
		Return retVal
	End Function

	Private Sub EditorBase_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
		' Pressing Enter calls addTab, and the tree is rebuilt only when that call returns False.
		If e.KeyChar = CChar(vbCr) Then
			If Not (mMainForm.addTab(FileTypes.fileTypeElse)) Then
				Me.RefreshTree()
			End If
		End If
	End Sub

	Private Sub OnSelectNode(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.NodeMouseClick
		Dim lNode As TreeNode
		lNode = SelectedNode
		If lNode Is Nothing Then Return
		' Only leaf nodes enable the file actions. A folder or group with children disables all of
		' them. An empty folder has no children, so it counts as a leaf.
		If lNode.Nodes.Count = 0 Then
			tsOeffnen.Enabled = True
			tsExtOeffnen.Enabled = True
			tsOeffnenAls.Enabled = True
			tsExtOeffnenMit.Enabled = True
			tsLoeschen.Enabled = True
			' Duplicate and rename are offered only for nodes whose text contains ".ls".
			If Me.isFolgeUpMakro(lNode.Text) Then
				tsDuplizieren.Enabled = True
				tsRename.Enabled = True
			Else
				tsDuplizieren.Enabled = False
				tsRename.Enabled = False
			End If

		Else
			tsOeffnen.Enabled = False
			tsExtOeffnen.Enabled = False
			tsOeffnenAls.Enabled = False
			tsExtOeffnenMit.Enabled = False
			tsLoeschen.Enabled = False
			tsDuplizieren.Enabled = False
			tsRename.Enabled = False

		End If
	End Sub


	''Set Comment of File
	Public Overrides Function setComment(ByVal aFilename As String, ByVal newNo As String, ByVal aComment As String) As Boolean
		' Rewrites the header of aFilename in place. COMMENT gets aComment, and the digit run in
		' /PROG and FILE_NAME is replaced by newNo. The result is True on success and False after
		' showing an error.
		Const commentStr As String = "COMMENT"
		Dim Ziffern As String = "0123456789"
		Dim i As Integer
		Dim ifs As FileStream = Nothing
		Dim isr As StreamReader = Nothing
		Dim osr As StreamWriter = Nothing

		' This is the name before renaming. Its letters before the first digit are kept in
		' FILE_NAME.
		Dim uProgName As String = IO.Path.GetFileNameWithoutExtension(aFilename).ToUpper
		Dim lines As New List(Of String)
		Dim line As String = ""
		' All lines are collected in memory first, because the same file is overwritten only after
		' the reader is closed.
		Try
			'Open ifstream
			ifs = New FileStream(aFilename, System.IO.FileMode.Open)
			isr = New StreamReader(ifs, System.Text.Encoding.Default)
			While isr.Peek <> -1
				line = isr.ReadLine
				If line.StartsWith(commentStr) Then
					line = commentStr & "		= """ & aComment & """;"
				End If
				If line.StartsWith("/PROG") Then
					'Search first digit in the line
					For i = 5 To line.Length - 1
						If Ziffern.Contains(line.Chars(i)) Then
							Exit For
						End If
					Next i
					' The digit run found from index 5 onward is swapped for newNo, and the rest
					' of the line is kept. For example, "/PROG  UP012  Note" with "034" gives
					' "/PROG  UP034  Note". With no digit, newNo is appended at the end.
					Dim lEnd As Integer = i
					While lEnd < line.Length AndAlso Ziffern.Contains(line.Chars(lEnd))
						lEnd += 1
					End While
					Dim lRest As String = line.Substring(lEnd)
					'Copy all chars until first digit
					line = line.Substring(0, i)
					'Append newNo
					line &= newNo & lRest
				End If

				If line.StartsWith("FILE_NAME") Then
					Dim lStr As String
					lStr = ""
					For i = 0 To uProgName.Length - 1
						If Ziffern.Contains(uProgName.Chars(i)) Then
							Exit For
						End If
						lStr &= uProgName.Chars(i)
					Next i
					lStr &= newNo
					line = "FILE_NAME	= " & lStr & ";"
				End If

				lines.Add(line)
			End While
			isr.Close()
			ifs.Close()

			' The second argument, False, truncates the file, so the collected lines replace its
			' whole content.
			osr = New StreamWriter(aFilename, False, System.Text.Encoding.Default)
			For Each line In lines
				osr.WriteLine(line)
			Next
			osr.Close()
			ifs.Close()
			'Close Streams
		Catch lE As Exception
			If osr IsNot Nothing Then
				osr.Close()
			End If

			If isr IsNot Nothing Then
				isr.Close()
			End If

			If ifs IsNot Nothing Then
				ifs.Close()
			End If

			MsgBox(lE.Message)
			Return False
		End Try

		Return True
	End Function

	''Get the comment of File
	Public Overrides Function getComment(ByVal aFilename As String) As String
		' Matching is case-sensitive and can happen anywhere in a line, not only at its start.
		Dim regComment As Regex = New Regex("COMMENT|KOMMENTAR")

		Dim value As String = ""
		Dim line As String
		Dim anfZeichen As Boolean = False

		Try
			Dim ifs As FileStream
			ifs = New FileStream(aFilename, System.IO.FileMode.Open, System.IO.FileAccess.Read)
			Dim isr As New StreamReader(ifs, System.Text.Encoding.Default)
			Dim Comment As Boolean
			' Comment is never set inside the loop, so the whole file is read, and the quoted text
			' of every matching line is joined together.
			While isr.Peek <> -1 And Not Comment
				line = isr.ReadLine
				If regComment.IsMatch(line) Then
					anfZeichen = False
					' Each quote switches collecting on or off, and the quotes themselves are
					' skipped. For example, COMMENT = "Pick" "part"; gives "Pickpart".
					For i As Integer = 0 To line.Length - 1
						If CStr(line.Chars(i)) = """" Then
							If Not anfZeichen Then
								anfZeichen = True
							Else
								anfZeichen = False
							End If
							Continue For
						End If
						If anfZeichen Then
							value &= line.Chars(i)
						End If
					Next i
				End If

			End While
			isr.Close()
			ifs.Close()
		Catch lE As Exception
			' A missing or unreadable file gives an empty comment, so the tree shows only the bare
			' name.
			Return ""
		End Try
		Return value
	End Function

	''Rename Selected File
	Public Overrides Function rename2(ByVal aFilename As String, ByVal newNumbers As String, ByVal newComment As String) As Integer
		' Builds the new bare name from the lower-cased letters before the first digit plus
		' newNumbers and ".ls".
		Try
			Dim numbers = "0123456789"
			' All comparisons and the new name use the lower-cased path, the files the path as it is.
			' Example: "C:\p\UP12.LS" with "034" gives "C:\p\up034.ls".
			Dim cFilename As String = aFilename.ToLower
			Dim nFilename As String = ""

			For i As Integer = cFilename.LastIndexOf("\") + 1 To cFilename.Length - 1
				If numbers.Contains(cFilename.Chars(i)) Then
					Exit For
				Else
					nFilename &= cFilename.Chars(i)
				End If
			Next i
			nFilename &= newNumbers & ".ls"
			' When the new name is already in the current path, as with "up12.ls" renamed to 12,
			' the clash check and the rename are skipped, and only the header is rewritten.
			If Not cFilename.Contains(nFilename) Then

				Dim lShortFilename As String
				lShortFilename = cFilename.Substring(cFilename.LastIndexOf("\") + 1)
				Dim lnewFilename As String
				lnewFilename = aFilename.Substring(0, aFilename.Length - lShortFilename.Length) & nFilename

				Dim lClash As Boolean = False
				Try
					Dim lfs As Object
					' Opening the target tests whether it exists. When it is missing, the
					' exception comes with lClash False and is ignored.
					lfs = New FileStream(lnewFilename, FileMode.Open)
					lfs.Close()
					lClash = True
					If MsgBox(MyLocals.PTFileExists1 & vbCrLf & lnewFilename & vbCrLf & MyLocals.PTFileExists2, MsgBoxStyle.YesNo) = MsgBoxResult.No Then
						Return 2
					End If
					Me.mMainForm.removeTab(lnewFilename)
					File.Delete(lnewFilename)
					Exit Try
				Catch lE As Exception
					' Only an error after a confirmed clash, such as a failed delete, stops the
					' rename.
					If lClash Then
						MsgBox(lE.Message)
						Return 2
					End If
				End Try
			End If
			' The header is rewritten in the old file first, and the file is renamed only when
			' that succeeds. RenameFile takes a bare name, not a path. The result is 1 unless the
			' user cancels or the existing target cannot be deleted (2).
			If Me.setComment(aFilename, newNumbers, newComment) Then
				Try
					If Not cFilename.Contains(nFilename) Then
						My.Computer.FileSystem.RenameFile(aFilename, nFilename)
					End If
				Catch lE As Exception
					MsgBox(lE.Message)
				End Try

			End If
		Catch lE As Exception
			MsgBox(lE.Message)
		End Try
		Return 1
	End Function

	''' <summary>
	''' Lets the user pick a VKRC .src macro and fill in a number and comment, in a dialog that
	''' allows only the macro type, then hands the translated lines to importVkrcToFanuc2.
	''' </summary>
	Public Sub importVkrcToFanuc1()
		'''' Import Makro from one Controller
		Dim filedlg As New OpenFileDialog
		' The folder of the last opened file is reused and updated after a successful pick.
		If Globals.mMDIParent.mSettings.LastOpenFileFolder <> "" Then
			filedlg.InitialDirectory = Globals.mMDIParent.mSettings.LastOpenFileFolder
		Else
			filedlg.InitialDirectory = My.Computer.FileSystem.SpecialDirectories.MyDocuments
		End If

		filedlg.Filter = "VKRC Makros (*.src)|*.src|Alle Dateien (*.*)|*.*"

		If filedlg.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
			Globals.mMDIParent.mSettings.LastOpenFileFolder = Path.GetDirectoryName(filedlg.FileName)
			Dim lMakroIn As New VkrcFanucTranslator(filedlg.FileName)
			Dim NewFileDlg As New NewFileDlgF(Me.mMainForm)
			NewFileDlg.Text = "Import Fanuc Makro from VKRC"
			If Me.mMainForm.mArchivType = Globals.ArchivTypes.Fanuc Then
				NewFileDlg.RbArchiv.Checked = True
			Else
				NewFileDlg.RbArchiv.Checked = True
			End If
			NewFileDlg.RbEigeneDateien.Enabled = False
			NewFileDlg.RbFolge.Enabled = False
			NewFileDlg.RbUp.Enabled = False
			NewFileDlg.RbMakro.Enabled = False
			NewFileDlg.RbMakro.Checked = True
			NewFileDlg.TbPfad.Text = Me.mMainForm.mUnzippedPath
			' The number and comment fields are filled in beforehand from the source file and the
			' translator, and the user can edit both.
			NewFileDlg.TbZiffern.Text = getTxtMakroNums(filedlg.FileName)
			NewFileDlg.TbComment.Text = lMakroIn.getComment

			Dim NewFileName As String = ""
			If NewFileDlg.ShowDialog = Windows.Forms.DialogResult.OK Then
				' The value that Globals.fill3 returns for the entered digits is used both in the
				' file name and as the number passed on.
				NewFileName = "Makro" & Globals.fill3(NewFileDlg.TbZiffern.Text)
				Dim makroLines As New List(Of String)
				makroLines = lMakroIn.translate
				Me.importVkrcToFanuc2(makroLines, NewFileName, Globals.fill3(NewFileDlg.TbZiffern.Text), NewFileDlg.TbComment.Text)
			End If
		End If
	End Sub

	Private Sub importVkrcToFanuc2(ByVal makroLines As List(Of String), ByVal aDestFilename As String, ByVal ziffern As String, ByVal aComment As String)
		Try

			Dim lOrigFile As String
			' The new macro starts as a copy of the template "VorlageMakro001" in the application
			' folder, renamed into the english subfolder.
			lOrigFile = Path.Combine(Application.StartupPath, "VorlageMakro001")
			Dim lDestFile As String
			lDestFile = Me.mMainForm.mUnzippedPath
			lDestFile = Path.Combine(lDestFile, "english")
			lDestFile = Path.Combine(lDestFile, aDestFilename)
			' The destination path is passed without an extension. ".ls" is appended afterwards to
			' load the created file.
			If Not Globals.copyRenameF(lOrigFile, lDestFile, ziffern, aComment) Then
				Return
			End If
			lDestFile &= ".ls"
			Dim DestProg As ProgUnit = New ProgUnit(lDestFile, Nothing)

			' The body the template brought in is cleared and replaced by one SrcUnitF for each
			' translated line. renumAllMain runs before the file is saved.
			DestProg.mMovSrcUnit.mSrcUnits.Clear()
			For Each line As String In makroLines
				DestProg.mMovSrcUnit.mSrcUnits.Add(New SrcUnitF(line))
			Next line
			DestProg.renumAllMain()
			DestProg.saveFile(lDestFile)
			' The new file is opened in a tab, and the tree is refreshed so that it shows up.
			Me.mMainForm.addTab(lDestFile)
			Me.mMainForm.updateProjectTree()

		Catch ex As Exception
			MsgBox(ex.Message)
		End Try
	End Sub

	''' <summary>
	''' Any text containing ".ls" in any case qualifies, including a label with a comment, such as
	''' "UP12.LS &lt;x&gt;".
	''' </summary>
	Public Function isFolgeUpMakro(ByVal aPath As String) As Boolean
		If aPath.ToLower.Contains(".ls") Then
			Return True
		Else
			Return False
		End If
	End Function
End Class
