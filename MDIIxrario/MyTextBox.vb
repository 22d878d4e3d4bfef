''' <summary>
''' Tracks which MyTextBox has focus by setting MDIParent1's mActiveTextBox to this box on Enter and
''' clearing it to Nothing on Leave.
''' </summary>
Public Class MyTextBox

    Private Sub MyTextBox_Enter(ByVal sender As Object, _
    ByVal e As System.EventArgs) Handles Me.Enter
        ' Is compares against the default MDIParent1 instance, so boxes hosted on any other
        ' top-level form never touch mActiveTextBox.
        If Me.TopLevelControl Is MDIParent1 Then
            CType(Me.TopLevelControl, MDIParent1).mActiveTextBox = Me
        End If
    End Sub

    Private Sub MyTextBox_Leave(ByVal sender As Object, _
    ByVal e As System.EventArgs) Handles Me.Leave
        If Me.TopLevelControl Is MDIParent1 Then
            CType(Me.TopLevelControl, MDIParent1).mActiveTextBox = Nothing
        End If
    End Sub

End Class
