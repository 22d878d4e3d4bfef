''' <summary>
''' NewFileDlg for Fanuc programs: they are .ls files and carry no TPVW version.
''' </summary>
Public Class NewFileDlgF
    Inherits NewFileDlg

    Public Sub New(ByVal aMainForm As MainFormExt)
        MyBase.New(aMainForm)
        LbExt.Text = ".ls"
        TbVersion.Text = ""
        TbVersion.Visible = False
        LbVersionText.Visible = False
    End Sub

End Class
