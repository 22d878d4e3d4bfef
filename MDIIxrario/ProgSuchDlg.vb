' Implements a search-and-replace dialog over robot program files for a main form. A search starts
' from the OK button or from reInitialize. StartSearch compiles the typed text into mSearchRegex
' and then picks a route: with no archive loaded it searches the open editor tabs; otherwise it
' walks folders or the active tab, and each file goes to a reader that searches only the relevant
' lines. Every hit becomes a ListView row whose column order the col enum indexes. The shared
' counters mBlock and mWortListe must be reset per file so the Pkt and Nr columns restart. Replace
' actions hand rows to the main form and remove them from the list.
Option Infer On
Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions

Public Class ProgSuchDlg

    ''' <summary>
    ''' Bit-like values passed to the constructor and reInitialize as a plain Integer;
    ''' fileContentSearch = 7 is Folgen + Ups + Makros (1 + 2 + 4), the default that selects the
    ''' folder checkboxes.
    ''' </summary>
    Enum SearchTypes
        Folgen = 1
        Ups = 2
        Makros = 4
        currentVkrc = 8
        all = 16
        currentF = 32
        currentcommon = 64
        fileContentSearch = 7

    End Enum

    ''' <summary>
    ''' SubItem indices of a result row; they must follow the order of the Cols.Add calls in the
    ''' constructor and the SubItems.Add calls in addListItem, where index 0 is the item's own Text.
    ''' </summary>
    Enum col
        datei = 0
        block = 1
        text = 2
        pfad = 3
        nr = 4
        wort = 5
    End Enum
    Private mSpsUnit As SpsUnit
    Private mMainForm As MainFormExt = Nothing
    ''' <summary>
    ''' Holds the search text as entered, lowered when the search is case-insensitive, because
    ''' inTextSuchen lowers each line the same way before matching.
    ''' </summary>
    Public mSearchText As String = ""
    ''' <summary>
    ''' Per-file occurrence counters behind the Nr column; the file readers clear it, and
    ''' renumListItems rebuilds it after a single replace.
    ''' </summary>
    Private mWortListe As New List(Of WortEintrag)
    ''' <summary>
    ''' Rebuilt by every createRegex call, including the per-word calls during Replace All, so it
    ''' holds the last pattern built.
    ''' </summary>
    Public mSearchRegex As Regex
    Public mSearchRegexString As String
    Public mReplaceText As String

    ''' <summary>
    ''' Matches lines holding ": J ", ": L " or ": C ", or lines that start with an optional ";FOLD"
    ''' run and digits followed by PTP, LIN, CIR, KLIN or KCIR; each matching line bumps mBlock.
    ''' </summary>
    Private rxMov As New Regex(":\s*J |:\s*L |:\s*C |" & _
                                   "^\s*(;\s*FOLD)*\d*\s*PTP|" & _
                                   "^\s*(;\s*FOLD)*\d*\s*LIN|" & _
                                   "^\s*(;\s*FOLD)*\d*\s*CIR|" & _
                                   "^\s*(;\s*FOLD)*\d*\s*KLIN|" & _
                                   "^\s*(;\s*FOLD)*\d*\s*KCIR")

    ''' <summary>
    ''' Count of motion lines seen so far in the current file, written into the Pkt column of each
    ''' hit found after them.
    ''' </summary>
    Private mBlock As Integer = 0

    Public Sub New(ByVal aMainForm As MainFormExt, _
                   Optional ByVal aSearchType As Integer = 7)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' The dialog registers itself on the main form before reInitialize runs, because
        ' reInitialize may start a search at once.
        mMainForm = aMainForm
        TbPath.Text = mMainForm.mUnzippedPath
        mMainForm.mSuchDlg = Me
        mSpsUnit = New SpsUnit(Nothing, mMainForm, _
                               Globals.ArchivTypes.VKRC5)

        ' Add any initialization after the InitializeComponent() call.
        Dim Cols As ListView.ColumnHeaderCollection = ListView1.Columns

        ' Column order here must match the col enum, since replace and renumbering read cells by
        ' those indices.
        Cols.Add("Datei", 100, HorizontalAlignment.Left)
        Cols.Add("Pkt", 30, HorizontalAlignment.Right)
        Cols.Add("Zeile", 300, HorizontalAlignment.Left)
        Cols.Add("Pfad", 200, HorizontalAlignment.Left)
        Cols.Add("Nr", 30, HorizontalAlignment.Right)
        Cols.Add("Wort", 30, HorizontalAlignment.Left)

        ListView1.FullRowSelect = True
        ListView1.GridLines = True
        ListView1.HideSelection = False
        ListView1.Sorting = SortOrder.None
        ' Runs after the columns exist, since reInitialize can fill the list right away.
        reInitialize(aSearchType)
        ' With no archive loaded only the All-tabs or current-tab modes make sense, so the folder
        ' checkboxes are locked and current-tab mode is preset.
        If mMainForm.Text = MyLocals.StrKeinArchiv Then
            CheckBoxFolgen.Enabled = False
            CheckBoxUPs.Enabled = False
            CheckBoxMakros.Enabled = False
            CbAll.Enabled = True
            CbCurrent.Enabled = True
            CbCurrent.Checked = True
            TbPath.Text = "kein Archiv"
        Else
            TbPath.Text = mMainForm.mUnzippedPath
        End If

        ' Restores the saved display style: 0 hide, 1 transparent, 2 stay on top; SaveDisplayStyle
        ' writes the same numbers.
        Select Case Globals.mMDIParent.mSettings.ProgSuchDlgStyle
            Case 0
                RbHide.Checked = True
            Case 1
                RbTransparent.Checked = True
            Case 2
                RbTopLevel.Checked = True
        End Select

    End Sub

    ''' <summary>
    ''' Appends one hit and records the current mBlock as its Pkt value; the returned value is
    ''' always True.
    ''' </summary>
    Public Function addListItem(ByVal aFile As FileInfo, ByVal aLine As String, _
                                ByVal counter As Integer, ByVal aWort As String) As Boolean

        Dim Item As New ListViewItem()
        Item.Text = aFile.Name
        Item.SubItems.Add(mBlock)
        Item.SubItems.Add(aLine.Trim())
        ' renumListItems groups hits by this path.
        Item.SubItems.Add(aFile.FullName)
        Item.SubItems.Add(counter)
        Item.SubItems.Add(aWort)

        ListView1.Items.Add(Item)
        BtAlleErsetzen.Enabled = True
        Return True

    End Function

    ''' <summary>
    ''' Loads the search history and last text, then sets the scope checkboxes from aSearchType;
    ''' values other than the ones handled leave the checkboxes as they were.
    ''' </summary>
    Public Sub reInitialize(ByVal aSearchType As Integer)

        CoSearchText.Items.AddRange(Globals.mSearchTexts.ToArray())
        CoSearchText.Text = Globals.mMDIParent.mSettings.Suchtext.Trim()
        BtZeigen.Enabled = False

        ' For the default type, archive type values of 16 or above select the Folgen, UPs and
        ' Makros folders; lower values fall back to the current tab only.
        If aSearchType = 7 Then
            If CInt(mMainForm.getArchivType()) >= 16 Then
                CheckBoxFolgen.CheckState = CheckState.Checked
                CheckBoxUPs.CheckState = CheckState.Checked
                CheckBoxMakros.CheckState = CheckState.Checked
                CbCurrent.CheckState = CheckState.Unchecked
                CbAll.CheckState = CheckState.Unchecked
                CheckBoxExactSearch.Checked = False
            Else
                CheckBoxFolgen.CheckState = CheckState.Unchecked
                CheckBoxUPs.CheckState = CheckState.Unchecked
                CheckBoxMakros.CheckState = CheckState.Unchecked
                CbCurrent.CheckState = CheckState.Checked
                CbAll.CheckState = CheckState.Unchecked
                CheckBoxExactSearch.Checked = False
            End If
        ElseIf aSearchType = SearchTypes.currentVkrc Then
            CheckBoxFolgen.CheckState = CheckState.Unchecked
            CheckBoxUPs.CheckState = CheckState.Unchecked
            CheckBoxMakros.CheckState = CheckState.Unchecked
            CbCurrent.CheckState = CheckState.Checked
            CbAll.CheckState = CheckState.Unchecked
            CheckBoxExactSearch.Checked = True
        ElseIf aSearchType = SearchTypes.currentF Then
            CheckBoxFolgen.CheckState = CheckState.Unchecked
            CheckBoxUPs.CheckState = CheckState.Unchecked
            CheckBoxMakros.CheckState = CheckState.Unchecked
            CbCurrent.CheckState = CheckState.Checked
            CbAll.CheckState = CheckState.Unchecked
            CheckBoxExactSearch.Checked = False
        ElseIf aSearchType = SearchTypes.currentcommon Then
            CheckBoxFolgen.CheckState = CheckState.Unchecked
            CheckBoxUPs.CheckState = CheckState.Unchecked
            CheckBoxMakros.CheckState = CheckState.Unchecked
            CbCurrent.CheckState = CheckState.Checked
            CbAll.CheckState = CheckState.Unchecked
            CheckBoxExactSearch.Checked = False
        End If
        ' The enable states depend on the checkbox states just set, so these calls must come after
        ' them.
        dimFUMButtons()
        dimAllControls()
        ' The three current-tab presets search immediately when a text is already present; the
        ' folder preset waits for the user.
        If ((aSearchType = SearchTypes.currentVkrc) Or _
            (aSearchType = SearchTypes.currentF)) Or _
            (aSearchType = SearchTypes.currentcommon) Then
            If CoSearchText.Text.Trim() <> "" Then
                StartSearch()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Builds the pattern in mSearchRegexString, compiles it into mSearchRegex and returns the
    ''' string; an invalid pattern throws ArgumentException from the Regex constructor.
    ''' </summary>
    Private Function createRegex(ByVal aSearchText As String) As String
        mSearchRegexString = ""

        ' In plain-text mode each character found in Globals.mSatzzeichen gets a backslash so the
        ' regex treats it literally.
        If CbRegex.Checked = False Then
            For i As Integer = 0 To aSearchText.Length - 1
                If Globals.mSatzzeichen.Contains(aSearchText(i)) Then
                    mSearchRegexString &= "\"
                End If
                mSearchRegexString &= aSearchText(i)
            Next
        Else
            mSearchRegexString = aSearchText
        End If

        ' Whole-word mode requires whitespace or a line edge on both sides, so the match includes
        ' the surrounding spaces; Replace All pads the replacement text to match.
        If Me.CheckBoxExactSearch.Checked Then
            mSearchRegexString = "(^|\s)" & mSearchRegexString & "(\s|$)"

        End If

        ' suche im Falle von a[x] nur nach a[x solange kein weiteres
        ' bracket in a[x] vorhanden ist. # 2507
        Dim index As Integer = mSearchRegexString.IndexOf("\]")
        ' Everything from the first escaped ] onward is cut off and replaced by a group matching
        ' ':' or ']'. With ] and [ escaped, "a[x]" becomes "a\[x\]"; cutting at index 4 gives
        ' "a\[x(\:|\])", which matches "a[x]" and "a[x:". The cut also drops a trailing (\s|$)
        ' from whole-word mode.
        If index > 0 Then
            Dim suchString As String = mSearchRegexString.Substring(0, index)
            suchString &= "(\:|\])"
            mSearchRegexString = suchString
        Else
            ' The same cut applies at the first escaped colon when there is no bracket; a hit at
            ' index 0 is not cut.
            index = mSearchRegexString.IndexOf("\:")
            If index > 0 Then
                Dim suchString As String = mSearchRegexString.Substring(0, index)
                suchString &= "(\:|\])"
                mSearchRegexString = suchString
            End If
        End If

        mSearchRegex = New Regex(mSearchRegexString)
        Return mSearchRegexString
    End Function

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        StartSearch()
    End Sub

    ''' <summary>
    ''' Adds the text to the combo box and the global history only when it differs from the last
    ''' saved search and is not listed yet; StartSearch must call this before it overwrites
    ''' Suchtext.
    ''' </summary>
    Private Sub addHistory()
        If Not (Globals.mMDIParent.mSettings.Suchtext = CoSearchText.Text) Then
            Dim vorhanden As Boolean = False
            For Each vItem As String In CoSearchText.Items
                If vItem = CoSearchText.Text Then
                    vorhanden = True
                End If
            Next
            If vorhanden = False Then
                CoSearchText.Items.Add(CoSearchText.Text)
                Globals.mSearchTexts.LimitedPush(CoSearchText.Text)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Order matters: history first, then the regex, which every reader uses through mSearchRegex,
    ''' then the route chosen by whether an archive is loaded.
    ''' </summary>
    Private Sub StartSearch()

        addHistory()

        Globals.mMDIParent.mSettings.Suchtext = CoSearchText.Text
        mWortListe.Clear()
        If cbCaseSensitive.Checked = False Then
            mSearchText = CoSearchText.Text.ToLower()
        Else
            mSearchText = CoSearchText.Text
        End If
        ' A malformed pattern is reported and the search is dropped without touching the current
        ' result list.
        Try
            createRegex(mSearchText)
        Catch ex As ArgumentException
            MsgBox(ex.Message)
            Return
        End Try
        If mMainForm.Text = MyLocals.StrKeinArchiv Then
            startSucheOhneArchiv()
        Else
            Suchen()
        End If
    End Sub

    ''' <summary>
    ''' Shows the first selected hit in the main form: it is a new tab when an archive is loaded,
    ''' otherwise the existing tab. The dialog then minimizes or goes half transparent according to
    ''' the style radio buttons, and the Activated handler restores full opacity.
    ''' </summary>
    Private Sub showaResult()
        Dim EItem As ListViewItem = Nothing
        For i As Integer = 0 To ListView1.Items.Count - 1
            EItem = ListView1.Items(i)
            If EItem.Selected Then Exit For
        Next i

        If Not EItem Is Nothing Then
            If CbAll.Checked And MDIParent1.mSettings.UebersetzenLang Then
                MsgBox("Showing results may not work while showing IO-Comments")
            End If
            If mMainForm.Text = MyLocals.StrKeinArchiv Then
                mMainForm.showTabofSearchResult(EItem)
            Else
                mMainForm.addTabofSearchResult(EItem)
            End If
            ' Single replace is only offered after a hit has been shown, because
            ' replaceTextOfSearchResult works on the shown location.
            BtErsetzen.Enabled = True
            BtAlleErsetzen.Enabled = True
            If RbHide.Checked Then
                Me.WindowState = FormWindowState.Minimized
            ElseIf RbTransparent.Checked Then
                Me.Opacity = 0.5
            End If
        End If
    End Sub

    Private Sub ListView1_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListView1.DoubleClick
        showaResult()
    End Sub

    Private Sub ListView1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListView1.Click
        ' A plain click may change the selection without showing it, so single replace is disabled
        ' until the hit is shown again.
        BtErsetzen.Enabled = False
    End Sub

    ''' <summary>
    ''' Replaces every listed hit. Rows are walked from last to first so RemoveAt(i) never shifts a
    ''' row that is still to be visited.
    ''' </summary>
    Private Sub BtAlleErsetzen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtAlleErsetzen.Click
        Dim EItem As ListViewItem = Nothing
        deselectAll()
        ListView1.Enabled = False
        MDIParent1.mIsCommitting = True
        Dim i As Integer
        Dim reiter As String = ""
        Dim reiterNEU As String = ""
        ' Keys are the found words within one file; Hashtable.Add throws on a duplicate key, so
        ' the inner catch skips words already replaced in that file.
        Dim zeile As New Hashtable

        If CheckBoxExactSearch.Checked Then
            ' Whole-word matches include one surrounding whitespace character on each side, so the
            ' replacement is padded with spaces to keep words apart.
            mReplaceText = " " & TbErsetzen.Text & " "
        Else
            mReplaceText = TbErsetzen.Text
        End If

        For i = ListView1.Items.Count - 1 To 0 Step -1
            Try
                ListView1.Items(i).Selected = True

                EItem = ListView1.Items(i)

                ' The set of handled words is cleared when the file-name column changes, so the
                ' same word is replaced again in the next file.
                If Not reiter = EItem.SubItems(col.datei).Text Then
                    zeile.Clear()
                End If

                reiter = EItem.SubItems(col.datei).Text
                reiterNEU = EItem.SubItems(col.wort).Text

                Try

                    zeile.Add(reiterNEU, "nix")

                    ' The hit is shown first so the main form has the file open before
                    ' replaceAllTextOfSearchResult runs on its path.
                    showaResult()
                    Dim vWort As String = EItem.SubItems(col.wort).Text
                    ' In regex mode the found word is escaped so createRegex, which then skips its
                    ' own escaping, matches it literally.
                    If CbRegex.Checked Then vWort = Regex.Escape(vWort)
                    ' createRegex also rebuilds mSearchRegex from this word as a side effect.
                    mMainForm.replaceAllTextOfSearchResult(createRegex(vWort), _
                                                           mReplaceText, EItem.SubItems(col.pfad).Text)

                Catch inner As Exception
                End Try
                ' The row is removed whether or not its replace ran, because the word's other hits
                ' in that file were already handled by the replace-all call.
                ListView1.Items.RemoveAt(i)
            Catch ex As Exception
                MsgBox(ex.Message)
            End Try
        Next i
        If Not EItem Is Nothing Then
            MDIParent1.mIsCommitting = False
            ListView1.Enabled = True
            BtErsetzen.Enabled = False
            BtAlleErsetzen.Enabled = False
        End If
    End Sub

    Private Sub deselectAll()
        For i As Integer = 0 To ListView1.Items.Count - 1
            ListView1.Items(i).Selected = False
        Next i
    End Sub

    ''' <summary>
    ''' Replaces only the selected hit, removes its row and renumbers the remaining rows. It then
    ''' selects the row that moved into the same index, or the new last row, and shows it so the
    ''' user can step through the hits.
    ''' </summary>
    Private Sub BtErsetzen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtErsetzen.Click

        Dim EItem As ListViewItem = Nothing
        Dim i As Integer
        For i = 0 To ListView1.Items.Count - 1
            EItem = ListView1.Items(i)
            If EItem.Selected Then Exit For
        Next i

        If Not EItem Is Nothing Then

            mMainForm.replaceTextOfSearchResult(TbErsetzen.Text, EItem)
            BtErsetzen.Enabled = False
            BtAlleErsetzen.Enabled = False

            ListView1.Items.RemoveAt(i)
            renumListItems()

            ' After RemoveAt the following row takes index i; when the removed row was last, i is
            ' clamped to the new last index.
            If i > ListView1.Items.Count - 1 Then
                i = ListView1.Items.Count - 1
            End If
            If ListView1.Items.Count > 0 Then
                ListView1.Items(i).Selected = True
                ListView1.Select()
                showaResult()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the Nr column after a removal: counters restart at each new path and count each
    ''' word's occurrences in list order. For hits x, y, x in one file the Nr values become 1, 1, 2.
    ''' </summary>
    Private Sub renumListItems()
        Dim reiter As String = ""
        Dim count As Integer = -1

        For i As Integer = 0 To ListView1.Items.Count - 1
            Dim EItem As ListViewItem = ListView1.Items(i)
            If Not reiter = EItem.SubItems(col.pfad).Text Then
                mWortListe.Clear()
                reiter = EItem.SubItems(col.pfad).Text
            End If
            count = getFindCounter(EItem.SubItems(col.wort).Text)
            EItem.SubItems(col.nr).Text = count.ToString()

        Next i

    End Sub

    ''' <summary>
    ''' Returns how many times aWort has now been seen since the last clear of mWortListe, adding a
    ''' new entry with count 1 on first sight; matching is exact and case-sensitive.
    ''' </summary>
    Private Function getFindCounter(ByVal aWort As String) As Integer
        Dim vWort As WortEintrag
        For Each vWort In mWortListe
            If aWort = vWort.Wort Then
                vWort.Anzahl += 1
                Return vWort.Anzahl
            End If
        Next
        vWort = New WortEintrag
        vWort.Wort = aWort
        vWort.Anzahl = 1
        mWortListe.Add(vWort)
        Return vWort.Anzahl
    End Function


    ''' <summary>
    ''' Returns the text after "%P 2:" up to the next comma or the line end; "%P 2:ABC,DEF" gives
    ''' "ABC", and a line without the marker gives an empty string.
    ''' </summary>
    Function getBackParaBlock(ByVal aLine As String) As String
        Dim pos As Integer = aLine.IndexOf("%P 2:")
        If pos = -1 Then ' Es kann nur Nr. 2 sein
            Return ""
        Else
            Dim ss As String = ""
            For i As Integer = pos + 5 To aLine.Length - 1
                If aLine(i) = "," Then
                    Exit For
                Else
                    ss &= aLine(i)
                End If
            Next
            Return ss
        End If
    End Function

    ''' <summary>
    ''' Core matcher used by every reader: it counts a motion line into mBlock, then lists each
    ''' match on the line as a separate hit with its running per-word count.
    ''' </summary>
    Function inTextSuchen(ByVal aFile As FileInfo, ByVal aLineOriginal As String) As Boolean

        Dim searchStartPos As Integer = 0
        Dim line As String

        If cbCaseSensitive.Checked Then
            line = aLineOriginal
        Else
            line = aLineOriginal.ToLower()
        End If

        ' The motion test uses the original line, so its pattern stays case-sensitive even when
        ' the search is not.
        If rxMov.IsMatch(aLineOriginal) Then
            mBlock += 1
        End If

        Do While searchStartPos <= line.Length - 1
            Dim match As Match = mSearchRegex.Match(line, searchStartPos)

            If match.Success Then
                ' Advancing by at least one character keeps a zero-length match from repeating at
                ' the same position forever.
                searchStartPos = match.Index + Math.Max(match.Length, 1)

                ' Die Originalzeile muss übergeben werden, sonst beim Aufruf von SelectZeile
                ' mehrfaches Auswählen
                Dim gefundeneSuchStelle As Integer = line.IndexOf(match.Value, match.Index)
                ' The word is cut from the original line so the hit keeps its real casing, while
                ' matching ran on the lowered copy at the same positions.
                Dim gefundenesWort As String = aLineOriginal.Substring(gefundeneSuchStelle, match.Length)
                addListItem(aFile, aLineOriginal, getFindCounter(gefundenesWort), gefundenesWort.Trim())

            Else
                searchStartPos = line.Length
            End If
        Loop

    End Function

    ''' <summary>
    ''' Searches an editor's current lines, resetting the block and word counters so its numbering
    ''' starts fresh.
    ''' </summary>
    Function inTextBoxSuchen(ByVal aTextBox As BaseTextBox) As Boolean
        mBlock = 0
        If aTextBox Is Nothing Then Return False
        mWortListe.Clear()

        Dim actFiInfo As New FileInfo(aTextBox.mFilename)
        Dim lines() As String = aTextBox.Lines()
        For i As Integer = 0 To lines.Length - 1
            inTextSuchen(actFiInfo, lines(i))
        Next i
        Return True

    End Function

    ''' <summary>
    ''' Returns False when the file is not open in an editor, which tells callers to read it from
    ''' disk instead.
    ''' </summary>
    Function inTextBoxSuchen(ByVal aFile As FileInfo) As Boolean
        mBlock = 0
        Dim aTextBox As PrinterClass = mMainForm.getOpenTextBox(aFile.FullName)
        If aTextBox Is Nothing Then Return False

        inTextBoxSuchen(aTextBox)
        Return True

    End Function

    ''' <summary>
    ''' Reads a program file from disk and searches only text fragments: the parameter 2 value of
    ''' %VUSER lines, whole &amp;COMMENT lines, and the text between FOLD and ";%". For ";FOLD PTP
    ''' P1 ;%x" the fragment " PTP P1 " is searched. A line meeting several of these tests is
    ''' searched once per test.
    ''' </summary>
    Function inFolgeSuchen(ByVal aFile As FileInfo) As Boolean
        mBlock = 0
        mWortListe.Clear()
        Dim aLine As String
        Dim inFile As New FileStream(aFile.FullName, FileMode.Open, FileAccess.Read)
        Dim sr As New StreamReader(inFile)
        Do While sr.Peek() <> -1
            aLine = sr.ReadLine
            If aLine.Contains("%VUSER") Then
                Dim ss As String = getBackParaBlock(aLine)
                inTextSuchen(aFile, ss)
            End If

            If aLine.Contains("&COMMENT") Then
                inTextSuchen(aFile, aLine)
            End If

            Dim ifold = aLine.IndexOf("FOLD")
            Dim iCom = aLine.IndexOf(";%")

            ' Reads as (Not ifold = -1) And (iCom > ifold): a ";%" before FOLD, or no ";%", leaves
            ' the line unsearched.
            If Not ifold = -1 And iCom > ifold Then
                Dim sr2 As String
                sr2 = aLine.Substring(ifold + 4, iCom - ifold - 4)
                inTextSuchen(aFile, sr2)
            End If
        Loop
        sr.Close()
        inFile.Close()

        Return True
    End Function


    ''' <summary>
    ''' Searches only the lines between a /MN line and the next /POS line; neither marker line is
    ''' searched, because the flag is cleared before the test and set after it.
    ''' </summary>
    Function inFanucLsSuchen(ByVal aFile As FileInfo) As Boolean
        mBlock = 0
        mWortListe.Clear()
        Dim vFormatierung As Boolean = False

        Try
            Dim aLine As String
            Dim inFile As New FileStream(aFile.FullName, FileMode.Open, FileAccess.Read)
            Dim sr As New StreamReader(inFile, System.Text.Encoding.Default)
            Do While sr.Peek() <> -1
                aLine = sr.ReadLine
                If aLine.StartsWith("/POS") Then
                    vFormatierung = False
                End If
                If vFormatierung Then
                    inTextSuchen(aFile, aLine)
                End If
                If aLine.StartsWith("/MN") Then
                    vFormatierung = True
                End If
            Loop
            sr.Close()
            inFile.Close()

        Catch ex As Exception
            MsgBox("Ungültiger Dateipfad")
        End Try

        Return True
    End Function
    ''' <summary>
    ''' Searches every line of the file, with the same error handling as the .ls reader.
    ''' </summary>
    Function inCommonTextsSuchen(ByVal aFile As FileInfo) As Boolean
        mBlock = 0
        mWortListe.Clear()

        Try
            Dim aLine As String
            Dim inFile As New FileStream(aFile.FullName, FileMode.Open, FileAccess.Read)
            Dim sr As New StreamReader(inFile, System.Text.Encoding.Default)
            Do While sr.Peek() <> -1
                aLine = sr.ReadLine
                inTextSuchen(aFile, aLine)
            Loop
            sr.Close()
            inFile.Close()

        Catch ex As Exception
            MsgBox("Ungültiger Dateipfad")
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Applies the same fragment rules as inFolgeSuchen to macro files, testing &amp;COMMENT lines
    ''' before %VUSER lines.
    ''' </summary>
    Function inMakroSuchen(ByVal aFile As FileInfo) As Boolean
        mWortListe.Clear()
        Dim aLine As String
        Dim inFile As New FileStream(aFile.FullName, FileMode.Open, FileAccess.Read)
        Dim sr As New StreamReader(inFile)
        Do While sr.Peek() <> -1
            aLine = sr.ReadLine
            If aLine.Contains("&COMMENT") Then
                inTextSuchen(aFile, aLine)
            End If

            If aLine.Contains("%VUSER") Then
                Dim ss As String = getBackParaBlock(aLine)
                inTextSuchen(aFile, ss)
            End If

            Dim ifold = aLine.IndexOf("FOLD")
            Dim iCom = aLine.IndexOf(";%")
            If Not ifold = -1 And iCom > ifold Then
                Dim sr2 As String
                sr2 = aLine.Substring(ifold + 4, iCom - ifold - 4)
                inTextSuchen(aFile, sr2)
            End If
        Loop
        sr.Close()
        inFile.Close()

        Return True
    End Function

    ''' <summary>
    ''' Chooses a reader from substrings of the lowered full path, so a directory name alone can
    ''' decide the route. The tests run in order folgen, ups, makros, ".ls", so a path matching
    ''' several takes the first. Each route tries an open editor before reading from disk. Under
    ''' folgen, ups and makros only .src files are searched.
    ''' </summary>
    Private Function selectSearchMethod(ByVal aFi As FileInfo) As Boolean

        If aFi.FullName.ToLower().Contains("folgen") Then
            If aFi.Extension.ToLower() = ".src" Then
                If Not inTextBoxSuchen(aFi) Then
                    ' Within folgen, cell.src is searched line by line instead of by fragments.
                    If aFi.FullName.ToLower().Contains("cell.src") Then
                        inCommonTextsSuchen(aFi)
                    Else
                        inFolgeSuchen(aFi)
                    End If
                End If
            End If
        ElseIf aFi.FullName.ToLower().Contains("ups") Then
            If aFi.Extension.ToLower() = ".src" Then
                If Not inTextBoxSuchen(aFi) Then
                    inFolgeSuchen(aFi)
                End If
            End If
        ElseIf aFi.FullName.ToLower().Contains("makros") Then
            If aFi.Extension.ToLower() = ".src" Then
                If Not inTextBoxSuchen(aFi) Then
                    inMakroSuchen(aFi)
                End If
            End If
        ElseIf aFi.FullName.ToLower().Contains(".ls") Then
            If Not inTextBoxSuchen(aFi) Then
                inFanucLsSuchen(aFi)
            End If
        Else
            If Not inTextBoxSuchen(aFi) Then
                inCommonTextsSuchen(aFi)
            End If
        End If
        Return True

    End Function


    ''' <summary>
    ''' Searches only the top-level files of aPath. Names are matched in upper case against FOLGE,
    ''' UP and MAKRO, each gated by its checkbox and tried in that order, and every selected file is
    ''' read with the .ls reader.
    ''' </summary>
    Public Function fanucTypeSuchen(ByVal aPath As String) As Boolean

        Dim vDir As New DirectoryInfo(aPath)
        ' DirectoryInfo reports attributes of -1 for a path that does not exist, so a missing
        ' folder is skipped and still returns True.
        If vDir.Attributes <> -1 Then
            ' Liste aller Dateien

            Dim vaFiles() As FileInfo
            Try
                vaFiles = vDir.GetFiles
            Catch ex As Exception
                Return False
            End Try

            For Each vFi As FileInfo In vaFiles
                If vFi.Name.ToUpper.Contains("FOLGE") And CheckBoxFolgen.CheckState = CheckState.Checked Then
                    If Not inTextBoxSuchen(vFi) Then
                        inFanucLsSuchen(vFi)
                    End If
                ElseIf vFi.Name.ToUpper.Contains("UP") And CheckBoxUPs.CheckState = CheckState.Checked Then
                    If Not inTextBoxSuchen(vFi) Then
                        inFanucLsSuchen(vFi)
                    End If
                ElseIf vFi.Name.ToUpper.Contains("MAKRO") And CheckBoxMakros.CheckState = CheckState.Checked Then
                    If Not inTextBoxSuchen(vFi) Then
                        inFanucLsSuchen(vFi)
                    End If
                End If
            Next
        End If
        Return True
    End Function


    ''' <summary>
    ''' Not recursive: only files directly in aPath are dispatched; SearchAll supplies the
    ''' subfolders.
    ''' </summary>
    Public Function inPfadSuchen(ByVal aPath As String) As Boolean

        Dim vDir As New DirectoryInfo(aPath)
        If vDir.Attributes <> -1 Then
            ' Liste aller Dateien

            Dim vaFiles() As FileInfo
            Try
                vaFiles = vDir.GetFiles
            Catch ex As Exception
                Return False
            End Try

            For Each vFi As FileInfo In vaFiles
                selectSearchMethod(vFi)
            Next
        End If

        Return True
    End Function

    Function inReiterSuchen(ByVal aPath As String) As Boolean
        Dim vFi As New FileInfo(aPath)
        inTextBoxSuchen(vFi)
    End Function

    ''' <summary>
    ''' Route for the no-archive case: it clears the list, searches open tabs, then reports an empty
    ''' result or selects the first hit.
    ''' </summary>
    Function startSucheOhneArchiv() As Boolean
        Dim tmpCursor As Cursor = Me.Cursor
        Me.Cursor = Cursors.WaitCursor

        ListView1.Items.Clear()
        SuchenOhneArchiv()


        If ListView1.Items.Count = 0 Then
            handleNoResult()
        Else
            selectFirst()
        End If
        Me.Cursor = tmpCursor
    End Function

    Function SuchenOhneArchiv() As Boolean

        If CbAll.CheckState = CheckState.Checked Then
            Dim splitContainer1 As SplitContainer = Nothing

            ' When the main area is split, both halves may hold a tab control, and each one found
            ' is searched; otherwise only the active one is searched.
            If TypeOf mMainForm.SplitContainer1.Panel2.Controls(0) Is SplitContainer Then
                splitContainer1 = CType(mMainForm.SplitContainer1.Panel2.Controls(0), SplitContainer)
                If TypeOf splitContainer1.Panel1.Controls(0) Is MainTabControl Then
                    CType(splitContainer1.Panel1.Controls(0), MainTabControl). _
                                    InAllenTabsSuchen(Me)
                End If
                If TypeOf splitContainer1.Panel2.Controls(0) Is MainTabControl Then
                    CType(splitContainer1.Panel2.Controls(0), MainTabControl). _
                                    InAllenTabsSuchen(Me)
                End If
            Else
                mMainForm.mActiveMainTabControl.InAllenTabsSuchen(Me)
            End If

        ElseIf CbCurrent.CheckState = CheckState.Checked Then
            Dim actPage As BaseTabPage
            actPage = mMainForm.getActiveBaseTabPage()
            If TypeOf actPage Is BaseTabPage Then
                inReiterSuchen(actPage.mFileName)
            End If
        End If

        Return True
    End Function

    ''' <summary>
    ''' TopMost is dropped while the message box is open and restored afterward.
    ''' </summary>
    Sub handleNoResult()

        BtAlleErsetzen.Enabled = False
        BtZeigen.Enabled = False
        TopMost = False
        MsgBox("""" & CoSearchText.Text & """ wurde nicht gefunden")
        TopMost = True
    End Sub

    ''' <summary>
    ''' Route when an archive is loaded. All mode searches the Fanuc root plus its ENGLISH folder
    ''' without recursion, or every folder under TbPath for other archives. Current mode searches
    ''' the active tab, and otherwise the checked program folders are searched.
    ''' </summary>
    Function Suchen() As Boolean

        Dim tmpCursor As Cursor = Me.Cursor
        Me.Cursor = Cursors.WaitCursor

        BtErsetzen.Enabled = False

        ListView1.Items.Clear()

        If CbAll.CheckState = CheckState.Checked Then
            If mMainForm.mArchivType = Globals.ArchivTypes.Fanuc Then
                If Directory.Exists(mMainForm.mUnzippedPath & "\" & "ENGLISH") Then
                    inPfadSuchen(mMainForm.mUnzippedPath)
                    inPfadSuchen(mMainForm.mUnzippedPath & "\" & "ENGLISH")
                Else
                    inPfadSuchen(mMainForm.mUnzippedPath)
                End If
            Else
                SearchAll()

            End If
        ElseIf CbCurrent.CheckState = CheckState.Checked Then
            Dim actPage As BaseTabPage
            actPage = mMainForm.getActiveBaseTabPage()
            If TypeOf actPage Is BaseTabPage Then
                inReiterSuchen(actPage.mFileName)
            End If
        Else
            If mMainForm.mArchivType = Globals.ArchivTypes.Fanuc Then
                If Directory.Exists(mMainForm.mUnzippedPath & "\" & "ENGLISH") Then
                    fanucTypeSuchen(mMainForm.mUnzippedPath & "\" & "ENGLISH")
                Else
                    fanucTypeSuchen(mMainForm.mUnzippedPath)
                End If
            Else
                ' Non-Fanuc folder search uses the fixed KRC\R1 subfolders below the unzipped
                ' archive root.
                If CheckBoxFolgen.CheckState = CheckState.Checked Then
                    inPfadSuchen(mMainForm.mUnzippedPath & "\KRC\R1" & "\" & "Folgen")
                End If
                If CheckBoxUPs.CheckState = CheckState.Checked Then
                    inPfadSuchen(mMainForm.mUnzippedPath & "\KRC\R1" & "\" & "UPs")
                End If
                If CheckBoxMakros.CheckState = CheckState.Checked Then
                    inPfadSuchen(mMainForm.mUnzippedPath & "\KRC\R1" & "\" & "Makros")
                End If
            End If
        End If

        ' The cursor is restored before any no-result message box appears.
        Me.Cursor = tmpCursor

        If ListView1.Items.Count = 0 Then
            handleNoResult()
        Else
            selectFirst()
        End If
        Return True
    End Function

    ''' <summary>
    ''' Assumes at least one row, so callers check the count first.
    ''' </summary>
    Private Sub selectFirst()
        BtAlleErsetzen.Enabled = True
        BtZeigen.Enabled = True
        ListView1.Items(0).Selected = True
    End Sub

    ''' <summary>
    ''' Collects every folder below TbPath, not the archive root, so a path chosen through
    ''' BtChangePath applies; the root is appended last, so its own files are searched after all
    ''' subfolders.
    ''' </summary>
    Private Sub SearchAll()

        Dim vAll As New List(Of String)
        GetAllFolders(TbPath.Text, vAll)
        vAll.Add(TbPath.Text)

        For i As Integer = 0 To vAll.Count - 1
            inPfadSuchen(vAll(i))
        Next

    End Sub

    ''' <summary>
    ''' Adds each directory's direct children before descending into them. Any exception, such as an
    ''' unreadable folder, ends the listing of that folder's subtree silently.
    ''' </summary>
    Private Sub GetAllFolders(ByVal aPath As String, ByRef FolderArray As List(Of String))
        Try
            Dim ss() As String = Directory.GetDirectories(aPath)
            For i As Integer = 0 To UBound(ss)
                FolderArray.Add(ss(i).ToString())

            Next i

            For i As Integer = 0 To UBound(ss)
                GetAllFolders(ss(i), FolderArray)

            Next i

        Catch ex As Exception
        End Try

    End Sub

    Private Sub ProgSuchDlg_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated

        ' Undoes the half transparency set by showaResult when the user returns to the dialog.
        Me.Opacity = 1.0
        CoSearchText.Focus()
        CoSearchText.Select()
    End Sub

    Private Sub ProgSuchDlg_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.SizeChanged
    End Sub

    Private Sub ProgSuchDlg_Deactivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Deactivate
    End Sub

    ''' <summary>
    ''' The folder checkboxes only apply when neither All nor Current is checked, and they stay
    ''' disabled when no archive type is set.
    ''' </summary>
    Private Sub dimFUMButtons()
        If CbAll.CheckState = CheckState.Checked Or _
            CbCurrent.CheckState = CheckState.Checked Then
            CheckBoxFolgen.Enabled = False
            CheckBoxUPs.Enabled = False
            CheckBoxMakros.Enabled = False
        Else
            If mMainForm.mArchivType <> Globals.ArchivTypes.None Then
                CheckBoxFolgen.Enabled = True
                CheckBoxUPs.Enabled = True
                CheckBoxMakros.Enabled = True
            End If

        End If
    End Sub

    ''' <summary>
    ''' The search root is editable only in All mode, the only mode that reads TbPath.
    ''' </summary>
    Private Sub dimAllControls()
        If CbAll.Checked Then
            TbPath.Enabled = True
            BtChangePath.Enabled = True
        Else
            TbPath.Enabled = False
            BtChangePath.Enabled = False
        End If
    End Sub

    Private Sub BtZeigen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtZeigen.Click
        showaResult()
    End Sub

    Private Sub CoSearchText_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CoSearchText.TextChanged
        If CoSearchText.Text.Length = 0 Then
            ' An empty search text disables OK, so StartSearch is not started from the button
            ' without text.
            OK_Button.Enabled = False
        Else
            OK_Button.Enabled = True
        End If
    End Sub

    Private Sub BtChangePath_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtChangePath.Click
        Dim vSuchDlg As New PathSelectDlg(mMainForm)
        If vSuchDlg.ShowDialog() = DialogResult.OK Then
            TbPath.Text = vSuchDlg.mSearchRoot
        End If
    End Sub


    Private Sub CheckBoxAll_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CbAll.CheckedChanged
        dimFUMButtons()
        dimAllControls()
    End Sub

    Private Sub CbCurrent_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CbCurrent.CheckedChanged
        dimFUMButtons()
        dimAllControls()
    End Sub

    ''' <summary>
    ''' Writes the same 0, 1, 2 codes the constructor reads back. Each radio change raises events
    ''' for both the cleared and the newly checked button, and the last write reflects the final
    ''' state.
    ''' </summary>
    Private Sub SaveDisplayStyle()
        If RbHide.Checked Then
            Globals.mMDIParent.mSettings.ProgSuchDlgStyle = 0
        ElseIf RbTransparent.Checked Then
            Globals.mMDIParent.mSettings.ProgSuchDlgStyle = 1
        Else
            Globals.mMDIParent.mSettings.ProgSuchDlgStyle = 2
        End If
    End Sub

    Private Sub RbHide_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RbHide.CheckedChanged
        SaveDisplayStyle()
    End Sub

    Private Sub RbTransparent_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RbTransparent.CheckedChanged
        SaveDisplayStyle()
    End Sub

    Private Sub RbTopLevel_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RbTopLevel.CheckedChanged
        SaveDisplayStyle()
    End Sub

End Class
