Public Class KrcPtpDlg

    Public Sub New(ByVal aDat As FolgeTextBoxKrc.tKrcMovDlgDat)
        InitializeComponent()
        fill(Me, aDat)
    End Sub

    ''' <summary>
    ''' Shows the move values in the controls of a KRC move dialog; values whose control the dialog
    ''' lacks are skipped. The caller reads the controls back after OK.
    ''' </summary>
    Friend Shared Sub fill(ByVal aDlg As Form, ByVal aDat As FolgeTextBoxKrc.tKrcMovDlgDat)
        Dim aValues As New Dictionary(Of String, Object) From {
            {"TbFdat", aDat.fdat}, {"TbCoord1", aDat.coord1}, {"TbCoord2", aDat.coord2}, {"CbCont", aDat.cont},
            {"TbVel", aDat.vel}, {"TbCpdat", aDat.cpdat}, {"TbToolNo", aDat.toolNo}, {"TbBaseNo", aDat.baseNo},
            {"CbextTcp", aDat.extTcp}, {"CbCollDect", aDat.cd}, {"TbAcc", aDat.acc}, {"TbApodist", aDat.apodist},
            {"TbRuck", aDat.ruckbegr}, {"RbHand", aDat.orient = 1}, {"RbKonstant", aDat.orient <> 1},
            {"RbBasis", aDat.kreisorient = 1}, {"RbBahn", aDat.kreisorient <> 1}}
        For Each aPair In aValues
            For Each aCtrl As Control In aDlg.Controls.Find(aPair.Key, True)
                If TypeOf aCtrl Is TextBox Then
                    aCtrl.Text = aPair.Value
                Else
                    CType(aCtrl, Object).Checked = aPair.Value
                End If
            Next
        Next
    End Sub

End Class
