<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ToolBoxDialog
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
        Me.ButtonMovMarke = New System.Windows.Forms.Button()
        Me.ButtonMovSprung = New System.Windows.Forms.Button()
        Me.ButtonMarke = New System.Windows.Forms.Button()
        Me.ButtonSprung = New System.Windows.Forms.Button()
        Me.ButtonSpsComment = New System.Windows.Forms.Button()
        Me.ButtonMovComment = New System.Windows.Forms.Button()
        Me.ButtonBinAna = New System.Windows.Forms.Button()
        Me.ButtonBsAf = New System.Windows.Forms.Button()
        Me.ButtonFbPsps = New System.Windows.Forms.Button()
        Me.ButtonWarteZeit = New System.Windows.Forms.Button()
        Me.ButtonWarteBis = New System.Windows.Forms.Button()
        Me.ButtonFbOnl = New System.Windows.Forms.Button()
        Me.ButtonTStop = New System.Windows.Forms.Button()
        Me.ButtonT = New System.Windows.Forms.Button()
        Me.ButtonBin = New System.Windows.Forms.Button()
        Me.ButtonI = New System.Windows.Forms.Button()
        Me.ButtonF = New System.Windows.Forms.Button()
        Me.ButtonM = New System.Windows.Forms.Button()
        Me.ButtonUp = New System.Windows.Forms.Button()
        Me.ButtonMakro = New System.Windows.Forms.Button()
        Me.ButtonPtp = New System.Windows.Forms.Button()
        Me.ButtonLin = New System.Windows.Forms.Button()
        Me.ButtonKlin = New System.Windows.Forms.Button()
        Me.ButtonA = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'ButtonMovMarke
        '
        Me.ButtonMovMarke.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonMovMarke.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.ButtonMovMarke.Enabled = False
        Me.ButtonMovMarke.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.ButtonMovMarke.Location = New System.Drawing.Point(-1, 523)
        Me.ButtonMovMarke.Name = "ButtonMovMarke"
        Me.ButtonMovMarke.Size = New System.Drawing.Size(115, 23)
        Me.ButtonMovMarke.TabIndex = 68
        Me.ButtonMovMarke.Text = "MOV-Marke"
        Me.ButtonMovMarke.UseVisualStyleBackColor = False
        '
        'ButtonMovSprung
        '
        Me.ButtonMovSprung.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonMovSprung.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.ButtonMovSprung.Enabled = False
        Me.ButtonMovSprung.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.ButtonMovSprung.Location = New System.Drawing.Point(-1, 500)
        Me.ButtonMovSprung.Name = "ButtonMovSprung"
        Me.ButtonMovSprung.Size = New System.Drawing.Size(115, 23)
        Me.ButtonMovSprung.TabIndex = 67
        Me.ButtonMovSprung.Text = "MOV-Sprung"
        Me.ButtonMovSprung.UseVisualStyleBackColor = False
        '
        'ButtonMarke
        '
        Me.ButtonMarke.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonMarke.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.ButtonMarke.Enabled = False
        Me.ButtonMarke.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.ButtonMarke.Location = New System.Drawing.Point(-1, 477)
        Me.ButtonMarke.Name = "ButtonMarke"
        Me.ButtonMarke.Size = New System.Drawing.Size(115, 23)
        Me.ButtonMarke.TabIndex = 66
        Me.ButtonMarke.Text = "SPS-Marke"
        Me.ButtonMarke.UseVisualStyleBackColor = False
        '
        'ButtonSprung
        '
        Me.ButtonSprung.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonSprung.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.ButtonSprung.Enabled = False
        Me.ButtonSprung.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.ButtonSprung.Location = New System.Drawing.Point(-1, 454)
        Me.ButtonSprung.Name = "ButtonSprung"
        Me.ButtonSprung.Size = New System.Drawing.Size(115, 23)
        Me.ButtonSprung.TabIndex = 65
        Me.ButtonSprung.Text = "SPS-Sprung"
        Me.ButtonSprung.UseVisualStyleBackColor = False
        '
        'ButtonSpsComment
        '
        Me.ButtonSpsComment.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonSpsComment.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(220, Byte), Integer), CType(CType(220, Byte), Integer))
        Me.ButtonSpsComment.Enabled = False
        Me.ButtonSpsComment.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.ButtonSpsComment.Location = New System.Drawing.Point(-1, 408)
        Me.ButtonSpsComment.Name = "ButtonSpsComment"
        Me.ButtonSpsComment.Size = New System.Drawing.Size(115, 23)
        Me.ButtonSpsComment.TabIndex = 64
        Me.ButtonSpsComment.Text = "SPS-Kommentar"
        Me.ButtonSpsComment.UseVisualStyleBackColor = False
        '
        'ButtonMovComment
        '
        Me.ButtonMovComment.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonMovComment.BackColor = System.Drawing.Color.MediumAquamarine
        Me.ButtonMovComment.Enabled = False
        Me.ButtonMovComment.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.ButtonMovComment.Location = New System.Drawing.Point(-1, 431)
        Me.ButtonMovComment.Name = "ButtonMovComment"
        Me.ButtonMovComment.Size = New System.Drawing.Size(115, 23)
        Me.ButtonMovComment.TabIndex = 63
        Me.ButtonMovComment.Text = "MOV-Kommentar"
        Me.ButtonMovComment.UseVisualStyleBackColor = False
        '
        'ButtonBinAna
        '
        Me.ButtonBinAna.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonBinAna.BackColor = System.Drawing.Color.Cyan
        Me.ButtonBinAna.Enabled = False
        Me.ButtonBinAna.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.ButtonBinAna.Location = New System.Drawing.Point(-1, 385)
        Me.ButtonBinAna.Name = "ButtonBinAna"
        Me.ButtonBinAna.Size = New System.Drawing.Size(115, 23)
        Me.ButtonBinAna.TabIndex = 62
        Me.ButtonBinAna.Text = "BS bin/ana"
        Me.ButtonBinAna.UseVisualStyleBackColor = False
        '
        'ButtonBsAf
        '
        Me.ButtonBsAf.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonBsAf.BackColor = System.Drawing.Color.Cyan
        Me.ButtonBsAf.Enabled = False
        Me.ButtonBsAf.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.ButtonBsAf.Location = New System.Drawing.Point(-1, 362)
        Me.ButtonBsAf.Name = "ButtonBsAf"
        Me.ButtonBsAf.Size = New System.Drawing.Size(115, 23)
        Me.ButtonBsAf.TabIndex = 61
        Me.ButtonBsAf.Text = "BS A/F"
        Me.ButtonBsAf.UseVisualStyleBackColor = False
        '
        'ButtonFbPsps
        '
        Me.ButtonFbPsps.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonFbPsps.BackColor = System.Drawing.Color.Cyan
        Me.ButtonFbPsps.Enabled = False
        Me.ButtonFbPsps.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.ButtonFbPsps.Location = New System.Drawing.Point(-1, 339)
        Me.ButtonFbPsps.Name = "ButtonFbPsps"
        Me.ButtonFbPsps.Size = New System.Drawing.Size(115, 23)
        Me.ButtonFbPsps.TabIndex = 60
        Me.ButtonFbPsps.Text = "FB PSPS"
        Me.ButtonFbPsps.UseVisualStyleBackColor = False
        '
        'ButtonWarteZeit
        '
        Me.ButtonWarteZeit.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonWarteZeit.BackColor = System.Drawing.Color.Cyan
        Me.ButtonWarteZeit.Enabled = False
        Me.ButtonWarteZeit.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.ButtonWarteZeit.Location = New System.Drawing.Point(-1, 316)
        Me.ButtonWarteZeit.Name = "ButtonWarteZeit"
        Me.ButtonWarteZeit.Size = New System.Drawing.Size(115, 23)
        Me.ButtonWarteZeit.TabIndex = 59
        Me.ButtonWarteZeit.Text = "Warte Zeit"
        Me.ButtonWarteZeit.UseVisualStyleBackColor = False
        '
        'ButtonWarteBis
        '
        Me.ButtonWarteBis.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonWarteBis.BackColor = System.Drawing.Color.Cyan
        Me.ButtonWarteBis.Enabled = False
        Me.ButtonWarteBis.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.ButtonWarteBis.Location = New System.Drawing.Point(-1, 293)
        Me.ButtonWarteBis.Name = "ButtonWarteBis"
        Me.ButtonWarteBis.Size = New System.Drawing.Size(115, 23)
        Me.ButtonWarteBis.TabIndex = 58
        Me.ButtonWarteBis.Text = "Warte bis"
        Me.ButtonWarteBis.UseVisualStyleBackColor = False
        '
        'ButtonFbOnl
        '
        Me.ButtonFbOnl.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonFbOnl.BackColor = System.Drawing.Color.Cyan
        Me.ButtonFbOnl.Enabled = False
        Me.ButtonFbOnl.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.ButtonFbOnl.Location = New System.Drawing.Point(-1, 270)
        Me.ButtonFbOnl.Name = "ButtonFbOnl"
        Me.ButtonFbOnl.Size = New System.Drawing.Size(115, 23)
        Me.ButtonFbOnl.TabIndex = 57
        Me.ButtonFbOnl.Text = "FB ONL"
        Me.ButtonFbOnl.UseVisualStyleBackColor = False
        '
        'ButtonTStop
        '
        Me.ButtonTStop.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonTStop.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.ButtonTStop.Enabled = False
        Me.ButtonTStop.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.ButtonTStop.Location = New System.Drawing.Point(-1, 247)
        Me.ButtonTStop.Name = "ButtonTStop"
        Me.ButtonTStop.Size = New System.Drawing.Size(115, 23)
        Me.ButtonTStop.TabIndex = 56
        Me.ButtonTStop.Text = "t=STOP"
        Me.ButtonTStop.UseVisualStyleBackColor = False
        '
        'ButtonT
        '
        Me.ButtonT.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonT.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.ButtonT.Enabled = False
        Me.ButtonT.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.ButtonT.Location = New System.Drawing.Point(-1, 224)
        Me.ButtonT.Name = "ButtonT"
        Me.ButtonT.Size = New System.Drawing.Size(115, 23)
        Me.ButtonT.TabIndex = 55
        Me.ButtonT.Text = "t="
        Me.ButtonT.UseVisualStyleBackColor = False
        '
        'ButtonBin
        '
        Me.ButtonBin.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonBin.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.ButtonBin.Enabled = False
        Me.ButtonBin.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.ButtonBin.Location = New System.Drawing.Point(-1, 201)
        Me.ButtonBin.Name = "ButtonBin"
        Me.ButtonBin.Size = New System.Drawing.Size(115, 23)
        Me.ButtonBin.TabIndex = 54
        Me.ButtonBin.Text = "bin"
        Me.ButtonBin.UseVisualStyleBackColor = False
        '
        'ButtonI
        '
        Me.ButtonI.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonI.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.ButtonI.Enabled = False
        Me.ButtonI.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.ButtonI.Location = New System.Drawing.Point(-1, 178)
        Me.ButtonI.Name = "ButtonI"
        Me.ButtonI.Size = New System.Drawing.Size(115, 23)
        Me.ButtonI.TabIndex = 53
        Me.ButtonI.Text = "i"
        Me.ButtonI.UseVisualStyleBackColor = False
        '
        'ButtonF
        '
        Me.ButtonF.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonF.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.ButtonF.Enabled = False
        Me.ButtonF.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.ButtonF.Location = New System.Drawing.Point(-1, 155)
        Me.ButtonF.Name = "ButtonF"
        Me.ButtonF.Size = New System.Drawing.Size(115, 23)
        Me.ButtonF.TabIndex = 52
        Me.ButtonF.Text = "F(Flag)"
        Me.ButtonF.UseVisualStyleBackColor = False
        '
        'ButtonM
        '
        Me.ButtonM.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonM.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.ButtonM.Enabled = False
        Me.ButtonM.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.ButtonM.Location = New System.Drawing.Point(-1, 132)
        Me.ButtonM.Name = "ButtonM"
        Me.ButtonM.Size = New System.Drawing.Size(115, 23)
        Me.ButtonM.TabIndex = 51
        Me.ButtonM.Text = "M(Merker)"
        Me.ButtonM.UseVisualStyleBackColor = False
        '
        'ButtonUp
        '
        Me.ButtonUp.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonUp.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.ButtonUp.Enabled = False
        Me.ButtonUp.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.ButtonUp.Location = New System.Drawing.Point(-1, 89)
        Me.ButtonUp.Name = "ButtonUp"
        Me.ButtonUp.Size = New System.Drawing.Size(115, 23)
        Me.ButtonUp.TabIndex = 50
        Me.ButtonUp.Text = "UP"
        Me.ButtonUp.UseVisualStyleBackColor = False
        '
        'ButtonMakro
        '
        Me.ButtonMakro.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonMakro.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.ButtonMakro.Enabled = False
        Me.ButtonMakro.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.ButtonMakro.Location = New System.Drawing.Point(-1, 66)
        Me.ButtonMakro.Name = "ButtonMakro"
        Me.ButtonMakro.Size = New System.Drawing.Size(115, 23)
        Me.ButtonMakro.TabIndex = 49
        Me.ButtonMakro.Text = "MAKRO"
        Me.ButtonMakro.UseVisualStyleBackColor = False
        '
        'ButtonPtp
        '
        Me.ButtonPtp.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonPtp.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.ButtonPtp.Enabled = False
        Me.ButtonPtp.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.ButtonPtp.Location = New System.Drawing.Point(-1, 0)
        Me.ButtonPtp.Name = "ButtonPtp"
        Me.ButtonPtp.Size = New System.Drawing.Size(115, 23)
        Me.ButtonPtp.TabIndex = 46
        Me.ButtonPtp.Text = "PTP"
        Me.ButtonPtp.UseVisualStyleBackColor = False
        '
        'ButtonLin
        '
        Me.ButtonLin.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonLin.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.ButtonLin.Enabled = False
        Me.ButtonLin.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.ButtonLin.Location = New System.Drawing.Point(-1, 23)
        Me.ButtonLin.Name = "ButtonLin"
        Me.ButtonLin.Size = New System.Drawing.Size(115, 23)
        Me.ButtonLin.TabIndex = 47
        Me.ButtonLin.Text = "LIN"
        Me.ButtonLin.UseVisualStyleBackColor = False
        '
        'ButtonKlin
        '
        Me.ButtonKlin.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonKlin.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.ButtonKlin.Enabled = False
        Me.ButtonKlin.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.ButtonKlin.Location = New System.Drawing.Point(-1, 46)
        Me.ButtonKlin.Name = "ButtonKlin"
        Me.ButtonKlin.Size = New System.Drawing.Size(115, 23)
        Me.ButtonKlin.TabIndex = 48
        Me.ButtonKlin.Text = "KLIN"
        Me.ButtonKlin.UseVisualStyleBackColor = False
        '
        'ButtonA
        '
        Me.ButtonA.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonA.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.ButtonA.Enabled = False
        Me.ButtonA.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.ButtonA.Location = New System.Drawing.Point(-1, 109)
        Me.ButtonA.Name = "ButtonA"
        Me.ButtonA.Size = New System.Drawing.Size(115, 23)
        Me.ButtonA.TabIndex = 69
        Me.ButtonA.Text = "A(Ausgang)"
        Me.ButtonA.UseVisualStyleBackColor = False
        '
        'ToolBoxDialog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(113, 545)
        Me.Controls.Add(Me.ButtonA)
        Me.Controls.Add(Me.ButtonMovMarke)
        Me.Controls.Add(Me.ButtonMovSprung)
        Me.Controls.Add(Me.ButtonMarke)
        Me.Controls.Add(Me.ButtonSprung)
        Me.Controls.Add(Me.ButtonSpsComment)
        Me.Controls.Add(Me.ButtonMovComment)
        Me.Controls.Add(Me.ButtonBinAna)
        Me.Controls.Add(Me.ButtonBsAf)
        Me.Controls.Add(Me.ButtonFbPsps)
        Me.Controls.Add(Me.ButtonWarteZeit)
        Me.Controls.Add(Me.ButtonWarteBis)
        Me.Controls.Add(Me.ButtonFbOnl)
        Me.Controls.Add(Me.ButtonTStop)
        Me.Controls.Add(Me.ButtonT)
        Me.Controls.Add(Me.ButtonBin)
        Me.Controls.Add(Me.ButtonI)
        Me.Controls.Add(Me.ButtonF)
        Me.Controls.Add(Me.ButtonM)
        Me.Controls.Add(Me.ButtonUp)
        Me.Controls.Add(Me.ButtonMakro)
        Me.Controls.Add(Me.ButtonPtp)
        Me.Controls.Add(Me.ButtonLin)
        Me.Controls.Add(Me.ButtonKlin)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ToolBoxDialog"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "VKRC"
        Me.TopMost = True
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ButtonMovMarke As System.Windows.Forms.Button
    Friend WithEvents ButtonMovSprung As System.Windows.Forms.Button
    Friend WithEvents ButtonMarke As System.Windows.Forms.Button
    Friend WithEvents ButtonSprung As System.Windows.Forms.Button
    Friend WithEvents ButtonSpsComment As System.Windows.Forms.Button
    Friend WithEvents ButtonMovComment As System.Windows.Forms.Button
    Friend WithEvents ButtonBinAna As System.Windows.Forms.Button
    Friend WithEvents ButtonBsAf As System.Windows.Forms.Button
    Friend WithEvents ButtonFbPsps As System.Windows.Forms.Button
    Friend WithEvents ButtonWarteZeit As System.Windows.Forms.Button
    Friend WithEvents ButtonWarteBis As System.Windows.Forms.Button
    Friend WithEvents ButtonFbOnl As System.Windows.Forms.Button
    Friend WithEvents ButtonTStop As System.Windows.Forms.Button
    Friend WithEvents ButtonT As System.Windows.Forms.Button
    Friend WithEvents ButtonBin As System.Windows.Forms.Button
    Friend WithEvents ButtonI As System.Windows.Forms.Button
    Friend WithEvents ButtonF As System.Windows.Forms.Button
    Friend WithEvents ButtonM As System.Windows.Forms.Button
    Friend WithEvents ButtonUp As System.Windows.Forms.Button
    Friend WithEvents ButtonMakro As System.Windows.Forms.Button
    Friend WithEvents ButtonPtp As System.Windows.Forms.Button
    Friend WithEvents ButtonLin As System.Windows.Forms.Button
    Friend WithEvents ButtonKlin As System.Windows.Forms.Button
    Friend WithEvents ButtonA As System.Windows.Forms.Button
End Class
