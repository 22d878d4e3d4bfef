' Runs an automatic regression test over a robot program archive. The user picks a reference
' folder, which is copied to a working folder under Documents\AutoTestIst. Every .src or .ls
' program found in known subfolders is opened in an editor tab and committed through the active
' editor. Each committed file, and its .dat companion when present, is then compared line by line
' with the untouched reference copy, and differences or failures are appended to
' Documents\Protokol\protokol.txt. The constructor drives the run in order: choose archive,
' truncate the log, process files, open the log; the path fields set by the folder choice are read
' by every later step.
Imports System.IO
Imports System.Text

Public Class Automatic_Test
    ''' <summary>
    ''' Starts as the working root; archivWaehlen appends the chosen archive folder name, so each
    ''' archive gets its own working subfolder.
    ''' </summary>
    Public mTestIstPfad As String = System.IO.Path.Combine(My.Computer.FileSystem.SpecialDirectories.MyDocuments, "AutoTestIst")
    ''' <summary>
    ''' Replaced by the folder the user chooses; files here serve as the reference and are only
    ''' read.
    ''' </summary>
    Public mTestOriginalPfad As String = System.IO.Path.Combine(My.Computer.FileSystem.SpecialDirectories.MyDocuments, "AutoTestSoll")
    Public protokolFolder As String = System.IO.Path.Combine(My.Computer.FileSystem.SpecialDirectories.MyDocuments, "Protokol")
    Private mMainForm As MainFormExt
    Private editorBase As EditorBase
    ''' <summary>
    ''' Set once any editor child with the no-archive caption has been used; it is never reset, so
    ''' later files skip creating a new form.
    ''' </summary>
    Private gefunden As Boolean = False
    ''' <summary>
    ''' Stays False when none of the scanned folders held a matching file, which triggers the
    ''' message at the end of the constructor.
    ''' </summary>
    Private mHasFilesToTest As Boolean = False
    Public isNewFile As Boolean = False

    Public Sub New()
        ' The intro dialog keeps appearing until the user ticks its check box, whose state is then
        ' stored in the settings.
        If Not Globals.mMDIParent.mSettings.TestIntroDialog Then
            Dim myDCDlg As New DoubelClickDlg(1)
            myDCDlg.ShowDialog()
            Globals.mMDIParent.mSettings.TestIntroDialog = myDCDlg.CheckBox1.Checked
        End If
        ' Nothing is copied or logged when the folder dialog is cancelled or not offered.
        If archivWaehlen() Then
            protokolLoeschen()
            dateiOeffnen()
            zeigeProtokol()
            If Not mHasFilesToTest Then MsgBox("No Files for Testing found")
        End If
    End Sub

    ''' <summary>
    ''' Returns True only after the user confirmed a folder; when readBlock is False no dialog is
    ''' shown and the result stays False. Example: choosing C:\Archives\Cell5 makes that folder the
    ''' reference and Documents\AutoTestIst\Cell5 the working root.
    ''' </summary>
    Private Function archivWaehlen() As Boolean
        If MDIParent1.readBlock Then
            Dim folderDLG As New FolderBrowserDialog
            folderDLG.Description = MyLocals.MDselectArchiv
            folderDLG.ShowNewFolderButton = False
            ' Falls back to the temporary path when no earlier folder is remembered.
            If MDIParent1.mSettings.LastOpenZipFolder <> "" Then
                folderDLG.SelectedPath = MDIParent1.mSettings.LastOpenZipFolder
            Else
                folderDLG.SelectedPath = MDIParent1.mTempPathVkrc
            End If
            If folderDLG.ShowDialog = Windows.Forms.DialogResult.OK Then
                mTestOriginalPfad = folderDLG.SelectedPath
                Dim archivName As String = System.IO.Path.GetFileName(mTestOriginalPfad)
                mTestIstPfad = System.IO.Path.Combine(mTestIstPfad, archivName)
                archivWaehlen = True
            Else
                archivWaehlen = False
            End If
        End If
    End Function

    ''' <summary>
    ''' Empties the log from a previous run by recreating it; when the folder is new, only the
    ''' folder is made and the first append creates the file.
    ''' </summary>
    Private Sub protokolLoeschen()
        Dim protokollPath As String = protokolFolder & "\protokol.txt"
        If Directory.Exists(protokolFolder) Then
            File.Create(protokollPath).Close()
        Else
            Directory.CreateDirectory(protokolFolder)
        End If
    End Sub

    ''' <summary>
    ''' Appends a marked error entry for a file whose translation or comparison failed; no return
    ''' value is set, so the result is False.
    ''' </summary>
    Public Function meldeFehler(ByVal aPath As String) As Boolean
        Dim protokollPath As String = protokolFolder & "\protokol.txt"
        Dim writer As New StreamWriter(protokollPath, True, System.Text.Encoding.Default)
        writer.WriteLine("!FEHLER!!!!!FEHLER!!!!!FEHLER!!!!!FEHLER!!!!!FEHLER!!!!!FEHLER!!!!!FEHLER!!!!!FEHLER!!!!!FEHLER!!!!!FEHLER")
        writer.WriteLine(aPath & " : Übersetzungsfehler")
        writer.Flush()
        writer.Close()
    End Function

    Public Function vergleicheDatei(ByVal pathBearbeitet As String) As Boolean
        ' Maps the working file back to its reference:
        ' Documents\AutoTestIst\Cell5\KRC\R1\UPs\a.src becomes C:\Archives\Cell5\KRC\R1\UPs\a.src.
        Dim pathOriginal As String = pathBearbeitet.Replace(mTestIstPfad, mTestOriginalPfad)
        ' Keeps the last 20 characters of the root plus the relative path for the log. A root
        ' shorter than 20 characters is kept whole.
        Dim bearbeitetUnterVerz As String = pathBearbeitet.Substring(Math.Max(0, mTestIstPfad.Length - 20))
        Dim originalUnterVerz As String = pathOriginal.Substring(Math.Max(0, mTestOriginalPfad.Length - 20))
        ' Both files are opened read-only with shared read/write access so an editor holding them
        ' does not block reading; a missing reference file throws, which the callers in
        ' dateiOeffnen log through meldeFehler.
        Dim inFile As New System.IO.FileStream(pathBearbeitet, System.IO.FileMode.Open, System.IO.FileAccess.Read, System.IO.FileShare.ReadWrite)
        Dim Zeile As New System.IO.StreamReader(inFile)
        Dim outFile As New System.IO.FileStream(pathOriginal, System.IO.FileMode.Open, System.IO.FileAccess.Read, System.IO.FileShare.ReadWrite)
        Dim originalZeile As New System.IO.StreamReader(outFile)
        Dim protokollPath As String = protokolFolder & "\protokol.txt"
        Dim writer As New StreamWriter(protokollPath, True, System.Text.Encoding.Default)
        Dim lineNr As Integer = 1
        Dim bearbeitetZeile As String
        Dim verglZeile As String
        ' originalRows receives the non-blank lines of the edited file and bearbeitetRows those of
        ' the reference; the report prints each list under the label of its file. Blank and
        ' whitespace-only lines are dropped so they never count as differences.
        Dim originalRows As New ArrayList
        Dim bearbeitetRows As New ArrayList
        While Zeile.Peek <> -1
            bearbeitetZeile = Zeile.ReadLine
            If bearbeitetZeile.Trim.Length > 0 Then
                originalRows.Add(bearbeitetZeile)
            End If
        End While
        While originalZeile.Peek <> -1
            verglZeile = originalZeile.ReadLine
            If verglZeile.Trim.Length > 0 Then
                bearbeitetRows.Add(verglZeile)
            End If
        End While
        ' Different counts are only reported, not compared line by line. Example: 8 edited lines
        ' against 10 reference lines logs the edited file as smaller by 2.
        If originalRows.Count < bearbeitetRows.Count Then
            writer.WriteLine("##########################################################")
            writer.WriteLine(bearbeitetUnterVerz & " hat die kleinere Zeilenanzahl (" & originalRows.Count & ") mit " & bearbeitetRows.Count - originalRows.Count & " Zeilen Unterschied zu")
            writer.WriteLine(originalUnterVerz & " (" & bearbeitetRows.Count & ").")
            writer.WriteLine()
        ElseIf bearbeitetRows.Count < originalRows.Count Then
            writer.WriteLine("###########################################################")
            writer.WriteLine(originalUnterVerz & " hat die kleinere Zeilenanzahl (" & bearbeitetRows.Count & ") mit " & originalRows.Count - bearbeitetRows.Count & " Zeilen Unterschied zu")
            writer.WriteLine(bearbeitetUnterVerz & " (" & originalRows.Count & ").")
            writer.WriteLine()
        ElseIf originalRows.Count = bearbeitetRows.Count Then
            writer.WriteLine("###########################################################")
            writer.WriteLine(originalUnterVerz & " als TestArchivOriginal-Datei und")
            writer.WriteLine(bearbeitetUnterVerz & " als TestArchivBearbeitet-Datei haben die gleiche Anzahl an Zeilen (" & originalRows.Count & ").")
            ' Lines are compared after removing every space character and ignoring case, so "PTP
            ' P1 Vel=100" and "ptp p1 vel = 100" both become PTPP1VEL=100 and match; tabs still
            ' count. The logged index i is zero-based and counts only non-blank lines.
            For i As Integer = 0 To originalRows.Count - 1
                verglZeile = originalRows.Item(i)
                bearbeitetZeile = bearbeitetRows.Item(i)
                Dim rowO As String = ""
                Dim rowB As String = ""
                For lineNr = 0 To verglZeile.Length - 1
                    If verglZeile.Chars(lineNr) <> " "c Then
                        rowO += verglZeile.Chars(lineNr)
                    End If
                Next

                For lineNr = 0 To bearbeitetZeile.Length - 1
                    If bearbeitetZeile.Chars(lineNr) <> " "c Then
                        rowB += bearbeitetZeile.Chars(lineNr)
                    End If
                Next

                If rowB.ToUpper() <> rowO.ToUpper() Then
                    writer.WriteLine()
                    writer.WriteLine("Original   " & i & ":" & bearbeitetRows.Item(i))
                    writer.WriteLine("Bearbeitet " & i & ":" & originalRows.Item(i))
                    writer.WriteLine()
                End If
            Next
        End If
        writer.Flush()
        writer.Close()
        Zeile.Close()
        inFile.Close()
        originalZeile.Close()
        outFile.Close()
    End Function

    ''' <summary>
    ''' Rebuilds the working copy from scratch each run, so edits from an earlier test never reach
    ''' the comparison; a copy failure shows its message and stops the run.
    ''' </summary>
    Private Sub dateiOeffnen()
        Dim prodPath As New DirectoryInfo(mTestIstPfad)
        Dim testPath As New DirectoryInfo(mTestOriginalPfad)
        If testPath.Exists Then
            Try
                If prodPath.Exists Then
                    prodPath.Delete(True)
                End If
                prodPath.Create()
                My.Computer.FileSystem.CopyDirectory(mTestOriginalPfad, mTestIstPfad)
            Catch ex As Exception
                MsgBox(ex.Message)
                Exit Sub
            End Try

            ' Each folder is scanned in its own Try with an empty handler, so a missing folder
            ' (GetFiles throws) skips just that folder, while per-file failures are logged.
            Try
                Me.strPath3Folgen = mTestIstPfad & "\KRC\R1\Folgen"
                Dim folgenPath As New DirectoryInfo(strPath3Folgen)
                Dim fi As System.IO.FileInfo
                For Each fi In folgenPath.GetFiles
                    ' Files ending in cell.src are left out, in the Folgen scan only.
                    If fi.FullName.ToLower.EndsWith(".src") And Not fi.FullName.ToLower.EndsWith("cell.src") Then
                        Try
                            Me.auslesen(fi, mTestIstPfad)
                        Catch ex As Exception
                            meldeFehler(fi.FullName)
                        End Try
                    End If
                Next
            Catch ex As Exception
            End Try
            Try
                Me.strPath3Makros = mTestIstPfad & "\KRC\R1\Makros"
                Dim makrosPath As New DirectoryInfo(strPath3Makros)
                Dim fi As System.IO.FileInfo
                For Each fi In makrosPath.GetFiles
                    If fi.FullName.ToLower.EndsWith(".src") Then
                        Try
                            auslesen(fi, mTestIstPfad)
                        Catch ex As Exception
                            meldeFehler(fi.FullName)
                        End Try
                    End If
                Next
            Catch ex As Exception
            End Try
            Try
                Me.strPath3UPs = mTestIstPfad & "\KRC\R1\UPs"
                Dim uPsPath As New DirectoryInfo(strPath3UPs)
                Dim fi As System.IO.FileInfo
                For Each fi In uPsPath.GetFiles
                    If fi.FullName.ToLower.EndsWith(".src") Then
                        Try
                            Me.auslesen(fi, mTestIstPfad)
                        Catch ex As Exception
                            meldeFehler(fi.FullName)
                        End Try
                    End If
                Next
            Catch ex As Exception
            End Try
            Try
                ' .ls programs are read from an ENGLISH subfolder when it exists, otherwise from
                ' the archive root.
                If Directory.Exists(mTestIstPfad & "\ENGLISH") Then
                    strPathFanuc = mTestIstPfad & "\ENGLISH"
                Else
                    strPathFanuc = mTestIstPfad
                End If
                Dim fanucPath As New DirectoryInfo(strPathFanuc)
                Dim fi As System.IO.FileInfo
                For Each fi In fanucPath.GetFiles
                    If fi.FullName.ToLower.EndsWith(".ls") Then
                        Try
                            auslesen(fi, mTestIstPfad)
                        Catch ex As Exception
                            meldeFehler(fi.FullName)
                        End Try
                    End If
                Next
            Catch ex As Exception
            End Try
        Else
            MsgBox("Pfad nicht gefunden:" & vbCrLf & mTestOriginalPfad)
        End If
    End Sub

    ''' <summary>
    ''' Makes the active child the current main form and returns the active editor's CommitTest
    ''' result; with no active editor the result stays False, which auslesen logs as an error.
    ''' </summary>
    Public Function oeffnenUebersetzen() As Boolean
        mMainForm = CType(MDIParent1.ActiveMdiChild, MainFormExt)
        Dim myEditorBase As EditorBase = MDIParent1.getActiveEditorBase
        If myEditorBase IsNot Nothing Then
            oeffnenUebersetzen = myEditorBase.CommitTest
        End If
    End Function

    Public strPath3Folgen As String
    Public strPath3Makros As String
    Public strPath3UPs As String
    Public strPathFanuc As String
    ''' <summary>
    ''' Loads one program into an editor tab and verifies it. It walks the MDI children, reusing the
    ''' mMainForm field as the loop variable, and for each child captioned with the no-archive text
    ''' adds the file as a tab, commits it and compares it together with its .dat file, whose path
    ''' replaces the last four characters, so a.src also checks a.dat.
    ''' </summary>
    Public Sub auslesen(ByVal fi As System.IO.FileInfo, ByVal aArchivPfad As String)
        mHasFilesToTest = True
        For Each mMainForm In MDIParent1.MdiChildren
            System.Windows.Forms.Application.DoEvents()
            If mMainForm.Text = MyLocals.StrKeinArchiv Then
                mMainForm.mUnzippedPath = mTestIstPfad
                mMainForm.addTab(fi.FullName)

                mMainForm.Show()
                If oeffnenUebersetzen() Then
                    vergleicheDatei(fi.FullName)
                    Dim datFilePath As String = Left(fi.FullName, Len(fi.FullName) - 4) & ".dat"
                    If Dir(datFilePath, FileAttribute.Normal) <> "" Then
                        vergleicheDatei(datFilePath)
                    End If
                Else
                    meldeFehler(fi.FullName)
                End If
                gefunden = True
            End If
        Next
        ' With no suitable child yet, a test form is created, given the working root and the file,
        ' and the search runs again over the children, which now include it.
        If Not gefunden Then
            mMainForm = New MainFormExt(mMDIParent.mSettings.mFont, "", "", "", "test")
            mMainForm.MdiParent = mMDIParent
            mMainForm.Show()
            mMainForm.mUnzippedPath = mTestIstPfad
            mMainForm.initializeTest()
            mMainForm.addTab(fi.FullName)
            auslesen(fi, aArchivPfad)
        End If
    End Sub

    Public Sub getAllTabs()
        If mMainForm IsNot Nothing Then
            Dim mMainTabControl As MainTabControl = mMainForm.mActiveMainTabControl
        End If

    End Sub

    ''' <summary>
    ''' Opens the log with its associated program; clsProcessEx falls back to the Open With dialog
    ''' when needed, and other start failures are shown as a message.
    ''' </summary>
    Public Sub zeigeProtokol()
        Try
            Dim myProcess As New clsProcessEx()
            myProcess.StartEx(protokolFolder & "\protokol.txt")
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Public Overridable Function synchronizeViewAndModel() As Boolean
    End Function
End Class
