' Builds a Word report about the robot data on the current tab page and saves it as a PDF. The
' class also holds helpers that parse motion rows, comment lines, user parameter text and program
' folders. The constructor stores the main form and tab page and creates the movement, SPS and
' sequence units that later calls rely on. ExportKrc starts Word and writes a title page and a
' contents heading. It then appends the sections chosen by bit flags in the settings, adds a table
' of contents, footers and a watermark, saves the PDF and opens it.
Imports System.Text.RegularExpressions
Imports System.IO
Imports System.Text.Encoding
Imports System.Text
Imports Office = Microsoft.Office.Core
Imports Word = Microsoft.Office.Interop.Word


Partial Public Class ExportAuswahl
    Public mMadaTabPage As MadaTabPage

    ''' <summary>
    ''' Set by ExportKrc, which quits it on success and on most failures; the section printers only
    ''' receive the Word.Document built inside it.
    ''' </summary>
    Public oWord As Word.Application

    Public mProgressScreen As ProgressScreen

    Public mProgressDlg As ProgressDlg
    Public mMainForm As MainFormExt
    Public mMovUnit As MovUnit
    Public mSpsUnit As SpsUnit
    Dim mFolgeUnit As FolgeUnit

	Public mAbgebrochen As Boolean = False

	''' <summary>
	''' mMovUnit follows the main form's archive type, while the SPS and sequence units are always
	''' created for VKRC5; getPoint depends on mMovUnit, so it must exist before any row is parsed.
	''' </summary>
	Public Sub New(aMainForm As MainFormExt, aMadaTabPage As MadaTabPage)
        mMainForm = aMainForm
		mMadaTabPage = aMadaTabPage
		mMovUnit = createMovUnit(Nothing, mMainForm, mMainForm.mArchivType)
		mSpsUnit = New SpsUnit( Nothing, mMainForm, ArchivTypes.VKRC5 )
		mFolgeUnit = New FolgeUnit( Nothing, mMainForm, ArchivTypes.VKRC5 )
    End Sub

