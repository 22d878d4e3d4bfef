''' <summary>
''' Opens program files from an unzipped archive as editor tabs as soon as it is constructed. For an
''' mArchivType at or above Globals.ArchivTypes.HerstellerVw, it opens every .src file, matched by
''' extension in any case, in the KRC\R1 subfolders Folgen, Makros and UPs, in that order. One Try
''' covers all three folders, so a missing folder shows its message and skips the folders after it.
''' For the one other archive type it handles, it opens every .ls file in the ENGLISH subfolder if
''' that exists, else in the unzipped root. Each file goes through mMainForm.addTab, then the editor
''' returned by MDIParent1.getActiveEditorBase, if any, is committed. Other archive types open
''' nothing.
''' </summary>
Public Class TranslateAllClass
    Private mMainForm As MainFormExt

    Public Sub New(ByVal aMainForm As MainFormExt)
        mMainForm = aMainForm
        dateienOeffnen()
    End Sub

    Private Sub dateiOeffnen(ByVal aPath As String)
        mMainForm.addTab(aPath)
        Dim b As EditorBase = MDIParent1.getActiveEditorBase
        If Not b Is Nothing Then
            b.Commit(True)
        End If
    End Sub

    Private Sub dateienOeffnen()
        Dim path As String
        If mMainForm.mArchivType >= Globals.ArchivTypes.HerstellerVw Then
            Try
                path = IO.Path.Combine(mMainForm.mUnzippedPath, "KRC\R1\Folgen")
                Dim dirinfo As New System.IO.DirectoryInfo(path)
                For Each file As System.IO.FileInfo In dirinfo.GetFiles
                    If file.FullName.ToLower.EndsWith(".src") Then
                        dateiOeffnen(file.FullName)
                    End If
                Next

                path = IO.Path.Combine(mMainForm.mUnzippedPath, "KRC\R1\Makros")
                dirinfo = New System.IO.DirectoryInfo(path)
                For Each file As System.IO.FileInfo In dirinfo.GetFiles
                    If file.FullName.ToLower.EndsWith(".src") Then
                        dateiOeffnen(file.FullName)
                    End If
                Next


                path = IO.Path.Combine(mMainForm.mUnzippedPath, "KRC\R1\UPs")
                dirinfo = New System.IO.DirectoryInfo(path)
                For Each file As System.IO.FileInfo In dirinfo.GetFiles
                    If file.FullName.ToLower.EndsWith(".src") Then
                        dateiOeffnen(file.FullName)
                    End If
                Next

            Catch ex As Exception
                MsgBox(ex.Message)
            End Try
        ElseIf mMainForm.mArchivType = Globals.ArchivTypes.Fanuc Then
            Try
                Dim path2 As String = ""
                If System.IO.Directory.Exists(mMainForm.mUnzippedPath + "\ENGLISH") Then
                    path2 = IO.Path.Combine(mMainForm.mUnzippedPath, "ENGLISH")
                Else
                    path2 = mMainForm.mUnzippedPath
                End If
                Dim dirinfo As New System.IO.DirectoryInfo(path2)
                For Each file As System.IO.FileInfo In dirinfo.GetFiles
                    If file.FullName.ToLower.EndsWith(".ls") Then
                        dateiOeffnen(file.FullName)
                    End If
                Next

            Catch ex As Exception
                MsgBox(ex.Message)
            End Try
        End If
    End Sub
End Class
