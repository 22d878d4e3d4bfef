''' <summary>
''' A tool box window whose buttons each add one kind of entry to the document open in the parent
''' MDI window. SetButtons alone decides, from a file type, which buttons are usable; nothing in
''' this class calls it, so the buttons keep whatever state the last caller set. Most click handlers
''' ask the parent stored by the constructor for the active editor, insert an SpsUnit row of one
''' fixed type, then hand focus back to the main window. The Ptp, Lin, Klin, MovMarke and MovSprung
''' buttons instead pass a MovUnit type to the parent's insertNewMov, and MovComment calls
''' insertNewComment on a FolgeTextBox. On closing, the dialog clears the parent's mToolBox field,
''' the only state it writes back to the parent.
''' </summary>
Public Class ToolBoxDialog
    ''' <summary>
    ''' Parent window given to the constructor; handlers and FormClosed dereference it without a
    ''' Nothing check, so it must be set before any button can be clicked.
    ''' </summary>
    Dim mMDIParent As MDIParent1

    ''' <summary>
    ''' The parent passed in must not be Nothing, since every later use of mMDIParent assumes a live
    ''' object.
    ''' </summary>
    Public Sub New(aMDIParent As MDIParent1)
        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()
        mMDIParent = aMDIParent
        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.

    End Sub
    ''' <summary>
    ''' Each branch assigns Enabled and ForeColor for all 24 buttons, so the result depends only on
    ''' aFileType and never on an earlier call; enabled buttons always get black text and disabled
    ''' ones gray. Example: fileTypeMov leaves 6 buttons enabled and 18 gray, while fileTypeSchritt
    ''' leaves 13 enabled and 11 gray.
    ''' </summary>
    Sub SetButtons(ByVal aFileType As FileTypes)
        ' Folge is the only type that enables all 24 buttons, and the only one that enables Up,
        ' FbPsps, FbOnl, BsAf and BinAna.
        If aFileType = FileTypes.fileTypeFolge Then
            ButtonMakro.ForeColor = Color.Black
            ButtonMakro.Enabled = True
            ButtonPtp.ForeColor = Color.Black
            ButtonPtp.Enabled = True
            ButtonLin.ForeColor = Color.Black
            ButtonLin.Enabled = True
            ButtonKlin.ForeColor = Color.Black
            ButtonKlin.Enabled = True
            ButtonFbPsps.ForeColor = Color.Black
            ButtonFbPsps.Enabled = True
            ButtonFbOnl.ForeColor = Color.Black
            ButtonFbOnl.Enabled = True
            ButtonBsAf.ForeColor = Color.Black
            ButtonBsAf.Enabled = True
            ButtonBinAna.ForeColor = Color.Black
            ButtonBinAna.Enabled = True
            ButtonMovComment.ForeColor = Color.Black
            ButtonMovComment.Enabled = True
            ButtonMovMarke.ForeColor = Color.Black
            ButtonMovMarke.Enabled = True
            ButtonMovSprung.ForeColor = Color.Black
            ButtonMovSprung.Enabled = True
            ButtonMarke.ForeColor = Color.Black
            ButtonMarke.Enabled = True
            ButtonSprung.ForeColor = Color.Black
            ButtonSprung.Enabled = True
            ButtonSpsComment.ForeColor = Color.Black
            ButtonSpsComment.Enabled = True
            ButtonWarteZeit.ForeColor = Color.Black
            ButtonWarteZeit.Enabled = True
            ButtonWarteBis.ForeColor = Color.Black
            ButtonWarteBis.Enabled = True
            ButtonTStop.ForeColor = Color.Black
            ButtonTStop.Enabled = True
            ButtonT.ForeColor = Color.Black
            ButtonT.Enabled = True
            ButtonBin.ForeColor = Color.Black
            ButtonBin.Enabled = True
            ButtonI.ForeColor = Color.Black
            ButtonI.Enabled = True
            ButtonF.ForeColor = Color.Black
            ButtonF.Enabled = True
            ButtonM.ForeColor = Color.Black
            ButtonM.Enabled = True
            ButtonA.ForeColor = Color.Black
            ButtonA.Enabled = True
            ButtonUp.ForeColor = Color.Black
            ButtonUp.Enabled = True
        ElseIf aFileType = FileTypes.fileTypeSchritt Then
            ' Schritt enables Makro plus the 12 buttons from Marke through A, and disables the 11
            ' others: Ptp, Lin, Klin, FbPsps, FbOnl, BsAf, BinAna, the three Mov buttons and Up.
            ButtonMakro.ForeColor = Color.Black
            ButtonMakro.Enabled = True
            ButtonPtp.ForeColor = Color.Gray
            ButtonPtp.Enabled = False
            ButtonLin.ForeColor = Color.Gray
            ButtonLin.Enabled = False
            ButtonKlin.ForeColor = Color.Gray
            ButtonKlin.Enabled = False
            ButtonFbPsps.ForeColor = Color.Gray
            ButtonFbPsps.Enabled = False
            ButtonFbOnl.ForeColor = Color.Gray
            ButtonFbOnl.Enabled = False
            ButtonBsAf.ForeColor = Color.Gray
            ButtonBsAf.Enabled = False
            ButtonBinAna.ForeColor = Color.Gray
            ButtonBinAna.Enabled = False
            ButtonMovComment.ForeColor = Color.Gray
            ButtonMovComment.Enabled = False
            ButtonMovMarke.ForeColor = Color.Gray
            ButtonMovMarke.Enabled = False
            ButtonMovSprung.ForeColor = Color.Gray
            ButtonMovSprung.Enabled = False
            ButtonMarke.ForeColor = Color.Black
            ButtonMarke.Enabled = True
            ButtonSprung.ForeColor = Color.Black
            ButtonSprung.Enabled = True
            ButtonSpsComment.ForeColor = Color.Black
            ButtonSpsComment.Enabled = True
            ButtonWarteZeit.ForeColor = Color.Black
            ButtonWarteZeit.Enabled = True
            ButtonWarteBis.ForeColor = Color.Black
            ButtonWarteBis.Enabled = True
            ButtonTStop.ForeColor = Color.Black
            ButtonTStop.Enabled = True
            ButtonT.ForeColor = Color.Black
            ButtonT.Enabled = True
            ButtonBin.ForeColor = Color.Black
            ButtonBin.Enabled = True
            ButtonI.ForeColor = Color.Black
            ButtonI.Enabled = True
            ButtonF.ForeColor = Color.Black
            ButtonF.Enabled = True
            ButtonM.ForeColor = Color.Black
            ButtonM.Enabled = True
            ButtonA.ForeColor = Color.Black
            ButtonA.Enabled = True
            ButtonUp.ForeColor = Color.Gray
            ButtonUp.Enabled = False
        ElseIf aFileType = FileTypes.fileTypeTrigger Then
            ' Trigger gets the same 13/11 split as Schritt; the block is written out again instead
            ' of shared, so editing one of these branches does not change the others.
            ButtonMakro.ForeColor = Color.Black
            ButtonMakro.Enabled = True
            ButtonPtp.ForeColor = Color.Gray
            ButtonPtp.Enabled = False
            ButtonLin.ForeColor = Color.Gray
            ButtonLin.Enabled = False
            ButtonKlin.ForeColor = Color.Gray
            ButtonKlin.Enabled = False
            ButtonFbPsps.ForeColor = Color.Gray
            ButtonFbPsps.Enabled = False
            ButtonFbOnl.ForeColor = Color.Gray
            ButtonFbOnl.Enabled = False
            ButtonBsAf.ForeColor = Color.Gray
            ButtonBsAf.Enabled = False
            ButtonBinAna.ForeColor = Color.Gray
            ButtonBinAna.Enabled = False
            ButtonMovComment.ForeColor = Color.Gray
            ButtonMovComment.Enabled = False
            ButtonMovMarke.ForeColor = Color.Gray
            ButtonMovMarke.Enabled = False
            ButtonMovSprung.ForeColor = Color.Gray
            ButtonMovSprung.Enabled = False
            ButtonMarke.ForeColor = Color.Black
            ButtonMarke.Enabled = True
            ButtonSprung.ForeColor = Color.Black
            ButtonSprung.Enabled = True
            ButtonSpsComment.ForeColor = Color.Black
            ButtonSpsComment.Enabled = True
            ButtonWarteZeit.ForeColor = Color.Black
            ButtonWarteZeit.Enabled = True
            ButtonWarteBis.ForeColor = Color.Black
            ButtonWarteBis.Enabled = True
            ButtonTStop.ForeColor = Color.Black
            ButtonTStop.Enabled = True
            ButtonT.ForeColor = Color.Black
            ButtonT.Enabled = True
            ButtonBin.ForeColor = Color.Black
            ButtonBin.Enabled = True
            ButtonI.ForeColor = Color.Black
            ButtonI.Enabled = True
            ButtonF.ForeColor = Color.Black
            ButtonF.Enabled = True
            ButtonM.ForeColor = Color.Black
            ButtonM.Enabled = True
            ButtonA.ForeColor = Color.Black
            ButtonA.Enabled = True
            ButtonUp.ForeColor = Color.Gray
            ButtonUp.Enabled = False

        ElseIf aFileType = FileTypes.fileTypeVkrcMakro Then
            ' VkrcMakro repeats the Schritt and Trigger layout exactly, Makro included.
            ButtonMakro.ForeColor = Color.Black
            ButtonMakro.Enabled = True
            ButtonPtp.ForeColor = Color.Gray
            ButtonPtp.Enabled = False
            ButtonLin.ForeColor = Color.Gray
            ButtonLin.Enabled = False
            ButtonKlin.ForeColor = Color.Gray
            ButtonKlin.Enabled = False
            ButtonFbPsps.ForeColor = Color.Gray
            ButtonFbPsps.Enabled = False
            ButtonFbOnl.ForeColor = Color.Gray
            ButtonFbOnl.Enabled = False
            ButtonBsAf.ForeColor = Color.Gray
            ButtonBsAf.Enabled = False
            ButtonBinAna.ForeColor = Color.Gray
            ButtonBinAna.Enabled = False
            ButtonMovComment.ForeColor = Color.Gray
            ButtonMovComment.Enabled = False
            ButtonMovMarke.ForeColor = Color.Gray
            ButtonMovMarke.Enabled = False
            ButtonMovSprung.ForeColor = Color.Gray
            ButtonMovSprung.Enabled = False
            ButtonMarke.ForeColor = Color.Black
            ButtonMarke.Enabled = True
            ButtonSprung.ForeColor = Color.Black
            ButtonSprung.Enabled = True
            ButtonSpsComment.ForeColor = Color.Black
            ButtonSpsComment.Enabled = True
            ButtonWarteZeit.ForeColor = Color.Black
            ButtonWarteZeit.Enabled = True
            ButtonWarteBis.ForeColor = Color.Black
            ButtonWarteBis.Enabled = True
            ButtonTStop.ForeColor = Color.Black
            ButtonTStop.Enabled = True
            ButtonT.ForeColor = Color.Black
            ButtonT.Enabled = True
            ButtonBin.ForeColor = Color.Black
            ButtonBin.Enabled = True
            ButtonI.ForeColor = Color.Black
            ButtonI.Enabled = True
            ButtonF.ForeColor = Color.Black
            ButtonF.Enabled = True
            ButtonM.ForeColor = Color.Black
            ButtonM.Enabled = True
            ButtonA.ForeColor = Color.Black
            ButtonA.Enabled = True
            ButtonUp.ForeColor = Color.Gray
            ButtonUp.Enabled = False
        ElseIf aFileType = FileTypes.fileTypeMov Then
            ButtonMakro.ForeColor = Color.Gray
            ButtonMakro.Enabled = False
            ButtonPtp.ForeColor = Color.Black
            ButtonPtp.Enabled = True
            ButtonLin.ForeColor = Color.Black
            ButtonLin.Enabled = True
            ButtonKlin.ForeColor = Color.Black
            ButtonKlin.Enabled = True
            ButtonFbPsps.ForeColor = Color.Gray
            ButtonFbPsps.Enabled = False
            ButtonFbOnl.ForeColor = Color.Gray
            ButtonFbOnl.Enabled = False
            ButtonBsAf.ForeColor = Color.Gray
            ButtonBsAf.Enabled = False
            ButtonBinAna.ForeColor = Color.Gray
            ButtonBinAna.Enabled = False
            ButtonMovComment.ForeColor = Color.Black
            ButtonMovComment.Enabled = True
            ButtonMovMarke.ForeColor = Color.Black
            ButtonMovMarke.Enabled = True
            ButtonMovSprung.ForeColor = Color.Black
            ButtonMovSprung.Enabled = True
            ButtonMarke.ForeColor = Color.Gray
            ButtonMarke.Enabled = False
            ButtonSprung.ForeColor = Color.Gray
            ButtonSprung.Enabled = False
            ButtonSpsComment.ForeColor = Color.Gray
            ButtonSpsComment.Enabled = False
            ButtonWarteZeit.ForeColor = Color.Gray
            ButtonWarteZeit.Enabled = False
            ButtonWarteBis.ForeColor = Color.Gray
            ButtonWarteBis.Enabled = False
            ButtonTStop.ForeColor = Color.Gray
            ButtonTStop.Enabled = False
            ButtonT.ForeColor = Color.Gray
            ButtonT.Enabled = False
            ButtonBin.ForeColor = Color.Gray
            ButtonBin.Enabled = False
            ButtonI.ForeColor = Color.Gray
            ButtonI.Enabled = False
            ButtonF.ForeColor = Color.Gray
            ButtonF.Enabled = False
            ButtonM.ForeColor = Color.Gray
            ButtonM.Enabled = False
            ButtonA.ForeColor = Color.Gray
            ButtonA.Enabled = False
            ButtonUp.ForeColor = Color.Gray
            ButtonUp.Enabled = False
        Else
            ' Any other FileTypes value disables and grays all 24 buttons, so none of them can be
            ' clicked.
            ButtonMakro.ForeColor = Color.Gray
            ButtonMakro.Enabled = False
            ButtonPtp.ForeColor = Color.Gray
            ButtonPtp.Enabled = False
            ButtonLin.ForeColor = Color.Gray
            ButtonLin.Enabled = False
            ButtonKlin.ForeColor = Color.Gray
            ButtonKlin.Enabled = False
            ButtonFbPsps.ForeColor = Color.Gray
            ButtonFbPsps.Enabled = False
            ButtonFbOnl.ForeColor = Color.Gray
            ButtonFbOnl.Enabled = False
            ButtonBsAf.ForeColor = Color.Gray
            ButtonBsAf.Enabled = False
            ButtonBinAna.ForeColor = Color.Gray
            ButtonBinAna.Enabled = False
            ButtonMovComment.ForeColor = Color.Gray
            ButtonMovComment.Enabled = False
            ButtonMovMarke.ForeColor = Color.Gray
            ButtonMovMarke.Enabled = False
            ButtonMovSprung.ForeColor = Color.Gray
            ButtonMovSprung.Enabled = False
            ButtonMarke.ForeColor = Color.Gray
            ButtonMarke.Enabled = False
            ButtonSprung.ForeColor = Color.Gray
            ButtonSprung.Enabled = False
            ButtonSpsComment.ForeColor = Color.Gray
            ButtonSpsComment.Enabled = False
            ButtonWarteZeit.ForeColor = Color.Gray
            ButtonWarteZeit.Enabled = False
            ButtonWarteBis.ForeColor = Color.Gray
            ButtonWarteBis.Enabled = False
            ButtonTStop.ForeColor = Color.Gray
            ButtonTStop.Enabled = False
            ButtonT.ForeColor = Color.Gray
            ButtonT.Enabled = False
            ButtonBin.ForeColor = Color.Gray
            ButtonBin.Enabled = False
            ButtonI.ForeColor = Color.Gray
            ButtonI.Enabled = False
            ButtonF.ForeColor = Color.Gray
            ButtonF.Enabled = False
            ButtonM.ForeColor = Color.Gray
            ButtonM.Enabled = False
            ButtonA.ForeColor = Color.Gray
            ButtonA.Enabled = False
            ButtonUp.ForeColor = Color.Gray
            ButtonUp.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' Shared pattern of the insertSpsRow handlers: get the active editor from the parent, stop if
    ''' there is none, otherwise insert a row of one fixed SpsUnit type and give focus to the main
    ''' window, which the click had moved to this dialog. Here the type is labelType.
    ''' </summary>
    Private Sub ButtonMarke_Click(sender As Object, e As System.EventArgs) Handles ButtonMarke.Click


        Dim aEditorbase As EditorBase
        aEditorbase = mMDIParent.getActiveEditorBase()

        ' With no active editor the click does nothing: no row is inserted and focus stays on the
        ' dialog.
        If aEditorbase IsNot Nothing Then
            aEditorbase.insertSpsRow(SpsUnit.SpsTypes.labelType)
            Globals.mMDIParent.Focus()
        End If

    End Sub

   
    ''' <summary>
    ''' Movement entries go through the parent's insertNewMov rather than an editor, with no Nothing
    ''' check here, so any handling of a missing document is left to insertNewMov. This handler and
    ''' Klin reach the parent through Globals.mMDIParent, whereas Ptp, MovMarke and MovSprung use
    ''' the stored mMDIParent.
    ''' </summary>
    Private Sub ButtonLin_Click(sender As Object, e As System.EventArgs) Handles ButtonLin.Click
        Globals.mMDIParent.insertNewMov(MovUnit.movTypes.Lin)
    End Sub

    ''' <summary>
    ''' Same path as ButtonLin_Click, with the Klin movement type.
    ''' </summary>
    Private Sub ButtonKlin_Click(sender As Object, e As System.EventArgs) Handles ButtonKlin.Click
        Globals.mMDIParent.insertNewMov(MovUnit.movTypes.Klin)
    End Sub

    ''' <summary>
    ''' Inserts an OutType row; apart from the type it follows the lookup, check and focus steps of
    ''' ButtonMarke_Click.
    ''' </summary>
    Private Sub ButtonA_Click(sender As Object, e As System.EventArgs) Handles ButtonA.Click

        Dim aEditorbase As EditorBase
        aEditorbase = mMDIParent.getActiveEditorBase()

        If aEditorbase IsNot Nothing Then
            aEditorbase.insertSpsRow(SpsUnit.SpsTypes.OutType)
            Globals.mMDIParent.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Inserts a makroType row into the active editor.
    ''' </summary>
    Private Sub ButtonMakro_Click(sender As Object, e As System.EventArgs) Handles ButtonMakro.Click

        Dim aEditorbase As EditorBase
        aEditorbase = mMDIParent.getActiveEditorBase()

        If aEditorbase IsNot Nothing Then
            aEditorbase.insertSpsRow(SpsUnit.SpsTypes.makroType)
            Globals.mMDIParent.Focus()
        End If

    End Sub

    ''' <summary>
    ''' Inserts an upType row; SetButtons enables this button only in its Folge branch.
    ''' </summary>
    Private Sub ButtonUp_Click(sender As Object, e As System.EventArgs) Handles ButtonUp.Click

        Dim aEditorbase As EditorBase
        aEditorbase = mMDIParent.getActiveEditorBase()

        If aEditorbase IsNot Nothing Then
            aEditorbase.insertSpsRow(SpsUnit.SpsTypes.upType)
            Globals.mMDIParent.Focus()
        End If

    End Sub

    ''' <summary>
    ''' ButtonM maps to merkerType.
    ''' </summary>
    Private Sub ButtonM_Click(sender As Object, e As System.EventArgs) Handles ButtonM.Click

        Dim aEditorbase As EditorBase
        aEditorbase = mMDIParent.getActiveEditorBase()

        If aEditorbase IsNot Nothing Then
            aEditorbase.insertSpsRow(SpsUnit.SpsTypes.merkerType)
            Globals.mMDIParent.Focus()
        End If

    End Sub

    ''' <summary>
    ''' ButtonF maps to flagType.
    ''' </summary>
    Private Sub ButtonF_Click(sender As Object, e As System.EventArgs) Handles ButtonF.Click

        Dim aEditorbase As EditorBase
        aEditorbase = mMDIParent.getActiveEditorBase()

        If aEditorbase IsNot Nothing Then
            aEditorbase.insertSpsRow(SpsUnit.SpsTypes.flagType)
            Globals.mMDIParent.Focus()
        End If

    End Sub

    ''' <summary>
    ''' ButtonI maps to counterType.
    ''' </summary>
    Private Sub ButtonI_Click(sender As Object, e As System.EventArgs) Handles ButtonI.Click

        Dim aEditorbase As EditorBase
        aEditorbase = mMDIParent.getActiveEditorBase()

        If aEditorbase IsNot Nothing Then
            aEditorbase.insertSpsRow(SpsUnit.SpsTypes.counterType)
            Globals.mMDIParent.Focus()
        End If

    End Sub

    ''' <summary>
    ''' ButtonBin maps to binType.
    ''' </summary>
    Private Sub ButtonBin_Click(sender As Object, e As System.EventArgs) Handles ButtonBin.Click

        Dim aEditorbase As EditorBase
        aEditorbase = mMDIParent.getActiveEditorBase()

        If aEditorbase IsNot Nothing Then
            aEditorbase.insertSpsRow(SpsUnit.SpsTypes.binType)
            Globals.mMDIParent.Focus()
        End If

    End Sub

    ''' <summary>
    ''' ButtonT maps to timerType.
    ''' </summary>
    Private Sub ButtonT_Click(sender As Object, e As System.EventArgs) Handles ButtonT.Click

        Dim aEditorbase As EditorBase
        aEditorbase = mMDIParent.getActiveEditorBase()

        If aEditorbase IsNot Nothing Then
            aEditorbase.insertSpsRow(SpsUnit.SpsTypes.timerType)
            Globals.mMDIParent.Focus()
        End If
    End Sub

    ''' <summary>
    ''' ButtonTStop maps to tStopType.
    ''' </summary>
    Private Sub ButtonTStop_Click(sender As Object, e As System.EventArgs) Handles ButtonTStop.Click

        Dim aEditorbase As EditorBase
        aEditorbase = mMDIParent.getActiveEditorBase()

        If aEditorbase IsNot Nothing Then
            aEditorbase.insertSpsRow(SpsUnit.SpsTypes.tStopType)
            Globals.mMDIParent.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Unlike the handlers above, this one finds its target with getActiveFolgeTextBox instead of
    ''' getActiveEditorBase; the result is still held as EditorBase and gets the same Nothing check.
    ''' FbPsps, BsAf, BinAna and MovComment use the same lookup. From here on, focus goes to the
    ''' stored mMDIParent rather than Globals.mMDIParent.
    ''' </summary>
    Private Sub ButtonFbOnl_Click(sender As Object, e As System.EventArgs) Handles ButtonFbOnl.Click

        Dim aEditorbase As EditorBase
        aEditorbase = mMDIParent.getActiveFolgeTextBox()

        If aEditorbase IsNot Nothing Then
            aEditorbase.insertSpsRow(SpsUnit.SpsTypes.fbOnlType)
            mMDIParent.Focus()
        End If

    End Sub

    ''' <summary>
    ''' Inserts a warteBisType row into the active editor.
    ''' </summary>
    Private Sub ButtonWarteBis_Click(sender As Object, e As System.EventArgs) Handles ButtonWarteBis.Click

        Dim aEditorbase As EditorBase
        aEditorbase = mMDIParent.getActiveEditorBase()

        If aEditorbase IsNot Nothing Then
            aEditorbase.insertSpsRow(SpsUnit.SpsTypes.warteBisType)
            mMDIParent.Focus()
        End If

    End Sub

    ''' <summary>
    ''' Inserts a warteZeitType row into the active editor.
    ''' </summary>
    Private Sub ButtonWarteZeit_Click(sender As Object, e As System.EventArgs) Handles ButtonWarteZeit.Click

        Dim aEditorbase As EditorBase
        aEditorbase = mMDIParent.getActiveEditorBase()

        If aEditorbase IsNot Nothing Then
            aEditorbase.insertSpsRow(SpsUnit.SpsTypes.warteZeitType)
            mMDIParent.Focus()
        End If

    End Sub

    ''' <summary>
    ''' The FbPsps button inserts fbSpsType; the names differ, so search by the enum name when
    ''' tracing this row type.
    ''' </summary>
    Private Sub ButtonFbPsps_Click(sender As Object, e As System.EventArgs) Handles ButtonFbPsps.Click

        Dim aEditorbase As EditorBase
        aEditorbase = mMDIParent.getActiveFolgeTextBox()

        If aEditorbase IsNot Nothing Then
            aEditorbase.insertSpsRow(SpsUnit.SpsTypes.fbSpsType)
            mMDIParent.Focus()
        End If


    End Sub

    ''' <summary>
    ''' The BsAf button inserts bsType through the active Folge editor.
    ''' </summary>
    Private Sub ButtonBsAf_Click(sender As Object, e As System.EventArgs) Handles ButtonBsAf.Click

        Dim aEditorbase As EditorBase
        aEditorbase = mMDIParent.getActiveFolgeTextBox()

        If aEditorbase IsNot Nothing Then
            aEditorbase.insertSpsRow(SpsUnit.SpsTypes.bsType)
            mMDIParent.Focus()
        End If
    End Sub

    ''' <summary>
    ''' The BinAna button inserts bsanaType through the active Folge editor.
    ''' </summary>
    Private Sub ButtonBinAna_Click(sender As Object, e As System.EventArgs) Handles ButtonBinAna.Click

        Dim aEditorbase As EditorBase
        aEditorbase = mMDIParent.getActiveFolgeTextBox()

        If aEditorbase IsNot Nothing Then
            aEditorbase.insertSpsRow(SpsUnit.SpsTypes.bsanaType)
            mMDIParent.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Does not use insertSpsRow. After the Nothing check it also requires the editor to be a
    ''' FolgeTextBox, and only then converts it and calls insertNewComment, so any other EditorBase
    ''' subtype makes the click a no-op. The plain assignment to a FolgeTextBox variable is a
    ''' narrowing conversion; the TypeOf test is what keeps it from throwing InvalidCastException at
    ''' run time.
    ''' </summary>
    Private Sub ButtonMovComment_Click(sender As Object, e As System.EventArgs) Handles ButtonMovComment.Click

        Dim aEditorbase As EditorBase
        aEditorbase = mMDIParent.getActiveFolgeTextBox()



        If aEditorbase IsNot Nothing Then
            If TypeOf aEditorbase Is FolgeTextBox Then
                Dim aFolgeTextBox As FolgeTextBox
                aFolgeTextBox = aEditorbase
                aFolgeTextBox.insertNewComment()
                mMDIParent.Focus()
            End If
        End If


    End Sub

    ''' <summary>
    ''' Inserts a commentType row through insertSpsRow on the active editor, a separate path from
    ''' ButtonMovComment_Click, which calls insertNewComment.
    ''' </summary>
    Private Sub ButtonSpsComment_Click(sender As Object, e As System.EventArgs) Handles ButtonSpsComment.Click

        Dim aEditorbase As EditorBase
        aEditorbase = mMDIParent.getActiveEditorBase()

        If aEditorbase IsNot Nothing Then
            aEditorbase.insertSpsRow(SpsUnit.SpsTypes.commentType)
            mMDIParent.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Inserts a gotoType row; its movement counterpart is ButtonMovSprung_Click.
    ''' </summary>
    Private Sub ButtonSprung_Click(sender As Object, e As System.EventArgs) Handles ButtonSprung.Click

        Dim aEditorbase As EditorBase
        aEditorbase = mMDIParent.getActiveEditorBase()

        If aEditorbase IsNot Nothing Then
            aEditorbase.insertSpsRow(SpsUnit.SpsTypes.gotoType)
            mMDIParent.Focus()
        End If

    End Sub

    ''' <summary>
    ''' Inserts MovUnit.movTypes.Label through insertNewMov, whereas ButtonMarke_Click inserts an
    ''' SpsUnit labelType row.
    ''' </summary>
    Private Sub ButtonMovMarke_Click(sender As Object, e As System.EventArgs) Handles ButtonMovMarke.Click


        mMDIParent.insertNewMov(MovUnit.movTypes.Label)

    End Sub

    ''' <summary>
    ''' Inserts MovUnit.movTypes.Sprung through insertNewMov, whereas ButtonSprung_Click inserts an
    ''' SpsUnit gotoType row.
    ''' </summary>
    Private Sub ButtonMovSprung_Click(sender As Object, e As System.EventArgs) Handles ButtonMovSprung.Click

        mMDIParent.insertNewMov(MovUnit.movTypes.Sprung)

    End Sub

    ''' <summary>
    ''' Inserts a Ptp movement through the stored parent.
    ''' </summary>
    Private Sub ButtonPtp_Click(sender As Object, e As System.EventArgs) Handles ButtonPtp.Click
        mMDIParent.insertNewMov(MovUnit.movTypes.Ptp)
    End Sub


    ''' <summary>
    ''' Clears the parent's reference to this dialog once it has closed, so the parent no longer
    ''' holds a closed form in mToolBox.
    ''' </summary>
    Private Sub ToolBoxDialog_FormClosed(sender As Object, e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        mMDIParent.mToolBox = Nothing

    End Sub
End Class
