' Hosts the editor pages of one editor area and decides which page class opens a given file.
' AddTextTab and addTab classify a path and hand it to one of the Add…Tab methods. Each of these
' first looks for a page already showing the same file and selects it. Only when this control is
' the form's mActiveMainTabControl does it build a new typed page, which becomes the last tab.
' Clicking the control makes it the active one (through SetNonArchivControls), updates which user
' buttons are enabled and records the last two editors. Save, dirty check, commit, font, search
' and close walk all pages in tab order.
Option Strict Off
Option Explicit On
Imports System.Collections.Generic
Imports System.Management
Imports System.Windows.Forms
Imports System.IO

''' <summary>
''' Pages are expected to be BaseTabPage instances. The file-name scans read mFileName through a
''' cast, and the loops whose variable is typed BaseTabPage convert each page they visit.
''' </summary>
Public Class MainTabControl
    Inherits TabControl

    ''' <summary>
    ''' The owning form. The Add methods compare Me with its mActiveMainTabControl before creating
    ''' pages, and SetNonArchivControls switches its list boxes and buttons.
    ''' </summary>
    Public mMainForm As MainFormExt
    ''' <summary>
    ''' Holds the menu built on the last right-click so that the next right-click can dispose it
    ''' before building a new one.
    ''' </summary>
    Private mContextMenu As ContextMenuStrip

    ''' <summary>
    ''' Only stores the form reference; the ByRef argument is never reassigned. ShowToolTips lets
    ''' the pages' tooltip texts appear on their tabs.
    ''' </summary>
    Sub New(ByRef aMainForm As MainFormExt)
        mMainForm = aMainForm
        Me.ShowToolTips = True
    End Sub

    ''' <summary>
    ''' Wired up in MouseClick. By the time this runs, the right-clicked tab is already the
    ''' SelectedTab, so closeTab acts on the tab under the mouse.
    ''' </summary>
    Private Sub tsSchliessen_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Close current tab in tabcontrol
        Me.closeTab()

    End Sub
    ''' <summary>
    ''' Handles right clicks only. It disposes the previous menu, builds a one-item menu, shows it
    ''' at the click point and then selects the tab under the cursor. Show returns without waiting
    ''' for a choice, so the selection below is made before the item can be clicked. Example: with
    ''' three tabs and a click inside GetTabRect(2), tab 2 is selected. When no rectangle contains
    ''' the point, selected keeps its start value 0 and the first tab is selected.
    ''' </summary>
    Private Sub MainTabControl_MouseClick(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseClick
        If e.Button = MouseButtons.Right Then
            ' Rechtsklick
            If mContextMenu IsNot Nothing Then mContextMenu.Dispose()
            ' A new menu each time. The previous one was disposed above, so this control keeps at
            ' most one menu alive.
            Dim contextMenu As New ContextMenuStrip()
            mContextMenu = contextMenu
            ' Menüeinträge erstellen 
            Dim item As New ToolStripMenuItem
            item.Text = MyLocals.MTCSchliessen    ' Schließen
            contextMenu.Items.Add(item)

            ' und zuweisen
            AddHandler item.Click, AddressOf tsSchliessen_Click

            ' The location is relative to sender, which is this control itself.
            contextMenu.Show(DirectCast(sender, Control), e.Location) 'Das Kontextmenü anzeigen
            Dim selected As Integer = 0
            ' Tests every tab rectangle against the click point; a later match overwrites an
            ' earlier one.
            For i = 0 To TabPages.Count - 1
                If Me.GetTabRect(i).Contains(e.X, e.Y) Then
                    ' Ist dieses Tab getroffen?
                    selected = i
                End If
            Next
            ' Richtiges Tab aktivieren
            SelectTab(selected)
        End If
    End Sub

    ''' <summary>
    ''' Restores a saved position. The first page whose mFileName equals aEditLocation.mFilename
    ''' exactly is selected, and its text box gets the stored scroll position and selection. It
    ''' never opens a file, so when False comes back the file must first be opened, for example with
    ''' AddTextTab.
    ''' </summary>
    Public Function ShowViewPos(ByVal aEditLocation As EditLocation) As Boolean
        Dim mtp As BaseTabPage
        Dim tPage As TabPage = Nothing
        Dim i As Integer = 0

        If TabPages.Count > 0 Then
            For i = 0 To TabPages.Count - 1
                tPage = TabPages(i)
                ' Compared case-sensitively, unlike the Add methods.
                If aEditLocation.mFilename = (TryCast(tPage, BaseTabPage)).mFileName Then
                    SelectTab(i)
                    'auf Scrollposition und Selection positionieren
                    mtp = TryCast(tPage, BaseTabPage)
                    ' Both values come unchanged from the EditLocation that was passed in.
                    mtp.mTextBox.SetViewPos(aEditLocation.mScrollPos, aEditLocation.mSelection)
                    Return True
                End If
            Next
        End If
        ' False is returned when no page matched.
        Return False
    End Function

    ''' <summary>
    ''' Only switches to a page that is already open, using an exact string comparison. With
    ''' findCounter at its default 0, the page is just selected. With a positive value, the control
    ''' takes focus and aText and findCounter go to selectText. When no page matches, False is
    ''' returned and nothing is opened.
    ''' </summary>
    Public Function ShowTextTab(ByVal filename As String, ByVal tabtitle As String, Optional ByVal findCounter As Integer = 0,
                                Optional ByVal aText As String = "") As Boolean
        Dim tPage As TabPage
        Dim i As Integer = 0
        Dim aBaseTabPage As BaseTabPage

        If TabPages.Count > 0 Then
            For i = 0 To TabPages.Count - 1
                tPage = TabPages(i)
                If filename = (TryCast(tPage, BaseTabPage)).mFileName Then
                    SelectTab(i)
                    'auf ersten gefundenen Text positionieren
                    If findCounter > 0 Then
                        'Focus dem aktiven Fenster übergeben
                        Me.Focus()
                        aBaseTabPage = TryCast(tPage, BaseTabPage)
                        aBaseTabPage.mTextBox.selectText(aText, findCounter)
                    End If
                    Return True
                End If
            Next
        End If
        Return False
    End Function

    ''' <summary>
    ''' Entry point that classifies by Globals.getFileType and, for unclassified files, by
    ''' substrings of the path. FileTypes.none shows a message and returns False. The defaults of -1
    ''' for findCounter and aLineNo are not positive, so a plain call opens or selects the page
    ''' without jumping. Only the Krc routes receive aLineNo.
    ''' </summary>
    Public Function AddTextTab(ByVal filename As String, Optional ByVal findCounter As Integer = -1,
                               Optional ByVal aText As String = "", Optional ByVal aLineNo As Integer = -1) As Boolean
        Dim fileType As FileTypes = Globals.getFileType(filename)

        If fileType = FileTypes.none Then
            MsgBox("Unable to open file")
            Return False
        End If
        ' Each recognised type goes to a fixed Add method. fileTypeKrc and fileTypekfd share
        ' AddKrcTab.
        If fileType = FileTypes.fileTypeFProg Then
            Return AddProgTab(filename, findCounter, aText)
        ElseIf fileType = FileTypes.fileTypeKrc Then
            Return AddKrcTab(filename, findCounter, aText, aLineNo)
        ElseIf fileType = FileTypes.fileTypeFolgeKrc Then '29.04.2021
            Return AddFolgeTabKrc(filename, findCounter, aText, aLineNo) '29.04.2021
        ElseIf fileType = FileTypes.fileTypeAbb Then
            Return AddAbbTab(filename, findCounter, aText)
        ElseIf fileType = FileTypes.fileTypekfd Then
            Return AddKrcTab(filename, findCounter, aText, aLineNo)
        Else
            ' The tests run on the whole lower-cased path, folder names included. Example:
            ' "d:\arc\folgen\cell.src" contains "folgen" and "cell.src" and goes to AddKrcTab,
            ' while "d:\arc\folgen\f1.txt" goes to AddFolgeTab. A path with "ups" anywhere, even
            ' inside a folder name, takes this branch as well.
            If filename.ToLower.Contains("folgen") Or filename.ToLower.Contains("ups") Then
                If filename.ToLower.Contains("cell.src") Then           '29.04.2021
                    Return AddKrcTab(filename, findCounter, aText, aLineNo)
                Else
                    Return AddFolgeTab(filename, findCounter, aText)
                End If
            ElseIf filename.ToLower.Contains("makros") Then
                If filename.ToLower.Contains("makrostep") Then
                    Return AddSchrittTab(filename, findCounter, aText)
                ElseIf filename.ToLower.Contains("makrotrigger") Then '3.11.2016
                    Return AddTriggerTab(filename, findCounter, aText) '3.11.2016
                Else
                    Return AddMakroTab(filename, findCounter, aText)
                End If
            Else
                ' Paths that match none of the substring rules open as common text pages.
                Return AddCommonTab(filename, findCounter, aText)
            End If
        End If
    End Function

    ''' <summary>
    ''' Reuse-then-create pattern that the other Add methods repeat. Open pages are compared with
    ''' sameFileName; a match is selected, the control is focused, and the page jumps to the search
    ''' hit only if it is a FolgeTabPageF and findCounter is above 0. Without a match, a
    ''' FolgeTabPageF is created only in the active control. Otherwise the result is False and
    ''' nothing is opened.
    ''' </summary>
    Public Function AddProgTab(ByVal filename As String, Optional ByVal findCounter As Integer = 0,
                               Optional ByVal aText As String = "") As Boolean
        Dim tPage As TabPage = Nothing
        Dim i As Integer = 0
        Dim aFolgeTabPageF As FolgeTabPageF

        ' With no pages, the scan is skipped. The For loop would not run for Count - 1 = -1
        ' either, so both ways reach NewTab.
        If TabPages.Count = 0 Then
            GoTo NewTab
        End If
        For i = 0 To TabPages.Count - 1
            tPage = TabPages(i)
            If sameFileName(filename, (TryCast(tPage, BaseTabPage)).mFileName) Then
                'auf bereits geöffneten Tab positionieren
                SelectTab(i)
                'Focus dem aktiven Fenster übergeben
                Me.Focus()
                If findCounter > 0 Then
                    aFolgeTabPageF = TryCast(tPage, FolgeTabPageF)
                    If aFolgeTabPageF IsNot Nothing Then aFolgeTabPageF.mTextBox.selectText(aText, findCounter)
                End If
                Return True
            End If
        Next
