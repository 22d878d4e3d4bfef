''' <summary>
''' Save question when closing a changed file. The buttons return Yes (save), No (don't save),
''' Retry (save all files) and Abort (close all without saving), as the callers test them as
''' MsgBoxResult values; Cancel keeps the file open.
''' </summary>
Public Class SaveAllDlg

    Public Sub New()
        InitializeComponent()
        Me.Text = MyLocals.CBTSysFile3
        If mMDIParent.mSettings.English Then
            btJa.Text = "Save"
            btNein.Text = "Don't save"
            btAlleSpeichern.Text = "Save all"
            btNoAll.Text = "Save none"
            btAbbrechen.Text = "Cancel"
        End If
    End Sub

End Class