#Region "Cursor exports"
    ''' <summary>
    ''' Returns True only after the PDF has been saved and handed to clsProcessEx; every caught
    ''' failure shows a message, hides the progress screen and returns False.
    ''' </summary>
    Public Function ExportKrc() As Boolean
		Dim oDoc As Word.Document = Nothing

		Me.mProgressScreen = New ProgressScreen
		' An empty template path makes the code below open a blank document instead of a template.
		mMadaTabPage.mVorlagenFilename = mMDIParent.mSettings.DokuPath
		MDIParent1.Update()
		Me.mProgressScreen.Show()
        Me.mProgressScreen.Label1.Text = EACreateTitle
		Me.mProgressScreen.Update()

		Dim oTable As Word.Table
		Dim inhaltsRange As Word.Range

		Try
            ' The GetObject fallback runs only when CreateObject returns Nothing without throwing;
            ' an exception goes straight to the catch block.
            oWord = CType(CreateObject("Word.Application"), Word.Application)
			If oWord Is Nothing Then
				oWord = CType(GetObject("Word.Application"), Word.Application)
			End If
        Catch ex As Exception
            MsgBox(EAWordErr)
            MsgBox(ex.Message)
            mProgressScreen.Hide()
            Return False
        End Try

        ' Word stays invisible while the document is built; several catch blocks below make it
        ' visible again, leaving the partial document on screen.
        oWord.Options.CheckSpellingAsYouType = False
        oWord.Visible = False
        Dim NewDocument As Word.Document
        Try
			If mMadaTabPage.mVorlagenFilename = "" Then
				NewDocument = oWord.Documents.Add()
			Else
                NewDocument = oWord.Documents.Open(FileName:=mMadaTabPage.mVorlagenFilename)
            End If
		Catch ex As Exception
            MsgBox(EAWordStartErr & vbCrLf & ex.Message)
            mProgressScreen.Hide()
            oWord.Quit()
            Return False
        End Try
        oDoc = NewDocument
        oDoc.ShowSpellingErrors = False
		Try
			With oDoc.Content.Paragraphs
				' "\endofdoc" is Word's predefined bookmark for the end of the document, so every
				' block here appends, and the order of the code is the order on the page.
				With .Add(oDoc.Bookmarks.Item("\endofdoc").Range)
					.Range.Text = "KRC"
					.Range.Font.Size = 24
					.Range.Font.Bold = False
					.Range.Font.Underline = 0
					.Range.ParagraphFormat.Alignment = Word.WdParagraphAlignment.wdAlignParagraphLeft
					.Format.SpaceAfter = 2
					.Range.InsertParagraphAfter()
					.Range.InsertParagraphAfter()
				End With
			End With
			With oDoc.Content.Paragraphs
				With .Add(oDoc.Bookmarks.Item("\endofdoc").Range)
                    .Range.Text = EAOverview
					.Range.ParagraphFormat.Alignment = Word.WdParagraphAlignment.wdAlignParagraphCenter
					.Range.InsertParagraphAfter()
					.Range.InsertParagraphAfter()
				End With
			End With

			' Twelve rows of label and value pairs, matching cells 1 to 12 filled below; adding a
			' row means raising this count as well.
			oTable = oDoc.Tables.Add(oDoc.Bookmarks.Item("\endofdoc").Range, 12, 2)
			setTableBorders(oTable)
			oTable.Rows.AllowBreakAcrossPages = False
			oTable.Range.ParagraphFormat.SpaceAfter = 6
			oTable.Range.Font.Size = 12
			oTable.Range.Font.Underline = 0
            oTable.Range.Font.Bold = False
            oTable.Range.ParagraphFormat.Alignment = Word.WdParagraphAlignment.wdAlignParagraphLeft
            oTable.Cell(1, 1).Range.Text = EACreator

            oTable.Cell(1, 2).Range.Text = mMDIParent.mSettings.ExportErsteller

            oTable.Cell(2, 1).Range.Text = EAPlant
            oTable.Cell(2, 2).Range.Text = mMDIParent.mSettings.ExportAnlage

            oTable.Cell(3, 1).Range.Text = EAStation
            oTable.Cell(3, 2).Range.Text = mMDIParent.mSettings.ExportStation

            oTable.Cell(4, 1).Range.Text = EARoboter
            oTable.Cell(4, 2).Range.Text = mMadaTabPage.mTBRoboter.Text


            oTable.Cell(5, 1).Range.Text = EAFunction

            oTable.Cell(5, 2).Range.Text = mMDIParent.mSettings.ExportApplikation

            oTable.Cell(6, 1).Range.Text = EAType
            oTable.Cell(6, 2).Range.Text = mMadaTabPage.mTBTyp.Text
            oTable.Cell(7, 1).Range.Text = EAAxes
            oTable.Cell(7, 2).Range.Text = mMadaTabPage.mMadaAllgTabPage.mMadaAllgPropertyClass._AchsenIntern
            oTable.Cell(8, 1).Range.Text = "Roboter SN"
            oTable.Cell(8, 2).Range.Text = mMadaTabPage.mTBRoboterSN.Text
            oTable.Cell(9, 1).Range.Text = "Software Version"
            oTable.Cell(9, 2).Range.Text = mMadaTabPage.mTBSoftwareVer.Text

            oTable.Cell(10, 1).Range.Text = EADataversion
            oTable.Cell(10, 2).Range.Text = mMadaTabPage.mTBDatenstand.Text
            oTable.Cell(11, 1).Range.Text = EAReleasedPrograms
            ' Each released program is followed by ", ", so programs A and B give "A, B, "; an
            ' empty list leaves the cell blank.
            Dim s As String = ""
            For Each prog As String In mMadaTabPage.mMadaAllgTabPage.mMadaAllgPropertyClass.mFreigegebeneFolgen
                s = s & prog & ", "
            Next
            oTable.Cell(11, 2).Range.Text = s
            oTable.Cell(12, 1).Range.Text = "Datum"
            oTable.Cell(12, 2).Range.Text = CStr(Date.Today)
			oTable.Range.InsertParagraphAfter()

			oDoc.Bookmarks.Item("\endofdoc").Range.InsertParagraphAfter()

			' After the page break and the contents heading, the end range is captured again
			' below; that captured range is where the table of contents is inserted once all
			' sections exist.
			inhaltsRange = oDoc.Bookmarks.Item("\endofdoc").Range
			inhaltsRange.Collapse(Word.WdCollapseDirection.wdCollapseEnd)
			inhaltsRange.InsertBreak(Word.WdBreakType.wdPageBreak)
            inhaltsRange.Text = EAContent
			inhaltsRange.Font.Size = 24
			inhaltsRange.Font.Bold = True
			inhaltsRange.ParagraphFormat.Alignment = Word.WdParagraphAlignment.wdAlignParagraphCenter
			inhaltsRange.InsertParagraphAfter()
			inhaltsRange.InsertParagraphAfter()

			' Captured before the page break below, so the table of contents lands between the
			' heading and the break that starts the body.
			inhaltsRange = oDoc.Bookmarks.Item("\endofdoc").Range


			With oDoc.Bookmarks.Item("\endofdoc").Range
				.Collapse(Word.WdCollapseDirection.wdCollapseEnd)
				.InsertBreak(Word.WdBreakType.wdPageBreak)
			End With
			oDoc.Bookmarks.Item("\endofdoc").Range.InsertParagraphAfter()
		Catch ex As Exception
			MsgBox(ex.Message)
			mProgressScreen.Hide()
			oWord.Visible = True
			Return False
		End Try

		Try
			' ExportTeile is tested as bit flags: 1 for programs, 16 for machine data, 4 for long
			' texts; ExportTeile = 5 exports programs and long texts but no machine data, and the
			' section order is fixed by these blocks rather than by bit value.
			If (mMDIParent.mSettings.ExportTeile And 1) Then
				mProgressScreen.Label1.Text = "Programme werden exportiert"
				mProgressScreen.Update()
				printKrcProgs(oDoc)
			End If
		Catch ex As Exception
			MsgBox(ex.Message)
			mProgressScreen.Hide()
			oWord.Visible = True
			Return False
		End Try

		Try
			If (mMDIParent.mSettings.ExportTeile And 16) Then
				printMada(oDoc)
			End If
		Catch ex As Exception
			MsgBox(ex.Message)
			mProgressScreen.Hide()
            oWord.Quit()
			Return False
		End Try

		Try
			If (mMDIParent.mSettings.ExportTeile And 4) Then
				mProgressScreen.Label1.Text = "Langtexte werden exportiert"
				mProgressScreen.Update()
				printLangtexte(oDoc)
			End If
		Catch ex As Exception
			MsgBox(ex.Message)
			mProgressScreen.Hide()
			oWord.Visible = True
			Return False
		End Try

		' Added last so it picks up heading levels 1 to 3 from every appended section.
		With oDoc.TablesOfContents
			.Add(inhaltsRange, True, 1, 3, False)
		End With
        ' The text goes into each section's primary footer: a page field is added first, the
        ' prefix is inserted before it and " von " after it, then the range is collapsed so the
        ' page count field follows, giving for example "... Seite 3 von 12".
        Dim HeaderText As String = mMadaTabPage.mTBRoboter.Text & vbTab & vbTab & CStr(Date.Today) & vbCrLf & mMDIParent.mSettings.ExportErsteller & vbTab & "Seite "
        For Each oSection As Object In oDoc.Sections
	        Dim headerRange As Word.Range = oSection.Footers(Word.WdHeaderFooterIndex.wdHeaderFooterPrimary).Range
			headerRange.Font.Size = 8
			headerRange.Fields.Add(headerRange, Word.WdFieldType.wdFieldPage)
			headerRange.InsertBefore(HeaderText)
			headerRange.InsertAfter(" von ")
			headerRange.Collapse(Word.WdCollapseDirection.wdCollapseEnd)
			headerRange.Fields.Add(headerRange, Word.WdFieldType.wdFieldNumPages)
		Next
		mProgressScreen.Hide()

		Try
			' Selecting section 1 and switching the view to the page header makes
			' Selection.HeaderFooter available, so the watermark shape is anchored in that header.
			oDoc.Sections(1).Range.Select()
			oDoc.ActiveWindow.ActivePane.View.SeekView = Word.WdSeekView.wdSeekCurrentPageHeader

			With oWord.Selection.HeaderFooter.Shapes.AddTextEffect(Office.MsoPresetTextEffect.msoTextEffect10, "Muster Ixrario GmbH", "Arial", 1, Office.MsoTriState.msoFalse, Office.MsoTriState.msoFalse, 0, 0)
				.Select()
			End With
			' Formats the watermark: no outline, solid fill at 90% transparency, rotated 45
			' degrees, fixed at 1.96 by 20.59 cm; Left and Top of -999995 are Word's centering
			' constant relative to the margins.
			oWord.Selection.ShapeRange.TextEffect.NormalizedHeight = Office.MsoTriState.msoFalse
			oWord.Selection.ShapeRange.Line.Visible = Office.MsoTriState.msoFalse
			oWord.Selection.ShapeRange.Fill.Visible = Office.MsoTriState.msoTrue
			oWord.Selection.ShapeRange.Fill.Solid()
			oWord.Selection.ShapeRange.Fill.ForeColor.RGB = RGB(217, 149, 148)
			oWord.Selection.ShapeRange.Fill.Transparency = 0.9
			oWord.Selection.ShapeRange.Rotation = 45
			oWord.Selection.ShapeRange.LockAspectRatio = Office.MsoTriState.msoTrue
			oWord.Selection.ShapeRange.Height = oWord.CentimetersToPoints(1.96)
			oWord.Selection.ShapeRange.Width = oWord.CentimetersToPoints(20.59)
			oWord.Selection.ShapeRange.WrapFormat.AllowOverlap = True
			oWord.Selection.ShapeRange.WrapFormat.Side = Word.WdWrapSideType.wdWrapLargest
			oWord.Selection.ShapeRange.WrapFormat.Type = Word.WdWrapType.wdWrapNone
			oWord.Selection.ShapeRange.RelativeHorizontalPosition = Word.WdRelativeHorizontalPosition.wdRelativeHorizontalPositionMargin
			oWord.Selection.ShapeRange.RelativeVerticalPosition = Word.WdRelativeVerticalPosition.wdRelativeVerticalPositionMargin
			oWord.Selection.ShapeRange.Left = -999995.0!
			oWord.Selection.ShapeRange.Top = -999995.0!
            ' The PDF always goes into the user's Documents folder under the same fixed name.
            Dim strFile As String = System.IO.Path.Combine(My.Computer.FileSystem.SpecialDirectories.MyDocuments, "RalviNiaExport.pdf")
			' 17 = PDF
			oDoc.SaveAs( FileName:= strFile, FileFormat:= 17)
			' Word is closed and quit before the PDF is opened, so no Word instance is left
			' running after a successful export.
			oDoc.Close( SaveChanges:= Microsoft.VisualBasic.TriState.False)
			oWord.Quit( SaveChanges:= Microsoft.VisualBasic.TriState.False)
			Dim proc As New clsProcessEx
			proc.StartEx(strFile)
		Catch ex As Exception
			MsgBox(ex.Message)
			mProgressScreen.Hide()
			' Cleanup uses separate Try blocks, so a failure while closing the document still lets
			' Word be quit.
			Try
				oDoc.Close( SaveChanges:= Microsoft.VisualBasic.TriState.False)
			Catch
			End Try
			Try
				oWord.Quit( SaveChanges:= Microsoft.VisualBasic.TriState.False)
			Catch
			End Try
			Return False
		End Try
		Return True