NewTab:
        ' Only the active control may create pages. A call on another control ends with False
        ' unless the file is already open there.
        If Me Is mMainForm.mActiveMainTabControl Then
            tPage = New FolgeTabPageF(mMainForm, filename)

            If tPage IsNot Nothing Then
                TabPages.Add(tPage)
                ' New pages are appended, so index Count - 1 is the page just added.
                SelectTab(TabPages.Count - 1)
                If findCounter > 0 Then
                    'Focus dem aktiven Fenster übergeben
                    Me.Focus()
                    aFolgeTabPageF = TryCast(tPage, FolgeTabPageF)
                    ' The new page is positioned only when findCounter is above 0. The text box is
                    ' not focused otherwise, unlike the other Add methods.
                    aFolgeTabPageF.mTextBox.selectText(aText, findCounter)
                End If
                Return True
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' Reuses a page the same way as AddProgTab. A new page's class is chosen from the value
    ''' Globals.getArchivType returns for the file.
    ''' </summary>
    Public Function AddFolgeTab(ByVal filename As String, Optional ByVal findCounter As Integer = 0,
                                Optional ByVal aText As String = "") As Boolean
        Dim tPage As TabPage = Nothing
        Dim i As Integer = 0
        Dim aArchivTypes As Globals.ArchivTypes

        If TabPages.Count = 0 Then
            GoTo NewTab
        End If
        For i = 0 To TabPages.Count - 1
            tPage = TabPages(i)
            If sameFileName(filename, (TryCast(tPage, BaseTabPage)).mFileName) Then
                'auf bereits geöffneten Tab positionieren
                SelectTab(i)
                'Focus dem aktiven Fenster übergeben
                Me.Focus()
                If findCounter > 0 Then
                    'auf ersten gefundenen Text positionieren
                    Dim aFolgeTabPage As FolgeTabPage = TryCast(tPage, FolgeTabPage)
                    If aFolgeTabPage IsNot Nothing Then aFolgeTabPage.mTextBox.selectText(aText, findCounter)
                End If
                Return True
            End If
        Next
