''' <summary>
''' Holds an error message and its row number, and formats them together unless the row is -1.
''' </summary>
Public Class ErrClass

    Public mRowNum As Integer
    Public mErrText As String

    Public Sub New(ByVal aRowNum As Integer, ByVal aErrText As String)
        mRowNum = aRowNum
        mErrText = aErrText
    End Sub

    Public Function GetErrText() As String
        ' A row of -1 means the error has no row, so the text is returned alone; otherwise the
        ' text and row are passed, in that order, to the ECAtRow format.
        If mRowNum <> -1 Then
            Return String.Format(MyLocals.ECAtRow, mErrText, mRowNum)
        Else
            Return mErrText
        End If
    End Function
End Class
