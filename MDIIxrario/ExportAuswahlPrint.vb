Imports System.IO
Imports System.Text.RegularExpressions
Imports Word = Microsoft.Office.Interop.Word

Partial Public Class ExportAuswahl

    ''' <summary>
    ''' Writes parts of the unpacked archive into a Word document as headings and tables. Each
    ''' heading and table is added at the "\endofdoc" bookmark, so the document follows the order in
    ''' which the print functions are called. printMada puts five machine-data sections under one
    ''' level-1 heading. printKrcProgs, printFolgen, printUps and printMakros each add a level-1
    ''' heading and pass folders to printAllProgsOfFolder. printKrcProg gives each program a level-2
    ''' heading and one table row per row that is visible with closed folds.
    ''' </summary>
    Private Shared ReadOnly mLangtextTypen As IoTypes() = {IoTypes.digitIn, IoTypes.digitOut, IoTypes.digitM, IoTypes.digitF,
        IoTypes.anat, IoTypes.anai, IoTypes.anain, IoTypes.anaout, IoTypes.binout, IoTypes.makro, IoTypes.up}
    ''' <summary>
    ''' printLangtexte pairs these titles with mLangtextTypen by index, so both arrays must keep the
    ''' same length and order.
    ''' </summary>
    Private Shared ReadOnly mLangtextTitel As String() = {"Eingänge", "Ausgänge", "Merker", "Flags",
        "Timer", "Zähler", "Analogeingänge", "Analogausgänge", "Binärausgänge", "Makros", "Ups"}

    ''' <summary>
    ''' Level 1 to 3 become Word's Heading 1 to 3, which the table of contents lists.
    ''' </summary>
    Public Shared Sub printHeading(ByVal aDoc As Word.Document, ByVal aText As String, ByVal aLevel As Integer)
        With aDoc.Content.Paragraphs.Add(aDoc.Bookmarks.Item("\endofdoc").Range)
            .Range.Text = aText
            ' Word's built-in heading constants count down by one per level, so level 2 gives
            ' wdStyleHeading1 - 1, which is wdStyleHeading2.
            .Style = Word.WdBuiltinStyle.wdStyleHeading1 - (aLevel - 1)
            ' The new paragraph mark makes the next insertion at the document's end start a
            ' paragraph of its own instead of joining this heading.
            .Range.InsertParagraphAfter()
        End With
    End Sub

    ''' <summary>
    ''' One table at the end of the document: the bold header row, then one row per entry.
    ''' </summary>
    Public Shared Sub printTable(ByVal aDoc As Word.Document, ByVal aHeader As String(), ByVal aRows As List(Of String()))
        ' One extra row holds the header. Every entry of aRows needs at least as many elements as
        ' aHeader, and elements beyond that are not printed.
        Dim oTable As Word.Table = aDoc.Tables.Add(aDoc.Bookmarks.Item("\endofdoc").Range, aRows.Count + 1, aHeader.Length)
        setTableBorders(oTable)
        oTable.Range.Font.Size = 8
        oTable.Range.ParagraphFormat.SpaceAfter = 0
        ' The header goes into the caller's list, so list index r matches table row r + 1.
        aRows.Insert(0, aHeader)
        For r As Integer = 0 To aRows.Count - 1
            For c As Integer = 0 To aHeader.Length - 1
                ' A Nothing element becomes an empty cell.
                oTable.Cell(r + 1, c + 1).Range.Text = If(aRows(r)(c), "")
                If r = 0 Then oTable.Cell(1, c + 1).Range.Font.Bold = True
            Next
        Next
        ' This paragraph keeps the next heading or table from attaching to this table.
        aDoc.Bookmarks.Item("\endofdoc").Range.InsertParagraphAfter()
    End Sub

    ''' <summary>
    ''' The long texts of one IO type that have a text, as number and text.
    ''' </summary>
    Public Shared Sub printIoTexte(ByVal aDoc As Word.Document, ByVal aTree As LangTexteTree, ByVal aTitel As String, ByVal aType As IoTypes, ByVal aLevel As Integer)
        printHeading(aDoc, aTitel, aLevel)
        Dim aRows As New List(Of String())
        ' Every type is tried for the numbers 0 up to the length of mLTDigitAusgaenge minus one.
        ' Numbers whose text is empty are left out.
        For n As Integer = 0 To aTree.mLTDigitAusgaenge.Length - 1
            Dim aText As String = aTree.getLangtext(aType, n, -1)
            If aText <> "" Then aRows.Add(New String() {CStr(n), aText})
        Next
        printTable(aDoc, New String() {"Nr", "Langtext"}, aRows)
    End Sub

    ''' <summary>
    ''' The E6POS values of the point in the program's .dat lines: P1 matches "E6POS P1=" and
    ''' "E6POS XP1=".
    ''' </summary>
    Private Shared Function getKoordinaten(ByVal aDat As String(), ByVal aPoint As String) As String
        ' The "=" must follow the name directly or after spaces, so "P1" matches "DECL E6POS
        ' XP1={X 10}" and returns "{X 10}", but it does not match "P10=".
        Dim rx As New Regex("^\s*(DECL\s+)?E6POS\s+X?" & aPoint & "\s*=", RegexOptions.IgnoreCase)
        For Each aLine As String In aDat
            If rx.IsMatch(aLine) Then Return aLine.Substring(aLine.IndexOf("=") + 1).Trim
        Next
        ' The result is also empty when aDat is empty, that is, when coordinates are off or there
        ' is no .dat file.
        Return ""
    End Function

    Public Overridable Function printMada(ByVal aDoc As Word.Document) As Boolean
        printHeading(aDoc, "Maschinendaten", 1)
        printToolData(aDoc)
        printExtData(aDoc)
        printBinData(aDoc)
        printCalibrierung(aDoc)
        printSofwareEndschalter(aDoc)
        Return True
    End Function

    Public Function printKrcProgs(ByVal aDoc As Word.Document) As Boolean
        printHeading(aDoc, "Programme", 1)
        Dim aFolders As New List(Of String)
        ' The Program folder comes first in the list, and the folders are printed in list order.
        ' The result of printAllProgsOfFolder is not used here.
        aFolders.Add(Path.Combine(mMainForm.mUnzippedPath, "KRC\R1\Program"))
        GetAllFolders(aFolders(0), aFolders)
        For Each aFolder As String In aFolders
            printAllProgsOfFolder(aDoc, aFolder)
        Next
        Return True
    End Function

    Public Function printFolgen(ByVal aDoc As Word.Document) As Boolean
        printHeading(aDoc, "Folgen", 1)
        Return printAllProgsOfFolder(aDoc, Path.Combine(mMainForm.mUnzippedPath, "KRC\R1\Folgen"))
    End Function

    Public Function printUps(ByVal aDoc As Word.Document) As Boolean
        printHeading(aDoc, "Ups", 1)
        Return printAllProgsOfFolder(aDoc, Path.Combine(mMainForm.mUnzippedPath, "KRC\R1\UPs"))
    End Function

    Public Function printMakros(ByVal aDoc As Word.Document) As Boolean
        printHeading(aDoc, "Makros", 1)
        Return printAllProgsOfFolder(aDoc, Path.Combine(mMainForm.mUnzippedPath, "KRC\R1\Makros"))
    End Function

    ''' <summary>
    ''' The rows as the editor shows them with closed folds: the text of each fold (nested folds
    ''' indented) and the lines outside folds; moves with their points and, if chosen, the point
    ''' coordinates from the .dat file.
    ''' </summary>
    Public Function printKrcProg(ByVal aDoc As Word.Document, ByVal aFilename As String) As Boolean
        ' DoEvents lets a cancel click be handled between programs. The exception then ends the
        ' whole export.
        Application.DoEvents()
        If mAbgebrochen Then
            Throw New Exception("Export wurde Abgebrochen")
        End If
        Dim aComment As String = getComment(aFilename).Trim
        printHeading(aDoc, Path.GetFileNameWithoutExtension(aFilename) & If(aComment = "", "", " <" & aComment & ">"), 2)
        Dim aDat As String() = New String() {}
        Dim aDatname As String = Path.ChangeExtension(aFilename, ".dat")
        ' Without this read, aDat stays empty and every point gets an empty coordinate.
        If mMDIParent.mSettings.ExportKoordinaten AndAlso File.Exists(aDatname) Then aDat = File.ReadAllLines(aDatname, System.Text.Encoding.Default)
        Dim isKrc As Boolean = mMainForm.mArchivType = ArchivTypes.Krc
        Dim aRows As New List(Of String())
        Dim aTiefe As Integer = 0
        For Each aLine As String In File.ReadAllLines(aFilename, System.Text.Encoding.Default)
            Dim aText As String = aLine.Trim
            ' Each ";ENDFOLD" lowers the depth and prints nothing.
            If aText.ToUpper.StartsWith(";ENDFOLD") Then
                aTiefe -= 1
                Continue For
            ElseIf aText.ToUpper.StartsWith(";FOLD") Then
                ' Substring(5) drops ";FOLD", and the text ends at the first ";%". For example,
                ' ";FOLD PTP P1 Vel=100 %;%{PE}" at depth 0 gives "PTP P1 Vel=100 %".
                aText = New String(" "c, 2 * aTiefe) & aText.Substring(5).Split(New String() {";%"}, StringSplitOptions.None)(0).Trim
                aTiefe += 1
            ElseIf aTiefe > 0 Or aText = "" Or aText.StartsWith("&") Then
                Continue For
            End If
            Dim aPoints As New List(Of String)
            ' getPointsKrc returns the first point and fills p2 by reference. These points are
            ' used as returned, with no "P" prefix added.
            If isKrc Then
                Dim p2 As String = ""
                aPoints.Add(getPointsKrc(aLine, p2))
                aPoints.Add(p2)
            ElseIf mFolgeUnit.isMov(aLine) AndAlso (mMovUnit.getMovType(aLine) And mMovUnit.mBewegungen) <> 0 Then
                aPoints.Add(getPoint(aLine, mMainForm.mArchivType))
                If mMovUnit.getMovType(aLine) = MovUnit.movTypes.Circ Then aPoints.Add(getSecondPoint(aLine, mMainForm.mArchivType))
                aPoints = aPoints.Where(Function(p) p <> "").Select(Function(p) "P" & p).ToList
            End If
            ' This removes empty names, such as the missing second point of a KRC line.
            aPoints.RemoveAll(Function(p) p = "")
            ' Points without coordinates are left out. vbCr puts each remaining point's
            ' coordinates on its own line in the cell.
            Dim aCoords As String = String.Join(vbCr, aPoints.Select(Function(p) getKoordinaten(aDat, p)).Where(Function(k) k <> ""))
            ' The number counts printed rows, not file lines.
            aRows.Add(New String() {CStr(aRows.Count + 1), aText, String.Join(", ", aPoints), aCoords})
        Next
        ' Rows always carry four entries, but printTable prints only as many columns as the header
        ' has, so the coordinate column is dropped when the setting is off.
        If mMDIParent.mSettings.ExportKoordinaten Then
            printTable(aDoc, New String() {"Nr", "Zeile", "Punkt", "Koordinaten"}, aRows)
        Else
            printTable(aDoc, New String() {"Nr", "Zeile", "Punkt"}, aRows)
        End If
        Return True
    End Function

    Public Function printLangtexte(ByVal aDoc As Word.Document) As Boolean
        printHeading(aDoc, "Langtexte", 1)
        For i As Integer = 0 To mLangtextTypen.Length - 1
            printIoTexte(aDoc, mMainForm.mLangTexteTree, mLangtextTitel(i), mLangtextTypen(i), 2)
        Next
        Return True
    End Function

    Public Function printExtData(ByVal aDoc As Word.Document) As Boolean
        printHeading(aDoc, "Automatik extern", 2)
        Dim aRows As New List(Of String())
        With mMadaTabPage.mExtTabPage.mExtPropertyClass
            ' mFeldNames, mExtData and mKommentare are read in parallel by the index of mExtData.
            For i As Integer = 0 To .mExtData.Length - 1
                aRows.Add(New String() {.mFeldNames(i), .mExtData(i), .mKommentare(i)})
            Next
        End With
        printTable(aDoc, New String() {"Feld", "Wert", "Bedeutung"}, aRows)
        Return True
    End Function

    Public Function printBinData(ByVal aDoc As Word.Document) As Boolean
        printHeading(aDoc, "Binäre Ein-/Ausgänge", 2)
        Dim aRows As New List(Of String())
        With mMadaTabPage.mBinTabPage.mBinPropertyClass
            ' The loop runs to the longer of the two lists, and the shorter side is filled with an
            ' empty BinData.
            For i As Integer = 0 To Math.Max(.mBinInDatas.Count, .mBinOutDatas.Count) - 1
                Dim aIn As MadaBinPropertyClass.BinData = If(i < .mBinInDatas.Count, .mBinInDatas(i), New MadaBinPropertyClass.BinData)
                Dim aOut As MadaBinPropertyClass.BinData = If(i < .mBinOutDatas.Count, .mBinOutDatas(i), New MadaBinPropertyClass.BinData)
                ' A row is printed only when one side has a length other than empty or "0".
                If (aIn.len <> "" And aIn.len <> "0") Or (aOut.len <> "" And aOut.len <> "0") Then
                    aRows.Add(New String() {CStr(i + 1), aIn.fbit, aIn.len, aIn.parity, aOut.fbit, aOut.len, aOut.parity})
                End If
            Next
        End With
        printTable(aDoc, New String() {"Nr", "Ein FBIT", "Ein LEN", "Ein Parität", "Aus FBIT", "Aus LEN", "Aus Parität"}, aRows)
        Return True
    End Function

    Public Function printToolData(ByVal aDoc As Word.Document) As Boolean
        printHeading(aDoc, "Tools", 2)
        Dim aRows As New List(Of String())
        For Each t As MadaToolPropertyClass.ToolData In mMadaTabPage.mToolTabPage.mToolPropertyClass.skipEmptyTools()
            aRows.Add(New String() {CStr(t.mToolNo), t.mToolName, t.mTCPX, t.mTCPY, t.mTCPZ, t.mTCPA, t.mTCPB, t.mTCPC, t.mLast})
        Next
        printTable(aDoc, New String() {"Nr", "Name", "X", "Y", "Z", "A", "B", "C", "Last"}, aRows)
        Return True
    End Function

    Public Function printCalibrierung(ByVal aDoc As Word.Document) As Boolean
        printHeading(aDoc, "Kalibrierung", 2)
        Dim aRows As New List(Of String())
        With mMadaTabPage.mMadaCalTabPage
            ' Each row is a label followed by values, and the seven-column header shows only the
            ' first six values.
            aRows.Add((New String() {"Grundwerte"}).Concat(.mFevData).ToArray)
            aRows.Add((New String() {"Kalibrierdifferenz"}).Concat(.mCalDifData).ToArray)
            For t As Integer = 0 To .mCDTData.GetUpperBound(0)
                Dim aTool As New List(Of String)
                aTool.Add("Tool " & (t + 1))
                For a As Integer = 0 To 5
                    aTool.Add(.mCDTData(t, a))
                Next
                ' A tool row is printed only when at least one of its six axis values is
                ' non-empty.
                If aTool.Skip(1).Any(Function(v) v <> "") Then aRows.Add(aTool.ToArray)
            Next
        End With
        printTable(aDoc, New String() {"", "A1", "A2", "A3", "A4", "A5", "A6"}, aRows)
        Return True
    End Function

    Public Function printSofwareEndschalter(ByVal aDoc As Word.Document) As Boolean
        printHeading(aDoc, "Software-Endschalter", 2)
        Dim aRows As New List(Of String())
        With mMadaTabPage.mSoftEndTabPage.mSoftEndPropertyClass
            For i As Integer = 0 To .mSoftEndData.GetUpperBound(0)
                ' An axis without a torque entry gets two Nothing strings. In VB, Nothing compares
                ' equal to "", so such an entry counts as empty below.
                Dim aTorq As String() = If(i < .mTorqDatas.Count, CType(.mTorqDatas(i), String()), New String(1) {})
                ' An axis row is printed only when at least one of its four values is non-empty.
                If .mSoftEndData(i, 0) <> "" Or .mSoftEndData(i, 1) <> "" Or aTorq(0) <> "" Or aTorq(1) <> "" Then
                    aRows.Add(New String() {"A" & (i + 1), .mSoftEndData(i, 0), .mSoftEndData(i, 1), aTorq(0), aTorq(1)})
                End If
            Next
        End With
        printTable(aDoc, New String() {"Achse", "Negativ", "Positiv", "Momentüberwachung Prog.", "Momentüberwachung Befehl"}, aRows)
        Return True
    End Function

End Class