End Function

#End Region

	''' <summary>
	''' Removes all inner and outer table lines; setTableBorders does the opposite with single 0.5
	''' pt lines, is Shared and always returns True.
	''' </summary>
	Public Sub setTableBordersNone(aTable As Word.Table)
		With aTable
			.Borders.InsideLineStyle = Word.WdLineStyle.wdLineStyleNone
			.Borders.OutsideLineStyle = Word.WdLineStyle.wdLineStyleNone
		End With
	End Sub

	Public Shared Function setTableBorders(aTable As Word.Table) As Boolean
		With aTable
			.Borders.InsideLineStyle = Word.WdLineStyle.wdLineStyleSingle
			.Borders.InsideLineWidth = Word.WdLineWidth.wdLineWidth050pt
			.Borders.OutsideLineStyle = Word.WdLineStyle.wdLineStyleSingle
			.Borders.OutsideLineWidth = Word.WdLineWidth.wdLineWidth050pt
		End With
		Return True
	End Function

	''' <summary>
	''' Appends one 9-by-3 table for the tool at index i, which must be a valid index into
	''' mZangeDatas. Before every fourth table after the first (i = 4, 8, ...) a page break is
	''' inserted, so four tables share a page. Column 1 is merged over rows 2 to 5 and rows 6 to 9;
	''' column 2 is filled only in rows 1, 2, 4, 6 and 8. Data entries 5 and 7 each appear twice.
	''' </summary>
	Public Function printZange(aDoc As Word.Document, i As Integer) As Boolean
		Dim oTable As Word.Table
		With aDoc
			If i > 0 Then
				If i Mod 4 = 0 Then
					With .Bookmarks.Item("\endofdoc").Range
						.InsertBreak(Word.WdBreakType.wdPageBreak)
						.InsertParagraphAfter()
					End With
				End If
			End If
			With .Content.Paragraphs
				With .Add(aDoc.Bookmarks.Item("\endofdoc").Range)
                    .Range.Text = " "
					.Range.Font.Size = 8
					.Range.Font.Bold = False
					.Range.Font.Underline = 0
					.Range.ParagraphFormat.Alignment = Word.WdParagraphAlignment.wdAlignParagraphLeft
					.Format.SpaceAfter = 0
					.Range.InsertParagraphAfter()
				End With
			End With
			oTable = .Tables.Add(.Bookmarks.Item("\endofdoc").Range, 9, 3)
			setTableBorders(oTable)
			' Each merge grows the same top cell by one more row, so after three merges Cell(2, 1)
			' spans rows 2 to 5; the later merges keep addressing that top cell.
			oTable.Cell(2, 1).Merge(oTable.Cell(3, 1))
			oTable.Cell(2, 1).Merge(oTable.Cell(4, 1))
			oTable.Cell(2, 1).Merge(oTable.Cell(5, 1))
			oTable.Cell(6, 1).Merge(oTable.Cell(7, 1))
			oTable.Cell(6, 1).Merge(oTable.Cell(8, 1))
			oTable.Cell(6, 1).Merge(oTable.Cell(9, 1))
			oTable.Cell(1, 1).Range.Text = "Zange " & CStr(i + 1)
			oTable.Cell(2, 1).Range.Text = "Ausgänge"
			oTable.Cell(6, 1).Range.Text = "Eingänge"
            oTable.Cell(1, 2).Range.Text = "Typ"
            With mMadaTabPage.mZangeTabPage.mZangePropertyClass
				oTable.Cell(1, 3).Range.Text = CStr(.mZangeDatas(i)(0)) 			'Zange Typ
                oTable.Cell(2, 2).Range.Text = CStr(.mZangeDatas(i)(1))			' Roboter Ausgang 1
                oTable.Cell(4, 2).Range.Text = CStr(.mZangeDatas(i)(2))			' Zange Ausgang 2
                oTable.Cell(6, 2).Range.Text = CStr(.mZangeDatas(i)(3))			' ZEA Eingang rechts 1
                oTable.Cell(8, 2).Range.Text = CStr(.mZangeDatas(i)(4))			' ZEA Eingang links 1
                oTable.Cell(2, 3).Range.Text = CStr(.mZangeDatas(i)(5))			'Name des Datums. Ausgänge
                oTable.Cell(3, 3).Range.Text = CStr(.mZangeDatas(i)(6))			'Zange Ausgang 1 Name
                oTable.Cell(4, 3).Range.Text = CStr(.mZangeDatas(i)(7))			'Zange Ausgang 2 Name
                oTable.Cell(5, 3).Range.Text = CStr(.mZangeDatas(i)(8))			'ZEA Eingang Name recht/halb 1
                oTable.Cell(6, 3).Range.Text = CStr(.mZangeDatas(i)(5))			'Name des Datums. Eingänge
                oTable.Cell(7, 3).Range.Text = CStr(.mZangeDatas(i)(9))			'ZEA Ausgang Name recht/halb 1
                oTable.Cell(8, 3).Range.Text = CStr(.mZangeDatas(i)(7))			'ZEA Eingang Name links 1 = Zangename linkes E Signal
                oTable.Cell(9, 3).Range.Text = CStr(.mZangeDatas(i)(10))			'Zange Eingang links 1 Name
            End With

		    aDoc.Bookmarks.Item("\endofdoc").Range.InsertParagraphAfter()

        End With
		Return True
