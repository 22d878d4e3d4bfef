''' <summary>
''' Dialog that shows a short help text for the editor. When the parent's settings select English,
''' the constructor replaces the label, button and title texts with English ones; otherwise the
''' designer texts stay. Closing through the cancel button hands DialogResult.Cancel back to whoever
''' called ShowDialog.
''' </summary>
Public Class KurzAnleitung
#Region "Form-Actions"
    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        If mMDIParent.mSettings.English = True Then
            ' Must come after InitializeComponent, because it writes to the labels and button that
            ' the designer creates. The setting is read only once here, so changing the language
            ' later does not affect a dialog that is already open.
            LocalizeTextEn()
        End If
    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        ' Setting DialogResult before Close lets a ShowDialog caller see Cancel; in English this
        ' button is labelled Close.
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

#End Region
#Region "Form-Events"
#End Region
#Region "Local-Functions"
    Private Sub LocalizeTextEn()
        ' One string joined with vbCrLf, so each sentence shows on its own line. A doubled &&
        ' displays as a single ampersand when the label interprets mnemonics.
        Dim str1 As String = "Direct editing of Sps and Mov-lines is possible" & vbCrLf & _
         "Mov-Lines (also Mov-Comments, Jumps, Labels) are objects, so it is better to use menu-commands for cut, copy, paste." & vbCrLf & _
         "Mov-Lines are complete cut, copied, deleted, pasted without any selection by Ctrl-X, Ctrl-C, Ctrl-D, Ctrl-V" & vbCrLf & _
         "Edited lines are parsed and translated when leaving the line, *.dat-files are updated." & vbCrLf & _
         "Movements and USER-Sps lines can be edited with a dialog, this is activated by double-click to this line." & vbCrLf & _
         "Edit coordinates by a dialog (Use Dbl-click or menu-command at the coordinates-list" & vbCrLf & _
         "Sps-Lines are inserted by this order: 1. FB ONL, 2. BS..., 3. WARTE ONL, 4. Verriegelung ein, 5. Sps with index, 6. Pendeln, 7. (Repeat)Up" & vbCrLf & _
         "Rules for Copy:" & vbCrLf & _
         "- Movements (PTP, LIN...) are copied together with their sps-lines and coordinates." & vbCrLf & _
         "- Movements are pasted above the current movement." & vbCrLf & _
         "- Sps-lines are copied and pasted like mormal text according to their insert order." & vbCrLf & vbCrLf & _
         "Use the toolbox for the mostly used commands" & vbCrLf & _
         "Use the second-editor-button to show the active text in a second window." & vbCrLf & _
         "Use search-replace to search in the current or at all files. ('Edit->Search' or Button 'Search')" & vbCrLf & _
         "Create documentation by Microsoft-Word for programs, machine-data, IO-description. ('File->Word-Export')" & vbCrLf & vbCrLf & _
         "Logical parameters are EIN, AUS, E, A, M, F, T, S." & vbCrLf & _
         "Logical operators are && ('AND'), + ('OR')." & vbCrLf & _
         "Analog parameters are i, bin, ana, anain, binin, p." & vbCrLf & _
         "Analog operators are +, -, *, /."
        Label1.Text = str1
        ' Only a heading goes here; the whole help body is in Label1.
        Label2.Text = "Properties"
        Cancel_Button.Text = "Close"
        Me.Text = "Small instruction"
    End Sub

#End Region
#Region "Public-Functions"
#End Region
End Class
