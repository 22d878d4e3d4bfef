''' <summary>
''' Dialog that shows aDat through the shared KrcPtpDlg.fill routine.
''' </summary>
Public Class KrcLinDlg

    Public Sub New(ByVal aDat As FolgeTextBoxKrc.tKrcMovDlgDat)
        InitializeComponent()
        KrcPtpDlg.fill(Me, aDat)
    End Sub

End Class
