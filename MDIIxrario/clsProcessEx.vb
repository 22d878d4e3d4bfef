' Process subclass whose StartEx overloads fill in the start info and then call a common start
' routine. When starting fails with native error 1155, it retries through rundll32 so Windows
' shows its Open With dialog for the file.
Option Explicit On

Imports System.ComponentModel

Public Class clsProcessEx
    Inherits Process

    Public Function StartEx() As Boolean
        Return DoProcessStart()
    End Function

    Public Function StartEx(ByVal StartInfo As ProcessStartInfo) As Boolean
        Me.StartInfo = StartInfo
        Return DoProcessStart()
    End Function

    Public Function StartEx(ByVal FileName As String) As Boolean
        Me.StartInfo.FileName = FileName
        Return DoProcessStart()
    End Function

    Public Function StartEx(ByVal FileName As String, ByVal Arguments As String) As Boolean
        Me.StartInfo.FileName = FileName
        Me.StartInfo.Arguments = Arguments
        Return DoProcessStart()
    End Function

    Private Function DoProcessStart() As Boolean
        Try
            Return Me.Start()
        Catch oExc As Win32Exception
            If oExc.NativeErrorCode = 1155 Then
                Try
                    With Me.StartInfo
                        ' The original file becomes the argument of the shell's Open With entry
                        ' point, run from the system directory.
                        .Arguments = "shell32.dll,OpenAs_RunDLL " + .FileName
                        .FileName = "rundll32.exe"
                        .WorkingDirectory = System.Environment.SystemDirectory
                    End With
                    Return Me.Start()
                Catch expl As Exception
                    Throw New Exception(expl.Message, expl.InnerException)
                End Try
            Else
                ' Other failures are rethrown as a plain Exception carrying the message and the
                ' original's inner exception, so the Win32 error code is not passed on.
                Throw New Exception(oExc.Message, oExc.InnerException)
            End If
        End Try
    End Function

End Class
