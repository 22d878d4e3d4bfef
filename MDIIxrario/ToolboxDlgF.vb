''' <summary>
''' A floating tool window whose buttons each insert one fixed line of program text into the editor
''' that is the active MDI child of MDIParent1. Every button handler passes its literal to
''' insertRow, which casts the active child to MainFormExt, hands the text to insertFanucRow and
''' gives focus back to the parent window. When the window closes, the parent's mToolBoxF field is
''' set to Nothing.
''' </summary>
Public Class ToolboxDlgF

    ' Constructor
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' Records OK as the dialog result and then closes the window.
    ''' </summary>
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    ''' <summary>
    ''' Records Cancel as the dialog result and then closes the window.
    ''' </summary>
    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' With no active MDI child the cast yields Nothing and nothing is inserted. If the active
    ''' child is some other form type, CType throws InvalidCastException instead of returning
    ''' Nothing. Focus returns to MDIParent1 after the insert, so typing can continue in the editor.
    ''' </summary>
    Private Sub insertRow(ByVal aRow As String)
        Dim editor As MainFormExt

        editor = CType(MDIParent1.ActiveMdiChild, MainFormExt)
        If Not editor Is Nothing Then
            editor.insertFanucRow(aRow)
            MDIParent1.Focus()
        End If
    End Sub

    Private Sub ButtonJ_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonJ.Click
        ' The text, including the run of spaces before the time value, is inserted exactly as
        ' written. Each template uses index 1, and the user edits it after insertion.
        insertRow("J P[1] 100% CNT100 ACC100 TB   0.00sec,P-SPS")
    End Sub

    Private Sub ButtonL_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonL.Click
        insertRow("L P[1] 1500mm/sec CNT0 ACC100 TB   0.00sec,P-SPS")
    End Sub

    Private Sub ButtonC_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonC.Click
        ' Two P[1] references are inserted together on one row, both with index 1.
        insertRow("C  P[1] P[1] 200mm/sec FINE DB    0.0mm,P-SPS")
    End Sub

    Private Sub ButtonCallMakro_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonCallMakro.Click
        insertRow("CALL MAKRO001")
    End Sub

    Private Sub ButtonCallUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonCallUp.Click
        insertRow("CALL UP001")
    End Sub

    Private Sub ButtonDo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonDo.Click
        insertRow("DO[1]=ON")
    End Sub

    Private Sub ButtonM_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonM.Click
        insertRow("M[1]=(ON)")
    End Sub

    Private Sub ButtonF_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonF.Click
        insertRow("F[1]=(ON)")
    End Sub

    Private Sub ButtonGo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonGo.Click
        insertRow("GO[1]=1.0")
    End Sub

    Private Sub ButtonTReset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonTReset.Click
        insertRow("TIMER[1]=RESET")
    End Sub

    Private Sub ButtonTStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonTStart.Click
        insertRow("TIMER[1]=START")
    End Sub

    Private Sub ButtonT2T1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonT2T1.Click
        ' Copies timer 1 into timer 2. This is the only template here with two different indices.
        insertRow("TIMER[2]=(TIMER[1])")
    End Sub

    Private Sub ButtonTimerStop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonTimerStop.Click
        insertRow("TIMER[1]=STOP")
    End Sub

    Private Sub ButtonTconlOn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonTconlOn.Click
        insertRow("TC_ONLINE (ON)")
    End Sub

    Private Sub ButtonTconlM_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonTconlM.Click
        insertRow("TC_ONLINE (M[1])")
    End Sub

    Private Sub ButtonWaitDi_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonWaitDi.Click
        insertRow("WAIT DI[1]=ON")
    End Sub

    Private Sub ButtonWaitSec_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonWaitSec.Click
        ' Inserts a one-second wait. The user changes the value after insertion.
        insertRow("WAIT 1.0 (sec)")
    End Sub

    Private Sub ButtonPsDi_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonPsDi.Click
        ' Differs from ButtonPsOff only in the assignment after DO[1], which here is the negated
        ' DI[1].
        insertRow("PS -0mm -0.10sec DO[1]=(!DI[1])")
    End Sub

    Private Sub ButtonPsOff_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonPsOff.Click
        insertRow("PS -0mm -0.10sec DO[1]=(OFF)")
    End Sub

    Private Sub ButtonKomment_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonKomment.Click
        ' The leading "!" marks the row as a remark line.
        insertRow("!Remark")
    End Sub

    Private Sub ButtonJmp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonJmp.Click
        ' JMP and LBL both default to label 1, so the pair inserted together form a matching jump
        ' and target.
        insertRow("JMP LBL[1]")
    End Sub

    Private Sub ButtonLbl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonLbl.Click
        insertRow("LBL[1]")
    End Sub

    Private Sub ToolboxDlgF_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Clears the parent's reference so it no longer points at this closed, disposed window.
        MDIParent1.mToolBoxF = Nothing
    End Sub

    Private Sub ButtonCallUser_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonCallUser.Click
        ' The eight commas give the call nine empty argument slots for the user to fill in.
        insertRow("CALL VW_USER(,,,,,,,,)")
    End Sub
End Class
