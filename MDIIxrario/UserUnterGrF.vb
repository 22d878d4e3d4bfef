''' <summary>
''' Holds a subgroup's name, number and UserParaF list; getUserIniFilePara returns the first entry
''' whose number matches exactly, or Nothing.
''' </summary>
Public Class UserUnterGrF
    Public mName As String
    Public mNumber As String
    Public mUserParas As New List(Of UserParaF)

    Public Function getUserIniFilePara(ByVal aParaNo As String) As UserParaF
        For Each up As UserParaF In mUserParas
            If up.mParaNo = aParaNo Then
                Return up
            End If
        Next
        Return Nothing
    End Function

End Class
