' Builds a robot documentation report in Microsoft Word and saves it as a PDF, or hands off to
' ExportKrc when the archive type is Krc. Export opens Word and either a template or a blank
' document. It adds a title table and a table-of-contents heading, then runs the section printers
' whose bits are set in the ExportTeile setting. Afterwards it adds the table of contents,
' per-section footers and a watermark, saves the PDF and opens it. printEntryItems writes the
' program structure tree recursively, keeping its depth and progress count in class fields.
' flagTextReader fills mFlagData from a reference list, and isUsedBase tests whether a base entry
' differs from its default values.
Imports Word = Microsoft.Office.Interop.Word

Partial Public Class ExportIngoldstadt
    Inherits ExportAuswahl

    ''' <summary>
    ''' One parsed line of the flag reference list. Number is "F" followed by the digits, Bedeutung
    ''' is the text inside the square brackets, and Verwendung is everything after the closing
    ''' bracket.
    ''' </summary>
    Public Structure FlagData
        Public Number As String
        Public Bedeutung As String
        Public Verwendung As String
    End Structure

    ''' <summary>
    ''' Holds FlagData values. flagTextReader clears and refills it on each call.
    ''' </summary>
    Private mFlagData As New ArrayList
    ''' <summary>
    ''' Current nesting depth during printEntryItems. It is raised on entry and lowered on exit, so
    ''' it is back to its starting value after each complete tree.
    ''' </summary>
    Private mStructLevel As Integer = 0
    ''' <summary>
    ''' Counts every structure item printed and drives the progress bar value. It is not reset
    ''' inside printEntryItems.
    ''' </summary>
    Private mStructProgress As Integer = 0


    Sub New(ByVal aMainForm As MainFormExt, ByVal aMadaTabPage As MadaTabPage)
        MyBase.New(aMainForm, aMadaTabPage)
    End Sub

    ''' <summary>
    ''' Returns True after ExportKrc without further checks. On the Word path it returns False from
    ''' whichever step fails first. A failure after the title page leaves Word visible with the
    ''' partial document so the user can inspect it.
    ''' </summary>
    Public Function Export() As Boolean
        If mMainForm.mArchivType = Globals.ArchivTypes.Krc Then
            ExportKrc()
            Return True
        Else
            Dim aDoc As Word.Document = Nothing  ' Das aktuelle Dokument

            ' New progress windows are created for every export. mProgressScreen is used for the
            ' title page and robot data; mProgressDlg is used for the section printers that update
            ' its progress bar.
            mProgressScreen = New ProgressScreen
            mProgressDlg = New ProgressDlg(Me)

            ' Vorlage: Basisvorlage einsetzen
            mMadaTabPage.mVorlagenFilename = Globals.mMDIParent.mSettings.DokuPath

            ' Repaints the parent window before the long-running Word work begins.
            mMainForm.MdiParent.Update()

            mProgressScreen.Show()
            mProgressScreen.Label1.Text = "Titelblatt wird erzeugt"
            mProgressScreen.Update()

            Dim aRange As Word.Range ' Dokumentenbereich, der gerade bearbeitet wird

            Try
                ' Starts a new Word instance. If that yields Nothing, GetObject is tried instead,
                ' and an exception from either ends the export with False.
                oWord = CreateObject("Word.Application")   ' starting new instance of Word
                If IsNothing(oWord) Then
                    oWord = GetObject("Word.Application")
                End If
            Catch ex2 As Exception
                MsgBox("Microsoft Word konnte nicht gestartet werden:" & vbCrLf & "Bitte überprüfen Sie die Installation")
                MsgBox(ex2.Message)
                mProgressScreen.Hide()
                Return False
            End Try

            ' Turns off background spell checking, and the document's error display below, so Word
            ' does not mark up the large amount of inserted text.
            oWord.Options.CheckSpellingAsYouType = False
            oWord.Visible = False

            Try
                ' An empty template path produces a blank document; otherwise the configured
                ' template file is opened. If opening fails, the Word instance started above is
                ' quit without saving.
                If mMadaTabPage.mVorlagenFilename = "" Then
                    aDoc = oWord.Documents.Add()
                Else
                    aDoc = oWord.Documents.Open(mMadaTabPage.mVorlagenFilename)
                End If
            Catch ex As Exception
                MsgBox("Microsoft Word konnte nicht gestartet werden:" & vbCrLf & ex.Message)
                mProgressScreen.Hide()
                oWord.Quit(SaveChanges:=Microsoft.VisualBasic.TriState.False)
                Return False
            End Try

            aDoc.ShowSpellingErrors = False

            '---- Vorbereiten der Word-Applikation zum Export  ----
            '------------------------------------------------------
            Try
                'Seitenumbruch
                aDoc.Content.Paragraphs.Add(aDoc.Bookmarks.Item("\endofdoc").Range)

                'Einfügen des Schriftfeldes in den Dokumentenkopf
                Dim aSchriftfeld As Word.Table = aDoc.Tables.Add(aDoc.Bookmarks.Item("\endofdoc").Range, 9, 2)

                'Formatierung 
                aSchriftfeld.Rows.AllowBreakAcrossPages = 0
                ' Resets formatting across the whole table so template styles do not carry into
                ' the title block.
                aSchriftfeld.Range.ParagraphFormat.SpaceAfter = 0
                aSchriftfeld.Range.Font.Size = 12
                aSchriftfeld.Range.Font.Underline = 0
                aSchriftfeld.Range.Font.Bold = 0
                aSchriftfeld.Range.ParagraphFormat.Alignment = 0 '0=Left; 1=Center; 2=Rechts

                ' Widths are in points, so the two columns together take 480 points.
                aSchriftfeld.Columns(1).Width = 140
                aSchriftfeld.Columns(2).Width = 340


                'Füllen des Schriftfeldes
                aSchriftfeld.Cell(1, 1).Range.Text = "Anlage" : aSchriftfeld.Cell(1, 1).Range.Font.Bold = True : aSchriftfeld.Cell(1, 2).Range.Text = Globals.mMDIParent.mSettings.ExportAnlage
                ' Each row puts a bold label in column 1 and a value in column 2. The values come
                ' from the settings, the tab page text boxes and the Profibus properties. Rows 1
                ' through 8 are filled.
                aSchriftfeld.Cell(2, 1).Range.Text = "Robotername" : aSchriftfeld.Cell(2, 1).Range.Font.Bold = True : aSchriftfeld.Cell(2, 2).Range.Text = mMadaTabPage.mTBRoboter.Text
                aSchriftfeld.Cell(3, 1).Range.Text = "Robotertyp" : aSchriftfeld.Cell(3, 1).Range.Font.Bold = True : aSchriftfeld.Cell(3, 2).Range.Text = mMadaTabPage.mTBTyp.Text
                aSchriftfeld.Cell(4, 1).Range.Text = "Seriennummer" : aSchriftfeld.Cell(4, 1).Range.Font.Bold = True : aSchriftfeld.Cell(4, 2).Range.Text = mMadaTabPage.mTBRoboterSN.Text
                aSchriftfeld.Cell(5, 1).Range.Text = "Software Version:" : aSchriftfeld.Cell(5, 1).Range.Font.Bold = True : aSchriftfeld.Cell(5, 2).Range.Text = mMadaTabPage.mTBSoftwareVer.Text
                aSchriftfeld.Cell(6, 1).Range.Text = "IP-Roboter:" : aSchriftfeld.Cell(6, 1).Range.Font.Bold = True : aSchriftfeld.Cell(6, 2).Range.Text = mMadaTabPage.mProfibusTabPage.mProfibusProperties.mIp
                aSchriftfeld.Cell(7, 1).Range.Text = "IP-Datensicherung:" : aSchriftfeld.Cell(7, 1).Range.Font.Bold = True : aSchriftfeld.Cell(7, 2).Range.Text = mMadaTabPage.mProfibusTabPage.mProfibusProperties.mNetworkArchivPath
                aSchriftfeld.Cell(8, 1).Range.Text = "Applikation" : aSchriftfeld.Cell(8, 1).Range.Font.Bold = True : aSchriftfeld.Cell(8, 2).Range.Text = Globals.mMDIParent.mSettings.ExportApplikation

                'Einfügen des Inhaltsverzeichnisses
                aRange = aDoc.Bookmarks.Item("\endofdoc").Range
                ' Collapses to the document end so the page break and the heading are appended
                ' rather than replacing existing content.
                aRange.Collapse(Word.WdCollapseDirection.wdCollapseEnd)
                aRange.InsertBreak(Word.WdBreakType.wdPageBreak)
                aRange.Text = "Inhaltsverzeichnis"
                aRange.Font.Size = 16
                aRange.Font.Bold = True
                aRange.ParagraphFormat.Alignment = 0 '0=Left; 1=Center; 2=Rechts

                ' This end-of-document range is kept in aRange and later becomes the insertion
                ' point for the table of contents. The TOC therefore lands under the heading and
                ' before the page break inserted next.
                aRange = aDoc.Bookmarks.Item("\endofdoc").Range
                ' Adds a page break so the exported sections begin on a fresh page after the
                ' table-of-contents page.
                With aDoc.Bookmarks.Item("\endofdoc").Range
                    .InsertBreak(Word.WdBreakType.wdPageBreak) : .Collapse(Word.WdCollapseDirection.wdCollapseEnd)
                End With
            Catch ex As Exception
                MsgBox(ex.Message)
                mProgressScreen.Hide()
                oWord.Visible = True
                Return False
            End Try

            mProgressScreen.Hide()

            '----------------------
            ' ---- Exportieren  -----
            ' -----------------------------
            '~ Programmstruktur exportieren
            Try
                ' ExportTeile is a bit mask: 32 is program structure, 1 Folgen, 2 Ups, 8 Makros, 4
                ' E/A assignment and 16 Mada data. For example, ExportTeile = 5 exports only
                ' Folgen and the E/A assignment, in the order they appear below.
                If (Globals.mMDIParent.mSettings.ExportTeile And 32) <> 0 Then
                    mProgressDlg.Show()
                    mProgressDlg.Label1.Text = "Programmstruktur wird exportiert"
                    printProgrammStrukt(aDoc)
                End If
            Catch ex As Exception
                MsgBox(ex.Message)
                mProgressDlg.Hide()
                oWord.Visible = True
                Return False
            End Try

            '~ Folgen exportieren
            Try
                If (Globals.mMDIParent.mSettings.ExportTeile And 1) <> 0 Then
                    mProgressDlg.Show()
                    mProgressDlg.Label1.Text = "Folgen werden exportiert"
                    printFolgen(aDoc)
                End If
            Catch ex As Exception
                MsgBox(ex.Message)
                mProgressDlg.Hide()
                oWord.Visible = True
                Return False
            End Try

            '~ Ups exportieren
            Try
                If (Globals.mMDIParent.mSettings.ExportTeile And 2) <> 0 Then
                    mProgressDlg.Show()
                    mProgressDlg.Label1.Text = "Ups werden exportiert"
                    printUps(aDoc)
                End If
            Catch ex As Exception
                MsgBox(ex.Message)
                mProgressDlg.Hide()
                oWord.Visible = True
                Return False
            End Try

            '~ Makros exportieren
            Try
                If (Globals.mMDIParent.mSettings.ExportTeile And 8) <> 0 Then
                    mProgressDlg.Show()
                    mProgressDlg.Label1.Text = "Makros werden exportiert"
                    printMakros(aDoc)
                End If
            Catch ex As Exception
                MsgBox(ex.Message)
                mProgressDlg.Hide()
                oWord.Visible = True
                Return False
            End Try

            '---- Export der Daten zum Roboter ----
            '--------------------------------------

            mProgressDlg.Hide()
            ' The remaining robot-data steps report through the progress screen label instead of
            ' the progress dialog.
            mProgressScreen.Show()
            '~ EA-Zuweisung
            Try
                If (Globals.mMDIParent.mSettings.ExportTeile And 4) <> 0 Then
                    mProgressScreen.Label1.Text = "E/A-Zuweisung wird exportiert"
                    mProgressScreen.Update()
                    ' Lets the window process messages so the new label text is painted before the
                    ' long print call blocks.
                    Application.DoEvents()
                    printEAZuweisung(aDoc)
                End If
            Catch ex As Exception
                MsgBox(ex.Message)
                mProgressScreen.Hide()
                oWord.Visible = True
                Return False
            End Try
            '~ Daten exportieren (Mada)
            Try
                If (Globals.mMDIParent.mSettings.ExportTeile And 16) <> 0 Then
                    printMada(aDoc)
                End If
            Catch ex As Exception
                MsgBox(ex.Message)
                mProgressScreen.Hide()
                oWord.Visible = True
                Return False
            End Try

            'Erstellen des Inhaltsverzeichnis
            aDoc.TablesOfContents.Add(aRange, True, 1, 3, False)
            ' Footer text is built once. The tabs place the robot name, the creation date and the
            ' creator in the three tab positions, and a second line holds the page numbering.
            Dim FooterText As String = mMadaTabPage.mTBRoboter.Text & vbTab & "Erstellt: " & Date.Today() & vbTab & Globals.mMDIParent.mSettings.ExportErsteller & vbCrLf & vbTab & "Seite "
            ' Each section gets its own primary footer, so sections added by the printers also
            ' carry page numbers.
            For Each aSec As Object In aDoc.Sections
                Dim footerRange As Word.Range = aSec.Footers(Word.WdHeaderFooterIndex.wdHeaderFooterPrimary).Range
                footerRange.Font.Size = 8
                ' Order matters here. The PAGE field is added first, the text is inserted before
                ' it and " von " after it, and then the range is collapsed to its end so the
                ' NUMPAGES field is appended. The result reads like "Seite 3 von 12".
                footerRange.Fields.Add(footerRange, Word.WdFieldType.wdFieldPage)
                footerRange.InsertBefore(FooterText)
                footerRange.InsertAfter(" von ")
                footerRange.Collapse(Word.WdCollapseDirection.wdCollapseEnd)
                footerRange.Fields.Add(footerRange, Word.WdFieldType.wdFieldNumPages)
            Next

            mProgressScreen.Hide()


            '---- Wasserzeichen einsetzen  ----
            '----------------------------------
            Try
                'Einsetzen eines Wasserzeichens
                aDoc.Sections(1).Range.Select()
                ' Switches the view to the header so the watermark shape is added to the header
                ' and repeats on every page using that header.
                aDoc.ActiveWindow.ActivePane.View.SeekView = Word.WdSeekView.wdSeekCurrentPageHeader
                ' Creates a text effect with the fixed watermark text. The following lines make it
                ' borderless, filled with a light red at 90% transparency, rotated 45 degrees and
                ' about 20.6 by 2 cm in size.
                oWord.Selection.HeaderFooter.Shapes.AddTextEffect(9, "Muster Ixrario GmbH", "Arial", 1, 0, 0, 0, 0).Select()
                oWord.Selection.ShapeRange.TextEffect.NormalizedHeight = 0 'false
                oWord.Selection.ShapeRange.Line.Visible = 0 'false
                oWord.Selection.ShapeRange.Fill.Visible = -1 'true
                oWord.Selection.ShapeRange.Fill.Solid()
                oWord.Selection.ShapeRange.Fill.ForeColor.RGB = RGB(217, 149, 148)
                oWord.Selection.ShapeRange.Fill.Transparency = 0.9
                oWord.Selection.ShapeRange.Rotation = 45
                oWord.Selection.ShapeRange.LockAspectRatio = -1 'true
                oWord.Selection.ShapeRange.Height = oWord.CentimetersToPoints(1.96)
                oWord.Selection.ShapeRange.Width = oWord.CentimetersToPoints(20.59)
                oWord.Selection.ShapeRange.WrapFormat.AllowOverlap = -1 'True
                oWord.Selection.ShapeRange.WrapFormat.Side = 3
                oWord.Selection.ShapeRange.WrapFormat.Type = 3
                oWord.Selection.ShapeRange.RelativeHorizontalPosition = 0
                oWord.Selection.ShapeRange.RelativeVerticalPosition = 0
                oWord.Selection.ShapeRange.Left = -999995 'left
                oWord.Selection.ShapeRange.Top = -999995 'top
                ' The PDF always goes to the same file name in My Documents, overwriting any
                ' earlier export.
                Dim someFilenamePDF As String = IO.Path.Combine(My.Computer.FileSystem.SpecialDirectories.MyDocuments, "RalviNiaExport.pdf")
                aDoc.SaveAs(FileName:=someFilenamePDF, FileFormat:=Word.WdSaveFormat.wdFormatPDF)

                ' Only the PDF is kept; the Word document itself is discarded unsaved and Word is
                ' shut down.
                aDoc.Close(SaveChanges:=Microsoft.VisualBasic.TriState.False)
                oWord.Quit(SaveChanges:=Microsoft.VisualBasic.TriState.False)

                '~ Anzeigen mit dem Reader
                Dim fProc As New clsProcessEx()
                fProc.StartEx(someFilenamePDF)
            Catch ex As Exception
                MsgBox(ex.Message)
                mProgressScreen.Hide()
                ' Cleanup errors are swallowed so the original error message stays the one the
                ' user sees.
                Try
                    aDoc.Close(SaveChanges:=Microsoft.VisualBasic.TriState.False)
                    oWord.Quit(SaveChanges:=Microsoft.VisualBasic.TriState.False)
                Catch
                End Try
                Return False
            End Try
            Return True
        End If
    End Function

    ''' <summary>
    ''' Writes one structure item as an indented paragraph, then recurses into its subItems. The
    ''' depth in mStructLevel sets both the number of leading tabs and the bullet character. For
    ''' example, a second-level item named "PROG.SRC" becomes two tabs followed by "▪ PROG".
    ''' </summary>
    Private Sub printEntryItems(ByVal aDoc As Word.Document, ByVal aStructItem As DictionaryEntry)
        mStructLevel += 1
        Dim aCharacter As Char
        ' Only depths 1 to 5 choose a symbol; deeper items keep aCharacter at its default Char
        ' value.
        Select Case mStructLevel
            Case 1
                aCharacter = "●"c
            Case 2
                aCharacter = "▪"c
            Case 3
                aCharacter = "○"c
            Case 4
                aCharacter = "◦"c
            Case 5
                aCharacter = "▫"c
        End Select
        With aDoc.Content.Paragraphs.Add(aDoc.Bookmarks.Item("\endofdoc").Range)
            Dim text As String = ""
            For ii As Integer = 0 To mStructLevel - 1
                text += vbTab
            Next
            ' The displayed name drops the directory part and the file extension.
            text += aCharacter & " " & IO.Path.GetFileNameWithoutExtension(CType(aStructItem.Value, AllScanner.StructItem).mName)
            .Range.Text = text
            .Range.ParagraphFormat.SpaceAfter = 0
            .Range.ParagraphFormat.SpaceBefore = 0
            .Range.InsertParagraphAfter()
        End With
        ' Checked after every item, so a cancel takes effect mid-tree. The thrown exception is
        ' caught by Export, which shows the message and returns False.
        If mAbgebrochen Then
            Throw New Exception("Export wurde Abgebrochen")
        End If
        ' The bar only advances while the count is below Maximum; items beyond that are still
        ' printed, just without further progress display.
        If mStructProgress < mProgressDlg.ProgressBar1.Maximum Then
            mProgressDlg.ProgressBar1.Value = mStructProgress
        End If
        Application.DoEvents()
        mStructProgress += 1

        For Each bItem As DictionaryEntry In CType(aStructItem.Value, AllScanner.StructItem).subItems
            printEntryItems(aDoc, bItem)
        Next
        mStructLevel -= 1
    End Sub

    ''' <summary>
    ''' Runs the robot-data printers in a fixed order, updating the progress label and pumping
    ''' messages before each one. The "Werkzeugdaten" heading is written as Heading 1 before the
    ''' tool, base and calibration sections, so it appears in the table of contents.
    ''' </summary>
    Public Overrides Function printMada(ByVal aDoc As Word.Document) As Boolean
        '~ printExtData
        mProgressScreen.Label1.Text = "Ext-Daten werden exportiert"
        mProgressScreen.Update()
        Application.DoEvents()
        printExtData(aDoc)

        '~ printBinData
        mProgressScreen.Label1.Text = "Bindaten werden exportiert"
        mProgressScreen.Update()
        Application.DoEvents()
        printBinData(aDoc)

        '~ printAnalogAusgaenge
        mProgressScreen.Label1.Text = "Analogausgänge werden exportiert"
        mProgressScreen.Update()
        Application.DoEvents()
        printAnalogAusgaenge(aDoc)

        '~ printAnalogEingaenge
        mProgressScreen.Label1.Text = "Analogeingänge werden exportiert"
        mProgressScreen.Update()
        Application.DoEvents()
        printAnalogEingaenge(aDoc)

        '~ printMerker
        mProgressScreen.Label1.Text = "Merker werden exportiert"
        mProgressScreen.Update()
        Application.DoEvents()
        printMerker(aDoc)

        '~ printTimer
        mProgressScreen.Label1.Text = "Timer werden exportiert"
        mProgressScreen.Update()
        Application.DoEvents()
        printTimer(aDoc)

        '~ printFlags
        mProgressScreen.Label1.Text = "Flags werden exportiert"
        mProgressScreen.Update()
        Application.DoEvents()
        printFlags(aDoc)

        '~ printZaehler
        mProgressScreen.Label1.Text = "Zähler werden exportiert"
        mProgressScreen.Update()
        Application.DoEvents()
        printZaehler(aDoc)

        ' CObj makes the paragraph late-bound so the built-in style constant can be assigned to
        ' Style directly.
        With CObj(aDoc.Content.Paragraphs.Add(aDoc.Bookmarks.Item("\endofdoc").Range))
            .Range.Text = "Werkzeugdaten"
            .Style = Word.WdBuiltinStyle.wdStyleHeading1
            .Range.InsertParagraphAfter()
        End With
        '~ printToolData
        mProgressScreen.Label1.Text = "Tooldaten werden exportiert"
        mProgressScreen.Update()
        Application.DoEvents()
        printToolData(aDoc)

        '~ printBaseData
        mProgressScreen.Label1.Text = "Basedaten werden exportiert"
        mProgressScreen.Update()
        Application.DoEvents()
        printBaseData(aDoc)

        '~ printCalibrierung
        mProgressScreen.Label1.Text = "Kaliabrierung wird exportiert"
        mProgressScreen.Update()
        Application.DoEvents()
        printCalibrierung(aDoc)

        '~ printZangen
        If mMainForm.mArchivType <> Globals.ArchivTypes.Krc Then
            mProgressScreen.Label1.Text = "Zangen werden exportiert"
            mProgressScreen.Update()
            printZangen(aDoc)
        End If

        '~ printSofwareEndschalter
        mProgressScreen.Label1.Text = "Software-Endschalter werden exportiert"
        mProgressScreen.Update()
        Application.DoEvents()
        printSofwareEndschalter(aDoc)


        Return True
    End Function


    ''' <summary>
    ''' Reads RefListe.txt from the unzipped archive and turns each line starting with "F", optional
    ''' spaces and digits into a FlagData. Returns False on any exception, including a missing file;
    ''' mFlagData has already been cleared by then.
    ''' </summary>
    Public Function flagTextReader() As Boolean
        ' Only these ten characters count as digits when the flag number is extracted.
        Dim suchKriterium As String = "0123456789"
        Dim dateiName As String = System.IO.Path.Combine(mMainForm.mUnzippedPath, "C\KRC\Roboter\Init\RefListe.txt")
        mFlagData.Clear()
        Try
            ' Opened with FileShare.ReadWrite so reading still works while another process holds
            ' the file open for writing.
            Dim objFileStream As New System.IO.FileStream(dateiName, System.IO.FileMode.Open, System.IO.FileAccess.Read, System.IO.FileShare.ReadWrite)
            Dim objStreamReader As New System.IO.StreamReader(objFileStream)
            Dim line As String = ""
            Dim start As Integer
            ' Lines are trimmed before matching, so leading spaces do not prevent a match.
            Dim exp As New System.Text.RegularExpressions.Regex("^F\s*\d+")
            While objStreamReader.Peek() <> -1
                line = objStreamReader.ReadLine().Trim
                If exp.IsMatch(line) Then
                    Dim newData As New FlagData
                    newData.Number = "F"
                    ' Worked example: "F12 [Tür offen] Station 3" gives Number "F12" from the
                    ' first digit run. The scan stops at "[", so Bedeutung is "Tür offen". The
                    ' position after "]" is taken, spaces are skipped, and Verwendung is "Station
                    ' 3".
                    For start = 0 To line.Length - 1
                        If suchKriterium.Contains(line.Chars(start)) Then
                            Exit For
                        End If
                    Next
                    For start = start To line.Length - 1
                        If Not suchKriterium.Contains(line.Chars(start)) Then
                            Exit For
                        End If
                        newData.Number += line.Chars(start)
                    Next
                    For start = start To line.Length - 1
                        If line.Chars(start) = "[" Then Exit For
                    Next
                    ' Steps past the "[" found above. If no bracket exists, start goes beyond the
                    ' line end and the remaining loops add nothing, leaving Bedeutung and
                    ' Verwendung as Nothing.
                    start = start + 1
                    For start = start To line.Length - 1
                        If line.Chars(start) = "]" Then Exit For
                        newData.Bedeutung += line.Chars(start)
                    Next
                    start = start + 1
                    For start = start To line.Length - 1
                        If line.Chars(start) <> " " Then Exit For
                    Next
                    For start = start To line.Length - 1
                        newData.Verwendung += line.Chars(start)
                    Next
                    mFlagData.Add(newData)
                End If
            End While
            objStreamReader.Close()
            objFileStream.Close()
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Returns True when base entry i (zero-based) differs from the default in any field. The
    ''' default is name "B" plus i+1, type "#NONE" and all six coordinates "0.0". For example, i = 0
    ''' with name "B1", type "#NONE" and zeros gives False.
    ''' </summary>
    Private Function isUsedBase(ByVal i As Integer, ByVal aBaseData As MadaBasePropertyClass.BaseData) As Boolean
        ' Addition binds tighter than &, so for i = 2 this yields "B3", not "B21".
        Dim zugeordneteBase As String = "B" & i + 1
        If aBaseData.mBaseName.Trim <> zugeordneteBase Then
            Return True
        ElseIf aBaseData.mBaseType.Trim <> "#NONE" Then
            Return True
        ElseIf aBaseData.mBaseDataX <> "0.0" Then
            Return True
        ElseIf aBaseData.mBaseDataY <> "0.0" Then
            Return True
        ElseIf aBaseData.mBaseDataZ <> "0.0" Then
            Return True
        ElseIf aBaseData.mBaseDataA <> "0.0" Then
            Return True
        ElseIf aBaseData.mBaseDataB <> "0.0" Then
            Return True
        ElseIf aBaseData.mBaseDataC <> "0.0" Then
            Return True
        Else
            Return False
        End If
    End Function
End Class
