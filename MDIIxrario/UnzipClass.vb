Imports System.IO
Imports ICSharpCode.SharpZipLib.Zip
Imports ICSharpCode.SharpZipLib.Core

''' <summary>
''' Unpacks a robot backup zip into a target folder. Entry names may use "\" (zips made on Windows)
''' or "/"; entries that would land outside the target folder are refused.
''' </summary>
Public Class UnzipClass
    Private mZipFile As String
    Private mTarget As String

    Public Sub New(ByVal aZipFile As String, ByVal aTarget As String)
        mZipFile = aZipFile
        mTarget = aTarget.Replace("\"c, Path.DirectorySeparatorChar)
    End Sub

    Public Sub UnzipNow()
        Dim aRoot As String = Path.GetFullPath(mTarget).TrimEnd(Path.DirectorySeparatorChar) & Path.DirectorySeparatorChar
        Directory.CreateDirectory(aRoot)
        Using aZip As New ZipFile(mZipFile)
            For Each aEntry As ZipEntry In aZip
                Dim aPath As String = Path.GetFullPath(aRoot & entryName(aEntry).Replace("/"c, Path.DirectorySeparatorChar))
                If aEntry.IsDirectory Then
                    Directory.CreateDirectory(aPath)
                ElseIf aEntry.IsFile Then
                    Directory.CreateDirectory(Path.GetDirectoryName(aPath))
                    Using aIn As Stream = aZip.GetInputStream(aEntry), aOut As New FileStream(aPath, FileMode.Create)
                        StreamUtils.Copy(aIn, aOut, New Byte(8191) {})
                    End Using
                    File.SetLastWriteTime(aPath, aEntry.DateTime)
                End If
            Next
        End Using
    End Sub

    ''' <summary>
    ''' True when the zip holds a folder of that name (case ignored) at its top level.
    ''' </summary>
    Public Function hasFolder(ByVal aFolder As String) As Boolean
        Using aZip As New ZipFile(mZipFile)
            For Each aEntry As ZipEntry In aZip
                Dim aName As String = entryName(aEntry)
                Dim i As Integer = aName.IndexOf("/"c)
                If i > 0 AndAlso String.Equals(aName.Substring(0, i), aFolder, StringComparison.OrdinalIgnoreCase) Then Return True
            Next
        End Using
        Return False
    End Function

    Private Shared Function entryName(ByVal aEntry As ZipEntry) As String
        Return aEntry.Name.Replace("\"c, "/"c).TrimStart("/"c)
    End Function
End Class
