' Shows the points of a KRC program as a details grid, one row per point name, and lets the user
' edit them and write them back. updateView fills the rows from three sources in turn: the point's
' declaration in the dat file, then a matching entry of the main form's global list, then an empty
' row holding only the name. Edits go the other way: updateAll rebuilds each Cartesian row's
' declaration and replaces the matching line in the dat file's mLines. DatenAendern then marks the
' text box dirty. SaveforVisualize writes the grid to a separate .dat file. Everything is reached
' through mTextBox, which the constructor stores before the first fill.
Imports System.IO
Imports System.Text.RegularExpressions

Public Class DatListCtrlKrc
    Inherits BaseListView

    ''' <summary>
    ''' Owning text box. It supplies the point names (mFolgeUnit), the dat file (mDatFileKrc) and
    ''' the main form's global positions, and it receives the dirty flag.
    ''' </summary>
    Public mTextBox As FolgeTextBoxKrc

    ''' <summary>
    ''' Column indices in the order the constructor adds the columns. SubItems(0) of a ListViewItem
    ''' is its own text, so each value is also the SubItems index of that column; for example,
    ''' SubItems(SpaltNo.type) is the type column.
    ''' </summary>
    Public Enum SpaltNo
        no = 0
        type = 1

        x = 2
        y = 3
        z = 4
        a = 5
        b = 6
        c = 7

        s = 8
        t = 9
        e1 = 10
        e2 = 11
        e3 = 12
        e4 = 13
        e5 = 14
        e6 = 15
    End Enum
    Public Event DatFileChanged()
    ''' <summary>
    ''' Raised in DatenAendern after the dialog is confirmed and before any cell is changed.
    ''' </summary>
    Public Event BeforeDatFileChanged()

    Public Sub New(ByRef aTextBox As FolgeTextBoxKrc)
        Me.View = Windows.Forms.View.Details
        Me.FullRowSelect = True
        Me.GridLines = True
        Me.HideSelection = False
        ' Must be set before updateView at the end, which reads the point names and the dat file
        ' through it.
        mTextBox = aTextBox

        With Me.Columns
            .Add("Punkt", 120, System.Windows.Forms.HorizontalAlignment.Left)
            .Add("type", 60, System.Windows.Forms.HorizontalAlignment.Left)
            .Add("X/A1", 60, System.Windows.Forms.HorizontalAlignment.Right)
            .Add("Y/A2", 60, System.Windows.Forms.HorizontalAlignment.Right)
            .Add("Z/A3", 60, System.Windows.Forms.HorizontalAlignment.Right)
            .Add("A/A4", 60, System.Windows.Forms.HorizontalAlignment.Right)
            .Add("B/A5", 60, System.Windows.Forms.HorizontalAlignment.Right)
            .Add("C/A6", 60, System.Windows.Forms.HorizontalAlignment.Right)
            .Add("S", 60, System.Windows.Forms.HorizontalAlignment.Right)
            .Add("T", 60, System.Windows.Forms.HorizontalAlignment.Right)
            .Add("E1", 60, System.Windows.Forms.HorizontalAlignment.Right)
            .Add("E2", 60, System.Windows.Forms.HorizontalAlignment.Right)
            .Add("E3", 60, System.Windows.Forms.HorizontalAlignment.Right)
            .Add("E4", 60, System.Windows.Forms.HorizontalAlignment.Right)
            .Add("E5", 60, System.Windows.Forms.HorizontalAlignment.Right)
            .Add("E6", 60, System.Windows.Forms.HorizontalAlignment.Right)

        End With
        ' Fills the rows at once, so the control shows data as soon as it is built.
        Me.updateView()
    End Sub

    ''' <summary>
    ''' Edits the selected row in a dialog. On OK the cells are overwritten, updateAll pushes every
    ''' row back into the dat lines, and the text box is flagged dirty. The loop stops at the first
    ''' selected row. If no row is selected, lRow is left at the last row; on an empty list it is
    ''' the new empty item.
    ''' </summary>
    Private Sub DatenAendern()
        Dim lDlg As New DatEditDlg()
        Dim i As Integer
        Dim lRow As System.Windows.Forms.ListViewItem = New ListViewItem

        For i = 0 To Me.Items.Count - 1
            lRow = Me.Items.Item(i)
            If lRow.Selected Then Exit For
        Next
        lDlg.PointLabel.Text = lRow.Text
        ' Rows made by addCoordinateRow always hold 16 entries (the text plus 15 subitems), so
        ' both checks pass for them.
        If lRow.SubItems.Count > 1 Then
            lDlg.TextBoxX.Text = lRow.SubItems(2).Text
            lDlg.TextBoxY.Text = lRow.SubItems(3).Text
            lDlg.TextBoxZ.Text = lRow.SubItems(4).Text
            lDlg.TextBoxA.Text = lRow.SubItems(5).Text
            lDlg.TextBoxB.Text = lRow.SubItems(6).Text
            lDlg.TextBoxC.Text = lRow.SubItems(7).Text
            lDlg.TextBoxS.Text = lRow.SubItems(8).Text
            lDlg.TextBoxT.Text = lRow.SubItems(9).Text
            If lRow.SubItems.Count > 9 Then
                lDlg.TextBoxE1.Text = lRow.SubItems(10).Text
                lDlg.TextBoxE2.Text = lRow.SubItems(11).Text
                lDlg.TextBoxE3.Text = lRow.SubItems(12).Text
                lDlg.TextBoxE4.Text = lRow.SubItems(13).Text
                lDlg.TextBoxE5.Text = lRow.SubItems(14).Text
                lDlg.TextBoxE6.Text = lRow.SubItems(15).Text
            End If
        End If

        If DialogResult.OK = lDlg.ShowDialog Then
            RaiseEvent BeforeDatFileChanged()
            If lRow.SubItems.Count > 1 Then
                lRow.SubItems(2).Text = lDlg.TextBoxX.Text
                lRow.SubItems(3).Text = lDlg.TextBoxY.Text
                lRow.SubItems(4).Text = lDlg.TextBoxZ.Text
                lRow.SubItems(5).Text = lDlg.TextBoxA.Text
                lRow.SubItems(6).Text = lDlg.TextBoxB.Text
                lRow.SubItems(7).Text = lDlg.TextBoxC.Text
                lRow.SubItems(8).Text = lDlg.TextBoxS.Text
                lRow.SubItems(9).Text = lDlg.TextBoxT.Text
                If lRow.SubItems.Count > 9 Then
                    lRow.SubItems(10).Text = lDlg.TextBoxE1.Text
                    lRow.SubItems(11).Text = lDlg.TextBoxE2.Text
                    lRow.SubItems(12).Text = lDlg.TextBoxE3.Text
                    lRow.SubItems(13).Text = lDlg.TextBoxE4.Text
                    lRow.SubItems(14).Text = lDlg.TextBoxE5.Text
                    lRow.SubItems(15).Text = lDlg.TextBoxE6.Text
                End If
            End If
            ' Runs after all cells are written, since it reads the values back from the rows.
            updateAll()
            mTextBox.setDirtyFlag()
        End If
    End Sub
    ''' <summary>
    ''' Case-insensitive match, and the first hit wins. The name must not be followed by a letter,
    ''' digit or underscore, so "P1" does not match "P10". Returns Nothing when no entry matches.
    ''' </summary>
    Public Function getCoordfromConfig(ByVal aPointName As String) As String
        For Each lCoord As String In mTextBox.mMainForm.mGlobalAxPos
            ' Regex.Escape makes characters such as '.' in the name literal. Only the end of the
            ' name is bounded, so the name may stand anywhere in the entry, not only at its start.
            If Regex.IsMatch(lCoord, Regex.Escape(aPointName) & "(?![A-Za-z0-9_])", RegexOptions.IgnoreCase) Then
                Return lCoord
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Copies columns X to E6 of a row into an E6Pos as the text shown. An index past the end shows
    ''' a message and gives Nothing.
    ''' </summary>
    Private Function getE6PosOfRow(ByVal index As Integer) As E6Pos
        Dim lRow As System.Windows.Forms.ListViewItem
        Dim lE6pos As New E6Pos()

        If index > Me.Items.Count - 1 Then
            MsgBox("index > Tabelle")
            Return Nothing
        End If
        lRow = Me.Items.Item(index)

        If lRow.SubItems.Count > 1 Then
            lE6pos._X = lRow.SubItems(2).Text
            lE6pos._Y = lRow.SubItems(3).Text
            lE6pos._Z = lRow.SubItems(4).Text
            lE6pos._A = lRow.SubItems(5).Text
            lE6pos._B = lRow.SubItems(6).Text
            lE6pos._C = lRow.SubItems(7).Text
            lE6pos._S = lRow.SubItems(8).Text
            lE6pos._T = lRow.SubItems(9).Text
            If lRow.SubItems.Count > 9 Then
                lE6pos._E1 = lRow.SubItems(10).Text
                lE6pos._E2 = lRow.SubItems(11).Text
                lE6pos._E3 = lRow.SubItems(12).Text
                lE6pos._E4 = lRow.SubItems(13).Text
                lE6pos._E5 = lRow.SubItems(14).Text
                lE6pos._E6 = lRow.SubItems(15).Text
            End If
        End If

        Return lE6pos
    End Function
    ''' <summary>
    ''' Rebuilds the declaration of one row's point from that row's current cells.
    ''' </summary>
    Private Function updateCoordSrcUnit(ByVal selIndex As Integer) As Boolean
        If selIndex < Me.Items.Count Then
            Dim lRow As New System.Windows.Forms.ListViewItem
            Dim lPointName As String = Me.Items(selIndex).Text

            Dim lCoordsrcUnit As String = Me.mTextBox.mDatFileKrc.getCoordSrcUnitOfPoint(lPointName)

            ' TypeOf ... Is String is False for Nothing, so points without a declaration in
            ' the dat file are skipped. Axis points are skipped too: setE6PosToSrcUnit writes
            ' Cartesian keys.
            If TypeOf lCoordsrcUnit Is String AndAlso Not Me.Items(selIndex).SubItems(SpaltNo.type).Text.EndsWith("AXIS") Then
                Dim lE6pos As E6Pos = Me.getE6PosOfRow(selIndex)
                Dim lCoordUnit As New CoordUnitKrc(lCoordsrcUnit)
                lCoordUnit.setE6PosToSrcUnit(lE6pos)
                ' IndexOf finds the first line equal to the declaration text as read, and that
                ' line is replaced by the rebuilt mLine. If an identical line comes earlier, that
                ' earlier line is the one replaced.
                Me.mTextBox.mDatFileKrc.mLines(Me.mTextBox.mDatFileKrc.mLines.IndexOf(lCoordsrcUnit)) = lCoordUnit.mLine
            End If
        End If
    End Function
    ''' <summary>
    ''' Writes every row back into the dat lines in row order. updateCoordSrcUnit passes over rows
    ''' without a declaration and rows of an AXIS type.
    ''' </summary>
    Public Overrides Sub updateAll()
        For index As Integer = 0 To Me.Items.Count - 1

            Me.updateCoordSrcUnit(index)

        Next
    End Sub
    Public Overrides Sub updateView()

        ' Clears first, so each call rebuilds the whole list rather than adding to it.
        Me.Items.Clear()
        ' Any exception ends the fill quietly; rows added before it stay in the list.
        Try
            Dim lPointnames As ArrayList = Me.mTextBox.mFolgeUnit.getPointnames
            For Each lpointname As String In lPointnames
                Dim lCoordsrcUnit As String = Me.mTextBox.mDatFileKrc.getCoordSrcUnitOfPoint(lpointname)

                ' Example: for P1 with a dat declaration, the row shows its values. For P2 with
                ' none, a matching global entry is used. For P3 with neither, the row has only its
                ' name filled in.
                If TypeOf lCoordsrcUnit Is String Then
                    Dim lCoordUnit As New CoordUnitKrc(lCoordsrcUnit)
                    Me.addCoordinateRow(lCoordUnit.getAxPosOfSrcUnit(""))
                Else
                    lCoordsrcUnit = Me.getCoordfromConfig(lpointname)

                    If TypeOf lCoordsrcUnit Is String Then
                        Dim lCoordUnit As New CoordUnitKrc(lCoordsrcUnit)
                        Me.addCoordinateRow(lCoordUnit.getAxPosOfSrcUnit(""))
                    Else
                        Dim lAxPos As New AxPos
                        lAxPos.name = lpointname
                        Me.addCoordinateRow(lAxPos)
                    End If
                End If
            Next

        Catch ex As Exception


        End Try

    End Sub
    Private Sub DatListCtrl_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseDoubleClick
    End Sub
    ''' <summary>
    ''' Adds one row from an AxPos with its cells in SpaltNo order. The same columns hold Cartesian
    ''' values (X to C) or axis values (A1 to A6).
    ''' </summary>
    Public Sub addCoordinateRow(ByVal aAxPos As AxPos)
        Dim lListViewItem As New ListViewItem()

        ' Assign values to the ListViewItem properties.
        lListViewItem.Text = aAxPos.name
        lListViewItem.SubItems.Add(aAxPos.type)
        lListViewItem.SubItems.Add(aAxPos.xa1)
        lListViewItem.SubItems.Add(aAxPos.ya2)
        lListViewItem.SubItems.Add(aAxPos.za3)
        lListViewItem.SubItems.Add(aAxPos.aa4)
        lListViewItem.SubItems.Add(aAxPos.ba5)
        lListViewItem.SubItems.Add(aAxPos.ca6)
        lListViewItem.SubItems.Add(aAxPos.s)
        lListViewItem.SubItems.Add(aAxPos.t)
        lListViewItem.SubItems.Add(aAxPos.e1)
        lListViewItem.SubItems.Add(aAxPos.e2)
        lListViewItem.SubItems.Add(aAxPos.e3)
        lListViewItem.SubItems.Add(aAxPos.e4)
        lListViewItem.SubItems.Add(aAxPos.e5)
        lListViewItem.SubItems.Add(aAxPos.e6)
        ' Add the ListViewItem to the ListView.
        Me.Items.Add(lListViewItem)
    End Sub

    ''' <summary>
    ''' Selects every row whose name equals either point, ignoring case, and clears the selection of
    ''' all other rows. Each hit is scrolled into view and focuses the list, so with two hits the
    ''' later row is the one scrolled to last.
    ''' </summary>
    Public Overrides Sub selectItem(ByVal point1 As String, ByVal point2 As String)
        Dim lPoint1 As String = point1.ToUpper
        Dim lPoint2 As String = point2.ToUpper
        Dim i As Integer = 0

        For i = 0 To Me.Items.Count - 1
            Dim llpoint As String = Me.Items(i).Text.ToUpper
            If (llpoint = lPoint1) Or (llpoint = lPoint2) Then
                Me.Items(i).Selected = True
                Me.EnsureVisible(i)
                Me.Select()
            Else
                Me.Items(i).Selected = False
            End If
        Next i
    End Sub

    ''' <summary>
    ''' The target is the path with ".dat" for its extension, so "C:\R1\weld.src" becomes
    ''' "C:\R1\weld.dat". The file is overwritten in the system ANSI code page. Only X
    ''' to C are written, for example "DECL E6POS P1={X 10,Y 20,Z 30,A 0,B 90,C 0}". S, T and E1
    ''' to E6 are left out.
    ''' </summary>
    Public Function SaveforVisualize(ByVal aFileName As String) As Boolean
        Dim lDatFilename As String = ""
        Dim lRow As New ListViewItem

        Try
            lDatFilename = Path.ChangeExtension(aFileName, ".dat")
            Dim lSW As New StreamWriter(lDatFilename, False, System.Text.Encoding.Default)

            ' First line: PFAD followed by the long name of the program's dat file, ahead of the
            ' declarations.
            lSW.WriteLine("PFAD " & Me.mTextBox.mDatFilenameLong)
            For index As Integer = 0 To Me.Items.Count - 1
                lRow = Me.Items(index)
                ' Needs the columns up to C (index 7); rows from addCoordinateRow always have
                ' them.
                If lRow.SubItems.Count > 7 Then
                    Dim lstr As String = "DECL E6POS "
                    lstr = lstr & lRow.Text
                    lstr = lstr & "={X " & lRow.SubItems(2).Text
                    lstr = lstr & ",Y " & lRow.SubItems(3).Text
                    lstr = lstr & ",Z " & lRow.SubItems(4).Text
                    lstr = lstr & ",A " & lRow.SubItems(5).Text
                    lstr = lstr & ",B " & lRow.SubItems(6).Text
                    lstr = lstr & ",C " & lRow.SubItems(7).Text & "}"
                    lSW.WriteLine(lstr)
                End If
            Next

            lSW.Close()

            Return True
        Catch e As Exception
            ' Any failure, such as a path that cannot be written, shows the message and returns
            ' False.
            MsgBox(e.Message)
            Return False
        End Try
    End Function
End Class