NewTab:
        If Me Is mMainForm.mActiveMainTabControl Then
            'neue Folge oder Make öffnen
            aArchivTypes = Globals.getArchivType(filename)
            ' Case order matters: Is <= 65 takes every value up to 65, and 128, 256 and 512 must
            ' match exactly. Example: 256 creates FolgeTabPage83. A value of 100 shows the
            ' message, leaves tPage as Nothing and leads to a False result.
            Select Case Globals.getArchivType(filename)
                Case Is <= 65
                    tPage = New FolgeTabPage5(mMainForm, filename)
                Case 128
                    tPage = New FolgeTabPage8(mMainForm, filename)
                Case 256
                    tPage = New FolgeTabPage83(mMainForm, filename)
                Case 512   '10.01.2018
                    tPage = New FolgeTabPage85(mMainForm, filename) '10.01.2018
                Case Else
                    tPage = Nothing
                    MsgBox("Unbekannter Archivtyp")
            End Select
            If tPage IsNot Nothing Then
                TabPages.Add(tPage)
                SelectTab(TabPages.Count - 1)
                ' Focus and search are applied only when the created page passes TypeOf
                ' FolgeTabPage. Otherwise it stays selected without a focus change.
                If TypeOf tPage Is FolgeTabPage Then
                    If findCounter > 0 Then
                        'Focus dem aktiven Fenster übergeben
                        Me.Focus()
                        'auf ersten gefundenen Text positionieren
                        DirectCast(tPage, FolgeTabPage).mTextBox.selectText(aText, findCounter)
                    Else
                        'Focus dem Editorfenster übergeben
                        DirectCast(tPage, FolgeTabPage).mTextBox.Focus()
                    End If
                End If
            End If
            ' True only when a page was added.
            Return tPage IsNot Nothing
        End If

        Return False
    End Function

    ''' <summary>
    ''' Also accepts a line number. Both on reuse and on creation, positioning happens when
    ''' findCounter or aLineNo is above 0, and all three values go to selectText. Example:
    ''' findCounter 0 and aLineNo 12 call selectText(aText, 0, 12). Both 0 (or both -1) only focus
    ''' the text box of a new page.
    ''' </summary>
    Public Function AddFolgeTabKrc(ByVal filename As String, Optional ByVal findCounter As Integer = 0,
                                Optional ByVal aText As String = "", Optional ByVal aLineNo As Integer = -1) As Boolean     '29.04.2021 "KRC" zugefügt
        Dim tPage As TabPage
        Dim i As Integer = 0
        Dim aFolgeTabPageKrc As FolgeTabPageKrc

        If TabPages.Count > 0 Then
            For i = 0 To TabPages.Count - 1
                tPage = TabPages(i)
                ' The arguments to sameFileName come in the opposite order from the other Add
                ' methods.
                If sameFileName((TryCast(tPage, BaseTabPage)).mFileName, filename) Then
                    'auf bereits geöffneten Tab positionieren
                    SelectTab(i)
                    If findCounter > 0 Or aLineNo > 0 Then
                        'Focus dem aktiven Fenster übergeben
                        Me.Focus()
                        'auf ersten gefundenen Text positionieren
                        aFolgeTabPageKrc = TryCast(tPage, FolgeTabPageKrc)
                        If aFolgeTabPageKrc IsNot Nothing Then aFolgeTabPageKrc.mTextBox.selectText(aText, findCounter, aLineNo)
                    End If
                    Return True
                End If
            Next
        End If

        If Me Is mMainForm.mActiveMainTabControl Then
            'neue Folge SRC-Datei öffnen
            tPage = New FolgeTabPageKrc(mMainForm, filename)
            ' The caption is the name part of the path: "C:\a\b\cell.src" shows as "cell.src".
            tPage.Text = System.IO.Path.GetFileName(filename)
            TabPages.Add(tPage)
            'SelectTab
            SelectTab(TabPages.Count - 1)
            'Focus dem Editorfenster übergeben
            If TypeOf tPage Is FolgeTabPageKrc Then
                ' On a new page either a search hit or a line number greater than 0 triggers the
                ' jump.
                If findCounter > 0 Or aLineNo > 0 Then
                    'Focus dem aktiven Fenster übergeben
                    Me.Focus()
                    'auf ersten gefundenen Text positionieren
                    DirectCast(tPage, FolgeTabPageKrc).mTextBox.selectText(aText, findCounter, aLineNo)
                Else
                    'Focus dem Editorfenster übergeben
                    DirectCast(tPage, FolgeTabPageKrc).mTextBox.Focus()
                End If
            End If
            Return True
        End If

        Return False
    End Function

    ''' <summary>
    ''' Same reuse-then-create steps for trigger files. The type check before the cast means a page
    ''' of another class with the same file name is selected but not positioned.
    ''' </summary>
    Public Function AddTriggerTab(ByVal filename As String, Optional ByVal findCounter As Integer = 0,
                                  Optional ByVal aText As String = "") As Boolean
        Dim tPage As TabPage
        Dim i As Integer = 0

        If TabPages.Count > 0 Then
            For i = 0 To TabPages.Count - 1
                tPage = TabPages(i)
                If sameFileName(filename, (TryCast(tPage, BaseTabPage)).mFileName) Then
                    'auf bereits geöffneten Tab positionieren
                    SelectTab(i)
                    'Focus dem aktiven Fenster übergeben
                    Me.Focus()
                    If findCounter > 0 Then
                        'auf ersten gefundenen Text positionieren
                        If TypeOf tPage Is TriggerTabPage Then
                            DirectCast(tPage, TriggerTabPage).mTextBox.selectText(aText, findCounter)
                        End If
                    End If
                    Return True
                End If
            Next
        End If

        If Me Is mMainForm.mActiveMainTabControl Then
            'neue Trigger öffnen
            tPage = New TriggerTabPage(mMainForm, filename)
            tPage.Text = System.IO.Path.GetFileName(filename)
            TabPages.Add(tPage)
            SelectTab(TabPages.Count - 1)
            If TypeOf tPage Is TriggerTabPage Then
                If findCounter > 0 Then
                    'Focus dem aktiven Fenster übergeben
                    Me.Focus()
                    'auf ersten gefundenen Text positionieren
                    DirectCast(tPage, TriggerTabPage).mTextBox.selectText(aText, findCounter)
                Else
                    'Focus dem Editorfenster übergeben
                    DirectCast(tPage, TriggerTabPage).mTextBox.Focus()
                End If
            End If
            Return True
        End If

        Return False
    End Function

    ''' <summary>
    ''' Same pattern for step files. New pages get the file name as caption and focus in their text
    ''' box unless a search jump is asked for.
    ''' </summary>
    Public Function AddSchrittTab(ByVal filename As String, Optional ByVal findCounter As Integer = 0,
                                  Optional ByVal aText As String = "") As Boolean
        Dim tPage As TabPage
        Dim i As Integer = 0

        If TabPages.Count > 0 Then
            For i = 0 To TabPages.Count - 1
                tPage = TabPages(i)
                If sameFileName(filename, (TryCast(tPage, BaseTabPage)).mFileName) Then
                    'auf bereits geöffneten Tab positionieren
                    SelectTab(i)
                    'Focus dem aktiven Fenster übergeben
                    Me.Focus()
                    If findCounter > 0 Then
                        'auf ersten gefundenen Text positionieren
                        If TypeOf tPage Is SchrittTabPage Then
                            DirectCast(tPage, SchrittTabPage).mTextBox.selectText(aText, findCounter)
                        End If
                    End If
                    Return True
                End If
            Next
        End If

        If Me Is mMainForm.mActiveMainTabControl Then
            'neue Schritt öffnen
            tPage = New SchrittTabPage(mMainForm, filename)
            tPage.Text = System.IO.Path.GetFileName(filename)
            TabPages.Add(tPage)
            SelectTab(TabPages.Count - 1)
            If TypeOf tPage Is SchrittTabPage Then
                If findCounter > 0 Then
                    'Focus dem aktiven Fenster übergeben
                    Me.Focus()
                    'auf ersten gefundenen Text positionieren
                    DirectCast(tPage, SchrittTabPage).mTextBox.selectText(aText, findCounter)
                Else
                    'Focus dem Editorfenster übergeben
                    DirectCast(tPage, SchrittTabPage).mTextBox.Focus()
                End If
            End If
            Return True
        End If

        Return False
    End Function

    ''' <summary>
    ''' Same pattern for macro pages. addTab routes both fileTypeVkrcMakro and fileTypeMakroSps
    ''' here.
    ''' </summary>
    Public Function AddMakroTab(ByVal filename As String, Optional ByVal findCounter As Integer = 0,
                                Optional ByVal aText As String = "") As Boolean
        Dim tPage As TabPage
        Dim i As Integer = 0

        If TabPages.Count > 0 Then
            For i = 0 To TabPages.Count - 1
                tPage = TabPages(i)
                If sameFileName(filename, (TryCast(tPage, BaseTabPage)).mFileName) Then
                    'auf bereits geöffneten Tab positionieren
                    SelectTab(i)
                    'Focus dem aktiven Fenster übergeben
                    Me.Focus()
                    If findCounter > 0 Then
                        'auf ersten gefundenen Text positionieren
                        If TypeOf tPage Is MakroTabPage Then
                            DirectCast(tPage, MakroTabPage).mTextBox.selectText(aText, findCounter)
                        End If
                    End If
                    Return True
                End If
            Next
        End If

        If Me Is mMainForm.mActiveMainTabControl Then
            'neue Makro öffnen
            tPage = New MakroTabPage(mMainForm, filename)
            tPage.Text = System.IO.Path.GetFileName(filename)
            TabPages.Add(tPage)
            SelectTab(TabPages.Count - 1)
            If TypeOf tPage Is MakroTabPage Then
                If findCounter > 0 Then
                    'Focus dem aktiven Fenster übergeben
                    Me.Focus()
                    'auf ersten gefundenen Text positionieren
                    DirectCast(tPage, MakroTabPage).mTextBox.selectText(aText, findCounter)
                Else
                    'Focus dem Editorfenster übergeben
                    DirectCast(tPage, MakroTabPage).mTextBox.Focus()
                End If

            End If
            Return True
        End If

        Return False
    End Function

    ''' <summary>
    ''' Same pattern for AbbTabPage. On reuse the control takes focus only when findCounter is above
    ''' 0.
    ''' </summary>
    Public Function AddAbbTab(ByVal filename As String,
                              Optional ByVal findCounter As Integer = 0, Optional ByVal aText As String = "") As Boolean

        Dim tPage As TabPage
        Dim i As Integer = 0
        Dim aAbbTabPage As AbbTabPage

        If TabPages.Count > 0 Then
            For i = 0 To TabPages.Count - 1
                tPage = TabPages(i)
                If sameFileName(filename, (TryCast(tPage, BaseTabPage)).mFileName) Then
                    'auf bereits geöffneten Tab positionieren
                    SelectTab(i)
                    If findCounter > 0 Then
                        'Focus dem aktiven Fenster übergeben
                        Me.Focus()
                        'auf ersten gefundenen Text positionieren
                        aAbbTabPage = TryCast(tPage, AbbTabPage)
                        If aAbbTabPage IsNot Nothing Then aAbbTabPage.mTextBox.selectText(aText, findCounter)
                    End If
                    Return True
                End If
            Next
        End If

        If Me Is mMainForm.mActiveMainTabControl Then
            'Neues Tab öffnen
            tPage = New AbbTabPage(mMainForm, filename)
            tPage.Text = System.IO.Path.GetFileName(filename)
            TabPages.Add(tPage)
            'SelectTab
            SelectTab(TabPages.Count - 1)
            'Focus dem Editorfenster übergeben
            If TypeOf tPage Is AbbTabPage Then
                If findCounter > 0 Then
                    'Focus dem aktiven Fenster übergeben
                    Me.Focus()
                    'auf ersten gefundenen Text positionieren
                    DirectCast(tPage, AbbTabPage).mTextBox.selectText(aText, findCounter)
                Else
                    'Focus dem Editorfenster übergeben
                    DirectCast(tPage, AbbTabPage).mTextBox.Focus()
                End If
            End If
            Return True
        End If

        Return False
    End Function

    ''' <summary>
    ''' Target for fileTypeKrc, fileTypekfd, "cell.src" paths under folgen/ups, and the addTab
    ''' fallback when the SrcUnitKrc probe throws. Positioning rules match AddFolgeTabKrc:
    ''' findCounter or aLineNo above 0 triggers selectText with all three values.
    ''' </summary>
    Public Function AddKrcTab(ByVal filename As String,
                              Optional ByVal findCounter As Integer = 0, Optional ByVal aText As String = "",
                              Optional ByVal aLineNo As Integer = -1) As Boolean

        Dim tPage As TabPage
        Dim i As Integer = 0
        Dim aKrcTabPage As KrcTabPage

        If TabPages.Count > 0 Then
            For i = 0 To TabPages.Count - 1
                tPage = TabPages(i)
                If sameFileName(filename, (TryCast(tPage, BaseTabPage)).mFileName) Then
                    'auf bereits geöffneten Tab positionieren
                    SelectTab(i)
                    If findCounter > 0 Or aLineNo > 0 Then
                        'Focus dem aktiven Fenster übergeben
                        Me.Focus()
                        'auf ersten gefundenen Text positionieren
                        aKrcTabPage = TryCast(tPage, KrcTabPage)
                        If aKrcTabPage IsNot Nothing Then aKrcTabPage.mTextBox.selectText(aText, findCounter, aLineNo)
                    End If
                    Return True
                End If
            Next
        End If

        If Me Is mMainForm.mActiveMainTabControl Then
            'Neue Folge oder Make öffnen
            tPage = New KrcTabPage(mMainForm, filename)
            tPage.Text = System.IO.Path.GetFileName(filename)
            TabPages.Add(tPage)
            'SelectTab
            SelectTab(TabPages.Count - 1)
            'Focus dem Editorfenster übergeben
            If TypeOf tPage Is KrcTabPage Then
                ' As in AddFolgeTabKrc, a new page here also jumps when only aLineNo is greater
                ' than 0.
                If findCounter > 0 Or aLineNo > 0 Then
                    'Focus dem aktiven Fenster übergeben
                    Me.Focus()
                    'auf ersten gefundenen Text positionieren
                    DirectCast(tPage, KrcTabPage).mTextBox.selectText(aText, findCounter, aLineNo)
                Else
                    'Focus dem Editorfenster übergeben
                    DirectCast(tPage, KrcTabPage).mTextBox.Focus()
                End If
            End If
            Return True
        End If

        Return False
    End Function

    ''' <summary>
    ''' Fallback page for paths that no rule in AddTextTab claims, and for fileTypeCommon in addTab.
    ''' The steps are the same as AddAbbTab.
    ''' </summary>
    Public Function AddCommonTab(ByVal filename As String,
                                 Optional ByVal findCounter As Integer = 0, Optional ByVal aText As String = "") As Boolean

        Dim tPage As TabPage
        Dim i As Integer = 0
        Dim aCommonTabPage As CommonTabPage

        If TabPages.Count > 0 Then
            For i = 0 To TabPages.Count - 1
                tPage = TabPages(i)
                If sameFileName(filename, (TryCast(tPage, BaseTabPage)).mFileName) Then
                    'auf bereits geöffneten Tab positionieren
                    SelectTab(i)
                    If findCounter > 0 Then
                        'Focus dem aktiven Fenster übergeben
                        Me.Focus()
                        'auf ersten gefundenen Text positionieren
                        aCommonTabPage = TryCast(tPage, CommonTabPage)
                        If aCommonTabPage IsNot Nothing Then aCommonTabPage.mTextBox.selectText(aText, findCounter)
                    End If
                    Return True
                End If
            Next
        End If

        If Me Is mMainForm.mActiveMainTabControl Then
            'Neue Folge oder Make öffnen
            tPage = New CommonTabPage(mMainForm, filename)
            tPage.Text = System.IO.Path.GetFileName(filename)
            TabPages.Add(tPage)
            'SelectTab
            SelectTab(TabPages.Count - 1)
            'Focus dem Editorfenster übergeben
            If TypeOf tPage Is CommonTabPage Then
                If findCounter > 0 Then
                    'Focus dem aktiven Fenster übergeben
                    Me.Focus()
                    'auf ersten gefundenen Text positionieren
                    DirectCast(tPage, CommonTabPage).mTextBox.selectText(aText, findCounter)
                Else
                    'Focus dem Editorfenster übergeben
                    DirectCast(tPage, CommonTabPage).mTextBox.Focus()
                End If
            End If
            Return True
        End If

        Return False
    End Function

    ''' <summary>
    ''' Only SimTabPage pages take part in the comparison, which is case-insensitive through
    ''' ToLower. Example: "A.SIM" matches an open "a.sim". There is no search positioning. When the
    ''' file is not open and this control is not active, the function reaches End Function and
    ''' yields Boolean's default False.
    ''' </summary>
    Public Function AddSimTab(ByVal aFilename As String) As Boolean    '30.10.2016

        Dim tPage As TabPage
        Dim i As Integer = 0

        If TabPages.Count > 0 Then
            For i = 0 To TabPages.Count - 1
                tPage = TabPages(i)
                If TypeOf tPage Is SimTabPage Then
                    If aFilename.ToLower = (TryCast(tPage, SimTabPage)).mFileName.ToLower Then
                        'auf bereits geöffneten Tab positionieren
                        SelectTab(i)
                        Return True
                    End If
                End If
            Next i
        End If

        ' True is returned once a page is added on this path.
        If Me Is mMainForm.mActiveMainTabControl Then
            'Neues Tab öffnen
            tPage = New SimTabPage(mMainForm, aFilename)
            tPage.Text = System.IO.Path.GetFileName(aFilename)
            TabPages.Add(tPage)
            'SelectTab
            SelectTab(TabPages.Count - 1)
            Return True
        End If
    End Function

    ''' <summary>
    ''' The page is found by its caption "Mada", not by folder. Any page with that caption, made by
    ''' either Mada variant, is selected again, and unzippedFolder is then ignored. A new page is
    ''' created only in the active control.
    ''' </summary>
    Public Function AddMadaTabV(ByVal unzippedFolder As String) As Boolean  '11.11.2016
        Dim aMadaTabPage As MadaTabPage
        Dim i As Integer = 0

        If TabPages.Count > 0 Then
            For i = 0 To TabPages.Count - 1
                If TabPages(i).Text = "Mada" Then
                    'auf bereits geöffneten Tab positionieren
                    SelectTab(i)
                    Return True
                End If
            Next
        End If

        If Me Is mMainForm.mActiveMainTabControl Then
            'Neues Tab öffnen
            aMadaTabPage = New MadaTabPage(mMainForm, unzippedFolder)
            aMadaTabPage.Text = "Mada"
            TabPages.Add(aMadaTabPage)
            'SelectTab
            SelectTab(TabPages.Count - 1)
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Fanuc archives get the F variant and every other archive type the V variant. The result of
    ''' the variant is returned.
    ''' </summary>
    Public Function AddMadaTab(ByVal unzippedFolder As String) As Boolean  '3.11.2016

        ' The variant follows the form's current mArchivType at the moment of the call.
        If mMainForm.mArchivType = Globals.ArchivTypes.Fanuc Then   '3.11.2016
            Return AddMadaTabF(unzippedFolder)                     '3.11.2016
        Else                                                '3.11.2016
            Return AddMadaTabV(unzippedFolder)                    '3.11.2016
        End If                                              '3.11.2016
    End Function

    ''' <summary>
    ''' Same steps as AddMadaTabV, but it builds a MadaTabPageF. It shares the "Mada" caption, so an
    ''' existing page from either variant blocks a second one.
    ''' </summary>
    Public Function AddMadaTabF(ByVal unzippedFolder As String) As Boolean '3.11.2016
        Dim aMadaTabPageF As MadaTabPageF
        Dim i As Integer = 0

        If TabPages.Count > 0 Then
            For i = 0 To TabPages.Count - 1
                If TabPages(i).Text = "Mada" Then
                    'auf bereits geöffneten Tab positionieren
                    SelectTab(i)
                    Return True
                End If
            Next
        End If

        If Me Is mMainForm.mActiveMainTabControl Then
            'Neues Tab öffnen
            aMadaTabPageF = New MadaTabPageF(mMainForm, unzippedFolder)
            aMadaTabPageF.Text = "Mada"
            TabPages.Add(aMadaTabPageF)
            'SelectTab
            SelectTab(TabPages.Count - 1)
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' fileTypeElse, the default, means "detect": the type then comes from Globals.getFileType, and
    ''' none stops with a message. Passing fileTypeElse explicitly also triggers detection, so its
    ''' own Case is reached only when detection returns it. The result is set by assigning to the
    ''' function name, and every target is called with default arguments, so nothing is positioned.
    ''' </summary>
    Public Function addTab(ByVal aPath As String, Optional ByVal fileType As FileTypes = FileTypes.fileTypeElse) As Boolean
        Dim aFileType As FileTypes
        If fileType = FileTypes.fileTypeElse Then
            aFileType = Globals.getFileType(aPath)
            If aFileType = FileTypes.none Then
                MsgBox("Unable to open File")
                Return False
            End If
        Else
            aFileType = fileType
        End If

        Select Case aFileType
            ' Both fileTypeFolge and fileTypeUp open through AddFolgeTab.
            Case FileTypes.fileTypeFolge
                addTab = AddFolgeTab(aPath)
            Case FileTypes.fileTypeUp
                addTab = AddFolgeTab(aPath)
            Case FileTypes.fileTypeVkrcMakro
                addTab = AddMakroTab(aPath)
            Case FileTypes.fileTypeSchritt
                addTab = AddSchrittTab(aPath)
            Case FileTypes.fileTypeMakroSps
                addTab = AddMakroTab(aPath)
            Case FileTypes.fileTypeTrigger
                addTab = AddTriggerTab(aPath)
            Case FileTypes.fileTypeCommon
                addTab = AddCommonTab(aPath)
            Case FileTypes.fileTypeFolgeKrc
                Dim aSrcUnit As SrcUnitKrc
                ' Building a SrcUnitKrc serves only as a test, and the instance is not used
                ' afterwards. If construction throws, the file opens as a plain KrcTabPage, and
                ' Exit Function returns the value already assigned to addTab.
                Try
                    aSrcUnit = New SrcUnitKrc(aPath, aPath)
                Catch ex As Exception

                    'maybe an ini Files
                    addTab = AddKrcTab(aPath)
                    Exit Function
                End Try
                addTab = AddFolgeTabKrc(aPath)
            Case FileTypes.fileTypeKrc
                addTab = AddKrcTab(aPath)
            Case FileTypes.fileTypeFProg
                addTab = AddProgTab(aPath)
            Case FileTypes.fileTypeAbb
                addTab = AddAbbTab(aPath)
            Case FileTypes.fileTypekfd
                addTab = AddKrcTab(aPath)
            Case FileTypes.fileTypeElse
                addTab = False
            Case Else
                addTab = False
        End Select
    End Function

    ''' <summary>
    ''' Lower-cases the name and compares it with sameFileName. A match is selected as a side
    ''' effect, and that page's getFileType is returned. FileTypes.none means no page here shows the
    ''' file.
    ''' </summary>
    Public Function isOpen(ByVal aFilename As String) As FileTypes
        Dim tPage As TabPage = Nothing

        aFilename = aFilename.ToLower()
        For i = 0 To TabPages.Count - 1
            tPage = TabPages(i)
            If sameFileName(aFilename, (TryCast(tPage, BaseTabPage)).mFileName) Then
                'auf bereits geöffneten Tab positionieren
                SelectTab(tPage)
                'alten Filetype zurückgeben
                Return (TryCast(tPage, BaseTabPage)).getFileType()
            End If
        Next
        Return FileTypes.none
    End Function

    ''' <summary>
    ''' Removes the first page that matches, without any save prompt, unlike closeTab. Returning
    ''' right after Remove keeps the loop from running on over shifted indexes. With no pages, or no
    ''' match, the result is False.
    ''' </summary>
    Public Function removeTab(ByVal aFilename As String) As Boolean
        Dim tPage As TabPage = Nothing

        aFilename = aFilename.ToLower
        If TabPages.Count = 0 Then
            GoTo NoTab
        End If
        For i = 0 To TabPages.Count - 1
            tPage = TabPages(i)
            If sameFileName(aFilename, (TryCast(tPage, BaseTabPage)).mFileName) Then
                TabPages.Remove(tPage)
                Return True
            End If
        Next
