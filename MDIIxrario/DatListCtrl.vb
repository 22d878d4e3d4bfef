''' <summary>
''' A ListView that shows the positions of a program's data file as one row per point, lets the user
''' edit, mirror, shift, calibrate, copy and paste them, and writes every change back to the file's
''' source units. Rows are built in updateView from mDatFile's coordinate units and the point list
''' of the linked FolgeTextBox. Each edit changes the row's subitem texts first and then pushes that
''' row back to its source unit through updateCoordSrcUnit, so the row text is what gets stored.
''' Edits that change data are wrapped in BeforeDatFileChanged and DatFileChanged. Copied positions
''' are kept on the MDI parent so every list can paste them.
''' </summary>
Public Class DatListCtrl

    ''' <summary>
    ''' The editor this list belongs to; it supplies mDatFile, the point names, the undo buffer, the
    ''' main form and the selection sync.
    ''' </summary>
    Private mFolgeTextBox As FolgeTextBox
    ''' <summary>
    ''' Kept as a field so CopyCoordsSet can enable it later; the other menu items are only reached
    ''' through their handlers.
    ''' </summary>
    Private tsPaste As System.Windows.Forms.ToolStripMenuItem

    ''' <summary>
    ''' Raised after rows have been changed and written back, as the closing half of the pair with
    ''' BeforeDatFileChanged.
    ''' </summary>
    Public Event DatFileChanged()
    ''' <summary>
    ''' Raised just before a change is applied, once the user has confirmed a dialog, so listeners
    ''' see the state before the edit.
    ''' </summary>
    Public Event BeforeDatFileChanged()

    ''' <summary>
    ''' Wires the list to the editor's data file and builds the columns and the context menu; the
    ''' column order set here fixes the subitem indices used by every other method.
    ''' </summary>
    Public Sub New(ByVal aTextBox As FolgeTextBox)
        MyBase.New()
        Me.View = View.Details
        Me.FullRowSelect = True
        Me.GridLines = True
        Me.HideSelection = False

        Me.mDatFile = aTextBox.mDatFile
        Me.mFolgeTextBox = aTextBox

        ' Column indices: 0 point name, 1 DatNr, 2 Base, 3 Wzg, 4 to 9 X, Y, Z, A, B, C, 10 S, 11
        ' T, 12 to 17 E1 to E6.
        Dim columns As ColumnHeaderCollection = Me.Columns
        columns.Add("Pkt", 40, HorizontalAlignment.Left)
        ' DatNr is only 5 pixels wide, so it is nearly hidden, but its text is the point number
        ' used to find the row's source unit.
        columns.Add("DatNr", 5, HorizontalAlignment.Right)
        columns.Add("Base", 40, HorizontalAlignment.Right)
        columns.Add("Wzg", 40, HorizontalAlignment.Right)
        columns.Add("X", 60, HorizontalAlignment.Right)
        columns.Add("Y", 60, HorizontalAlignment.Right)
        columns.Add("Z", 60, HorizontalAlignment.Right)
        columns.Add("A", 60, HorizontalAlignment.Right)
        columns.Add("B", 60, HorizontalAlignment.Right)
        columns.Add("C", 60, HorizontalAlignment.Right)
        columns.Add("S", 30, HorizontalAlignment.Right)
        columns.Add("T", 30, HorizontalAlignment.Right)
        columns.Add("E1", 60, HorizontalAlignment.Right)
        columns.Add("E2", 60, HorizontalAlignment.Right)
        columns.Add("E3", 60, HorizontalAlignment.Right)
        columns.Add("E4", 60, HorizontalAlignment.Right)
        columns.Add("E5", 60, HorizontalAlignment.Right)
        columns.Add("E6", 60, HorizontalAlignment.Right)

        'create Contextmenu
        Dim csMenu As New ContextMenuStrip()
        Dim tsChange As New ToolStripMenuItem()
        tsChange.Text = MyLocals.DLCDatenAendern
        csMenu.Items.Add(tsChange)
        Dim tsSelectAll As New ToolStripMenuItem()
        tsSelectAll.Text = MyLocals.DLCSelectAll
        tsSelectAll.ShortcutKeys = Keys.Control Or Keys.A
        tsSelectAll.ShowShortcutKeys = True
        csMenu.Items.Add(tsSelectAll)
        Dim tsCopy As New ToolStripMenuItem
        tsCopy.ShortcutKeys = Keys.Control Or Keys.C
        tsCopy.ShowShortcutKeys = True
        tsCopy.Text = MyLocals.DLCWerteKopieren
        csMenu.Items.Add(tsCopy)
        ' Paste stays disabled while the parent holds no copied positions; CopyCoordsSet turns it
        ' on when the parent reports a new copy.
        tsPaste = New ToolStripMenuItem
        tsPaste.ShortcutKeys = Keys.Control Or Keys.V
        tsPaste.ShowShortcutKeys = True
        tsPaste.Text = MyLocals.DLCWerteErsetzen
        csMenu.Items.Add(tsPaste)
        AddHandler tsPaste.Click, AddressOf tsPaste_Click
        ' This check runs only at construction, so a list created after a copy has paste enabled
        ' straight away.
        If mMDIParent.mCopyCoords.Count = 0 Then
            tsPaste.Enabled = False
        End If
        Dim tsChgpos As New ToolStripMenuItem
        tsChgpos.Text = MyLocals.DLCBaseToolv
        csMenu.Items.Add(tsChgpos)
        Dim tsMirror As New ToolStripMenuItem
        tsMirror.Text = MyLocals.DLCMirror
        csMenu.Items.Add(tsMirror)
        Dim tsDif As New ToolStripMenuItem
        tsDif.Text = "Distance..."
        csMenu.Items.Add(tsDif)
        Dim tsKalib As New ToolStripMenuItem
        tsKalib.Text = MyLocals.DLCKalibrieren
        csMenu.Items.Add(tsKalib)

        Me.ContextMenuStrip = csMenu
        AddHandler tsChange.Click, Sub() DatenAendern()
        AddHandler tsCopy.Click, AddressOf tsKopieren_Click
        ' Subscribes to the parent's event so each open list enables paste after a copy made in
        ' any list.
        AddHandler mMDIParent.CopyCoordsSet, AddressOf CopyCoordsSet
        AddHandler tsSelectAll.Click, AddressOf tsSelectall_Click
        AddHandler tsChgpos.Click, AddressOf tsChgPos_Click
        AddHandler tsMirror.Click, AddressOf tsMirror_Click
        AddHandler tsDif.Click, AddressOf tsDif_Click
        AddHandler tsKalib.Click, AddressOf tsKalib_Click
    End Sub
    ''' <summary>
    ''' Returns the first run of digits in the text as an integer, e.g. "P12a" gives 12 and "P3 7"
    ''' gives 3. Text without any digit yields 0.
    ''' </summary>
    Private Function getPNo(ByVal aText As String) As Integer
        Dim nums As String = "0123456789"
        Dim numText As String = ""
        Dim j As Integer = 0
        For j = 0 To aText.Length - 1
            If (nums.Contains(aText(j))) Then Exit For
        Next
        ' Continues from where the first loop stopped, collecting digits until the first
        ' non-digit.
        For j = j To aText.Length - 1
            If (Not nums.Contains(aText(j))) Then Exit For
            numText += aText(j)
        Next
        Return CType(Val(numText), Integer)
    End Function

    ''' <summary>
    ''' Uses the point numbers of the first and last rows as the default range in MirrorDlg, then
    ''' applies the chosen operation to the row texts and writes all rows back with updateAll.
    ''' </summary>
    Private Sub tsMirror_Click(ByVal sender As Object, ByVal e As EventArgs)
        If Not (Items.Count > 0) Then
            Return
        End If
        Dim von As String = ""
        Dim bis As String = ""
        Dim lItem As ListViewItem
        Dim lvon As Integer
        Dim lbis As Integer
        ' Assumes rows are in point order, so the first and last rows give the whole range.
        lItem = Items(0)
        von = CType(getPNo(lItem.Text), String)
        lItem = Items(Items.Count - 1)
        bis = CType(getPNo(lItem.Text), String)
        Dim mDlg As New MirrorDlg(von, bis)
        Dim res As DialogResult = mDlg.ShowDialog()
        If (res <> DialogResult.OK) Then Return
        ' Raised only after the dialog has been confirmed; a cancel leaves the data and the
        ' listeners untouched.
        RaiseEvent BeforeDatFileChanged()
        ' The hand-axis option flips only the status and turn bits of the points in the given
        ' range, then jumps past the mirror choices straight to the write-back.
        If (mDlg.CbHandAxOri.Checked) Then HandAxOri(CType(mDlg.TbVon.Text, Integer), CType(mDlg.TbBis.Text, Integer)) : GoTo Gref
        If (mDlg.CbProgMitHandAxOri.Checked) Then
            If mDlg.Rby.Checked Then
                MirrorMitHandAxOriY()
            Else
                MirrorMitHandAxOriX()
            End If
        ElseIf (mDlg.CbProgOhneHandAxOri.Checked) Then
            If mDlg.Rby.Checked Then
                MirrorOhneHandAxOriY()
            Else
                MirrorOhneHandAxOriX()
            End If

        End If

' Every row is written back, not just the changed ones, and the view is not rebuilt, so the edited
' texts stay as shown.
Gref:   updateAll()
        RaiseEvent DatFileChanged()

    End Sub
    ''' <summary>
    ''' For rows whose point number lies from von to bis, inclusive, it flips bit 4 of S (column 10)
    ''' and bits 8, 16 and 32 of T (column 11). Coordinates are left alone.
    ''' </summary>
    Private Sub HandAxOri(von As Integer, bis As Integer)
        Dim lItem As ListViewItem
        Dim j As Integer
        Dim temp As String
        Dim tempInt As Integer
        Dim lvon As Integer
        Dim lbis As Integer
        Dim lsub As ListViewItem.ListViewSubItem

        For j = 0 To Me.Items.Count - 1
            lItem = Items(j)
            Dim x = getPNo(lItem.Text)
            ' Compares the number parsed from the point name, not the row index, so gaps in
            ' numbering are respected.
            If (x >= von And x <= bis) Then
                temp = lItem.SubItems(10).Text
                tempInt = Int32.Parse(temp)
                ' Each test-and-subtract or add flips one bit; e.g. S = 6 has bit 4 set and
                ' becomes 2, while S = 2 becomes 6.
                If ((tempInt And 4) = 4) Then
                    tempInt = tempInt - 4
                Else
                    tempInt = tempInt + 4
                End If
                lItem.SubItems(10).Text = tempInt.ToString
                ' Worked example: T = 2 becomes 10 after bit 8, 26 after bit 16 and 58 after bit
                ' 32.
                tempInt = Int32.Parse(lItem.SubItems(11).Text)
                If ((tempInt And 8) = 8) Then
                    tempInt = tempInt - 8
                Else
                    tempInt = tempInt + 8
                End If
                If ((tempInt And 16) = 16) Then
                    tempInt = tempInt - 16
                Else
                    tempInt = tempInt + 16
                End If
                If ((tempInt And 32) = 32) Then
                    tempInt = tempInt - 32
                Else
                    tempInt = tempInt + 32
                End If
                lItem.SubItems(11).Text = tempInt.ToString

            End If

        Next j
    End Sub
    ''' <summary>
    ''' Mirrors every row across X: X and C change sign, A becomes 180 minus A, and bit 4 of S and
    ''' bit 16 of T are flipped.
    ''' </summary>
    Private Sub MirrorMitHandAxOriX()
        Dim lItem As ListViewItem
        Dim j As Integer
        Dim temp As String
        Dim tempDbl As Double
        Dim tempInt As Integer

        For j = 0 To Me.Items.Count - 1
            lItem = Items(j)
            ' The sign is flipped on the text by adding or removing a leading minus, so the
            ' number's format is kept.
            temp = lItem.SubItems(4).Text
            If (temp.StartsWith("-")) Then
                lItem.SubItems(4).Text = temp.Substring(1)
            Else
                lItem.SubItems(4).Text = "-" + temp
            End If
            temp = lItem.SubItems(9).Text
            If (temp.StartsWith("-")) Then
                lItem.SubItems(9).Text = temp.Substring(1)
            Else
                lItem.SubItems(9).Text = "-" + temp
            End If
            ' The sign check uses the original text, so a negative angle keeps a negative result:
            ' 30 becomes 150, and -30 becomes -180 - (-30) = -150.
            temp = lItem.SubItems(7).Text
            tempDbl = parseDouble(temp)
            If (temp.StartsWith("-")) Then
                tempDbl = -180 - tempDbl
            Else
                tempDbl = 180 - tempDbl
            End If
            ' Written with three decimals; commas from the current culture are turned into points
            ' to match the other texts.
            temp = String.Format("{0:0.000}", tempDbl)
            temp = temp.Replace(",", ".")
            lItem.SubItems(7).Text = temp
            ' S and T are parsed with Int32.Parse, so a non-integer text throws and ends the loop
            ' part way.
            temp = lItem.SubItems(10).Text
            tempInt = Int32.Parse(temp)
            If ((tempInt And 4) = 4) Then
                tempInt = tempInt - 4
            Else
                tempInt = tempInt + 4
            End If
            lItem.SubItems(10).Text = tempInt.ToString
            temp = lItem.SubItems(11).Text
            tempInt = Int32.Parse(temp)
            If ((tempInt And 16) = 16) Then
                tempInt = tempInt - 16
            Else
                tempInt = tempInt + 16
            End If
            lItem.SubItems(11).Text = tempInt.ToString
        Next j
    End Sub
    ''' <summary>
    ''' Mirrors every row across Y: Y, A and C change sign by text, bit 4 of S is flipped, and bits
    ''' 1 and 16 of T are flipped.
    ''' </summary>
    Private Sub MirrorMitHandAxOriY()
        Dim lItem As ListViewItem
        Dim j As Integer
        Dim temp As String
        Dim tempInt As Integer

        For j = 0 To Me.Items.Count - 1
            lItem = Items(j)
            temp = lItem.SubItems(5).Text
            If (temp.StartsWith("-")) Then
                lItem.SubItems(5).Text = temp.Substring(1)
            Else
                lItem.SubItems(5).Text = "-" + temp
            End If
            ' Unlike the X variant, A is only negated here, e.g. 30 becomes -30.
            temp = lItem.SubItems(7).Text
            If (temp.StartsWith("-")) Then
                lItem.SubItems(7).Text = temp.Substring(1)
            Else
                lItem.SubItems(7).Text = "-" + temp
            End If
            temp = lItem.SubItems(9).Text
            If (temp.StartsWith("-")) Then
                lItem.SubItems(9).Text = temp.Substring(1)
            Else
                lItem.SubItems(9).Text = "-" + temp
            End If
            temp = lItem.SubItems(10).Text
            tempInt = Int32.Parse(temp)
            If ((tempInt And 4) = 4) Then
                tempInt = tempInt - 4
            Else
                tempInt = tempInt + 4
            End If
            lItem.SubItems(10).Text = tempInt.ToString
            ' Worked example: T = 0 becomes 1 after bit 1 and 17 after bit 16.
            temp = lItem.SubItems(11).Text
            tempInt = Int32.Parse(temp)
            If ((tempInt And 1) = 1) Then
                tempInt = tempInt - 1
            Else
                tempInt = tempInt + 1
            End If
            If ((tempInt And 16) = 16) Then
                tempInt = tempInt - 16
            Else
                tempInt = tempInt + 16
            End If
            lItem.SubItems(11).Text = tempInt.ToString
        Next j
    End Sub
    ''' <summary>
    ''' Same coordinate changes as MirrorMitHandAxOriX (X and C negated, A to 180 minus A), but S is
    ''' left as it is and bits 32 and 8 of T are flipped instead.
    ''' </summary>
    Private Sub MirrorOhneHandAxOriX()
        Dim lItem As ListViewItem
        Dim j As Integer
        Dim temp As String
        Dim tempDbl As Double
        Dim tempInt

        For j = 0 To Me.Items.Count - 1
            lItem = Items(j)
            temp = lItem.SubItems(4).Text
            If (temp.StartsWith("-")) Then
                lItem.SubItems(4).Text = temp.Substring(1)
            Else
                lItem.SubItems(4).Text = "-" + temp
            End If
            temp = lItem.SubItems(9).Text
            If (temp.StartsWith("-")) Then
                lItem.SubItems(9).Text = temp.Substring(1)
            Else
                lItem.SubItems(9).Text = "-" + temp
            End If
            temp = lItem.SubItems(7).Text
            tempDbl = parseDouble(temp)
            If (temp.StartsWith("-")) Then
                tempDbl = -180 - tempDbl
            Else
                tempDbl = 180 - tempDbl
            End If
            temp = String.Format("{0:0.000}", tempDbl)
            temp = temp.Replace(",", ".")
            lItem.SubItems(7).Text = temp
            ' Worked example: T = 40 has bits 32 and 8 set and becomes 8, then 0.
            temp = lItem.SubItems(11).Text
            tempInt = Int32.Parse(temp)
            If ((tempInt And 32) = 32) Then
                tempInt = tempInt - 32
            Else
                tempInt = tempInt + 32
            End If
            If ((tempInt And 8) = 8) Then
                tempInt = tempInt - 8
            Else
                tempInt = tempInt + 8
            End If
            lItem.SubItems(11).Text = tempInt.ToString

        Next j
    End Sub
    ''' <summary>
    ''' Same coordinate changes as MirrorMitHandAxOriY (Y, A and C negated), but S is left as it is
    ''' and bits 1, 8 and 32 of T are flipped.
    ''' </summary>
    Private Sub MirrorOhneHandAxOriY()
        Dim lItem As ListViewItem
        Dim j As Integer
        Dim temp As String
        Dim tempInt As Integer
        For j = 0 To Me.Items.Count - 1
            lItem = Items(j)
            temp = lItem.SubItems(5).Text
            If (temp.StartsWith("-")) Then
                lItem.SubItems(5).Text = temp.Substring(1)
            Else
                lItem.SubItems(5).Text = "-" + temp
            End If
            temp = lItem.SubItems(7).Text
            If (temp.StartsWith("-")) Then
                lItem.SubItems(7).Text = temp.Substring(1)
            Else
                lItem.SubItems(7).Text = "-" + temp
            End If
            temp = lItem.SubItems(9).Text
            If (temp.StartsWith("-")) Then
                lItem.SubItems(9).Text = temp.Substring(1)
            Else
                lItem.SubItems(9).Text = "-" + temp
            End If
            ' Worked example: T = 2 becomes 3, then 11, then 43.
            temp = lItem.SubItems(11).Text
            tempInt = Int32.Parse(temp)
            If ((tempInt And 1) = 1) Then
                tempInt = tempInt - 1
            Else
                tempInt = tempInt + 1
            End If
            If ((tempInt And 8) = 8) Then
                tempInt = tempInt - 8
            Else
                tempInt = tempInt + 8
            End If
            If ((tempInt And 32) = 32) Then
                tempInt = tempInt - 32
            Else
                tempInt = tempInt + 32
            End If
            lItem.SubItems(11).Text = tempInt.ToString
        Next j
    End Sub
    Private Sub tsChgPos_Click(ByVal sender As Object, ByVal e As EventArgs)
        ToolBaseVerschiebung(mFolgeTextBox.mMainForm)
    End Sub

    ''' <summary>
    ''' Lets the user pick a base and tool transformation, recalculates the selected points that
    ''' match the old tool and base, and shows the results in their rows.
    ''' </summary>
    Public Sub ToolBaseVerschiebung(ByVal aMainForm As MainFormExt)
        ' Refused while the main form's title shows the no-archive text; the dialog needs the main
        ' form's data.
        If aMainForm.Text = MyLocals.StrKeinArchiv Then
            MsgBox(MyLocals.MDBaseTool)
            Exit Sub
        End If
        Dim aBaseToolDlg As New BaseToolDlgAbb(aMainForm)
        If aBaseToolDlg.ShowDialog() <> DialogResult.OK Then Exit Sub
        ' The final argument is the ByRef count of selected rows; a literal is passed here, so the
        ' count is discarded.
        Dim aSrcUnits As List(Of SrcUnitBase) = getSelectedSrcUnits(aBaseToolDlg.getToolNr(), aBaseToolDlg.getBaseNr(), 0)
        RaiseEvent BeforeDatFileChanged()
        ' The matrix works on the same source unit objects, so the next line can read the results
        ' straight from them.
        aBaseToolDlg.getMatrix().RecalcList(New ArrayList(aSrcUnits))
        ' Refreshes the rows from the recalculated units and writes every row back before
        ' listeners are told.
        replaceCoordData(aSrcUnits)
        RaiseEvent DatFileChanged()
    End Sub


    Private Sub tsDif_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim xDat As DistDat = getDistdat()
        If xDat Is Nothing Then Exit Sub
        Dim dist As New DistanceDlg(xDat)
        dist.ShowDialog()
    End Sub
    ''' <summary>
    ''' Collects point name and X, Y, Z of the first two selected rows. It shows a message and
    ''' returns Nothing unless exactly two rows are selected.
    ''' </summary>
    Private Function getDistdat() As DistDat
        Dim IDat As New DistDat()
        Dim i As Integer = 0
        Dim myLvItem As ListViewItem
        Dim cnt As Integer = 0
        For i = 0 To Me.Items.Count - 1
            myLvItem = Me.Items(i)
            If myLvItem.Selected Then
                IDat.p1 = myLvItem.Text
                IDat.x1 = myLvItem.SubItems(4).Text
                IDat.y1 = myLvItem.SubItems(5).Text
                IDat.z1 = myLvItem.SubItems(6).Text
                cnt += 1
                Exit For
            End If
        Next
        ' Starts after the first hit; if nothing was selected, i already equals Items.Count and
        ' this loop and the next are skipped.
        For i = i + 1 To Me.Items.Count - 1
            myLvItem = Me.Items(i)
            If myLvItem.Selected Then
                IDat.p2 = myLvItem.Text
                IDat.x2 = myLvItem.SubItems(4).Text
                IDat.y2 = myLvItem.SubItems(5).Text
                IDat.z2 = myLvItem.SubItems(6).Text
                cnt += 1
                Exit For
            End If
        Next
        ' This loop only looks for a third selected row so that cnt becomes 3 and the request is
        ' refused.
        For i = i + 1 To Me.Items.Count - 1
            myLvItem = Me.Items(i)
            If myLvItem.Selected Then
                cnt += 1
                Exit For
            End If
        Next
        ' Zero, one or three or more selected rows all end here.
        If Not (cnt = 2) Then
            MsgBox("Zur Distanzberechnung 2 Punkte auswählen")
            Return Nothing
        End If

        Return IDat
    End Function

    ''' <summary>
    ''' Rebuilds all rows from the data file. The i-th coordinate unit is named "P" plus the i-th
    ''' entry of the editor's point list, so the two lists are matched by position.
    ''' </summary>
    Public Overrides Sub updateView()
        Me.Items.Clear()
        Try
            ' Any exception, including a point list shorter than the coordinate units, is shown as
            ' a message and leaves the rows built so far.
            Dim pointList As List(Of String) = mFolgeTextBox.getPointList()
            Dim CoordUnits As ArrayList = mDatFile.getCoordSrcUnits()

            Dim i As Integer = 0
            For Each pCoordUnit As SrcUnit In CoordUnits
                Dim E1Val As String = ""
                Dim E2Val As String = ""
                Dim myCoordUnit As New CoordUnit(pCoordUnit)
                Dim pointNum As String = myCoordUnit.getPointNum()
                Dim myParaSourceUnit As ParaUnit = New ParaUnit(mDatFile.getParaSrcUnitOfPoint(pointNum))
                ' A point with no parameter unit gives an empty list, so E1Val and E2Val stay
                ' empty.
                Dim valPairList As List(Of ParaValuePair) = If(myParaSourceUnit.mSrcUnit Is Nothing, New List(Of ParaValuePair), myParaSourceUnit.getParaValuePairsOfSrcUnit())
                ' The first two parameter values are used only when more than six pairs exist.
                If valPairList.Count > 6 Then
                    E1Val = valPairList(0).mValue
                    E2Val = valPairList(1).mValue
                End If
                Dim pointName As String = "P"
                ' Worked example: point list entry "5" gives row name "P5", which getPNo later
                ' turns back into 5.
                pointName += pointList(i)
                i += 1
                addCoordinateRow(pointName, pointNum, E1Val, E2Val, myCoordUnit.getDatValuePairsOfSrcUnit())
            Next
        Catch myE As Exception
            MsgBox(myE.Message)
        End Try
        ' Cleared even after a caught error, since the rows now mirror the file.
        mIsDirty = False
    End Sub

    ''' <summary>
    ''' Adds a row with the 18 columns laid out in the constructor. The tool number goes to column 3
    ''' and the base number to column 2, in the order the columns are declared.
    ''' </summary>
    Public Sub addCoordinateRow(ByVal aPoint As String, ByVal aPointNum As String, ByVal aToolNo As String, ByVal aBaseNo As String, ByVal CoordValuePairs As ArrayList)
        Dim lvItem As New ListViewItem
        lvItem.Text = aPoint
        lvItem.SubItems.Add(aPointNum)
        lvItem.SubItems.Add(aBaseNo)
        lvItem.SubItems.Add(aToolNo)
        ' Exactly 14 values (X to E6) are expected; any other count gives a placeholder row.
        If CoordValuePairs.Count = 14 Then
            For Each myCoordValuePair As CoordValuePair In CoordValuePairs
                lvItem.SubItems.Add(myCoordValuePair.mValue)
            Next
        Else
            ' The placeholder still has 18 subitems, so index access by other methods does not go
            ' out of range; the message sits in the X column.
            lvItem.SubItems.Add("Fehler in *.dat")
            lvItem.SubItems.Add("0")
            lvItem.SubItems.Add("0")
            lvItem.SubItems.Add("0")
            lvItem.SubItems.Add("0")
            lvItem.SubItems.Add("0")
            lvItem.SubItems.Add("0")
            lvItem.SubItems.Add("0")
            lvItem.SubItems.Add("0")
            lvItem.SubItems.Add("0")
            lvItem.SubItems.Add("0")
            lvItem.SubItems.Add("0")
            lvItem.SubItems.Add("0")
            lvItem.SubItems.Add("0")

        End If
        Me.Items.Add(lvItem)
    End Sub
    ''' <summary>
    ''' Selects the rows for two point numbers and scrolls them into view. A negative index after
    ''' adjusting means the point is not selected.
    ''' </summary>
    Public Overrides Sub selectItem(ByVal point1 As String, ByVal point2 As String)
        Dim i As Integer = 0
        Dim j As Integer = 0
        i = CType(point1, Integer)
        j = CType(point2, Integer)
        ' With mIsUp, points count from 1, so point 3 maps to row index 2; otherwise the number is
        ' used as the index directly.
        If mDatFile.mIsUp Then
            i -= 1
            j -= 1
        End If
        For k As Integer = 0 To Items.Count - 1
            Items.Item(k).Selected = False
        Next
        Dim lvItem As New ListViewItem
        ' Index 0 is allowed, so point 1 selects the first row in mIsUp mode.
        If i >= 0 Then
            Items.Item(i).Selected = True
            Me.EnsureVisible(i)
        End If
        If j >= 0 Then
            Items.Item(j).Selected = True
            Me.EnsureVisible(j)
        End If
    End Sub
    Protected Overrides Sub OnItemActivate(ByVal ea As EventArgs)
        MyBase.OnItemActivate(ea)
        Dim anItem As ListViewItem
        For Each anItem In Me.SelectedItems
        Next
    End Sub

    ''' <summary>
    ''' Opens the edit dialog for the first selected row, with columns 4 to 17, and on OK stores the
    ''' edited texts back into the row and its source unit.
    ''' </summary>
    Private Sub DatenAendern()
        Dim myDatEditDlg As New DatEditDlg()
        Dim lItem1 As New ListViewItem
        Dim i As Integer
        ' The loop exits on the first selected row, so i stays its index for updateCoordSrcUnit
        ' below.
        For i = 0 To Items.Count - 1
            lItem1 = Items(i)
            If lItem1.Selected Then
                Exit For
            End If
        Next
        ' With no selection, lItem1 is the last row checked, or a new item for an empty list, and
        ' is not selected, so nothing opens.
        If Not lItem1.Selected Then
            Exit Sub
        End If
        myDatEditDlg.PointLabel.Text = lItem1.Text
        myDatEditDlg.TextBoxX.Text = lItem1.SubItems(4).Text
        myDatEditDlg.TextBoxY.Text = lItem1.SubItems(5).Text
        myDatEditDlg.TextBoxZ.Text = lItem1.SubItems(6).Text
        myDatEditDlg.TextBoxA.Text = lItem1.SubItems(7).Text
        myDatEditDlg.TextBoxB.Text = lItem1.SubItems(8).Text
        myDatEditDlg.TextBoxC.Text = lItem1.SubItems(9).Text
        myDatEditDlg.TextBoxS.Text = lItem1.SubItems(10).Text
        myDatEditDlg.TextBoxT.Text = lItem1.SubItems(11).Text
        myDatEditDlg.TextBoxE1.Text = lItem1.SubItems(12).Text
        myDatEditDlg.TextBoxE2.Text = lItem1.SubItems(13).Text
        myDatEditDlg.TextBoxE3.Text = lItem1.SubItems(14).Text
        myDatEditDlg.TextBoxE4.Text = lItem1.SubItems(15).Text
        myDatEditDlg.TextBoxE5.Text = lItem1.SubItems(16).Text
        myDatEditDlg.TextBoxE6.Text = lItem1.SubItems(17).Text
        ' Texts are taken as entered; no number check happens before they reach the row and the
        ' source unit.
        If myDatEditDlg.ShowDialog() = DialogResult.OK Then
            RaiseEvent BeforeDatFileChanged()
            lItem1.SubItems(4).Text = myDatEditDlg.TextBoxX.Text
            lItem1.SubItems(5).Text = myDatEditDlg.TextBoxY.Text
            lItem1.SubItems(6).Text = myDatEditDlg.TextBoxZ.Text
            lItem1.SubItems(7).Text = myDatEditDlg.TextBoxA.Text
            lItem1.SubItems(8).Text = myDatEditDlg.TextBoxB.Text
            lItem1.SubItems(9).Text = myDatEditDlg.TextBoxC.Text
            lItem1.SubItems(10).Text = myDatEditDlg.TextBoxS.Text
            lItem1.SubItems(11).Text = myDatEditDlg.TextBoxT.Text
            lItem1.SubItems(12).Text = myDatEditDlg.TextBoxE1.Text
            lItem1.SubItems(13).Text = myDatEditDlg.TextBoxE2.Text
            lItem1.SubItems(14).Text = myDatEditDlg.TextBoxE3.Text
            lItem1.SubItems(15).Text = myDatEditDlg.TextBoxE4.Text
            lItem1.SubItems(16).Text = myDatEditDlg.TextBoxE5.Text
            lItem1.SubItems(17).Text = myDatEditDlg.TextBoxE6.Text
            ' Only the edited row is written back.
            updateCoordSrcUnit(i)
        End If
    End Sub

    ''' <summary>
    ''' Fills a row from a coordinate source unit: the point number goes to column 1 and the values,
    ''' in order, from column 4 onward. Base and Wzg are not touched.
    ''' </summary>
    Private Sub setListValues(ByVal listItem As ListViewItem, ByVal aCoordSrcUnit As SrcUnit)
        Dim myCoordUnit As New CoordUnit(aCoordSrcUnit)
        Dim apointNum As String = myCoordUnit.getPointNum()
        Dim DatValuePairOfSrcUnits As ArrayList = myCoordUnit.getDatValuePairsOfSrcUnit()
        listItem.SubItems(1).Text = apointNum
        ' Index 4 is column X; with 14 values the last one lands in column 17.
        Dim i As Integer = 4
        For Each myCoordValuePair As CoordValuePair In DatValuePairOfSrcUnits
            listItem.SubItems(i).Text = myCoordValuePair.mValue
            i += 1
        Next
    End Sub
    ''' <summary>
    ''' Returns the source units of selected rows whose tool and base texts match the given ones,
    ''' where "-1" matches any value. n returns the count of all selected rows, matching or not.
    ''' </summary>
    Public Function getSelectedSrcUnits(ByVal oldTool As String, ByVal oldBase As String, ByRef n As Integer) As List(Of SrcUnitBase)
        Dim lSrcUnits As New List(Of SrcUnitBase)
        Dim lvItem As ListViewItem
        Dim selSrcUnit As SrcUnit
        Dim i As Integer
        Dim j As Integer
        ' Reset first, so n counts only this call's selected rows.
        n = 0
        For i = 0 To Me.Items.Count - 1
            lvItem = Me.Items(i)
            If lvItem.Selected Then
                n += 1
                ' Tool is compared with column 3 and base with column 2, both as exact text.
                If oldTool = "-1" OrElse oldTool = lvItem.SubItems(3).Text Then
                    If oldBase = "-1" OrElse oldBase = lvItem.SubItems(2).Text Then
                        ' The source unit is found by the DatNr column, so a non-numeric DatNr
                        ' text throws here.
                        j = CType(lvItem.SubItems(1).Text, Integer)
                        selSrcUnit = mDatFile.getCoordSrcUnitOfPoint(j)
                        lSrcUnits.Add(selSrcUnit)
                    End If
                End If
            End If
        Next
        Return lSrcUnits
    End Function
    ''' <summary>
    ''' For each row, the first unit with the same point number refreshes the row's texts. Every row
    ''' is then written back to its source unit, matched or not.
    ''' </summary>
    Public Sub replaceCoordData(ByVal coordSrcUnits As List(Of SrcUnitBase))
        mIsDirty = True
        Dim i As Integer
        For i = 0 To Me.Items.Count - 1
            Dim aListItem As New ListViewItem
            Dim found As Boolean = False
            aListItem = Me.Items(i)
            Dim pnums As String = aListItem.SubItems(1).Text
            For Each lunit As SrcUnit In coordSrcUnits
                Dim pUnit As New CoordUnit(lunit)
                ' found stops a second unit with the same point number from overwriting the first.
                If pUnit.getPointNum = pnums AndAlso Not found Then
                    found = True
                    setListValues(aListItem, lunit)
                End If
            Next
            ' A row with no matching unit is still written back, from its unchanged texts.
            updateCoordSrcUnit(i)
        Next
    End Sub
    Private Sub DatListCtrl_MouseDoubleClick(ByVal sender As Object, ByVal e As MouseEventArgs) Handles MyBase.MouseDoubleClick
        DatenAendern()
    End Sub
    ''' <summary>
    ''' Passes the point number of the first selected row to the editor so it can show the matching
    ''' point.
    ''' </summary>
    Private Sub DatListCtrl_SelChanged(ByVal sender As Object, ByVal e As ListViewItemSelectionChangedEventArgs) Handles MyBase.ItemSelectionChanged
        Dim pNo As String = ""
        Dim lItem As New ListViewItem
        Dim i As Integer
        For i = 0 To Items.Count - 1
            lItem = Items(i)
            If lItem.Selected Then
                Exit For
            End If
        Next
        ' Uses the digit run of the row name, e.g. "P12" gives "12".
        pNo = CType(getPNo(lItem.Text), String)
        mFolgeTextBox.selViewPoint(pNo)
    End Sub

    ''' <summary>
    ''' For every row, passes the point name's digit run with its Base and Wzg texts to the editor
    ''' so the program text follows the list.
    ''' </summary>
    Public Sub setWzgBase()
        Dim nums As String = "0123456789"

        For t = 0 To Items.Count - 1
            Dim lItem As New ListViewItem
            lItem = Items(t)
            Dim val As String = ""
            Dim pName As String = lItem.Text
            Dim j As Integer = 0
            ' Same digit-run extraction as getPNo, but the result stays as text.
            For j = 0 To pName.Length - 1
                If (nums.Contains(pName(j))) Then Exit For
            Next
            For j = j To pName.Length - 1
                If (Not nums.Contains(pName(j))) Then Exit For
                val += pName(j)
            Next
            Dim StrBase As String = lItem.SubItems(2).Text
            Dim strWzg As String = lItem.SubItems(3).Text
            ' Column 2 is passed as the base and column 3 as the tool.
            mFolgeTextBox.setToolBaseAt(val, StrBase, strWzg)
        Next
    End Sub

    ''' <summary>
    ''' Writes every row back to its source unit; used after operations that touch all rows.
    ''' </summary>
    Public Overrides Sub updateAll()
        For i As Integer = 0 To Items.Count - 1
            updateCoordSrcUnit(i)
        Next
    End Sub
    ''' <summary>
    ''' Returns no value; it only writes the row at selIndex to its source unit and ignores an index
    ''' beyond the last row.
    ''' </summary>
    Private Function updateCoordSrcUnit(ByVal selIndex As Integer) As Boolean
        'selIndex ist der Index des ListViewItems, nicht des Punktes
        'Index identisch mit pNo - 1
        'sofern Anzahl Punkte = Anzahl items
        If selIndex < Items.Count Then
            Dim lvItem As New ListViewItem
            lvItem = Items.Item(selIndex)
            Dim updIndex = selIndex
            ' With mIsUp, row 0 is point 1, so the index is raised by one before the lookup.
            If Me.mDatFile.mIsUp Then
                updIndex += 1
            End If
            Dim selSrcUnit As SrcUnit = mDatFile.getCoordSrcUnitOfPoint(updIndex)
            Dim pCoord As New CoordUnit(selSrcUnit)
            Dim pPos As E6Pos = getE6PosofRow(selIndex)
            pCoord.setE6PosToSrcUnit(pPos)
        End If

    End Function
    ''' <summary>
    ''' Builds an E6Pos from the row's 14 position texts, columns 4 to 17, with no parsing. An index
    ''' past the last row shows a message and returns Nothing.
    ''' </summary>
    Private Function getE6PosofRow(ByVal index As Integer) As E6Pos
        Dim result As E6Pos = New E6Pos
        ' Callers check the range before calling, so this branch is a second guard.
        If index > Me.Items.Count - 1 Then
            MsgBox("index > Items.Count in DatListCtrl.createDatValuePairs")
            Return Nothing
        End If
        Dim aLViewItem As ListViewItem = Me.Items.Item(index)
        result._X = aLViewItem.SubItems(4).Text
        result._Y = aLViewItem.SubItems(5).Text
        result._Z = aLViewItem.SubItems(6).Text
        result._A = aLViewItem.SubItems(7).Text
        result._B = aLViewItem.SubItems(8).Text
        result._C = aLViewItem.SubItems(9).Text
        result._S = aLViewItem.SubItems(10).Text
        result._T = aLViewItem.SubItems(11).Text
        result._E1 = aLViewItem.SubItems(12).Text
        result._E2 = aLViewItem.SubItems(13).Text
        result._E3 = aLViewItem.SubItems(14).Text
        result._E4 = aLViewItem.SubItems(15).Text
        result._E5 = aLViewItem.SubItems(16).Text
        result._E6 = aLViewItem.SubItems(17).Text
        Return result
    End Function

    ''' <summary>
    ''' Handler for the parent's CopyCoordsSet event; once on, paste stays enabled.
    ''' </summary>
    Private Sub CopyCoordsSet()
        tsPaste.Enabled = True
    End Sub

    ''' <summary>
    ''' Rebuilds the rows from the data file.
    ''' </summary>
    Private Sub baseTextBoxChanged()
        updateView()
    End Sub

    Private Sub tsSelectall_Click(ByVal sender As Object, ByVal e As EventArgs)
        selectAll()
    End Sub
    ''' <summary>
    ''' Runs the source-unit calculation for each selected row. Rows are mapped to point numbers as
    ''' in updateCoordSrcUnit; the view is not refreshed here.
    ''' </summary>
    Public Sub recalValues()
        Dim myLitem As New ListViewItem
        For i = 0 To Items.Count - 1
            If Items(i).Selected Then
                Dim findex = i
                ' Row 0 becomes point 1 in mIsUp mode, as in updateCoordSrcUnit.
                If Me.mDatFile.mIsUp Then
                    findex += 1
                End If
                Dim selSrcUnit As SrcUnit = mDatFile.getCoordSrcUnitOfPoint(findex)
                Dim mCoordUnit As New CoordUnit(selSrcUnit)
                mCoordUnit.CalValues()
            End If
        Next
    End Sub
    ''' <summary>
    ''' Copies the selected rows in two forms: as tab-separated text lines on the clipboard and as
    ''' E6Pos objects on the MDI parent for paste.
    ''' </summary>
    Public Sub copy()
        Dim mySt As String = ""
        Dim lItem As New ListViewItem
        Dim myCopy As New ArrayList
        For i = 0 To Items.Count - 1
            lItem = Items.Item(i)
            If lItem.Selected Then
                ' Columns 2 to 17 per row, so the text starts with Base and Wzg and leaves out the
                ' name and DatNr.
                mySt += lItem.SubItems(2).Text + vbTab
                mySt += lItem.SubItems(3).Text + vbTab
                mySt += lItem.SubItems(4).Text + vbTab
                mySt += lItem.SubItems(5).Text + vbTab
                mySt += lItem.SubItems(6).Text + vbTab
                mySt += lItem.SubItems(7).Text + vbTab
                mySt += lItem.SubItems(8).Text + vbTab
                mySt += lItem.SubItems(9).Text + vbTab
                mySt += lItem.SubItems(10).Text + vbTab
                mySt += lItem.SubItems(11).Text + vbTab
                mySt += lItem.SubItems(12).Text + vbTab
                mySt += lItem.SubItems(13).Text + vbTab
                mySt += lItem.SubItems(14).Text + vbTab
                mySt += lItem.SubItems(15).Text + vbTab
                mySt += lItem.SubItems(16).Text + vbTab
                mySt += lItem.SubItems(17).Text + vbNewLine
                ' Base and Wzg go with the position, so paste restores them too.
                Dim p2 As E6Pos = New E6Pos
                p2._Base = lItem.SubItems(2).Text
                p2._Wzg = lItem.SubItems(3).Text
                p2._X = lItem.SubItems(4).Text
                p2._Y = lItem.SubItems(5).Text
                p2._Z = lItem.SubItems(6).Text
                p2._A = lItem.SubItems(7).Text
                p2._B = lItem.SubItems(8).Text
                p2._C = lItem.SubItems(9).Text
                p2._S = lItem.SubItems(10).Text
                p2._T = lItem.SubItems(11).Text
                p2._E1 = lItem.SubItems(12).Text
                p2._E2 = lItem.SubItems(13).Text
                p2._E3 = lItem.SubItems(14).Text
                p2._E4 = lItem.SubItems(15).Text
                p2._E5 = lItem.SubItems(16).Text
                p2._E6 = lItem.SubItems(17).Text
                myCopy.Add(p2)
            End If
        Next
        ' The comma option changes every point in the clipboard text only; the E6Pos objects keep
        ' their original texts.
        If mMDIParent.mSettings.ExportKomma Then
            mySt = mySt.Replace(".", ",")
        End If
        ' With nothing selected the text is empty, so nothing is copied and mCopyCoords
        ' keeps its previous contents.
        If mySt.Length = 0 Then Return
        Clipboard.SetText(mySt)
        mMDIParent.mCopyCoords = myCopy
    End Sub

    Private Sub tsKopieren_Click(ByVal sender As Object, ByVal e As EventArgs)
        copy()
    End Sub
    ''' <summary>
    ''' Writes the copied positions into consecutive rows starting at the first selected row.
    ''' Positions past the last row are dropped; e.g. three copied onto row 5 of 6 fills rows 5 and
    ''' 6.
    ''' </summary>
    Public Sub paste()
        Dim myLItem As New ListViewItem
        Dim lIndex As Integer
        Dim selfound As Boolean = False
        ' With a selection, lIndex stays on the first selected row after the loop.
        For lIndex = 0 To Items.Count - 1
            If Items(lIndex).Selected Then
                selfound = True
                Exit For
            End If
        Next
        If Not selfound Then
            MsgBox(MyLocals.DLCListFehler2)
            Exit Sub
        End If
        Dim lPos As E6Pos
        ' Raised once for the whole paste, not per row.
        RaiseEvent BeforeDatFileChanged()
        For Each lPos In mMDIParent.mCopyCoords
            ' lIndex still increases for dropped positions, so the check keeps failing for the
            ' rest.
            If lIndex < Items.Count Then
                'lIndex von oben
                Dim myItem As ListViewItem = Me.Items(lIndex)
                myItem.SubItems(2).Text = lPos._Base
                myItem.SubItems(3).Text = lPos._Wzg
                myItem.SubItems(4).Text = lPos._X
                myItem.SubItems(5).Text = lPos._Y
                myItem.SubItems(6).Text = lPos._Z
                myItem.SubItems(7).Text = lPos._A
                myItem.SubItems(8).Text = lPos._B
                myItem.SubItems(9).Text = lPos._C
                myItem.SubItems(10).Text = lPos._S
                myItem.SubItems(11).Text = lPos._T
                myItem.SubItems(12).Text = lPos._E1
                myItem.SubItems(13).Text = lPos._E2
                myItem.SubItems(14).Text = lPos._E3
                myItem.SubItems(15).Text = lPos._E4
                myItem.SubItems(16).Text = lPos._E5
                myItem.SubItems(17).Text = lPos._E6
                updateCoordSrcUnit(lIndex)
            End If
            lIndex += 1
        Next
        ' Pasted Base and Wzg values are pushed to the editor for all rows, not only the pasted
        ' ones.
        setWzgBase()
        RaiseEvent DatFileChanged()
    End Sub
    Private Sub tsPaste_Click(ByVal sender As Object, ByVal e As EventArgs)
        paste()
    End Sub

    Private Sub tsKalib_Click(ByVal sender As Object, ByVal e As EventArgs)
        KalibVKRC()
    End Sub

    ''' <summary>
    ''' Enter on the list opens the same edit dialog as a double click.
    ''' </summary>
    Private Sub EditorBase_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles MyBase.KeyPress
        If e.KeyChar = Chr(13) Then
            DatenAendern()
        End If
    End Sub

    ''' <summary>
    ''' Runs the calibration calculation. For this program, it snapshots the editor and data file
    ''' for undo, calculates either all points or the selected rows, then rebuilds the view; the
    ''' all-programs choice is handed to the main form instead.
    ''' </summary>
    Public Sub KalibVKRC()
        Dim myDlg As New CalDlg
        Dim myres As DialogResult = myDlg.ShowDialog()
        If myres = Windows.Forms.DialogResult.OK Then
            If Not myDlg.RbAllProgs.Checked Then
                ' Both source units are copied before any change so the undo entry holds the
                ' previous state.
                Dim SrcUnit1 As SrcUnit = mFolgeTextBox.mSrcUnit.copySrcUnit()
                Dim SrcUnit2 As SrcUnit = mFolgeTextBox.mDatFile.mSrcUnit.copySrcUnit()
                Dim myedit As New UndoUnit(SrcUnit1, SrcUnit2)
                mFolgeTextBox.mUndoBuffer.LimitedPush(myedit)
                ' RbAll calculates every point in the data file; otherwise only the selected rows.
                If myDlg.RbAll.Checked Then
                    mDatFile.calValues()
                Else
                    recalValues()
                End If
                ' Rebuilt from the data file because the calculation changed the source units, not
                ' the row texts.
                updateView()
                mFolgeTextBox.setDirtyFlag()
            Else
                ' All program views are shown before the main form calculates them all.
                mFolgeTextBox.mMainForm.ShowAllFolgen()
                mFolgeTextBox.mMainForm.calValuesAll()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Writes a text file with the program name and each row's X to C as one declaration line.
    ''' Returns False and shows the message on any error.
    ''' </summary>
    Public Function SaveForVisualize(ByVal aCoordPath As String) As Boolean
        Dim mypath As String = ""
        Dim lvItem As New ListViewItem
        Try
            mypath = aCoordPath
            ' False as the second argument overwrites an existing file; the text uses the system's
            ' default encoding.
            Dim streamWriter As New System.IO.StreamWriter(mypath, False, System.Text.Encoding.Default)
            ' First line is "PFAD " followed by the editor's file name.
            streamWriter.WriteLine("PFAD " + mFolgeTextBox.mFilename)
            For i = 0 To Items.Count - 1
                lvItem = Items(i)
                ' Worked example: row "P1" with X 10, Y 20, Z 30, A 0, B 90, C 0 gives "DECL E6POS
                ' P1={X 10,Y 20,Z 30,A 0,B 90,C 0}".
                Dim mySt As String = "DECL E6POS "
                mySt += lvItem.Text
                mySt += "={X " + lvItem.SubItems(4).Text
                mySt += ",Y " + lvItem.SubItems(5).Text
                mySt += ",Z " + lvItem.SubItems(6).Text
                mySt += ",A " + lvItem.SubItems(7).Text
                mySt += ",B " + lvItem.SubItems(8).Text
                mySt += ",C " + lvItem.SubItems(9).Text + "}"
                streamWriter.WriteLine(mySt)
            Next
            streamWriter.Close()
            Return True
        Catch ex As Exception
            MsgBox(ex.Message())
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Values 0 to 17 follow the column order set in the constructor.
    ''' </summary>
    Public Enum SpaltNo
        punkt
        datnr
        uf
        ut
        x
        y
        z
        a
        b
        c
        s
        t
        e1
        e2
        e3
        e4
        e5
        e6
    End Enum

End Class