End Function

    ''' <summary>
    ''' Returns the first token after the word in which the motion match starts, and for CIRC rows
    ''' appends the following token to p2. p2 is appended to, not replaced, so callers must pass it
    ''' empty. A match at index 0, like no match, returns "". For example, with "  CIRC P1 P2"
    ''' matched at index 2, scanning from 3 hits the space at 6, skips to 7 and copies "P1"; because
    ''' the row contains CIRC, "P2" is then appended to p2.
    ''' </summary>
    Public Function getPointsKrc(aRow As String, ByRef p2 As String) As String
        Dim startPosX As Integer
        Dim p1 As String = ""
        Dim lMatch As Match = FolgeUnitKrc.mrxBewegung.Match(aRow)
        If Not lMatch.Index = 0 Then
            startPosX = lMatch.Index + 1
            For startPosX = lMatch.Index + 1 To aRow.Length() - 1
                If aRow(startPosX) = " " Then
                    Exit For
                End If
            Next
            For startPosX = startPosX To aRow.Length() - 1
                If aRow(startPosX) = " " Then
				Else
					Exit For
                End If

            Next
            For startPosX = startPosX To aRow.Length() - 1
                If aRow(startPosX) = " " Then
                    Exit For
                End If
                p1 = p1 & aRow(startPosX)
            Next
            If aRow.Contains("CIRC") Then
                For startPosX = startPosX To aRow.Length() - 1
                    If aRow(startPosX) = " " Then
                    Else
                        Exit For
                    End If
                Next
                For startPosX = startPosX To aRow.Length() - 1
                    If aRow(startPosX) = " " Then
                        Exit For
                    End If
                    p2 = p2 & aRow(startPosX)
                Next
            End If
        End If
        Return p1
    End Function
	''' <summary>
	''' Returns the run of digits right after a marker; "17:" is the default, "18:" is used for
	''' LinSuchen moves, and archive types of 128 or more use "19:" and "20:" instead. The check
	''' startPosX &gt; 3 rejects a missing marker (-1 + 3 = 2) and a marker at index 0. For example,
	''' "X 17:42,Y" finds the marker at 2, starts at 5 and returns "42"; with no digits there the
	''' result is "".
	''' </summary>
	Public Function getPoint(aRow As String, aFileType As ArchivTypes) As String
			Dim numbers As String = "0123456789"
			Dim startPosX As Integer
			Dim findString As String
            findString = "17:"
			Dim movType As MovUnit.movTypes = mMovUnit.getMovType(aRow)
			If movType = 	MovUnit.movTypes.LinSuchen Then
				findString = "18:"
			End If
		If CInt(aFileType) >= 128 Then
			findString = "19:"
			If movType = 	MovUnit.movTypes.LinSuchen Then
				findString = "20:"
			End If
		End If
		startPosX = aRow.IndexOf(findString) + 3
    		Dim distString As String = ""
    		If startPosX > 3 Then
    			For startPosX = startPosX To aRow.Length() - 1
    				If numbers.Contains(aRow(startPosX)) = False Then
    					Exit For
    				End If
    				distString = distString + aRow(startPosX)
    			Next startPosX
    		End If
    		Return distString
    	End Function
        ''' <summary>
        ''' Same digit extraction as getPoint but with a fixed "18:" marker, or "20:" for archive
        ''' types of 128 or more, regardless of move type.
        ''' </summary>
        Public Function getSecondPoint(aRow As String, aTpvwVersion As ArchivTypes) As String
            Dim numbers As String = "0123456789"
            Dim startPosX As Integer
            Dim findString As String

            findString = "18:"
            If CInt(aTpvwVersion) >= 128 Then
                findString = "20:"
            End If

            startPosX = aRow.IndexOf(findString) + 3
            Dim distString As String = ""
            If startPosX > 3 Then
                For startPosX = startPosX To aRow.Length() - 1
                    If numbers.Contains(aRow(startPosX)) = False Then
                        Exit For
                    End If
                    distString = distString + aRow(startPosX)
                Next startPosX
            End If
            Return distString
        End Function
	''' <summary>
	''' Reads line by line until the first line whose trimmed text starts with "&amp;COMMENT" and
	''' returns the rest of that line after the keyword's length; if no line matches, "" is
	''' returned. FileShare.ReadWrite lets the file be read while another process has it open.
	''' </summary>
	Public Function getComment(fileName As String) As String
		Dim s As String = ""

        Dim search As String = "&COMMENT"
		Try
			Dim fs As New FileStream(fileName, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
			Dim sr As New StreamReader(fs)
			Dim inLine As String
			Dim trueAsText As Boolean = False
			While (sr.Peek <> -1 And trueAsText = False)
				' until EOF or comment found
				inLine = sr.ReadLine
                ' Read the next line
                If inLine.Trim.StartsWith(search) Then
                    s = inLine.Substring(search.Length)
                    trueAsText = True
                End If
			End While
			'Close the file
			sr.Close()
			fs.Close()
        Catch e As Exception
            MsgBox(e.Message)
            Return CStr(False)
		End Try
		Return s
	End Function
	''' <summary>
	''' Takes the text between the first ":" after "%P" and the next ",", trimmed; "%P 2:Part A, x"
	''' gives "Part A". No "%P", or no ":" after it, gives "" because the first loop leaves p2 at
	''' the line's end.
	''' </summary>
	Public Function getUserParaPart(aLine As String) As String
		Dim mPartName As New Text.StringBuilder(30)
		Dim p2 As Integer = aLine.IndexOf("%P")
		If p2 = -1 Then
		Else
			For p2 = p2 To aLine.Length - 1
				If aLine.Chars(p2) = ":" Then
					p2 += 1
					Exit For
				End If
			Next
			For p2 = p2 To aLine.Length - 1
				If aLine.Chars(p2) = "," Then
					Exit For
				End If
				mPartName.Append(aLine.Chars(p2))
			Next
		End If
		Dim s As String = mPartName.ToString()
		Return s.Trim
	End Function

	''' <summary>
	''' Adds all direct subfolders of aPath, then recurses into each, so each level's folders
	''' precede their subtrees in the list. An error on a directory ends only that branch; folders
	''' already gathered stay in the list.
	''' </summary>
	Private Sub GetAllFolders(aPath As String, ByRef FolderArray As List(Of String))
		'add the subfolders to the output from here. The method will
		'call itself several times so gathering up a list of all folders in
		'the tree

		Dim SubFolderList As String() 'array of String
		Try
			SubFolderList = System.IO.Directory.GetDirectories(aPath)

			'Cycle and get all the folders and subfolders.
			For i As Integer = 0 To UBound(SubFolderList)
				FolderArray.Add(SubFolderList(i).ToString())
			Next

			'Recursively call GetAllFolders to dig into the subfolders.
			For i As Integer = 0 To UBound(SubFolderList)
				Call GetAllFolders(SubFolderList(i), FolderArray)
			Next

		Catch ex As Exception
			' do nothing if we get an error on directory
		End Try
	End Sub

	''' <summary>
	''' Prints every file with a ".src" extension, in any letter case, from one folder (not its
	''' subfolders) through printKrcProg. The paths are sorted naturally, so prog2 comes before
	''' prog10. Returns False only when the file listing throws.
	''' </summary>
	Private Function printAllProgsOfFolder(aDoc As Word.Document, aFolder As String) As Boolean
		Dim di As IO.DirectoryInfo = New IO.DirectoryInfo(aFolder)
		Dim aryFi As IO.FileInfo() = Nothing

		' FileSystemInfo reports -1 attributes for a path that does not exist, in which case
		' nothing is printed and True is returned.
		If di.Attributes = -1 Then

		Else
			Try
				aryFi = di.GetFiles()
			Catch ex As Exception
				Return False
			End Try
			Dim fi As IO.FileInfo
			Dim sort As String = ""
			For Each fi In aryFi
				If fi.Extension.ToLower = ".src" Then
					sort = sort & fi.FullName & vbCrLf
				End If
			Next
			' Splitting on CrLf leaves an empty last entry, which is why the loop below trims and
			' skips blanks.
			Dim strFolder() As String = sort.Split(New String() {vbCrLf}, StringSplitOptions.None)
			Try
				' If sorting throws, the paths keep the order returned by the directory listing.
				Array.Sort(strFolder, New NaturalComparer(NaturalComparerOptions.None))
			Catch ex As Exception
				' do nothing
			End Try
			For Each tFolder As String In strFolder
				tFolder = tFolder.Trim
				If tFolder = "" Then
					Continue For
				End If
				printKrcProg(aDoc, tFolder)
			Next
		End If
		Return True
	End Function

End Class
