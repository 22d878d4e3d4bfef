' Stands in for Microsoft Word and its interop types (Microsoft.Office.Interop.Word,
' Microsoft.Office.Core) as far as the program's Word exports call them. A plain stand-in
' written for this program, not the maker's code. CreateObject("Word.Application") finds it by
' its ProgId. It keeps the text and tables put into a document and SaveAs writes them as plain
' text (paragraphs as lines, tables as tab-separated rows) whatever format is asked for; it lays
' out no pages, so headers, footers and shapes are kept but not written.
Imports System.Runtime.InteropServices
Imports System.Text

Namespace Microsoft.Office.Interop.Word

    <ProgId("Word.Application")>
    Public Class Application
        Public Visible As Boolean
        Public ReadOnly Options As New Options
        Public ReadOnly Documents As New Documents(Me)
        Public ReadOnly Selection As New Selection

        Public Function CentimetersToPoints(Centimeters As Single) As Single
            Return Centimeters * 72 / 2.54F
        End Function

        Public Sub Quit(Optional SaveChanges As Object = Nothing)
            For Each d In Documents.mList.ToArray()
                d.Close(SaveChanges)
            Next
        End Sub
    End Class

    Public Class Options
        Public CheckSpellingAsYouType As Boolean = True
    End Class

    Public Class Documents
        Private ReadOnly mApp As Application
        Friend ReadOnly mList As New List(Of Document)

        Friend Sub New(aApp As Application)
            mApp = aApp
        End Sub

        Public Function Add() As Document
            Dim d As New Document(mApp)
            mList.Add(d)
            Return d
        End Function

        ' The file must be readable, but its Word content is not read: the document starts empty.
        Public Function Open(FileName As String) As Document
            IO.File.OpenRead(FileName).Dispose()
            Return Add()
        End Function
    End Class

    ' The text of the body, a cell or a footer. Ranges on it stay in place when text changes.
    Friend Class Story
        Friend ReadOnly mDoc As Document
        Friend ReadOnly mText As StringBuilder
        Private ReadOnly mRanges As New List(Of WeakReference)

        Friend Sub New(aDoc As Document, aText As String)
            mDoc = aDoc
            mText = New StringBuilder(aText)
        End Sub

        Friend Sub Track(r As Range)
            mRanges.Add(New WeakReference(r))
        End Sub

        ' Puts t in place of s..e; r is the range doing it and places itself.
        Friend Sub Replace(r As Range, s As Integer, e As Integer, t As String)
            mText.Remove(s, e - s).Insert(s, t)
            mRanges.RemoveAll(Function(w) Not w.IsAlive)
            For Each w In mRanges
                Dim o = CType(w.Target, Range)
                If o IsNot Nothing AndAlso o IsNot r Then
                    o.mStart = Moved(o.mStart, s, e, t.Length)
                    o.mEnd = Moved(o.mEnd, s, e, t.Length)
                End If
            Next
        End Sub

        Private Shared Function Moved(p As Integer, s As Integer, e As Integer, n As Integer) As Integer
            Return If(p <= s, p, If(p < e, s, p + n - (e - s)))
        End Function
    End Class

    Public Class Document
        Friend ReadOnly mApp As Application
        Friend ReadOnly mBody As Story
        Friend ReadOnly mTables As New List(Of Table)
        Friend ReadOnly mHeadings As New List(Of Paragraph)
        Public ShowSpellingErrors As Boolean = True
        Public ReadOnly Bookmarks As New Bookmarks(Me)
        Public ReadOnly Tables As New Tables(Me)
        Public ReadOnly TablesOfContents As New TablesOfContents(Me)
        Public ReadOnly Sections As Sections
        Public ReadOnly ActiveWindow As New Window

        Friend Sub New(aApp As Application)
            mApp = aApp
            mBody = New Story(Me, vbCr)
            Sections = New Sections(New Section(Me))
        End Sub

        Public ReadOnly Property Content As Range
            Get
                Return New Range(mBody, 0, mBody.mText.Length)
            End Get
        End Property

        Public Sub SaveAs(FileName As String, Optional FileFormat As Object = Nothing)
            Dim text = mBody.mText.ToString()
            Dim sb As New StringBuilder
            For i = 0 To text.Length - 1
                Dim at = i
                Select Case text(i)
                    Case ChrW(7)
                        sb.Append(mTables.FindLast(Function(t) t.mAt.mStart = at).ToText())
                    Case vbCr
                        sb.AppendLine()
                    Case Else
                        sb.Append(text(i))
                End Select
            Next
            IO.File.WriteAllText(FileName, sb.ToString())
        End Sub

        ' The document is dropped unsaved: the stand-in never writes back to the file it opened.
        Public Sub Close(Optional SaveChanges As Object = Nothing)
            mApp.Documents.mList.Remove(Me)
        End Sub
    End Class

    Public Class Range
        Friend ReadOnly mStory As Story
        Friend mStart As Integer
        Friend mEnd As Integer
        ''' <summary>
        ''' Each Range object gets its own new Font, ParagraphFormat, Paragraphs and Fields.
        ''' Formatting set through one Range is not seen through another Range over the same text,
        ''' and SaveAs writes none of it. In Word, these objects reflect the text itself.
        ''' </summary>
        Public ReadOnly Font As New Font
        Public ReadOnly ParagraphFormat As New ParagraphFormat
        Public ReadOnly Paragraphs As New Paragraphs
        Public ReadOnly Fields As New Fields

        Friend Sub New(aStory As Story, aStart As Integer, aEnd As Integer)
            mStory = aStory
            mStart = aStart
            mEnd = aEnd
            aStory.Track(Me)
        End Sub

        Public Property Text As String
            Get
                Return mStory.mText.ToString(mStart, mEnd - mStart)
            End Get
            Set(value As String)
                mStory.Replace(Me, mStart, mEnd, If(value, ""))
                mEnd = mStart + Len(value)
            End Set
        End Property

        Public Property Bold As Integer
            Get
                Return Font.Bold
            End Get
            Set(value As Integer)
                Font.Bold = value
            End Set
        End Property

        Public Sub InsertBefore(Text As String)
            mStory.Replace(Me, mStart, mStart, Text)
            mEnd += Text.Length
        End Sub

        Public Sub InsertAfter(Text As String)
            mStory.Replace(Me, mEnd, mEnd, Text)
            mEnd += Text.Length
        End Sub

        Public Sub InsertParagraphAfter()
            InsertAfter(vbCr)
        End Sub

        Public Sub Collapse(Direction As WdCollapseDirection)
            If Direction = WdCollapseDirection.wdCollapseEnd Then mStart = mEnd Else mEnd = mStart
        End Sub

        ' The break takes the place of the range, which then stands behind it.
        Public Sub InsertBreak(Type As WdBreakType)
            ' Type is ignored, so every break is a form feed, whereas Word inserts a different
            ' break for each WdBreakType.
            Text = vbFormFeed
            mStart = mEnd
        End Sub

        Public Sub [Select]()
            mStory.mDoc.mApp.Selection.mRange = Me
        End Sub
    End Class

    Public Class Font
        Public Size As Single
        Public Bold As Integer
        Public Underline As WdUnderline
    End Class

    Public Class ParagraphFormat
        Public Alignment As WdParagraphAlignment
        Public SpaceAfter As Single
        Public SpaceBefore As Single
    End Class

    Public Class Paragraphs
        ' The new, empty paragraph goes in before the range.
        Public Function Add(Range As Range) As Paragraph
            Dim p = Range.mStart
            Range.mStory.Replace(Nothing, p, p, vbCr)
            Return New Paragraph(New Range(Range.mStory, p, p + 1))
        End Function
    End Class

    Public Class Paragraph
        Public ReadOnly Range As Range
        Private mStyle As Object

        Friend Sub New(aRange As Range)
            Range = aRange
        End Sub

        Public ReadOnly Property Format As ParagraphFormat
            Get
                Return Range.ParagraphFormat
            End Get
        End Property

        Public Property Style As Object
            Get
                Return mStyle
            End Get
            Set(value As Object)
                mStyle = value
                If Not Range.mStory.mDoc.mHeadings.Contains(Me) Then Range.mStory.mDoc.mHeadings.Add(Me)
            End Set
        End Property

        ' Heading n is the built-in style -(n + 1); other styles give 0.
        Friend ReadOnly Property Level As Integer
            Get
                ' CInt fails on a style name that is not a number, so building a table of contents
                ' throws InvalidCastException for such a paragraph, whereas Word accepts style
                ' names as well as WdBuiltinStyle values.
                Dim l = -CInt(mStyle) - 1
                Return If(l >= 1 AndAlso l <= 9, l, 0)
            End Get
        End Property
    End Class

    Public Class Fields
        ' The field takes the place of the range and shows its code, e.g. {PAGE}.
        Public Sub Add(Range As Range, Type As WdFieldType)
            Range.Text = "{" & Type.ToString().Substring(7).ToUpper() & "}"
        End Sub
    End Class

    Public Class Bookmark
        Public ReadOnly Range As Range

        Friend Sub New(aRange As Range)
            Range = aRange
        End Sub
    End Class

    Public Class Bookmarks
        Private ReadOnly mDoc As Document

        Friend Sub New(aDoc As Document)
            mDoc = aDoc
        End Sub

        ' Only the built-in \endofdoc is known: the place in front of the last paragraph mark.
        Public Function Item(Index As Object) As Bookmark
            If Not String.Equals(CStr(Index), "\endofdoc", StringComparison.OrdinalIgnoreCase) Then Throw New ArgumentException("Unbekannte Textmarke: " & CStr(Index))
            Dim n = mDoc.mBody.mText.Length - 1
            Return New Bookmark(New Range(mDoc.mBody, n, n))
        End Function
    End Class

    Public Class Tables
        Private ReadOnly mDoc As Document

        Friend Sub New(aDoc As Document)
            mDoc = aDoc
        End Sub

        ' The table takes the place of the range; in the text it is one mark, ChrW(7).
        Public Function Add(Range As Range, NumRows As Integer, NumColumns As Integer) As Table
            ' Cell text lives in each cell's own story, so Content.Text shows only this ChrW(7)
            ' mark for a table, unlike Word, where the cells' text is part of the document's text.
            Range.Text = ChrW(7)
            Dim t As New Table(New Range(Range.mStory, Range.mStart, Range.mEnd), NumRows, NumColumns)
            mDoc.mTables.Add(t)
            Return t
        End Function
    End Class

    Public Class Table
        Friend ReadOnly mAt As Range
        Private ReadOnly mCells(,) As Cell
        Private ReadOnly mColumns() As Column
        Public ReadOnly Rows As New Rows
        Public ReadOnly Borders As New Borders

        Friend Sub New(aAt As Range, aRows As Integer, aColumns As Integer)
            mAt = aAt
            ReDim mCells(aRows - 1, aColumns - 1)
            ReDim mColumns(aColumns - 1)
            For c = 0 To aColumns - 1
                mColumns(c) = New Column
                For r = 0 To aRows - 1
                    mCells(r, c) = New Cell(aAt.mStory.mDoc)
                Next
            Next
        End Sub

        Public ReadOnly Property Range As Range
            Get
                Return New Range(mAt.mStory, mAt.mStart, mAt.mEnd)
            End Get
        End Property

        Public Function Cell(Row As Integer, Column As Integer) As Cell
            Return mCells(Row - 1, Column - 1)
        End Function

        Public ReadOnly Property Columns(Index As Integer) As Column
            Get
                Return mColumns(Index - 1)
            End Get
        End Property

        Friend Function ToText() As String
            Dim rows As New List(Of String)
            For r = 0 To mCells.GetLength(0) - 1
                Dim cells As New List(Of String)
                For c = 0 To mCells.GetLength(1) - 1
                    cells.Add(mCells(r, c).ToText())
                Next
                rows.Add(String.Join(vbTab, cells))
            Next
            Return String.Join(vbCrLf, rows)
        End Function
    End Class

    Public Class Cell
        Private ReadOnly mStory As Story
        Private mMerged As Boolean

        Friend Sub New(aDoc As Document)
            mStory = New Story(aDoc, "")
        End Sub

        Public ReadOnly Property Range As Range
            Get
                Return New Range(mStory, 0, mStory.mText.Length)
            End Get
        End Property

        ' MergeTo's text joins this cell, and MergeTo's place stays empty.
        Public Sub Merge(MergeTo As Cell)
            ' Unlike Word, the merged cell is not removed: SaveAs still writes an empty entry for
            ' it between tabs, so each row keeps its full column count.
            If MergeTo.mStory.mText.Length > 0 Then Range.InsertAfter(If(mStory.mText.Length > 0, vbCr, "") & MergeTo.Range.Text)
            MergeTo.mMerged = True
        End Sub

        Friend Function ToText() As String
            Return If(mMerged, "", mStory.mText.ToString().Replace(vbCr, " "))
        End Function
    End Class

    Public Class Column
        Public Width As Single
    End Class

    Public Class Rows
        Public AllowBreakAcrossPages As Integer = -1
    End Class

    Public Class Borders
        Public InsideLineStyle As WdLineStyle
        Public InsideLineWidth As WdLineWidth
        Public OutsideLineStyle As WdLineStyle
        Public OutsideLineWidth As WdLineWidth
    End Class

    Public Class TablesOfContents
        Private ReadOnly mDoc As Document

        Friend Sub New(aDoc As Document)
            mDoc = aDoc
        End Sub

        ' Lists the headings of the given levels in document order, indented by level, without
        ' page numbers.
        Public Sub Add(Range As Range, UseHeadingStyles As Boolean, UpperHeadingLevel As Integer, LowerHeadingLevel As Integer, UseFields As Boolean)
            Dim sb As New StringBuilder
            ' Only paragraphs whose Style was set through Paragraph.Style are found, and
            ' UseHeadingStyles and UseFields are ignored. Word finds every paragraph in a heading
            ' style and inserts an updatable field.
            For Each p In mDoc.mHeadings.Where(Function(h) h.Level >= UpperHeadingLevel AndAlso h.Level <= LowerHeadingLevel).OrderBy(Function(h) h.Range.mStart)
                sb.Append(New String(ControlChars.Tab, p.Level - 1)).Append(p.Range.Text.TrimEnd(ControlChars.Cr)).Append(vbCr)
            Next
            Range.Text = sb.ToString()
        End Sub
    End Class

    Public Class Sections
        Implements IEnumerable
        Private ReadOnly mList As New List(Of Section)

        Friend Sub New(aFirst As Section)
            ' A document here always has exactly this one section, whereas Word adds a section for
            ' each section break.
            mList.Add(aFirst)
        End Sub

        Default Public ReadOnly Property Item(Index As Integer) As Section
            Get
                Return mList(Index - 1)
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return mList.GetEnumerator()
        End Function
    End Class

    Public Class Section
        Private ReadOnly mDoc As Document
        Friend ReadOnly mHeader As HeaderFooter
        Private ReadOnly mFooters As New Dictionary(Of Integer, HeaderFooter)

        Friend Sub New(aDoc As Document)
            mDoc = aDoc
            mHeader = New HeaderFooter(aDoc)
        End Sub

        Public ReadOnly Property Range As Range
            Get
                Return mDoc.Content
            End Get
        End Property

        Public ReadOnly Property Footers(Index As Integer) As HeaderFooter
            Get
                ' Any index makes a footer on first use in this stub, whereas Word's Footers hold
                ' only the primary, first-page and even-page footers.
                If Not mFooters.ContainsKey(Index) Then mFooters(Index) = New HeaderFooter(mDoc)
                Return mFooters(Index)
            End Get
        End Property
    End Class

    Public Class HeaderFooter
        Private ReadOnly mStory As Story
        Public ReadOnly Shapes As Shapes

        Friend Sub New(aDoc As Document)
            mStory = New Story(aDoc, "")
            Shapes = New Shapes(aDoc.mApp)
        End Sub

        Public ReadOnly Property Range As Range
            Get
                Return New Range(mStory, 0, mStory.mText.Length)
            End Get
        End Property
    End Class

    Public Class Window
        Public ReadOnly ActivePane As New Pane
    End Class

    Public Class Pane
        Public ReadOnly View As New View
    End Class

    Public Class View
        Public SeekView As WdSeekView
    End Class

    Public Class Selection
        Friend mRange As Range
        Public ShapeRange As Shape

        ' The header of the section holding the selection.
        Public ReadOnly Property HeaderFooter As HeaderFooter
            Get
                ' SeekView is never read, so this always gives the first section's header. Before
                ' any Range.Select it throws NullReferenceException. In Word, Selection always
                ' exists and gives a header only while it lies in one.
                Return mRange.mStory.mDoc.Sections(1).mHeader
            End Get
        End Property
    End Class

    Public Class Shapes
        Private ReadOnly mApp As Application
        Friend ReadOnly mList As New List(Of Shape)

        Friend Sub New(aApp As Application)
            mApp = aApp
        End Sub

        Public Function AddTextEffect(PresetTextEffect As Core.MsoPresetTextEffect, Text As String, FontName As String, FontSize As Single, FontBold As Core.MsoTriState, FontItalic As Core.MsoTriState, Left As Single, Top As Single) As Shape
            Dim s As New Shape(mApp) With {.Left = Left, .Top = Top}
            With s.TextEffect
                .PresetTextEffect = PresetTextEffect
                .Text = Text
                .FontName = FontName
                .FontSize = FontSize
                .FontBold = FontBold
                .FontItalic = FontItalic
            End With
            mList.Add(s)
            Return s
        End Function
    End Class

    Public Class Shape
        Private ReadOnly mApp As Application
        Public ReadOnly TextEffect As New TextEffectFormat
        Public ReadOnly Line As New LineFormat
        Public ReadOnly Fill As New FillFormat
        Public ReadOnly WrapFormat As New WrapFormat
        Public Rotation, Height, Width, Left, Top As Single
        Public LockAspectRatio As Core.MsoTriState
        Public RelativeHorizontalPosition As WdRelativeHorizontalPosition
        Public RelativeVerticalPosition As WdRelativeVerticalPosition

        Friend Sub New(aApp As Application)
            mApp = aApp
        End Sub

        Public Sub [Select]()
            mApp.Selection.ShapeRange = Me
        End Sub
    End Class

    Public Class TextEffectFormat
        Public PresetTextEffect As Core.MsoPresetTextEffect
        Public Text, FontName As String
        Public FontSize As Single
        Public FontBold, FontItalic, NormalizedHeight As Core.MsoTriState
    End Class

    Public Class LineFormat
        Public Visible As Core.MsoTriState = Core.MsoTriState.msoTrue
    End Class

    Public Class FillFormat
        Public Visible As Core.MsoTriState = Core.MsoTriState.msoTrue
        Public ReadOnly ForeColor As New ColorFormat
        Public Transparency As Single
        Friend mSolid As Boolean

        Public Sub Solid()
            mSolid = True
        End Sub
    End Class

    Public Class ColorFormat
        Public RGB As Integer
    End Class

    Public Class WrapFormat
        Public AllowOverlap As Integer
        Public Side As WdWrapSideType
        Public Type As WdWrapType
    End Class

    Public Enum WdParagraphAlignment
        wdAlignParagraphLeft = 0
        wdAlignParagraphCenter = 1
    End Enum

    Public Enum WdCollapseDirection
        wdCollapseEnd = 0
    End Enum

    Public Enum WdBreakType
        wdPageBreak = 7
    End Enum

    Public Enum WdLineStyle
        wdLineStyleNone = 0
        wdLineStyleSingle = 1
    End Enum

    Public Enum WdLineWidth
        wdLineWidth050pt = 4
    End Enum

    Public Enum WdUnderline
        wdUnderlineNone = 0
    End Enum

    Public Enum WdHeaderFooterIndex
        wdHeaderFooterPrimary = 1
    End Enum

    Public Enum WdFieldType
        wdFieldNumPages = 26
        wdFieldPage = 33
    End Enum

    Public Enum WdSeekView
        wdSeekCurrentPageHeader = 9
    End Enum

    Public Enum WdWrapSideType
        wdWrapLargest = 3
    End Enum

    Public Enum WdWrapType
        wdWrapNone = 3
    End Enum

    Public Enum WdRelativeHorizontalPosition
        wdRelativeHorizontalPositionMargin = 0
    End Enum

    Public Enum WdRelativeVerticalPosition
        wdRelativeVerticalPositionMargin = 0
    End Enum

    Public Enum WdSaveFormat
        wdFormatPDF = 17
    End Enum

    Public Enum WdBuiltinStyle
        wdStyleHeading1 = -2
        wdStyleHeading2 = -3
        wdStyleHeading3 = -4
    End Enum

End Namespace

Namespace Microsoft.Office.Core

    Public Enum MsoTriState
        msoTrue = -1
        msoFalse = 0
    End Enum

    Public Enum MsoPresetTextEffect
        msoTextEffect10 = 9
    End Enum

End Namespace
