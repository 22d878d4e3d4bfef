''' <summary>
''' Shows fixed simulation text in a BaseTextBox-derived editor that does no file handling. The
''' constructor fills the box with two lines of sample text. loadSimFile and UpdateView only repaint
''' the control. The editing, save, undo and redo overrides that BaseTextBox requires do nothing.
''' SaveAs returns False, and the two point commands only show a not-available message, so callers
''' never get file output from this editor.
''' </summary>
Public Class SimTextBox
    Inherits BaseTextBox

    Sub New(ByVal aMainForm As MainFormExt, ByVal aFilename As String)
        MyBase.New(aMainForm, aFilename)
        Me.Text = "hallo Simulation" + vbCrLf + "los gehts"
    End Sub

    Sub loadSimFile()
        UpdateView()
    End Sub

    Overrides Sub UpdateView()
        Me.Refresh()
    End Sub

    Overrides Sub delete()

    End Sub

    Overrides Sub setDirtyFlag()

    End Sub

    Overrides Function highlightAll() As Boolean

    End Function

    Overrides Sub replaceAll(ByVal aRegExpression As String, ByVal replacetext As String)

    End Sub

    Overrides Sub Commit(Optional ByVal withSaveUndo As Boolean = True)

    End Sub

    Overrides Sub Save()

    End Sub

    Overrides Function SaveAs(ByVal aFilename As String) As Boolean
        Return False
    End Function

    Public Overrides Function saveOrSaveAs(ByVal closeType As saveTypes) As Boolean

    End Function

    Overrides Sub UpdateFileVersion()

    End Sub

    Overrides Sub SaveUndo()

    End Sub

    Overrides Sub saveRedo()

    End Sub

    Overrides Sub LimitedUndo()

    End Sub

    Overrides Sub LimitedRedo()

    End Sub

    Public Overrides Sub punkteBereinigen()
        MsgBox("Command not available here")
    End Sub

    Public Overrides Sub punkteNummerieren()
        MsgBox("Command not available here")
    End Sub
End Class
