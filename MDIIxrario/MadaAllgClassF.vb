''' <summary>
''' Stores the archive path given at construction in a private field.
''' </summary>
Public Class MadaAllgClassF

    Private mArchivPath As String

    Public Sub New(ByVal archivPath As String)
        mArchivPath = archivPath
    End Sub

End Class
