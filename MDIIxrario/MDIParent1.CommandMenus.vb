' Menu and toolbar handlers of the MDI parent form that send each command to the active child
' window or its editor. The SPS and movement commands look up the active editor through the
' getActive… helpers and, when one of the right kind is found, insert a row or movement unit of
' the chosen type. Printing and print preview share the fields mPrintingTextBox, mPrintingText,
' mPages, mPage, bj and minitPrint, so the setup in Print or PrintPreview must run before the
' PrintDocument1 BeginPrint, PrintPage and EndPrint events. Further routines restore child windows
' from a saved settings string, route undo and redo, and enable, disable, show or hide groups of
' menu items.
Imports System.IO
Imports System.Management
Imports ICSharpCode.SharpZipLib.Zip
Imports System.Runtime.InteropServices
Imports System.ComponentModel
Imports System.Drawing.Printing

Partial Public Class MDIParent1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Uses getActiveFolgeTextBox rather than getActiveEditorBase, so this command only acts when
    ''' that lookup finds an editor of the FolgeTextBox kind; otherwise the click does nothing.
    ''' </summary>
    Private Sub UPToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UPToolStripMenuItem.Click
        Dim e1 As FolgeTextBox = getActiveFolgeTextBox()
        If e1 IsNot Nothing Then
            e1.insertSpsRow(SpsUnit.SpsTypes.upType)
        End If

    End Sub

    ''' <summary>
    ''' Works with any EditorBase, unlike the handlers that ask for a FolgeTextBox; when no editor
    ''' is active the click has no effect.
    ''' </summary>
    Private Sub MAKROSchleifeToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MAKROSchleifeToolStripMenuItem.Click
        Dim e1 As EditorBase = getActiveEditorBase()
        If e1 IsNot Nothing Then e1.insertSpsRow(SpsUnit.SpsTypes.repeatMakroType)

    End Sub

    Private Sub UPSchleifeToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UPSchleifeToolStripMenuItem.Click
        Dim e1 As FolgeTextBox = getActiveFolgeTextBox()
        If e1 IsNot Nothing Then e1.insertSpsRow(SpsUnit.SpsTypes.repeatUpType)

    End Sub

    Private Sub AToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AToolStripMenuItem.Click
        Dim e1 As EditorBase = getActiveEditorBase()
        If e1 IsNot Nothing Then e1.insertSpsRow(SpsUnit.SpsTypes.OutType)

    End Sub

    Private Sub FToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FToolStripMenuItem.Click
        Dim e1 As EditorBase = getActiveEditorBase()
        If e1 IsNot Nothing Then
            e1.insertSpsRow(SpsUnit.SpsTypes.flagType)

        End If

    End Sub

    Private Sub TToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TToolStripMenuItem.Click
        Dim e1 As EditorBase = getActiveEditorBase()
        If e1 IsNot Nothing Then e1.insertSpsRow(SpsUnit.SpsTypes.timerType)

    End Sub

    Private Sub TSTOPToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSTOPToolStripMenuItem.Click
        Dim e1 As EditorBase = getActiveEditorBase()
        If e1 IsNot Nothing Then e1.insertSpsRow(SpsUnit.SpsTypes.tStopType)

    End Sub

    Private Sub WarteBisToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles WarteBisToolStripMenuItem.Click
        Dim e1 As EditorBase = getActiveEditorBase()
        If e1 IsNot Nothing Then e1.insertSpsRow(SpsUnit.SpsTypes.warteBisType)

    End Sub

    Private Sub USERToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles USERToolStripMenuItem.Click
        Dim e1 As FolgeTextBox = getActiveFolgeTextBox()
        If e1 IsNot Nothing Then e1.insertSpsRow(SpsUnit.SpsTypes.userType)
    End Sub

    Private Sub UserRToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UserRToolStripMenuItem.Click
        Dim e1 As EditorBase = getActiveEditorBase()
        If e1 IsNot Nothing Then e1.insertSpsRow(SpsUnit.SpsTypes.userr)

    End Sub

    Private Sub UserSToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UserSToolStripMenuItem.Click
        Dim e1 As EditorBase = getActiveEditorBase()
        If e1 IsNot Nothing Then e1.insertSpsRow(SpsUnit.SpsTypes.users)

    End Sub

    Private Sub SPSKommentarToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SPSKommentarToolStripMenuItem.Click
        Dim e1 As EditorBase = getActiveEditorBase()
        If e1 IsNot Nothing Then e1.insertSpsRow(SpsUnit.SpsTypes.commentType)

    End Sub

    Private Sub SprungToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SpsSprungToolStripMenuItem.Click
        Dim e1 As EditorBase = getActiveEditorBase()
        If e1 IsNot Nothing Then e1.insertSpsRow(SpsUnit.SpsTypes.gotoType)

    End Sub

    Private Sub MarkeToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SpsMarkeToolStripMenuItem.Click
        Dim e1 As EditorBase = getActiveEditorBase()
        If e1 IsNot Nothing Then e1.insertSpsRow(SpsUnit.SpsTypes.labelType)

    End Sub

    ''' <summary>
    ''' After inserting the row, keyboard focus is handed back to the parent form, as in the two
    ''' step handlers below.
    ''' </summary>
    Private Sub MToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MToolStripMenuItem.Click
        Dim e1 As EditorBase = getActiveEditorBase()
        If e1 IsNot Nothing Then
            e1.insertSpsRow(SpsUnit.SpsTypes.merkerType)
            Me.Focus()
        End If

    End Sub

    Private Sub WeiterschaltbedingungToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles WeiterschaltbedingungToolStripMenuItem.Click
        Dim e1 As EditorBase = getActiveEditorBase()
        If e1 IsNot Nothing Then
            e1.insertSpsRow(SpsUnit.SpsTypes.schrittist)
            Me.Focus()
        End If

    End Sub

    Private Sub SchrittToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SchrittToolStripMenuItem.Click
        Dim e1 As EditorBase = getActiveEditorBase()
        If e1 IsNot Nothing Then
            e1.insertSpsRow(SpsUnit.SpsTypes.schritt)
            Me.Focus()
        End If

    End Sub

    ''' <summary>
    ''' Allowed only when the editor's file name contains "makrosps", compared in lower case; for
    ''' example "Makrosps12.src" passes and "Folge3.src" gets a message and no row.
    ''' </summary>
    Private Sub PositionsFlagToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PositionsFlagToolStripMenuItem.Click
        Dim e1 As EditorBase = getActiveEditorBase()
        If e1 IsNot Nothing Then
            If e1.mFilename.ToLower.Contains("makrosps") = False Then
                MsgBox("Das Kommando ist nur in makrosps erlaubt")
                Exit Sub
            End If
            e1.insertSpsRow(SpsUnit.SpsTypes.posFlagType)

        End If

    End Sub

    Private Sub FBONLToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FBONLToolStripMenuItem.Click
        Dim e1 As FolgeTextBox = getActiveFolgeTextBox()
        If e1 IsNot Nothing Then e1.insertSpsRow(SpsUnit.SpsTypes.fbOnlType)

    End Sub

    Private Sub IToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IToolStripMenuItem.Click
        Dim e1 As EditorBase = getActiveEditorBase()
        If e1 IsNot Nothing Then e1.insertSpsRow(SpsUnit.SpsTypes.counterType)

    End Sub

    Private Sub ZangeToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ZangeToolStripMenuItem.Click
        Dim e1 As EditorBase = getActiveEditorBase()
        If e1 IsNot Nothing Then e1.insertSpsRow(SpsUnit.SpsTypes.zangeType)

    End Sub

    Private Sub ServozangeToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ServozangeToolStripMenuItem.Click
        Dim e1 As EditorBase = getActiveEditorBase()
        If e1 IsNot Nothing Then e1.insertSpsRow(SpsUnit.SpsTypes.servozange)

    End Sub

    Private Sub VergleichToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles VergleichToolStripMenuItem.Click
        Dim e1 As EditorBase = getActiveEditorBase()
        If e1 IsNot Nothing Then e1.insertSpsRow(SpsUnit.SpsTypes.vergleichType)

    End Sub

    Private Sub PulsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PulsToolStripMenuItem.Click
        Dim e1 As EditorBase = getActiveEditorBase()
        If e1 IsNot Nothing Then e1.insertSpsRow(SpsUnit.SpsTypes.pulsType)

    End Sub

    Private Sub WarteOnlToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles WarteOnlToolStripMenuItem.Click
        Dim e1 As FolgeTextBox = getActiveFolgeTextBox()
        If e1 IsNot Nothing Then e1.insertSpsRow(SpsUnit.SpsTypes.warteOnlType)

    End Sub

    Private Sub VerriegelungToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles VerriegelungToolStripMenuItem.Click
        Dim e1 As EditorBase = getActiveEditorBase()
        If e1 IsNot Nothing Then e1.insertSpsRow(SpsUnit.SpsTypes.verriegelungeinType)

    End Sub

    Private Sub AnaKonstToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AnaKonstToolStripMenuItem.Click
        Dim e1 As EditorBase = getActiveEditorBase()
        If e1 IsNot Nothing Then e1.insertSpsRow(SpsUnit.SpsTypes.anaKonstType)

    End Sub

    Private Sub AnaVpropDelayToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AnaVpropDelayToolStripMenuItem.Click
        Dim e1 As EditorBase = getActiveEditorBase()
        If e1 IsNot Nothing Then e1.insertSpsRow(SpsUnit.SpsTypes.anaVpropDelayType)

    End Sub

    Private Sub AnaVpropToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AnaVpropToolStripMenuItem.Click
        Dim e1 As EditorBase = getActiveEditorBase()
        If e1 IsNot Nothing Then e1.insertSpsRow(SpsUnit.SpsTypes.anaVpropType)

    End Sub

    Private Sub AnaToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AnaToolStripMenuItem.Click
        Dim e1 As EditorBase = getActiveEditorBase()
        If e1 IsNot Nothing Then e1.insertSpsRow(SpsUnit.SpsTypes.anaKstpType)

    End Sub

    Private Sub PendelnToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PendelnToolStripMenuItem.Click
        Dim e1 As FolgeTextBox = getActiveFolgeTextBox()
        If e1 IsNot Nothing Then e1.insertSpsRow(SpsUnit.SpsTypes.pendelnType)

    End Sub

    Private Sub BSAFToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BSAFToolStripMenuItem.Click
        Dim e1 As FolgeTextBox = getActiveFolgeTextBox()
        If e1 IsNot Nothing Then e1.insertSpsRow(SpsUnit.SpsTypes.bsType)

    End Sub

    Private Sub BSBinanaToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BSBinanaToolStripMenuItem.Click
        Dim e1 As FolgeTextBox = getActiveFolgeTextBox()
        If e1 IsNot Nothing Then e1.insertSpsRow(SpsUnit.SpsTypes.bsanaType)

    End Sub

    Private Sub VerriegelungAUSToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles VerriegelungAUSToolStripMenuItem.Click
        Dim e1 As EditorBase = getActiveEditorBase()
        If e1 IsNot Nothing Then e1.insertSpsRow(SpsUnit.SpsTypes.verriegelungausType)

    End Sub

    Private Sub FBPSPSToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FBPSPSToolStripMenuItem.Click
        Dim e1 As FolgeTextBox = getActiveFolgeTextBox()
        If e1 IsNot Nothing Then e1.insertSpsRow(SpsUnit.SpsTypes.fbSpsType)

    End Sub

    Private Sub BinToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BinToolStripMenuItem.Click
        Dim e1 As EditorBase = getActiveEditorBase()
        If e1 IsNot Nothing Then e1.insertSpsRow(SpsUnit.SpsTypes.binType)

    End Sub

    Private Sub WarteZeitToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles WarteZeitToolStripMenuItem.Click
        Dim e1 As EditorBase = getActiveEditorBase()
        If e1 IsNot Nothing Then e1.insertSpsRow(SpsUnit.SpsTypes.warteZeitType)

    End Sub

    Private Sub IBusAlternativToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IBusAlternativToolStripMenuItem.Click
        Dim e1 As EditorBase = getActiveEditorBase()
        If e1 IsNot Nothing Then e1.insertSpsRow(SpsUnit.SpsTypes.iBusAlternativ)

    End Sub

    Private Sub LINToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LINToolStripMenuItem.Click
        insertNewMov(MovUnit.movTypes.Lin)

    End Sub

    Private Sub CIRCToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CIRCToolStripMenuItem.Click
        insertNewMov(MovUnit.movTypes.Circ)

    End Sub

    Private Sub KLINToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles KLINToolStripMenuItem.Click
        insertNewMov(MovUnit.movTypes.Klin)

    End Sub

    Private Sub KCIRCToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles KCIRCToolStripMenuItem.Click
        insertNewMov(MovUnit.movTypes.Kcirc)

    End Sub

    Private Sub SUCHLAUFToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SUCHLAUFToolStripMenuItem.Click
        insertNewMov(MovUnit.movTypes.LinSuchen)

    End Sub

    Private Sub SuchenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SuchenToolStripMenuItem.Click
        Dim e1 As MainFormExt = ActiveMdiChild
        If e1 IsNot Nothing Then e1.Suchen()
    End Sub

    Private Sub MovMarkeToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MovMarkeToolStripMenuItem.Click
        insertNewMov(MovUnit.movTypes.Label)

    End Sub

    Private Sub MovSprungToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MovSprungToolStripMenuItem.Click
        insertNewMov(MovUnit.movTypes.Sprung)

    End Sub

    ''' <summary>
    ''' Inserts a movement unit of the Krc type set, but only when the lookup finds an active
    ''' FolgeTextBoxKrc.
    ''' </summary>
    Public Sub insertKrcUnit(ByVal aMovType As MovUnitKrc.movTypes)
        Dim e1 As FolgeTextBoxKrc = getActiveKrcTextBox()
        If e1 IsNot Nothing Then e1.insertNewMov(aMovType)

    End Sub

    ''' <summary>
    ''' Records the command as the active child's last movement command and sets its last SPS
    ''' command to -1, even when no suitable editor turns out to be active. It then sends the insert
    ''' to the editor.
    ''' </summary>
    Public Sub insertNewMov(ByVal aMovType As MovUnit.movTypes)
        Dim e1 As EditorBase = getActiveFolgeTextBox()
        Dim main As MainFormExt = ActiveMdiChild
        If main IsNot Nothing Then
            main.mLastVkrcMovCommand = aMovType
            main.mLastVkrcSpsCommand = -1
        End If
        ' The FolgeTextBox8 check comes first, so an editor that would also pass the FolgeTextBox
        ' test still gets the FolgeTextBox8 call. Any other editor type falls through both checks
        ' and nothing is inserted.
        If TypeOf e1 Is FolgeTextBox8 Then
            CType(e1, FolgeTextBox8).insertNewMov(aMovType)
            Me.Focus()
            Return
        End If
        If TypeOf e1 Is FolgeTextBox Then
            CType(e1, FolgeTextBox).insertNewMov(aMovType)
            Me.Focus()
            Return
        End If

    End Sub

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Dim aTextbox As EditorBase = getActiveEditorBase()
    End Sub

    Private Sub SearchButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtSearch.Click
        ' Assigning ActiveMdiChild to a MainFormExt variable casts it, so the active child must be
        ' a MainFormExt; with no child it is Nothing and the search is skipped.
        Dim e1 As MainFormExt = ActiveMdiChild
        If e1 IsNot Nothing Then e1.Suchen()
    End Sub

    Private Sub SchliessenButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtSchliessen.Click
        Schliessen()
    End Sub

    ''' <summary>
    ''' Returns the first child whose caption equals MyLocals.StrKeinArchiv, or Nothing. The typed
    ''' loop variable casts each MDI child to MainFormExt, so every child is expected to be one.
    ''' </summary>
    Private Function findStrKeinArchivWindow() As MainFormExt
        Dim child As MainFormExt = Nothing
        For Each child In MdiChildren
            If child.Text = MyLocals.StrKeinArchiv Then Return child
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Rebuilds one child window from a comma-separated settings string. Field 0 is a directory,
    ''' with empty meaning a window without an archive. Fields 1 to 3 go to the constructor, field 4
    ''' is the window state, 5 and 6 the location, 7 and 8 the size, and 9 and 10 the splitter
    ''' distances. The whole array is also passed to addTabsOfSettings.
    ''' </summary>
    Private Sub openChildren(ByVal aSettingString As String)
        If readBlock() = False Then Return
        If aSettingString.Length = 0 Then Return
        Dim e1 As MainFormExt = Nothing
        Dim location As New System.Drawing.Point(0, 0)
        Dim size As New System.Drawing.Size(0, 0)
        Dim i1 As Integer = 0
        Dim i2 As Integer = 0
        ' Example: "C:\p,a,b,c,maximized,10,20,800,600,150,300" gives location (10,20), size
        ' 800x600, SplitContainer1 at 150 and SplitContainer2 at 300.
        Dim strings() As String = aSettingString.Split(",")

        ' Fewer than 11 fields cannot fill positions 0 to 10, so the window is not opened.
        If strings.Length < 11 Then
            MsgBox("Zu wenig Fenstereinstellungen")
            Return
        End If
        ' A named directory that no longer exists makes the routine return quietly, with no
        ' message.
        If strings(0) <> "" AndAlso Directory.Exists(strings(0)) = False Then Return

        ' The conversions run in order, and on the first bad value the rest keep their zero
        ' defaults; opening continues after the message. For example, with "abc" in field 7 the
        ' location is kept but size and both splitter values stay 0.
        Try
            location.X = CInt(strings(5))
            location.Y = CInt(strings(6))
            size.Width = CInt(strings(7))
            size.Height = CInt(strings(8))
            i1 = CInt(strings(9))
            i2 = CInt(strings(10))
        Catch ex As Exception
            MsgBox("Ungültige Fenstereinstellugen: " & ex.Message)
        End Try

        ' In a single-line If, everything after Then belongs to the condition, so the search and
        ' the jump only happen for an empty directory. An existing no-archive window is then
        ' reused, and no second one is created.
        If strings(0) = "" Then e1 = findStrKeinArchivWindow() : If e1 IsNot Nothing Then GoTo uebergehen


        ' If the constructor throws, the routine returns without a message and no window appears.
        Try
            e1 = New MainFormExt(mSettings.mFont, strings(0), strings(1), strings(2), strings(3))
            e1.MdiParent = Me
        Catch ex As Exception
            Return
        End Try

        If strings(4) = "maximized" Then
            e1.WindowState = FormWindowState.Maximized
        ElseIf strings(4) = "minimized" Then
            e1.WindowState = FormWindowState.Minimized
        Else
            e1.WindowState = FormWindowState.Normal
        End If
        ' Errors from the tabs, size or splitter settings, such as a distance the SplitContainer
        ' rejects, are ignored, and the window is still shown.
        Try
            e1.addTabsOfSettings(strings)
            e1.Size = size
            e1.SplitContainer2.SplitterDistance = i2
            e1.SplitContainer1.SplitterDistance = i1
        Catch ex As Exception
        End Try
        ' Location is set after Show, so the position picked when the form first appears does not
        ' replace the saved one.
        e1.Show()
        e1.Location = location
uebergehen:
    End Sub

    Private Sub AboutToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AboutToolStripMenuItem.Click
        Dim lAboutBox As New AboutBox1
        ' Any error while showing the about box is swallowed.
        Try
            AboutBox1.Show(Me)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub ContentsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ContentsToolStripMenuItem.Click
        Dim helpForm As New KurzAnleitung
        helpForm.Show()
    End Sub

    Private Sub PrintToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PrintToolStripMenuItem.Click
        Print()

    End Sub

    Private Sub PrintPreviewToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PrintPreviewToolStripMenuItem.Click
        PrintPreview()
    End Sub

    Private Sub HelpToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtHelp.Click
        Dim helpForm As New KurzAnleitung
        helpForm.Show()
    End Sub

    Private Sub export()
        Dim e1 As MainFormExt = ActiveMdiChild
        If e1 IsNot Nothing Then e1.Export()

    End Sub

    Private Sub WordExportToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles WordExportToolStripMenuItem.Click
        export()

    End Sub

    Private Sub PrintPreviewToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtPrintPreview.Click
        PrintPreview()
    End Sub

    ''' <summary>
    ''' Needs an active MainFormExt child and an active base text box. The text is copied into
    ''' mPrintingText, and mPages and minitPrint are reset so that this first rendering pass counts
    ''' the pages.
    ''' </summary>
    Private Sub PrintPreview()
        Dim lTextPreview As MainFormExt = ActiveMdiChild
        If lTextPreview Is Nothing Then Exit Sub

        mPrintingTextBox = getActiveBaseTextBox()
        If mPrintingTextBox Is Nothing Then Exit Sub
        mPrintingText = mPrintingTextBox.Text
        mPages = 0
        minitPrint = True
        Try
            ' The preview dialog is disposed and created again on every call, so each preview
            ' starts from a fresh dialog.
            If PrintPreviewDialog1 IsNot Nothing Then PrintPreviewDialog1.Dispose()
            PrintPreviewDialog1 = New PrintPreviewDialog()
            PrintPreviewDialog1.Document = PrintDocument1
            PrintPreviewDialog1.ShowDialog()

        Catch ex As Exception

            MsgBox("An error occurred while trying to load the document for Print Preview. Make sure you currently have access to a printer. A printer must be connected and accessible for Print Preview to work.", MsgBoxStyle.OkOnly, Text)

        End Try

    End Sub

    ''' <summary>
    ''' Runs before each print or preview pass. bj is the number of characters of mPrintingText
    ''' already printed, so resetting it starts the pass at the first character.
    ''' </summary>
    Private Sub PrintDocument1_BeginPrint(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintEventArgs) Handles PrintDocument1.BeginPrint
        m_nFirstCharOnPage = 0
        mPage = 0
        bj = 0
    End Sub
    ''' <summary>
    ''' Prints one page: a header line with the file or archive name and a page counter, then as
    ''' much of mPrintingText as fits in the printable rectangle, starting at offset bj.
    ''' </summary>
    Private Sub PrintDocument1_PrintPage(ByVal sender As System.Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage

        Dim lTextPreview As MainFormExt = ActiveMdiChild

        If mPrintingTextBox Is Nothing Then
            MsgBox("Kein aktiver Editor")
            Exit Sub
        End If

        ' mPages only counts while minitPrint is set, which is during the first pass after Print
        ' or PrintPreview; EndPrint clears it. The S suffix makes the literal a Short.
        If minitPrint Then mPages += 1S
        mPage += 1S

        Dim printFont As System.Drawing.Font
        Dim penRect As Pen

        Dim Kopf1, Kopf2 As String
        Dim aFilename As String
        Dim Long_Name As String
        Dim aletzerBackslash As Integer
        Dim aMarginBounds As Rectangle

        printFont = New System.Drawing.Font("Courier New", 9)
        penRect = New System.Drawing.Pen(System.Drawing.Color.Black, 1.2)

        Kopf1 = ""
        Kopf2 = ""

        aFilename = mPrintingTextBox.mFilename
        ' With no separator in the file name, the index is -1 and Substring(0) keeps the whole
        ' name.
        aletzerBackslash = Math.Max(aFilename.LastIndexOf("\"), aFilename.LastIndexOf("/"))
        Long_Name = aFilename.Substring(aletzerBackslash + 1)

        ' When the child holds a ProjectTree, the header names the zip archive before the file;
        ' otherwise it shows only the file name.
        If TypeOf lTextPreview.mProjectTree Is ProjectTree Then
            Kopf1 = "Archiv: " & lTextPreview.mProjectTree.mZipname & ": " & Long_Name

        Else
            Kopf1 = "Datei: " & Long_Name
        End If

        ' On the counting pass the total is unknown and the header reads "Seite: 2/?". On later
        ' passes of the same job, such as printing from the preview dialog, it reads "Seite: 2/3"
        ' with the total from the first pass.
        If minitPrint Then
            Kopf2 = " Seite: " & mPage & "/?"
        Else
            Kopf2 = " Seite: " & mPage & "/" & mPages
        End If

        aMarginBounds = e.MarginBounds

        'Kopf 1 (Projekt, Teilprojekt, Filename) und Kopf2 (Seitenzählung) drucken
        e.Graphics.DrawLine(penRect, aMarginBounds.X, aMarginBounds.Y - 15, aMarginBounds.X + aMarginBounds.Width, aMarginBounds.Y - 15)
        e.Graphics.DrawString(Kopf1, printFont, System.Drawing.Brushes.Black, aMarginBounds.X, aMarginBounds.Y - 35)
        e.Graphics.DrawString(Kopf2, printFont, System.Drawing.Brushes.Black, aMarginBounds.X + aMarginBounds.Width - (aMarginBounds.Width / 5), aMarginBounds.Y - 35)

        Dim pageSettings As System.Drawing.Printing.PageSettings
        pageSettings = PrintDocument1.DefaultPageSettings

        'Landscape or Portrait?
        Dim aPrinterHeight, aPrinterWidth, aPrinterX, aPrinterY As Integer
        ' The printable area is the paper size minus the margins of the default page settings.
        ' With paper of 827 by 1169 and the margins from Print (50 left and right, 70 top and
        ' bottom), this gives a width of 727 and a height of 1029.
        aPrinterHeight = pageSettings.PaperSize.Height - pageSettings.Margins.Top - pageSettings.Margins.Bottom
        aPrinterWidth = pageSettings.PaperSize.Width - pageSettings.Margins.Left - pageSettings.Margins.Right
        aPrinterX = pageSettings.Margins.Left     'das ist praktisch 0 +Seitenrand
        aPrinterY = pageSettings.Margins.Top      'das ist praktisch 0 +Seitenrand
        pageSettings = Nothing                    'wegräumen

        ' PaperSize keeps its portrait dimensions, so in landscape the two values are swapped; in
        ' the example above the area becomes 1029 wide and 727 high.
        If PrintDocument1.DefaultPageSettings.Landscape Then
            Dim lTemp As Integer
            lTemp = aPrinterHeight
            aPrinterHeight = aPrinterWidth
            aPrinterWidth = lTemp
        End If

        Dim lLinesPerPage As Integer
        lLinesPerPage = System.Math.Round(aPrinterHeight / printFont.Height)

        Dim rect As New RectangleF(aPrinterX, aPrinterY, aPrinterWidth, aPrinterHeight)

        ' LineLimit stops a partly visible last line from being laid out. The character count from
        ' MeasureString then covers only whole lines, and the next page starts exactly where this
        ' one ended.
        Dim fmt As New StringFormat(StringFormatFlags.LineLimit)

        Dim lLinesFilled As Integer
        Dim lCharsFitted As Integer
        Dim printString As String

        ' Mid$ counts from 1, so bj + 1 is the first character not yet printed. For example, if
        ' page 1 fitted 4000 characters, bj becomes 4000 and page 2 starts at character 4001.
        printString = Mid$(mPrintingText, bj + 1)

        e.Graphics.MeasureString(printString, printFont, New SizeF(aPrinterWidth, aPrinterHeight), fmt, lCharsFitted, lLinesFilled)

        e.Graphics.DrawString(Mid$(mPrintingText, bj + 1), printFont, System.Drawing.Brushes.Black, rect, fmt)

        bj += lCharsFitted

        ' More pages are requested until the offset reaches the text length. On the last page bj
        ' goes back to 0, so a later pass of the same document starts at the beginning again.
        If bj < mPrintingTextBox.Text.Length Then
            e.HasMorePages = True
        Else
            e.HasMorePages = False
            bj = 0
        End If
        ' The font and pen are created for each page and released at its end.
        printFont.Dispose()
        penRect.Dispose()
    End Sub

    ''' <summary>
    ''' Ends the pass: calls FormatRangeDone on the text box and clears minitPrint, so following
    ''' passes show the total page count. The preview dialog caption is set from the MDPrviewPages
    ''' format with mPages.
    ''' </summary>
    Private Sub PrintDocument1_EndPrint(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintEventArgs) Handles PrintDocument1.EndPrint
        If mPrintingTextBox IsNot Nothing Then
            mPrintingTextBox.FormatRangeDone()
            minitPrint = False
            PrintPreviewDialog1.Text = String.Format(MyLocals.MDPrviewPages, mPages)
        End If
    End Sub


    Private Sub btnPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtPrint.Click

        Print()

    End Sub


    ''' <summary>
    ''' Takes the text from the active base text box and asks for a printer. On OK it copies the
    ''' chosen printer settings, applies fixed margins, resets the page count and prints; errors
    ''' during printing are shown in a message box.
    ''' </summary>
    Private Sub Print()
        mPrintingTextBox = getActiveBaseTextBox()
        If mPrintingTextBox Is Nothing Then Exit Sub
        PrintDialog1.Document = PrintDocument1
        mPrintingText = mPrintingTextBox.Text
        With PrintDialog1
            If .ShowDialog() = Windows.Forms.DialogResult.OK Then
                Try
                    ' Assign PrinterSettings to PrintDocument
                    PrintDocument1.PrinterSettings = .PrinterSettings

                    ' The margins are in hundredths of an inch, so 70 is about 0.7 inch top and
                    ' bottom and 50 is 0.5 inch at the sides. PrintPage reads them back from
                    ' DefaultPageSettings.
                    With PrintDocument1.DefaultPageSettings.Margins
                        .Bottom = 70
                        .Top = 70
                        .Left = 50
                        .Right = 50
                    End With
                    ' As in PrintPreview, the counting pass starts again, so the header shows "/?"
                    ' while printing.
                    mPages = 0
                    minitPrint = True
                    ' Mono's preview leaves its own controller in the document; print to the printer.
                    PrintDocument1.PrintController = New PrintControllerWithStatusDialog(New System.Drawing.Printing.StandardPrintController)
                    PrintDocument1.Print()

                Catch ex As Exception
                    MsgBox("Printing error:" & vbCrLf & ex.Message)
                End Try
            End If
        End With
    End Sub

    ''' <summary>
    ''' Does nothing unless an EditorBase is active. A FolgeTextBoxF editor gets ToolboxDlgF and any
    ''' other gets ToolBoxDialog. Each dialog is created on first use, stored in its field and
    ''' reused after that.
    ''' </summary>
    Private Sub ShowToolbox()
        If TypeOf getActiveEditorBase() Is EditorBase = False Then Exit Sub
        If TypeOf getActiveFolgeTextBoxF() Is FolgeTextBoxF Then

            If mToolBoxF Is Nothing Then mToolBoxF = New ToolboxDlgF
            mToolBoxF.Show()
        Else
            If mToolBox Is Nothing Then mToolBox = New ToolBoxDialog(Me)
            mToolBox.Show()
        End If
    End Sub

    Private Sub ToolboxToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolboxToolStripMenuItem.Click, BtToolBox.Click
        ShowToolbox()
    End Sub

    ''' <summary>
    ''' Both the menu item and the button call this handler, and the button's Checked state decides
    ''' the action: unchecked adds a second editor, checked removes it.
    ''' </summary>
    Private Sub ZweiterReiterToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ZweiterReiterToolStripMenuItem.Click, BtEditorZwei.Click
        Dim lActiveMain As MainFormExt = ActiveMdiChild
        If lActiveMain Is Nothing Then Return
        If BtEditorZwei.Checked = False Then
            lActiveMain.zweiterEditor()
        Else
            lActiveMain.zweiterEditorEntfernen()
        End If
    End Sub

    Private Sub MadaToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MadaToolStripMenuItem.Click
        Dim lActiveMain As MainFormExt = ActiveMdiChild
        If lActiveMain IsNot Nothing Then lActiveMain.ShowMada()
    End Sub

    ''' <summary>
    ''' A full Undo runs when the text box reports a pending undo action name; with an empty name
    ''' the limited undo is used instead.
    ''' </summary>
    Private Sub Undo()
        Dim lTextBox As PrinterClass = getActiveBaseTextBox()
        If lTextBox Is Nothing Then Exit Sub


        If lTextBox.UndoActionName <> "" Then
            lTextBox.Undo()
        Else
            lTextBox.LimitedUndo()
        End If

    End Sub

    Private Sub UndoToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UndoToolStripMenuItem.Click
        Undo()
    End Sub

    ''' <summary>
    ''' The undo menu item is enabled before redoing, since a redone change can be undone again. The
    ''' choice between full and limited redo follows the same rule as Undo.
    ''' </summary>
    Private Sub Redo()
        Dim lTextBox As BaseTextBox = getActiveBaseTextBox()
        If lTextBox Is Nothing Then Exit Sub

        UndoToolStripMenuItem.Enabled = True
        If lTextBox.RedoActionName <> "" Then
            lTextBox.Redo()
        Else
            lTextBox.LimitedRedo()
        End If
    End Sub

    Private Sub RedoToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RedoToolStripMenuItem.Click
        Redo()
    End Sub

    ''' <summary>
    ''' Resets the menus for the case with no archive open. Archive, search and second-editor
    ''' commands are disabled and unchecked, the user INI file items are made visible, and the
    ''' import and conversion items are hidden.
    ''' </summary>
    Private Sub DisableArchivMenues()
        AllesÜbersetzenToolStripMenuItem1.Enabled = False
        BtVorw.Enabled = False
        BtZurueck.Enabled = False
        CloseAllToolStripMenuItem.Enabled = False
        WordExportToolStripMenuItem.Enabled = False
        SaveAsArchivToolStripMenuItem.Enabled = False
        ArchivSpeichernToolStripMenuItem.Enabled = False
        LangtexteToolStripMenuItem.Enabled = False

        MadaToolStripMenuItem.Enabled = False

        BtSearch.Enabled = False
        SuchenToolStripMenuItem.Enabled = False

        ZweiterReiterToolStripMenuItem.Enabled = False
        ZweiterReiterToolStripMenuItem.Checked = False
        BtEditorZwei.Enabled = False
        BtEditorZwei.Checked = False

        E1KalibrierungToolStripMenuItem.Enabled = False

        UserIniFile7ParameterToolStripMenuItem.Visible = True
        UserIniFile10ParameterToolStripMenuItem.Visible = True
        MakroUserRIniFile10ParameterToolStripMenuItem.Visible = True
        MakroUserSIniFile10ParameterToolStripMenuItem.Visible = True


        ArgnamedtWählenVFANUCToolStripMenuItem.Visible = False
        ImportVKRC2VKRC4ToolStripMenuItem.Visible = False
        ImportVKRC4VKRC2ToolStripMenuItem.Visible = False
        MakroAusTXTToolStripMenuItem.Visible = False
        VKRCFANUCMakroToolStripMenuItem.Visible = False
        FanucMakroToVKRCToolStripMenuItem.Visible = False

    End Sub

    ''' <summary>
    ''' Turns off the file, print, clipboard, undo/redo and translate-all commands.
    ''' SaveAsFileToolStripMenuItem is set twice, which has no further effect.
    ''' </summary>
    Private Sub DisableEditMenuItems()
        SaveAsFileToolStripMenuItem.Enabled = False
        SchließenToolStripMenuItem.Enabled = False
        BtSchliessen.Enabled = False
        SaveFileToolStripMenuItem.Enabled = False
        SaveFileToolStripButton.Enabled = False
        SaveAsFileToolStripMenuItem.Enabled = False
        BtPrint.Enabled = False
        PrintToolStripMenuItem.Enabled = False
        BtPrintPreview.Enabled = False
        PrintPreviewToolStripMenuItem.Enabled = False
        CutToolStripMenuItem.Enabled = False
        BtCut.Enabled = False
        CopyToolStripMenuItem.Enabled = False
        BtCopy.Enabled = False
        PasteToolStripMenuItem.Enabled = False
        BtPaste.Enabled = False
        SelectAllToolStripMenuItem.Enabled = False
        LöschenToolStripMenuItem.Enabled = False

        UndoToolStripMenuItem.Enabled = False
        RedoToolStripMenuItem.Enabled = False
        btWiederholen.Enabled = False
        btRueckgaengig.Enabled = False

        BtAllesUebersetzen.Enabled = False
    End Sub

    ''' <summary>
    ''' Not the exact inverse of DisableEditMenuItems: the save-file items, undo/redo and
    ''' BtAllesUebersetzen are left as they are.
    ''' </summary>
    Private Sub EnableEditMenuItems()
        SaveAsFileToolStripMenuItem.Enabled = True
        SchließenToolStripMenuItem.Enabled = True
        BtSchliessen.Enabled = True
        BtPrint.Enabled = True
        PrintToolStripMenuItem.Enabled = True
        BtPrintPreview.Enabled = True
        PrintPreviewToolStripMenuItem.Enabled = True
        CutToolStripMenuItem.Enabled = True
        BtCut.Enabled = True
        CopyToolStripMenuItem.Enabled = True
        BtCopy.Enabled = True
        PasteToolStripMenuItem.Enabled = True
        BtPaste.Enabled = True
        SelectAllToolStripMenuItem.Enabled = True
        LöschenToolStripMenuItem.Enabled = True
    End Sub

    ''' <summary>
    ''' Menu state for a child window without an archive. The command menus and E1 calibration are
    ''' enabled, the archive save, export and Mada items stay disabled, and of the conversion items
    ''' only ArgnamedtWählenVFANUC is shown.
    ''' </summary>
    Private Sub SetArchivMenuWitoutArchiv(ByVal aChildWin As MainFormExt)

        VFanucBefehleToolStripMenuItem.Enabled = True
        BefehleToolStripMenuItem.Enabled = True
        WordExportToolStripMenuItem.Enabled = False
        SaveAsArchivToolStripMenuItem.Enabled = False
        ArchivSpeichernToolStripMenuItem.Enabled = False
        MadaToolStripMenuItem.Enabled = False
        E1KalibrierungToolStripMenuItem.Enabled = True

        ArgnamedtWählenVFANUCToolStripMenuItem.Visible = True
        ImportVKRC2VKRC4ToolStripMenuItem.Visible = False
        ImportVKRC4VKRC2ToolStripMenuItem.Visible = False
        MakroAusTXTToolStripMenuItem.Visible = False
        VKRCFANUCMakroToolStripMenuItem.Visible = False
        FanucMakroToVKRCToolStripMenuItem.Visible = False

    End Sub

End Class
