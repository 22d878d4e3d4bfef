<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ToolboxDlgF
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.ButtonJ = New System.Windows.Forms.Button()
        Me.ButtonL = New System.Windows.Forms.Button()
        Me.ButtonC = New System.Windows.Forms.Button()
        Me.ButtonCallMakro = New System.Windows.Forms.Button()
        Me.ButtonCallUp = New System.Windows.Forms.Button()
        Me.ButtonDo = New System.Windows.Forms.Button()
        Me.ButtonM = New System.Windows.Forms.Button()
        Me.ButtonF = New System.Windows.Forms.Button()
        Me.ButtonGo = New System.Windows.Forms.Button()
        Me.ButtonTReset = New System.Windows.Forms.Button()
        Me.ButtonTStart = New System.Windows.Forms.Button()
        Me.ButtonT2T1 = New System.Windows.Forms.Button()
        Me.ButtonTimerStop = New System.Windows.Forms.Button()
        Me.ButtonTconlOn = New System.Windows.Forms.Button()
        Me.ButtonTconlM = New System.Windows.Forms.Button()
        Me.ButtonWaitDi = New System.Windows.Forms.Button()
        Me.ButtonWaitSec = New System.Windows.Forms.Button()
        Me.ButtonPsDi = New System.Windows.Forms.Button()
        Me.ButtonPsOff = New System.Windows.Forms.Button()
        Me.ButtonKomment = New System.Windows.Forms.Button()
        Me.ButtonJmp = New System.Windows.Forms.Button()
        Me.ButtonLbl = New System.Windows.Forms.Button()
        Me.ButtonCallUser = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'ButtonJ
        '
        Me.ButtonJ.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonJ.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.ButtonJ.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.ButtonJ.Location = New System.Drawing.Point(-1, 0)
        Me.ButtonJ.Name = "ButtonJ"
        Me.ButtonJ.Size = New System.Drawing.Size(116, 23)
        Me.ButtonJ.TabIndex = 0
        Me.ButtonJ.Text = "J"
        Me.ButtonJ.UseVisualStyleBackColor = False
        '
        'ButtonL
        '
        Me.ButtonL.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonL.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.ButtonL.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.ButtonL.Location = New System.Drawing.Point(-1, 23)
        Me.ButtonL.Name = "ButtonL"
        Me.ButtonL.Size = New System.Drawing.Size(116, 23)
        Me.ButtonL.TabIndex = 1
        Me.ButtonL.Text = "L"
        Me.ButtonL.UseVisualStyleBackColor = False
        '
        'ButtonC
        '
        Me.ButtonC.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonC.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.ButtonC.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.ButtonC.Location = New System.Drawing.Point(-1, 46)
        Me.ButtonC.Name = "ButtonC"
        Me.ButtonC.Size = New System.Drawing.Size(116, 23)
        Me.ButtonC.TabIndex = 2
        Me.ButtonC.Text = "C"
        Me.ButtonC.UseVisualStyleBackColor = False
        '
        'ButtonCallMakro
        '
        Me.ButtonCallMakro.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonCallMakro.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.ButtonCallMakro.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.ButtonCallMakro.Location = New System.Drawing.Point(-1, 69)
        Me.ButtonCallMakro.Name = "ButtonCallMakro"
        Me.ButtonCallMakro.Size = New System.Drawing.Size(116, 23)
        Me.ButtonCallMakro.TabIndex = 3
        Me.ButtonCallMakro.Text = "CALL MAKRO"
        Me.ButtonCallMakro.UseVisualStyleBackColor = False
        '
        'ButtonCallUp
        '
        Me.ButtonCallUp.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonCallUp.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.ButtonCallUp.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.ButtonCallUp.Location = New System.Drawing.Point(-1, 115)
        Me.ButtonCallUp.Name = "ButtonCallUp"
        Me.ButtonCallUp.Size = New System.Drawing.Size(116, 23)
        Me.ButtonCallUp.TabIndex = 4
        Me.ButtonCallUp.Text = "CALL UP"
        Me.ButtonCallUp.UseVisualStyleBackColor = False
        '
        'ButtonDo
        '
        Me.ButtonDo.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonDo.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.ButtonDo.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.ButtonDo.Location = New System.Drawing.Point(-1, 138)
        Me.ButtonDo.Name = "ButtonDo"
        Me.ButtonDo.Size = New System.Drawing.Size(116, 23)
        Me.ButtonDo.TabIndex = 5
        Me.ButtonDo.Text = "DO"
        Me.ButtonDo.UseVisualStyleBackColor = False
        '
        'ButtonM
        '
        Me.ButtonM.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonM.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.ButtonM.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.ButtonM.Location = New System.Drawing.Point(-1, 161)
        Me.ButtonM.Name = "ButtonM"
        Me.ButtonM.Size = New System.Drawing.Size(116, 23)
        Me.ButtonM.TabIndex = 6
        Me.ButtonM.Text = "M"
        Me.ButtonM.UseVisualStyleBackColor = False
        '
        'ButtonF
        '
        Me.ButtonF.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonF.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.ButtonF.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.ButtonF.Location = New System.Drawing.Point(-1, 184)
        Me.ButtonF.Name = "ButtonF"
        Me.ButtonF.Size = New System.Drawing.Size(116, 23)
        Me.ButtonF.TabIndex = 7
        Me.ButtonF.Text = "F"
        Me.ButtonF.UseVisualStyleBackColor = False
        '
        'ButtonGo
        '
        Me.ButtonGo.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonGo.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.ButtonGo.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.ButtonGo.Location = New System.Drawing.Point(-1, 207)
        Me.ButtonGo.Name = "ButtonGo"
        Me.ButtonGo.Size = New System.Drawing.Size(116, 23)
        Me.ButtonGo.TabIndex = 8
        Me.ButtonGo.Text = "GO"
        Me.ButtonGo.UseVisualStyleBackColor = False
        '
        'ButtonTReset
        '
        Me.ButtonTReset.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonTReset.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.ButtonTReset.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.ButtonTReset.Location = New System.Drawing.Point(-1, 230)
        Me.ButtonTReset.Name = "ButtonTReset"
        Me.ButtonTReset.Size = New System.Drawing.Size(116, 23)
        Me.ButtonTReset.TabIndex = 9
        Me.ButtonTReset.Text = "TIMER RESET"
        Me.ButtonTReset.UseVisualStyleBackColor = False
        '
        'ButtonTStart
        '
        Me.ButtonTStart.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonTStart.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.ButtonTStart.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.ButtonTStart.Location = New System.Drawing.Point(-1, 253)
        Me.ButtonTStart.Name = "ButtonTStart"
        Me.ButtonTStart.Size = New System.Drawing.Size(116, 23)
        Me.ButtonTStart.TabIndex = 10
        Me.ButtonTStart.Text = "TIMER START"
        Me.ButtonTStart.UseVisualStyleBackColor = False
        '
        'ButtonT2T1
        '
        Me.ButtonT2T1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonT2T1.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.ButtonT2T1.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.ButtonT2T1.Location = New System.Drawing.Point(-1, 276)
        Me.ButtonT2T1.Name = "ButtonT2T1"
        Me.ButtonT2T1.Size = New System.Drawing.Size(116, 23)
        Me.ButtonT2T1.TabIndex = 11
        Me.ButtonT2T1.Text = "TIMER2=TIMER1"
        Me.ButtonT2T1.UseVisualStyleBackColor = False
        '
        'ButtonTimerStop
        '
        Me.ButtonTimerStop.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonTimerStop.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.ButtonTimerStop.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.ButtonTimerStop.Location = New System.Drawing.Point(-1, 299)
        Me.ButtonTimerStop.Name = "ButtonTimerStop"
        Me.ButtonTimerStop.Size = New System.Drawing.Size(116, 23)
        Me.ButtonTimerStop.TabIndex = 12
        Me.ButtonTimerStop.Text = "TIMER STOP"
        Me.ButtonTimerStop.UseVisualStyleBackColor = False
        '
        'ButtonTconlOn
        '
        Me.ButtonTconlOn.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonTconlOn.BackColor = System.Drawing.Color.Cyan
        Me.ButtonTconlOn.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.ButtonTconlOn.Location = New System.Drawing.Point(-1, 322)
        Me.ButtonTconlOn.Name = "ButtonTconlOn"
        Me.ButtonTconlOn.Size = New System.Drawing.Size(116, 23)
        Me.ButtonTconlOn.TabIndex = 13
        Me.ButtonTconlOn.Text = "TC_ONLINE=(ON)"
        Me.ButtonTconlOn.UseVisualStyleBackColor = False
        '
        'ButtonTconlM
        '
        Me.ButtonTconlM.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonTconlM.BackColor = System.Drawing.Color.Cyan
        Me.ButtonTconlM.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.ButtonTconlM.Location = New System.Drawing.Point(-1, 345)
        Me.ButtonTconlM.Name = "ButtonTconlM"
        Me.ButtonTconlM.Size = New System.Drawing.Size(116, 23)
        Me.ButtonTconlM.TabIndex = 14
        Me.ButtonTconlM.Text = "TC_ONLINE=(M[1])"
        Me.ButtonTconlM.UseVisualStyleBackColor = False
        '
        'ButtonWaitDi
        '
        Me.ButtonWaitDi.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonWaitDi.BackColor = System.Drawing.Color.Cyan
        Me.ButtonWaitDi.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.ButtonWaitDi.Location = New System.Drawing.Point(-1, 368)
        Me.ButtonWaitDi.Name = "ButtonWaitDi"
        Me.ButtonWaitDi.Size = New System.Drawing.Size(116, 23)
        Me.ButtonWaitDi.TabIndex = 15
        Me.ButtonWaitDi.Text = "WAIT (DI[9])"
        Me.ButtonWaitDi.UseVisualStyleBackColor = False
        '
        'ButtonWaitSec
        '
        Me.ButtonWaitSec.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonWaitSec.BackColor = System.Drawing.Color.Cyan
        Me.ButtonWaitSec.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.ButtonWaitSec.Location = New System.Drawing.Point(-1, 391)
        Me.ButtonWaitSec.Name = "ButtonWaitSec"
        Me.ButtonWaitSec.Size = New System.Drawing.Size(116, 23)
        Me.ButtonWaitSec.TabIndex = 16
        Me.ButtonWaitSec.Text = "WAIT 1.0(sec)"
        Me.ButtonWaitSec.UseVisualStyleBackColor = False
        '
        'ButtonPsDi
        '
        Me.ButtonPsDi.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonPsDi.BackColor = System.Drawing.Color.Cyan
        Me.ButtonPsDi.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.ButtonPsDi.Location = New System.Drawing.Point(-1, 414)
        Me.ButtonPsDi.Name = "ButtonPsDi"
        Me.ButtonPsDi.Size = New System.Drawing.Size(116, 23)
        Me.ButtonPsDi.TabIndex = 17
        Me.ButtonPsDi.Text = "PS...=(DI[1])"
        Me.ButtonPsDi.UseVisualStyleBackColor = False
        '
        'ButtonPsOff
        '
        Me.ButtonPsOff.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonPsOff.BackColor = System.Drawing.Color.Cyan
        Me.ButtonPsOff.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.ButtonPsOff.Location = New System.Drawing.Point(-1, 437)
        Me.ButtonPsOff.Name = "ButtonPsOff"
        Me.ButtonPsOff.Size = New System.Drawing.Size(116, 23)
        Me.ButtonPsOff.TabIndex = 18
        Me.ButtonPsOff.Text = "PS...=(OFF)"
        Me.ButtonPsOff.UseVisualStyleBackColor = False
        '
        'ButtonKomment
        '
        Me.ButtonKomment.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonKomment.BackColor = System.Drawing.Color.MediumAquamarine
        Me.ButtonKomment.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.ButtonKomment.Location = New System.Drawing.Point(-1, 460)
        Me.ButtonKomment.Name = "ButtonKomment"
        Me.ButtonKomment.Size = New System.Drawing.Size(116, 23)
        Me.ButtonKomment.TabIndex = 19
        Me.ButtonKomment.Text = "!Kommentar"
        Me.ButtonKomment.UseVisualStyleBackColor = False
        '
        'ButtonJmp
        '
        Me.ButtonJmp.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonJmp.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.ButtonJmp.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.ButtonJmp.Location = New System.Drawing.Point(-1, 483)
        Me.ButtonJmp.Name = "ButtonJmp"
        Me.ButtonJmp.Size = New System.Drawing.Size(116, 25)
        Me.ButtonJmp.TabIndex = 20
        Me.ButtonJmp.Text = "JMP LBL[1]"
        Me.ButtonJmp.UseVisualStyleBackColor = False
        '
        'ButtonLbl
        '
        Me.ButtonLbl.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonLbl.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.ButtonLbl.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.ButtonLbl.Location = New System.Drawing.Point(-1, 506)
        Me.ButtonLbl.Name = "ButtonLbl"
        Me.ButtonLbl.Size = New System.Drawing.Size(116, 23)
        Me.ButtonLbl.TabIndex = 21
        Me.ButtonLbl.Text = "LBL[1]"
        Me.ButtonLbl.UseVisualStyleBackColor = False
        '
        'ButtonCallUser
        '
        Me.ButtonCallUser.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonCallUser.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.ButtonCallUser.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.ButtonCallUser.Location = New System.Drawing.Point(-1, 92)
        Me.ButtonCallUser.Name = "ButtonCallUser"
        Me.ButtonCallUser.Size = New System.Drawing.Size(116, 23)
        Me.ButtonCallUser.TabIndex = 22
        Me.ButtonCallUser.Text = "CALL VW_USER"
        Me.ButtonCallUser.UseVisualStyleBackColor = False
        '
        'ToolboxDlgF
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(113, 530)
        Me.Controls.Add(Me.ButtonCallUser)
        Me.Controls.Add(Me.ButtonLbl)
        Me.Controls.Add(Me.ButtonJmp)
        Me.Controls.Add(Me.ButtonKomment)
        Me.Controls.Add(Me.ButtonPsOff)
        Me.Controls.Add(Me.ButtonPsDi)
        Me.Controls.Add(Me.ButtonWaitSec)
        Me.Controls.Add(Me.ButtonWaitDi)
        Me.Controls.Add(Me.ButtonTconlM)
        Me.Controls.Add(Me.ButtonTconlOn)
        Me.Controls.Add(Me.ButtonTimerStop)
        Me.Controls.Add(Me.ButtonT2T1)
        Me.Controls.Add(Me.ButtonTStart)
        Me.Controls.Add(Me.ButtonTReset)
        Me.Controls.Add(Me.ButtonGo)
        Me.Controls.Add(Me.ButtonF)
        Me.Controls.Add(Me.ButtonM)
        Me.Controls.Add(Me.ButtonDo)
        Me.Controls.Add(Me.ButtonCallUp)
        Me.Controls.Add(Me.ButtonCallMakro)
        Me.Controls.Add(Me.ButtonC)
        Me.Controls.Add(Me.ButtonL)
        Me.Controls.Add(Me.ButtonJ)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ToolboxDlgF"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "VFANUC"
        Me.TopMost = True
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ButtonJ As System.Windows.Forms.Button
    Friend WithEvents ButtonL As System.Windows.Forms.Button
    Friend WithEvents ButtonC As System.Windows.Forms.Button
    Friend WithEvents ButtonCallMakro As System.Windows.Forms.Button
    Friend WithEvents ButtonCallUp As System.Windows.Forms.Button
    Friend WithEvents ButtonDo As System.Windows.Forms.Button
    Friend WithEvents ButtonM As System.Windows.Forms.Button
    Friend WithEvents ButtonF As System.Windows.Forms.Button
    Friend WithEvents ButtonGo As System.Windows.Forms.Button
    Friend WithEvents ButtonTReset As System.Windows.Forms.Button
    Friend WithEvents ButtonTStart As System.Windows.Forms.Button
    Friend WithEvents ButtonT2T1 As System.Windows.Forms.Button
    Friend WithEvents ButtonTimerStop As System.Windows.Forms.Button
    Friend WithEvents ButtonTconlOn As System.Windows.Forms.Button
    Friend WithEvents ButtonTconlM As System.Windows.Forms.Button
    Friend WithEvents ButtonWaitDi As System.Windows.Forms.Button
    Friend WithEvents ButtonWaitSec As System.Windows.Forms.Button
    Friend WithEvents ButtonPsDi As System.Windows.Forms.Button
    Friend WithEvents ButtonPsOff As System.Windows.Forms.Button
    Friend WithEvents ButtonKomment As System.Windows.Forms.Button
    Friend WithEvents ButtonJmp As System.Windows.Forms.Button
    Friend WithEvents ButtonLbl As System.Windows.Forms.Button
    Friend WithEvents ButtonCallUser As System.Windows.Forms.Button

End Class
