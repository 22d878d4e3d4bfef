' Builds a Fanuc robot documentation report in Word and saves it as a PDF in the user's documents
' folder. Export gets a Word instance and opens either a blank document or the configured
' template. It then appends a title, an overview table filled from settings and MadaClassF
' queries, and a contents page. Next come the sections picked by the ExportTeile bits, each
' written by a print method that receives the document. Last it adds the table of contents,
' footers and a watermark, saves, closes and opens the PDF. The constructor must run first so
' mFanucMada exists, and mRobName is set while the table is filled and read again for the footers.
Imports Word = Microsoft.Office.Interop.Word
Imports Microsoft.Office.Core
Partial Public Class ExportFanuc
    Public oWord As Word.Application
    Public mProgressDlg As ProgressScreen
    Public mMainForm As MainFormExt
    Public mDokuPath As String

    ''' <summary>
    ''' Built in the constructor from the main form's unzipped path; it supplies the robot name,
    ''' type, axis list, E-number and application version for the overview table.
    ''' </summary>
    Private mFanucMada As MadaClassF
    ''' <summary>
    ''' Set while filling the overview table and reused in every footer, so the table must be
    ''' written before the footers.
    ''' </summary>
    Private mRobName As String

    Public Sub New(ByVal aMainForm As MainFormExt)
        mMainForm = aMainForm
        mFanucMada = New MadaClassF(aMainForm.mUnzippedPath)
    End Sub

    ''' <summary>
    ''' Returns False as soon as any catch block is reached, after hiding the progress dialog; a
    ''' failed PDF save still ends in True.
    ''' </summary>
    Public Function Export() As Boolean
        Dim oDoc As Word.Document = Nothing
        Dim oTable As Word.Table
        Dim oIRange As Word.Range
        Dim ex As System.Exception

        ' A new progress dialog is made on each call, and every failure path hides it before
        ' returning.
        mProgressDlg = New ProgressScreen
        ' An empty path gives a new blank document; otherwise the template is opened and the whole
        ' report is appended after its existing contents.
        mDokuPath = mMDIParent.mSettings.DokuPath

        MDIParent1.Update()
        mProgressDlg.Show()
        mProgressDlg.Label1.Text = EACreateTitle
        mProgressDlg.Update()

        ' Reuses a running Word instance if there is one. The exception raised when none is
        ' running is ignored, so oWord stays Nothing. A reused Word is the user's and is not quit.
        Dim lWordLief As Boolean = False
        Try
            ' Versuchen, eine laufende Instanz von Word zu starten
            oWord = System.Runtime.InteropServices.Marshal.GetActiveObject("Word.Application")
            lWordLief = True
        Catch
        End Try

        Try
            ' Wurde bisher noch keine Instanz von Word gestartet,
            ' starten Sie eine neue Instanz.
            If oWord Is Nothing Then
                oWord = CreateObject("Word.Application")
            End If
        Catch ex
            MsgBox(ex.Message & vbCrLf & EAWordErr)
            mProgressDlg.Hide()
            Return False
        End Try

        oWord.Options.CheckSpellingAsYouType = False
        ' Word stays hidden while the report is built. Only the error paths, or a Word that was
        ' already running, make it visible again.
        oWord.Visible = False

        Try
            If mDokuPath = "" Then
                oDoc = oWord.Documents.Add()
            Else
                oDoc = oWord.Documents.Open(mDokuPath)
            End If
        Catch ex
            MsgBox(EAWordStartErr & vbCrLf & ex.Message)
            mProgressDlg.Hide()
            Return False
        End Try

        oDoc.ShowSpellingErrors = False

        Try
            Dim oPara As Word.Paragraph
            ' Insert endung der Mitte (Hauptbenennung) an das heutige dok anfügen
            oPara = oDoc.Content.Paragraphs.Add(oDoc.Bookmarks.Item("\endofdoc").Range)
            oPara.Range.Text = "Ixrario Roboterdokumentation"
            oPara.Range.Font.Size = 24
            oPara.Range.Font.Bold = False
            oPara.Range.Font.Underline = Word.WdUnderline.wdUnderlineNone
            oPara.Range.ParagraphFormat.Alignment = Word.WdParagraphAlignment.wdAlignParagraphCenter
            oPara.Format.SpaceAfter = 2
            oPara.Range.InsertParagraphAfter()
            oPara.Range.InsertParagraphAfter()

            oPara = oDoc.Content.Paragraphs.Add(oDoc.Bookmarks.Item("\endofdoc").Range)
            oPara.Range.Text = "Übersicht"
            oPara.Range.ParagraphFormat.Alignment = Word.WdParagraphAlignment.wdAlignParagraphCenter
            oPara.Range.InsertParagraphAfter()
            oPara.Range.InsertParagraphAfter()

            Dim AchsenListe = mFanucMada.getFanucAnzAchsen()

            ' Twelve fixed rows plus one per axis entry. For example, 2 entries give 14 rows: the
            ' axes fill rows 7 and 8, j ends at 2, row 9 stays empty, and E-Nummer to Datum fill
            ' rows 10 to 14.
            oTable = oDoc.Tables.Add(oDoc.Bookmarks.Item("\endofdoc").Range, 12 + AchsenListe.Count, 2)
            setTableBorders(oTable)
            ' Keeps each table row whole on one page.
            oTable.Rows.AllowBreakAcrossPages = 0
            oTable.Range.ParagraphFormat.SpaceAfter = 6
            oTable.Range.Font.Size = 12
            oTable.Range.Font.Underline = Word.WdUnderline.wdUnderlineNone
            oTable.Range.Font.Bold = 0
            oTable.Range.ParagraphFormat.Alignment = Word.WdParagraphAlignment.wdAlignParagraphLeft

            oTable.Cell(1, 1).Range.Text = "Ersteller"
            oTable.Cell(1, 2).Range.Text = mMDIParent.mSettings.ExportErsteller
            oTable.Cell(2, 1).Range.Text = "Anlage"
            oTable.Cell(2, 2).Range.Text = mMDIParent.mSettings.ExportAnlage
            oTable.Cell(3, 1).Range.Text = "Station"
            oTable.Cell(3, 2).Range.Text = mMDIParent.mSettings.ExportStation
            oTable.Cell(4, 1).Range.Text = "Roboter"
            mRobName = mFanucMada.getRobName()
            oTable.Cell(4, 2).Range.Text = mRobName
            oTable.Cell(5, 1).Range.Text = "Funktion"
            oTable.Cell(5, 2).Range.Text = mMDIParent.mSettings.ExportApplikation
            oTable.Cell(6, 1).Range.Text = "Typ"
            oTable.Cell(6, 2).Range.Text = "Fanuc " + mFanucMada.getRobType()

            Dim j = 0
            For Each achse In AchsenListe
                oTable.Cell(7 + j, 1).Range.Text = "Achsen"
                oTable.Cell(7 + j, 2).Range.Text = achse
                j = j + 1
            Next

            oTable.Cell(8 + j, 1).Range.Text = "E-Nummer"
            oTable.Cell(8 + j, 2).Range.Text = mFanucMada.getAppAndEnum()
            oTable.Cell(9 + j, 1).Range.Text = "Software Version"
            oTable.Cell(9 + j, 2).Range.Text = mFanucMada.mAppversion
            oTable.Cell(10 + j, 1).Range.Text = "Datenstand"
            oTable.Cell(10 + j, 2).Range.Text = "nicht verfügbar"
            oTable.Cell(11 + j, 1).Range.Text = "Freigegebene Folgen"
            oTable.Cell(11 + j, 2).Range.Text = "nicht verfügbar"
            oTable.Cell(12 + j, 1).Range.Text = "Datum"
            ' Date.Today is converted to text with the current culture's date format.
            oTable.Cell(12 + j, 2).Range.Text = Date.Today

            oTable.Range.InsertParagraphAfter()

            oDoc.Bookmarks.Item("\endofdoc").Range.InsertParagraphAfter()

            ' The range is collapsed to the end so the page break and the contents heading go
            ' after the table instead of replacing text.
            oIRange = oDoc.Bookmarks.Item("\endofdoc").Range
            oIRange.Collapse(Word.WdCollapseDirection.wdCollapseEnd)
            oIRange.InsertBreak(Word.WdBreakType.wdPageBreak)

            oIRange.Text = EAContent
            oIRange.Font.Size = 24
            oIRange.Font.Bold = True

            oIRange.ParagraphFormat.Alignment = Word.WdParagraphAlignment.wdAlignParagraphCenter
            oIRange.InsertParagraphAfter()
            oIRange.InsertParagraphAfter()

            ' This range, taken before the sections are appended, is where the table of contents
            ' is inserted at the end. The following page break keeps the contents on their own
            ' page ahead of the sections.
            oIRange = oDoc.Bookmarks.Item("\endofdoc").Range
            oIRange.Bold = 0
            oIRange.Font.Size = 8
            With oDoc.Bookmarks.Item("\endofdoc").Range
                .Collapse(Word.WdCollapseDirection.wdCollapseEnd)
                .InsertBreak(Word.WdBreakType.wdPageBreak)
            End With
            oDoc.Bookmarks.Item("\endofdoc").Range.InsertParagraphAfter()

            ' Each part has its own Try. A failure shows its message, makes Word visible with the
            ' partial document still open, and returns False. The output order is Folgen, Ups,
            ' Makros, Langtexte, machine data, which differs from the bit order, since Makros (8)
            ' comes before Langtexte (4).
            Try
                ' ExportTeile is a bit set: 1 = Folgen, 2 = Ups, 4 = Langtexte, 8 = Makros, 16 =
                ' machine data.
                If (mMDIParent.mSettings.ExportTeile And 1) <> 0 Then
                    mProgressDlg.Label1.Text = "Folgen werden exportiert"
                    mProgressDlg.Update()
                    printFolgen(oDoc)
                End If
            Catch exFolgen As Exception
                MsgBox(exFolgen.Message)
                mProgressDlg.Hide()
                oWord.Visible = True
                Return False
            End Try

            Try
                If (mMDIParent.mSettings.ExportTeile And 2) <> 0 Then
                    mProgressDlg.Label1.Text = "Ups werden exportiert"
                    mProgressDlg.Update()
                    printUps(oDoc)
                End If
            Catch exUps As Exception
                MsgBox(exUps.Message)
                mProgressDlg.Hide()
                oWord.Visible = True
                Return False
            End Try

            Try
                If (mMDIParent.mSettings.ExportTeile And 8) <> 0 Then
                    mProgressDlg.Label1.Text = "Makros werden exportiert"
                    mProgressDlg.Update()
                    printMakros(oDoc)
                End If
            Catch exMakro As Exception
                MsgBox(exMakro.Message)
                mProgressDlg.Hide()
                oWord.Visible = True
                Return False
            End Try

            Try
                If (mMDIParent.mSettings.ExportTeile And 4) <> 0 Then
                    mProgressDlg.Label1.Text = "Langtexte werden exportiert"
                    mProgressDlg.Update()
                    printLangtexte(oDoc)
                End If
            Catch exLangtexte As Exception
                MsgBox(exLangtexte.Message)
                mProgressDlg.Hide()
                oWord.Visible = True
                Return False
            End Try

            Try
                If (mMDIParent.mSettings.ExportTeile And 16) <> 0 Then
                    mProgressDlg.Label1.Text = "Maschinendaten werden exportiert"
                    mProgressDlg.Update()
                    printMada(oDoc)
                End If
            Catch exMada As Exception
                MsgBox(exMada.Message)
                mProgressDlg.Hide()
                oWord.Visible = True
                Return False
            End Try


            ' Added only after all sections exist, so the contents cover every heading the print
            ' methods wrote, at the range saved before the sections, with levels 1 to 3 as passed.
            oDoc.TablesOfContents.Add(oIRange, False, 1, 3, False)
            Dim oSection As Object
            Dim oHeader As Word.Range
            ' Footer layout: robot name, two tabs, date, a line break, creator, a tab, then "Seite
            ' ", the page field, " von " and the page count field, giving for example "Seite 3 von
            ' 12".
            Dim oBefText As String = mRobName & vbTab & vbTab & Date.Today & vbCrLf & mMDIParent.mSettings.ExportErsteller & vbTab & "Seite "
            For Each oSection In oDoc.Sections
                oHeader = oSection.Footers(1).Range
                oHeader.Font.Size = 8
                ' The page field goes in first. The fixed text is then inserted around it, and the
                ' range is collapsed to the end so the page count field lands after " von ".
                oHeader.Fields.Add(oHeader, Word.WdFieldType.wdFieldPage)
                oHeader.InsertBefore(oBefText)
                oHeader.InsertAfter(" von ")
                oHeader.Collapse(Word.WdCollapseDirection.wdCollapseEnd)
                oHeader.Fields.Add(oHeader, Word.WdFieldType.wdFieldNumPages)
            Next oSection

            mProgressDlg.Hide()
            ' The watermark is added through the Selection, so section 1 is selected and the pane
            ' switched to the header view first; the shape then belongs to that page's header.
            oDoc.Sections(1).Range.Select()
            oDoc.ActiveWindow.ActivePane.View.SeekView = Word.WdSeekView.wdSeekCurrentPageHeader
            With oWord.Selection.HeaderFooter.Shapes.AddTextEffect( _
                            PresetTextEffect:=MsoPresetTextEffect.msoTextEffect10, _
                            Text:="Muster Ixrario GmbH", _
                            FontName:="Arial", _
                            FontSize:=1, _
                            FontBold:=MsoTriState.msoFalse, _
                            FontItalic:=MsoTriState.msoFalse, _
                            Left:=0, _
                            Top:=0)
                .Select()
                oWord.Selection.ShapeRange.TextEffect.NormalizedHeight = MsoTriState.msoFalse
                oWord.Selection.ShapeRange.Line.Visible = MsoTriState.msoFalse
                oWord.Selection.ShapeRange.Fill.Visible = MsoTriState.msoTrue
                oWord.Selection.ShapeRange.Fill.Solid()
                ' A light red fill at 90 % transparency, rotated 45 degrees with locked aspect
                ' ratio, makes the sample text a faint diagonal mark. The size is given in
                ' centimetres and converted to points.
                oWord.Selection.ShapeRange.Fill.ForeColor.RGB = RGB(217, 149, 148)
                oWord.Selection.ShapeRange.Fill.Transparency = 0.9
                oWord.Selection.ShapeRange.Rotation = 45.0
                oWord.Selection.ShapeRange.LockAspectRatio = MsoTriState.msoTrue
                oWord.Selection.ShapeRange.Height = oWord.CentimetersToPoints(1.96)
                oWord.Selection.ShapeRange.Width = oWord.CentimetersToPoints(20.59)
                oWord.Selection.ShapeRange.WrapFormat.AllowOverlap = True
                oWord.Selection.ShapeRange.WrapFormat.Side = Word.WdWrapSideType.wdWrapLargest
                oWord.Selection.ShapeRange.WrapFormat.Type = Word.WdWrapType.wdWrapNone
                oWord.Selection.ShapeRange.RelativeHorizontalPosition = Word.WdRelativeHorizontalPosition.wdRelativeHorizontalPositionMargin
                oWord.Selection.ShapeRange.RelativeVerticalPosition = Word.WdRelativeVerticalPosition.wdRelativeVerticalPositionMargin
                oWord.Selection.ShapeRange.Left = -999995.0!
                oWord.Selection.ShapeRange.Top = -999995.0!
            End With

            Dim FileName As String
            ' The output path is fixed, so each export replaces the PDF from the previous one.
            FileName = System.IO.Path.Combine(My.Computer.FileSystem.SpecialDirectories.MyDocuments, "RalviNiaExport.pdf")
            Try
                oDoc.SaveAs(FileName:=FileName,
                            FileFormat:=Word.WdSaveFormat.wdFormatPDF)
            Catch exSave As Exception
                ' A save error does not abort. The document is still closed and the file still opened.
                MsgBox("Fehler beim Speichern:" & vbCrLf & exSave.Message)
            End Try

            ' Closed without saving, so the template at mDokuPath is left unchanged and the PDF is
            ' the only output.
            oDoc.Close(SaveChanges:=TriState.False)
            ' A Word instance started by this method is quit; one that was already running is
            ' shown again instead.
            If lWordLief Then oWord.Visible = True Else oWord.Quit(SaveChanges:=TriState.False)
            Dim helper As clsProcessEx = New clsProcessEx
            helper.StartEx(FileName)
        Catch ex
            MsgBox(ex.Message)
            mProgressDlg.Hide()
            oWord.Visible = True
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Applies single 0.5 pt lines inside and around the table, and always returns True.
    ''' </summary>
    Public Function setTableBorders(ByVal aTable As Word.Table) As Boolean
        With aTable
            .Borders.InsideLineStyle = Word.WdLineStyle.wdLineStyleSingle
            .Borders.InsideLineWidth = Word.WdLineWidth.wdLineWidth050pt
            .Borders.OutsideLineStyle = Word.WdLineStyle.wdLineStyleSingle
            .Borders.OutsideLineWidth = Word.WdLineWidth.wdLineWidth050pt
        End With
        Return True
    End Function

    ''' <summary>
    ''' Writes the master count part and then the Zangen part into the same document. Returning
    ''' Nothing from a Boolean function yields False, and Export does not read the result.
    ''' </summary>
    Public Function printMada(ByVal oDoc As Word.Document) As Boolean
        printMasterCount(oDoc)
        printZangen(oDoc)
        Return Nothing
    End Function

End Class