NoTab:
        Return False
    End Function

    ''' <summary>
    ''' Enables or disables the form's user list boxes and buttons to fit the page type of
    ''' SelectedTab. Only ArchivTypes.None is handled; for other archive types the controls keep
    ''' their state. It always finishes by making this control the active one.
    ''' </summary>
    Public Sub SetNonArchivControls()
        If TabCount > 0 Then

            Dim aBaseTextBox As BaseTextBox = Globals.mMDIParent.getActiveBaseTextBox()

            ' The first matching TypeOf branch wins. Controls a branch does not assign keep their
            ' previous state; for example mLbUser83 is set only by the 83, 8 and 5 branches.
            Select Case mMainForm.mArchivType
                ' Example: a FolgeTabPage8 enables mLbUser8, mLbUserR8, mLbUserS, btUserIniVkrc8,
                ' btMakroUserR8 and btMakroUserS, and disables the 5, 83 and Fanuc controls.
                Case Globals.ArchivTypes.None
                    If TypeOf SelectedTab Is FolgeTabPage83 Then
                        mMainForm.mLbUser5.Enabled = False
                        mMainForm.mLbUser8.Enabled = False
                        mMainForm.mLbUser83.Enabled = True
                        mMainForm.mLbUserR8.Enabled = False
                        mMainForm.mLBUserR83.Enabled = True
                        mMainForm.mLbUserS.Enabled = True

                        mMainForm.mFanucArgn.Enabled = False

                        mMainForm.btUserIniVkrc5.Enabled = False
                        mMainForm.btUserIniVkrc8.Enabled = False
                        mMainForm.btUserIniVkrc83.Enabled = True

                        mMainForm.btMakroUserR8.Enabled = False
                        mMainForm.btMakroUserR83.Enabled = True
                        mMainForm.btMakroUserS.Enabled = True

                        mMainForm.btFanucUser.Enabled = False

                    ElseIf TypeOf SelectedTab Is FolgeTabPage8 Then
                        mMainForm.mLbUser5.Enabled = False
                        mMainForm.mLbUser8.Enabled = True
                        mMainForm.mLbUser83.Enabled = False
                        mMainForm.mLbUserR8.Enabled = True
                        mMainForm.mLBUserR83.Enabled = False
                        mMainForm.mLbUserS.Enabled = True

                        mMainForm.mFanucArgn.Enabled = False

                        mMainForm.btUserIniVkrc5.Enabled = False
                        mMainForm.btUserIniVkrc8.Enabled = True
                        mMainForm.btUserIniVkrc83.Enabled = False

                        mMainForm.btMakroUserR8.Enabled = True
                        mMainForm.btMakroUserR83.Enabled = False
                        mMainForm.btMakroUserS.Enabled = True

                        mMainForm.btFanucUser.Enabled = False
                    ElseIf TypeOf SelectedTab Is FolgeTabPage5 Then
                        mMainForm.mLbUser5.Enabled = True
                        mMainForm.mLbUser8.Enabled = False
                        mMainForm.mLbUser83.Enabled = False
                        mMainForm.mLbUserR8.Enabled = False
                        mMainForm.mLBUserR83.Enabled = False
                        mMainForm.mLbUserS.Enabled = False

                        mMainForm.mFanucArgn.Enabled = False

                        mMainForm.btUserIniVkrc5.Enabled = True
                        mMainForm.btUserIniVkrc8.Enabled = False
                        mMainForm.btUserIniVkrc83.Enabled = False

                        mMainForm.btMakroUserR8.Enabled = False
                        mMainForm.btMakroUserR83.Enabled = False
                        mMainForm.btMakroUserS.Enabled = False

                        mMainForm.btFanucUser.Enabled = False
                    ElseIf TypeOf SelectedTab Is FolgeTabPageF Then
                        mMainForm.mLbUser5.Enabled = False
                        mMainForm.mLbUser8.Enabled = False
                        mMainForm.mLbUserR8.Enabled = False
                        mMainForm.mLBUserR83.Enabled = False
                        mMainForm.mLbUserS.Enabled = False

                        mMainForm.mFanucArgn.Enabled = True

                        mMainForm.btUserIniVkrc5.Enabled = False
                        mMainForm.btUserIniVkrc8.Enabled = False
                        mMainForm.btUserIniVkrc83.Enabled = False

                        mMainForm.btMakroUserR8.Enabled = False
                        mMainForm.btMakroUserR83.Enabled = False
                        mMainForm.btMakroUserS.Enabled = False

                        mMainForm.btFanucUser.Enabled = True
                    ElseIf TypeOf SelectedTab Is MakroTabPage Then
                        mMainForm.mLbUser5.Enabled = True
                        mMainForm.mLbUser8.Enabled = True
                        mMainForm.mLbUserR8.Enabled = True
                        mMainForm.mLBUserR83.Enabled = True
                        mMainForm.mLbUserS.Enabled = True

                        mMainForm.mFanucArgn.Enabled = False

                        mMainForm.btUserIniVkrc5.Enabled = True
                        mMainForm.btUserIniVkrc8.Enabled = True
                        mMainForm.btUserIniVkrc83.Enabled = False

                        mMainForm.btMakroUserR8.Enabled = True
                        mMainForm.btMakroUserR83.Enabled = True
                        mMainForm.btMakroUserS.Enabled = True

                        mMainForm.btFanucUser.Enabled = False
                    Else
                        ' Pages of any other class, such as CommonTabPage, enable every control in
                        ' the group.
                        mMainForm.mLbUser5.Enabled = True
                        mMainForm.mLbUser8.Enabled = True
                        mMainForm.mLbUserR8.Enabled = True
                        mMainForm.mLBUserR83.Enabled = True
                        mMainForm.mLbUserS.Enabled = True

                        mMainForm.mFanucArgn.Enabled = True

                        mMainForm.btUserIniVkrc5.Enabled = True
                        mMainForm.btUserIniVkrc8.Enabled = True
                        mMainForm.btUserIniVkrc83.Enabled = True

                        mMainForm.btMakroUserR8.Enabled = True
                        mMainForm.btMakroUserR83.Enabled = True
                        mMainForm.btMakroUserS.Enabled = True

                        mMainForm.btFanucUser.Enabled = True

                    End If
            End Select
        Else
            ' With no tabs left, only the language text list is cleared; the buttons keep their
            ' last state.
            mMainForm.mLangTexteList.Items.Clear()

        End If

        ' Runs in every case. The Add methods create pages only in the control stored here, so
        ' calling this sends later opens to this control.
        mMainForm.mActiveMainTabControl = Me
    End Sub

    ''' <summary>
    ''' Runs on a click on the tab strip. It tells the form about the selected page, keeps the two
    ''' most recent editors, refreshes the buttons and makes this control active.
    ''' </summary>
    Private Sub MainTabControl_Click(sender As Object, e As EventArgs) Handles Me.Click
        'nur wegen MadaControlCenter.. zum aktiven Editor machen... 9.12.2014
        Dim aBaseTextBox As BaseTextBox = Globals.mMDIParent.getActiveBaseTextBox
        ' getActiveBaseTextBox may yield Nothing, and TypeOf Nothing is False, which skips the
        ' editor tracking.
        If TypeOf aBaseTextBox Is BaseTextBox Then
            ' SelectedTab is cast directly, so it must be a BaseTabPage here.
            aBaseTextBox.mMainForm.activeTabChanged(DirectCast(SelectedTab, BaseTabPage))
            ' mActiveBaseTextBoxes immer den zuletzt aktiven BaseTextBox zuordnen. oder bei neuem Mode woanders umsetzen
            If Not (MDIParent1.mFirstActiveEditor Is aBaseTextBox Or
             MDIParent1.mSecondActiveEditor Is aBaseTextBox) Then
                ' Reached only when the clicked editor is in neither slot. The old first editor
                ' moves to second, then the clicked one becomes first. Example: first A, second B,
                ' a click in C gives first C and second A. Clicking A or B changes nothing.
                If Not MDIParent1.mFirstActiveEditor Is aBaseTextBox Then
                    If Not MDIParent1.mFirstActiveEditor Is Nothing Then
                        MDIParent1.mSecondActiveEditor = MDIParent1.mFirstActiveEditor
                    End If
                End If
                MDIParent1.mFirstActiveEditor = aBaseTextBox   '18.07.16 Grundlage für Vergleich..
            End If
        End If

        ' Comes after the editor tracking and also sets this control as mActiveMainTabControl.
        SetNonArchivControls()

        ' Compares the form caption with the localized no-archive text; only then is the path info
        ' refreshed.
        If mMainForm.Text = MyLocals.StrKeinArchiv Then
            'MadaControlCenter auf aktives Objekt positionieren..
            mMainForm.updatePathInfo() '5.07.18 Besser ..sonst bleibt .....
        End If

    End Sub

    ''' <summary>
    ''' Passes the font to every page in tab order. The typed loop variable converts each page, so
    ''' all pages must be BaseTabPage.
    ''' </summary>
    Public Sub SetFont(ByVal aFont As Font)
        Dim tPage As BaseTabPage
        For Each tPage In TabPages
            tPage.setFont(aFont)
        Next
    End Sub
    ''' <summary>
    ''' Skips pages that are not BaseTabPage and pages whose mTextBox is Nothing, because TypeOf on
    ''' Nothing is False. Each remaining text box is searched by the dialog in tab order.
    ''' </summary>
    Public Sub InAllenTabsSuchen(ByVal aProgSuchDlg As ProgSuchDlg)
        For Each tPage As TabPage In Me.TabPages
            If TypeOf tPage Is BaseTabPage Then
                If TypeOf (DirectCast(tPage, BaseTabPage)).mTextBox Is BaseTextBox Then
                    aProgSuchDlg.inTextBoxSuchen(DirectCast(tPage, BaseTabPage).mTextBox)
                End If
            End If
        Next

    End Sub

    ''' <summary>
    ''' True when at least one page reports IsDirty. Every page is still read, and all must be
    ''' BaseTabPage.
    ''' </summary>
    Public Function getDirtyFlag() As Boolean
        '04.09.09 damit Archiv zuerst nicht verschlossen wird.
        Dim tPage As BaseTabPage
        Dim flag As Boolean = False
        Dim tFlag As Boolean

        For Each tPage In TabPages
            tFlag = tPage.IsDirty '04.09.09
            ' Once flag is True it stays True. Example: clean, dirty, clean gives True. No pages
            ' gives False.
            If Not flag Then flag = tFlag
        Next
        Return flag
    End Function
    ''' <summary>
    ''' Calls CommitFolgen on every page in tab order; all pages must be BaseTabPage.
    ''' </summary>
    Public Sub Commit() '04.09.09
        Dim tPage As BaseTabPage

        For Each tPage In TabPages
            tPage.CommitFolgen()
        Next
    End Sub

    ''' <summary>
    ''' Calls calValues on every page in tab order; all pages must be BaseTabPage.
    ''' </summary>
    Public Sub calValuesAll()
        Dim tPage As BaseTabPage

        For Each tPage In TabPages
            tPage.calValues()
        Next
    End Sub
    ''' <summary>
    ''' Asks each page's text box, in tab order, to save with closeType. Pages that are not
    ''' BaseTabPage, or have no text box, are skipped.
    ''' </summary>
    Public Sub allowClosing(ByRef e As FormClosingEventArgs, ByVal closeType As BaseTextBox.saveTypes)

        For Each aTabPage As TabPage In Me.TabPages
            If TypeOf aTabPage Is BaseTabPage Then
                Dim aBaseTextBox As BaseTextBox = DirectCast(aTabPage, BaseTabPage).mTextBox
                If TypeOf aBaseTextBox Is BaseTextBox Then
                    ' The first refusal cancels the closing and stops. Pages before it stay saved,
                    ' and later pages are not asked.
                    If Not aBaseTextBox.saveOrSaveAs(closeType) Then
                        e.Cancel = True
                        Exit Sub
                    End If
                End If
            End If
        Next aTabPage

    End Sub

    ''' <summary>
    ''' Calls Save on each page in tab order without going through saveOrSaveAs; all pages must be
    ''' BaseTabPage.
    ''' </summary>
    Public Sub saveAll()
        Dim tPage As BaseTabPage

        For Each tPage In TabPages
            tPage.Save()
        Next
    End Sub

    ''' <summary>
    ''' Closes the selected page. A BaseTabPage with a text box is removed only after saveOrSaveAs
    ''' with closeSingle returns True. One without a text box is removed directly, and other page
    ''' classes stay.
    ''' </summary>
    Public Sub closeTab()

        If Not SelectedTab Is Nothing Then
            ' The focus leaves the page first: else Mono's TabControl moves it while removing the
            ' page and reads SelectedTab at the index of the removed last page, which throws.
            Focus()
            If TypeOf SelectedTab Is BaseTabPage Then
                If Not (TryCast(SelectedTab, BaseTabPage)).mTextBox Is Nothing Then
                    ' A False result, for example when the user cancels, leaves the page open.
                    If (TryCast(SelectedTab, BaseTabPage)).mTextBox.saveOrSaveAs(BaseTextBox.saveTypes.closeSingle) Then
                        TabPages.Remove(SelectedTab)
                    End If
                Else
                    TabPages.Remove(SelectedTab)
                End If
            End If
            ' Runs whenever a tab was selected, including when the page stayed open or was not a
            ' BaseTabPage.
            mMainForm.zweiterEditorEntfernen(Me)
        End If
    End Sub

End Class
