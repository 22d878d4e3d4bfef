' Shows the position points of one program unit as rows of a details list and lets the user edit
' them in place. Each row is built from a PDat read from the text box's program unit. Edits come
' back through getRowDat, which parses a row into a PDat, and updateAll, which writes every row
' back by index. Mirroring, hand-axis flipping, tool/base recalculation and the edit dialog first
' change the row texts and then call updateAll, so the list is the working copy between those two
' steps. Cut, paste, replace and delete act on the program unit by point number and then rebuild
' the rows with updateView, and methods address cells by the fixed indexes the constructor sets
' up.
Imports System.Text
Imports System.IO

Public Class DatListCtrlF
	Inherits BaseListView


	''' <summary>
	''' Positions of the cells in a row, in the order the constructor adds the columns; value 0 is
	''' the item's own Text and the rest are SubItems indexes, which the other methods also use as
	''' bare numbers.
	''' </summary>
	Enum col
		punkt = 0
		uf = 1
		ut = 2
		config = 3
		xj1 = 4
		yj2 = 5
		zj3 = 6
		wj4 = 7
		pj5 = 8
		rj6 = 9
		e1 = 10
		e2 = 11
		e3 = 12
		uf2 = 13
		ut2 = 14
		gp2j = 15
		uf3 = 16
		ut3 = 17
		gp3j = 18
		uf4 = 19
		ut4 = 20
		gp4j = 21
		uf5 = 22
		ut5 = 23
		gp5j = 24
	End Enum


	''' <summary>
	''' Owning text box; its mProgUnit supplies the rows in updateView and receives them back in
	''' updateAll, and it keeps the undo and dirty state.
	''' </summary>
	Private mFolgeTextBox As FolgeTextBoxF
	''' <summary>
	''' Kept as a field, like tsPaste, so CopyPointsSet can enable or disable it when the parent's
	''' copied-point list changes.
	''' </summary>
	Private tsReplacePoint As ToolStripMenuItem
	Private tsPaste As ToolStripMenuItem


	''' <summary>
	''' mFolgeTextBox must be assigned before updateView runs at the end, since updateView reads its
	''' program unit.
	''' </summary>
	Public Sub New(aTextBox As FolgeTextBoxF)


		View = System.Windows.Forms.View.Details
		FullRowSelect = True
		GridLines = True
		HideSelection = False
		mFolgeTextBox = aTextBox

		' The order of these Add calls fixes the SubItems indexes used throughout the class: 1 to
		' 3 are UF, UT and CONFIG, 4 to 9 the six coordinates, 10 to 12 E1 to E3, and groups 2 to
		' 5 each take three cells (UF, UT, J1) starting at 13, 16, 19 and 22.
		With Columns
			.Add("Punkt", 40, HorizontalAlignment.Left)
			.Add("UF", 30, HorizontalAlignment.Right)
			.Add("UT", 30, HorizontalAlignment.Right)
			.Add("CONFIG", 70, HorizontalAlignment.Right)
			.Add("X/J1", 70, HorizontalAlignment.Right)
			.Add("Y/J2", 70, HorizontalAlignment.Right)
			.Add("Z/J3", 70, HorizontalAlignment.Right)
			.Add("W/J4", 70, HorizontalAlignment.Right)
			.Add("P/J5", 70, HorizontalAlignment.Right)
			.Add("R/J6", 70, HorizontalAlignment.Right)
			.Add("E1", 40, HorizontalAlignment.Right)
			.Add("E2", 40, HorizontalAlignment.Right)
			.Add("E3", 40, HorizontalAlignment.Right)

			.Add("G2/UF", 30, HorizontalAlignment.Right)
			.Add("G2/UT", 30, HorizontalAlignment.Right)
			.Add("G2/J1", 50, HorizontalAlignment.Right)

			.Add("G3/UF", 30, HorizontalAlignment.Right)
			.Add("G3/UT", 30, HorizontalAlignment.Right)
			.Add("G3/J1", 50, HorizontalAlignment.Right)

			.Add("G4/UF", 30, HorizontalAlignment.Right)
			.Add("G4/UT", 30, HorizontalAlignment.Right)
			.Add("G4/J1", 50, HorizontalAlignment.Right)

			.Add("G5/UF", 30, HorizontalAlignment.Right)
			.Add("G5/UT", 30, HorizontalAlignment.Right)
			.Add("G5/J1", 50, HorizontalAlignment.Right)

		End With

		Dim contextMenu As New ContextMenuStrip()

		Dim tsDatenAendern As New ToolStripMenuItem
		tsDatenAendern.Text = DLCDatenAendern
		contextMenu.Items.Add(tsDatenAendern)

		Dim tsCut As New ToolStripMenuItem
		tsCut.Text = DLCCut
		contextMenu.Items.Add(tsCut)

		Dim tsCopy As New ToolStripMenuItem
		tsCopy.Text = DLCPunktKopieren
		contextMenu.Items.Add(tsCopy)

		tsPaste = New ToolStripMenuItem
		tsPaste.Text = DLCPaste
		' Paste and replace start enabled only when the parent already holds copied points;
		' CopyPointsSet keeps this state current afterwards.
		If mMDIParent._CopyPointsF.Count > 0 Then tsPaste.Enabled = True Else tsPaste.Enabled = False
		contextMenu.Items.Add(tsPaste)

		tsReplacePoint = New ToolStripMenuItem
		tsReplacePoint.Text = DLCPunktErsetzen
		If mMDIParent._CopyPointsF.Count > 0 Then tsReplacePoint.Enabled = True Else tsReplacePoint.Enabled = False
		contextMenu.Items.Add(tsReplacePoint)

		Dim tsLoeschen As New ToolStripMenuItem
		tsLoeschen.Text = DLCDelete
		contextMenu.Items.Add(tsLoeschen)

		Dim tsSelectall As New ToolStripMenuItem
		tsSelectall.Text = DLCSelectAll
		tsSelectall.ShortcutKeys = Keys.Control Or Keys.A
		tsSelectall.ShowShortcutKeys = True
		contextMenu.Items.Add(tsSelectall)

		Dim tsChgPos As New ToolStripMenuItem
		tsChgPos.Text = DLCFrameToolv
		contextMenu.Items.Add(tsChgPos)

		Dim tsMirror As New ToolStripMenuItem
		tsMirror.Text = DLCMirror
		contextMenu.Items.Add(tsMirror)

		Dim tsDif As New ToolStripMenuItem
		tsDif.Text = "Distance..."
		contextMenu.Items.Add(tsDif)

		Dim tsKalib As New ToolStripMenuItem
		tsKalib.Text = DLCKalibrieren
		contextMenu.Items.Add(tsKalib)

		Me.ContextMenuStrip = contextMenu

		AddHandler tsDatenAendern.Click, Sub()
											 DatenAendern()
										 End Sub

		AddHandler tsCut.Click, AddressOf tsCut_Click
		AddHandler tsCopy.Click, AddressOf tsCopy_Click
		AddHandler tsPaste.Click, AddressOf tsPaste_Click
		AddHandler tsReplacePoint.Click, AddressOf tsReplacePoint_Click
		AddHandler tsLoeschen.Click, AddressOf tsLoeschen_Click
		AddHandler tsSelectall.Click, AddressOf tsSelectall_Click
		AddHandler tsChgPos.Click, AddressOf tsChgPos_Click
		AddHandler tsMirror.Click, AddressOf tsMirror_Click
		AddHandler tsDif.Click, AddressOf tsDif_Click

		' Subscribes to the parent's event so the paste and replace items follow later changes of
		' the copied-point list.
		AddHandler mMDIParent.CopyPointsFSet, AddressOf CopyPointsSet

		AddHandler tsKalib.Click, AddressOf tsKalib_Click

		updateView()

	End Sub


	''' <summary>
	''' Rebuilds all rows from the program unit; row order follows mSrcUnits with Nothing entries
	''' skipped, and each row's cells come from the PDat that getPDat builds for that unit.
	''' </summary>
	Public Overrides Sub updateView()

		Me.Items.Clear()
		For Each srcUnit As SrcUnitF In mFolgeTextBox.mProgUnit.mPosSrcUnit.mSrcUnits
			If srcUnit Is Nothing Then Continue For
			Dim pdat As PDat = mFolgeTextBox.mProgUnit.getPDat(srcUnit)
			Dim anItem As ListViewItem = New ListViewItem()

			' The row label is the unit's start line cut before the first "{", e.g. "P5{X 1}"
			' gives "P5"; when "{" is absent or is the first character, the whole line is used.
			Dim idx As Integer = srcUnit.mStartLine.IndexOf("{")
			If idx > 0 Then
				anItem.Text = srcUnit.mStartLine.Substring(0, idx)
			Else
				anItem.Text = srcUnit.mStartLine
			End If


			anItem.SubItems.Add(pdat.UF)
			anItem.SubItems.Add(pdat.UT)
			anItem.SubItems.Add(pdat.Config)
			anItem.SubItems.Add(pdat.XJ1)
			anItem.SubItems.Add(pdat.YJ2)
			anItem.SubItems.Add(pdat.ZJ3)
			anItem.SubItems.Add(pdat.WJ4)
			anItem.SubItems.Add(pdat.PJ5)
			anItem.SubItems.Add(pdat.RJ6)
			anItem.SubItems.Add(pdat.Gp1E1)
			anItem.SubItems.Add(pdat.Gp1E2)
			anItem.SubItems.Add(pdat.Gp1E3)
			anItem.SubItems.Add(pdat.UF2)
			anItem.SubItems.Add(pdat.UT2)
			anItem.SubItems.Add(pdat.Gp2J)
			anItem.SubItems.Add(pdat.UF3)
			anItem.SubItems.Add(pdat.UT3)
			anItem.SubItems.Add(pdat.Gp3J)
			anItem.SubItems.Add(pdat.UF4)
			anItem.SubItems.Add(pdat.UT4)
			anItem.SubItems.Add(pdat.Gp4J)
			anItem.SubItems.Add(pdat.UF5)
			anItem.SubItems.Add(pdat.UT5)
			anItem.SubItems.Add(pdat.Gp5J)
			Me.Items.Add(anItem)


		Next
	End Sub

	''' <summary>
	''' Returns the first run of decimal digits in the text as a number, e.g. "P[12]" gives 12 and
	''' "A7B34" gives 7; text without any digit yields Val("") and so 0.
	''' </summary>
	Private Function getPNo(aText As String) As Integer

		Dim numbers As String = "0123456789"
		Dim digits As String = ""
		Dim idx As Integer = 0
		' The first loop only advances idx to the first digit; the second loop continues from that
		' same idx and stops at the first non-digit.
		For idx = 0 To aText.Length - 1
			If numbers.Contains(aText.Chars(idx)) Then Exit For
		Next
		For idx = idx To aText.Length - 1
			If numbers.Contains(aText.Chars(idx)) Then
				digits += aText.Chars(idx)
			Else
				Exit For
			End If
		Next
		Dim x As Double = Val(digits)
		Return CInt(x)
	End Function

	''' <summary>
	''' Joins every digit of itemText into one string and replaces its occurrences with pNo; for a
	''' label whose digits form one run, such as "P[12]" with pNo "15", the result is "P[15]".
	''' </summary>
	Private Function setPNo(ByVal itemText As String, pNo As String) As String

		Dim strPno As String = ""

		Dim numbers As String = "0123456789"

		For idx As Integer = 0 To itemText.Length - 1
			If numbers.Contains(itemText.Chars(idx)) Then
				strPno += itemText.Chars(idx)
			End If
		Next

		Return itemText.Replace(strPno, pNo)

	End Function


	''' <summary>
	''' Opens the mirror dialog prefilled with the point numbers of the first and last rows, then
	''' applies one of three operations to the row texts: a hand-axis flip over a point range, or a
	''' mirror about Y or X with or without the hand-axis flip.
	''' </summary>
	Private Sub tsMirror_Click(sender As Object, e As EventArgs)

		If Items.Count > 0 Then
			Dim pnoVon As String = ""
			Dim pnoBis As String = ""

			Dim anItem As ListViewItem = Items(0)
			' getPNo returns an Integer that is converted implicitly into the String variables.
			pnoVon = getPNo(anItem.Text)
			anItem = Items(Items.Count - 1)
			pnoBis = getPNo(anItem.Text)

			Dim dlg = New MirrorDlg(pnoVon, pnoBis)
			If dlg.ShowDialog() = DialogResult.OK Then
				' Undo is saved and the dirty flag set as soon as the dialog is confirmed, before
				' the chosen branch runs, so both happen even if neither program option is
				' checked.
				mFolgeTextBox.SaveUndo()
				mFolgeTextBox.setDirtyFlag()
				If dlg.CbHandAxOri.Checked Then
					HandAxOri(CInt(dlg.TbVon.Text), CInt(dlg.TbBis.Text))
				Else
					If dlg.CbProgMitHandAxOri.Checked Then
						If dlg.Rby.Checked Then
							MirrorMitHandAxOriY()
						Else
							MirrorMitHandAxOriX()
						End If
					ElseIf dlg.CbProgOhneHandAxOri.Checked Then
						If dlg.Rby.Checked Then
							MirrorOhneHandAxOriY()
						Else
							MirrorOhneHandAxOriX()
						End If
					End If
				End If
				' The mirror methods only change the list texts; updateAll copies every row back
				' into the program unit.
				updateAll()
			End If
		End If
	End Sub

	''' <summary>
	''' Mirrors a row about Y: for rows with a CONFIG value the Y, W and R cells change sign, each
	''' keeping its label prefix; rows without CONFIG go to mirrorOhneConfigY.
	''' </summary>
	Private Sub mirrorY(ByRef aItem As ListViewItem)
		Dim configName As String = ""
		Dim str As String = ""
		Dim val As Double = 0
		If (aItem.SubItems(3).Text <> "") Then
			' getValue returns the numeric part after "=" or "[" and sets configName to the prefix
			' up to that sign, so the cell is rebuilt as prefix plus toggled sign, e.g. "Y=12.5"
			' becomes "Y=-12.5" and "Y=-12.5" becomes "Y=12.5".
			str = getValue(aItem.SubItems(5).Text, configName)
			If (str.StartsWith("-")) Then
				aItem.SubItems(5).Text = configName & str.Substring(1)
			Else
				aItem.SubItems(5).Text = configName & "-" & str
			End If
			configName = ""
			str = getValue(aItem.SubItems(7).Text, configName)
			If (str.StartsWith("-")) Then
				aItem.SubItems(7).Text = configName & str.Substring(1)
			Else
				aItem.SubItems(7).Text = configName & "-" & str
			End If
			configName = ""
			str = getValue(aItem.SubItems(9).Text, configName)
			If (str.StartsWith("-")) Then
				aItem.SubItems(9).Text = configName & str.Substring(1)
			Else
				aItem.SubItems(9).Text = configName & "-" & str
			End If

		Else
			mirrorOhneConfigY(aItem)
		End If

	End Sub


	''' <summary>
	''' Mirrors a row about X: with CONFIG, X and W change sign and R becomes 180 minus R with its
	''' sign kept, e.g. 30 gives 150 and -30 gives -180 - (-30) = -150; rows without CONFIG go to
	''' mirrorOhneConfigX.
	''' </summary>
	Private Sub mirrorX(ByRef aItem As ListViewItem)
		Dim configName As String = ""
		Dim str As String = ""
		Dim val As Double = 0
		Dim newVal As Double = 0

		If (aItem.SubItems(3).Text <> "") Then
			str = getValue(aItem.SubItems(4).Text, configName)
			If (str.StartsWith("-")) Then
				aItem.SubItems(4).Text = configName & str.Substring(1)
			Else
				aItem.SubItems(4).Text = configName & "-" & str
			End If
			str = getValue(aItem.SubItems(7).Text, configName)
			If (str.StartsWith("-")) Then
				aItem.SubItems(7).Text = configName & str.Substring(1)
			Else
				aItem.SubItems(7).Text = configName & "-" & str
			End If
			str = getValue(aItem.SubItems(9).Text, configName)
			val = parseDouble(str)
			newVal = 0
			If (str.StartsWith("-")) Then
				newVal = -180 - val
			Else
				newVal = 180 - val
			End If
			' Formats to three decimals and turns a culture decimal comma into a dot, so the cell
			' keeps the dot-separated form under any current culture.
			str = String.Format("{0:0.000}", newVal)
			str = str.Replace(",", ".")
			aItem.SubItems(9).Text = configName & str
		Else
			mirrorOhneConfigX(aItem)
		End If

	End Sub

	''' <summary>
	''' Flips the hand-axis configuration for rows whose point number lies in von..bis inclusive: a
	''' CONFIG starting with N becomes F and vice versa, and any other CONFIG, including an empty
	''' one, is handled by changing the angles in handAxOhneConfig instead.
	''' </summary>
	Private Sub HandAxOri(von As Integer, bis As Integer)

		Dim strPNo As String
		Dim intPNo As Integer
		Dim anItem As ListViewItem
		Dim idx As Integer = 0
		For idx = 0 To Items.Count - 1
			anItem = Items(idx)
			intPNo = getPNo(anItem.Text)
			If intPNo >= von And intPNo <= bis Then
				Dim confName As String = ""
				Dim newConfName As String = ""
				confName = anItem.SubItems(3).Text
				If (confName.StartsWith("N")) Then
					newConfName = "F" & confName.Substring(1)
					anItem.SubItems(3).Text = newConfName
				ElseIf (confName.StartsWith("F")) Then
					newConfName = "N" & confName.Substring(1)
					anItem.SubItems(3).Text = newConfName
				Else
					handAxOhneConfig(anItem)
				End If
			End If
		Next
	End Sub


	''' <summary>
	''' Changes the angles for a hand-axis flip without using CONFIG: P (cell 8) changes sign, and W
	''' and R (cells 7 and 9) shift by 180 toward the other sign, e.g. 30 gives -150 and -30 gives
	''' 150.
	''' </summary>
	Private Sub handAxOhneConfig(ByRef aItem As ListViewItem)
		Dim configName As String = ""
		Dim str As String = ""
		Dim val As Double = 0
		Dim newVal As Double = 0

		str = getValue(aItem.SubItems(8).Text, configName)
		If (str.StartsWith("-")) Then
			aItem.SubItems(8).Text = configName & str.Substring(1)
		Else
			aItem.SubItems(8).Text = configName & "-" & str
		End If

		str = getValue(aItem.SubItems(7).Text, configName)
		val = parseDouble(str)
		newVal = 0
		If (str.StartsWith("-")) Then
			newVal = val + 180
		Else
			newVal = val - 180
		End If
		str = String.Format("{0:0.000}", newVal)
		str = str.Replace(",", ".")
		aItem.SubItems(7).Text = configName & str


		str = getValue(aItem.SubItems(9).Text, configName)
		val = parseDouble(str)
		newVal = 0
		If (str.StartsWith("-")) Then
			newVal = val + 180
		Else
			newVal = val - 180
		End If
		str = String.Format("{0:0.000}", newVal)
		str = str.Replace(",", ".")
		aItem.SubItems(9).Text = configName & str

	End Sub

	''' <summary>
	''' For rows without CONFIG, a mirror about Y changes the sign of cells 4, 7 and 9 (X/J1, W/J4,
	''' R/J6).
	''' </summary>
	Private Sub mirrorOhneConfigY(ByRef aItem As ListViewItem)
		Dim configName As String = ""
		Dim str As String = ""
		Dim val As Double = 0

		str = getValue(aItem.SubItems(4).Text, configName)
		If (str.StartsWith("-")) Then
			aItem.SubItems(4).Text = configName & str.Substring(1)
		Else
			aItem.SubItems(4).Text = configName & "-" & str
		End If
		str = getValue(aItem.SubItems(7).Text, configName)
		If (str.StartsWith("-")) Then
			aItem.SubItems(7).Text = configName & str.Substring(1)
		Else
			aItem.SubItems(7).Text = configName & "-" & str
		End If
		str = getValue(aItem.SubItems(9).Text, configName)
		If (str.StartsWith("-")) Then
			aItem.SubItems(9).Text = configName & str.Substring(1)
		Else
			aItem.SubItems(9).Text = configName & "-" & str
		End If
	End Sub


	''' <summary>
	''' For rows without CONFIG, a mirror about X changes the sign of cells 7 and 9 and reflects
	''' cell 4 to 180 minus its value with the sign kept, as mirrorX does for R.
	''' </summary>
	Private Sub mirrorOhneConfigX(ByRef aItem As ListViewItem)
		Dim configName As String = ""
		Dim str As String = ""
		Dim val As Double = 0
		Dim newVal As Double = 0

		str = getValue(aItem.SubItems(7).Text, configName)
		If (str.StartsWith("-")) Then
			aItem.SubItems(7).Text = configName & str.Substring(1)
		Else
			aItem.SubItems(7).Text = configName & "-" & str
		End If
		str = getValue(aItem.SubItems(9).Text, configName)
		If (str.StartsWith("-")) Then
			aItem.SubItems(9).Text = configName & str.Substring(1)
		Else
			aItem.SubItems(9).Text = configName & "-" & str
		End If
		newVal = 0
		str = getValue(aItem.SubItems(4).Text, configName)
		val = parseDouble(str)
		If (str.StartsWith("-")) Then
			newVal = -180 - val
		Else
			newVal = 180 - val
		End If
		str = String.Format("{0:0.000}", newVal)
		str = str.Replace(",", ".")
		aItem.SubItems(4).Text = configName & str
	End Sub

	''' <summary>
	''' Mirrors every row about X and flips the hand axis: rows with N or F get the letter swapped
	''' and then mirrorX, and all other rows get the config-free mirror followed by the config-free
	''' angle flip.
	''' </summary>
	Private Sub MirrorMitHandAxOriX()
		Dim idx As Integer = 0
		For idx = 0 To Items.Count - 1
			Dim anItem As ListViewItem = Items(idx)
			Dim confName As String = ""
			Dim newConfName As String = ""
			confName = anItem.SubItems(3).Text
			If (confName.StartsWith("N")) Then
				newConfName = "F" & confName.Substring(1)
				anItem.SubItems(3).Text = newConfName
				mirrorX(anItem)
			ElseIf (confName.StartsWith("F")) Then
				newConfName = "N" & confName.Substring(1)
				anItem.SubItems(3).Text = newConfName
				mirrorX(anItem)
			Else
				' Also reached by a CONFIG that is non-empty but starts with neither N nor F.
				mirrorOhneConfigX(anItem)
				handAxOhneConfig(anItem)
			End If
		Next
	End Sub

	Private Sub MirrorMitHandAxOriY()
		Dim idx As Integer = 0
		For idx = 0 To Items.Count - 1
			Dim anItem As ListViewItem = Items(idx)
			Dim confName As String = ""
			Dim newConfName As String = ""
			confName = anItem.SubItems(3).Text
			If (confName.StartsWith("N")) Then
				newConfName = "F" & confName.Substring(1)
				anItem.SubItems(3).Text = newConfName
				mirrorY(anItem)
			ElseIf (confName.StartsWith("F")) Then
				newConfName = "N" & confName.Substring(1)
				anItem.SubItems(3).Text = newConfName
				mirrorY(anItem)
			Else
				mirrorOhneConfigY(anItem)
				handAxOhneConfig(anItem)
			End If
		Next
	End Sub


	''' <summary>
	''' Mirrors every row about X without the hand-axis flip, choosing the method by whether the
	''' CONFIG cell is empty.
	''' </summary>
	Private Sub MirrorOhneHandAxOriX()
		Dim idx As Integer = 0
		For idx = 0 To Items.Count - 1
			Dim anItem As ListViewItem = Items(idx)
			If anItem.SubItems(3).Text <> "" Then
				mirrorX(anItem)
			Else
				mirrorOhneConfigX(anItem)
			End If
		Next
	End Sub

	Private Sub MirrorOhneHandAxOriY()
		Dim idx As Integer = 0
		For idx = 0 To Items.Count - 1
			Dim anItem As ListViewItem = Items(idx)
			If anItem.SubItems(3).Text <> "" Then
				mirrorY(anItem)
			Else
				mirrorOhneConfigY(anItem)
			End If
		Next
	End Sub

	''' <summary>
	''' Shows the distance dialog for exactly two selected rows; getDistdat already reports a wrong
	''' selection count and returns Nothing in that case.
	''' </summary>
	Private Sub tsDif_Click(sender As Object, e As EventArgs)

		Dim dist As DistDat = getDistdat()

		If Not (dist Is Nothing) Then
			Dim dlg = New DistanceDlg(dist)
			dlg.ShowDialog()
		End If

	End Sub

	''' <summary>
	''' Clears the selection, then selects and scrolls to every row whose label equals p1 or p2
	''' exactly.
	''' </summary>
	Public Overrides Sub selectItem(p1 As String, p2 As String)
		Dim idx As Integer = 0
		For idx = 0 To Items.Count - 1
			Items(idx).Selected = False
		Next
		For idx = 0 To Items.Count - 1
			If p1 = Items(idx).Text Or p2 = Items(idx).Text Then
				Items(idx).Selected = True
				Me.EnsureVisible(idx)
			End If
		Next
	End Sub


	Private Sub tsSelectall_Click(sender As Object, e As EventArgs)
		selectAll()
	End Sub

	''' <summary>
	''' Edits one row through DatEditDlgF; with no rows or several rows selected it only shows a
	''' message.
	''' </summary>
	Private Sub DatenAendern()

		Dim dlg As DatEditDlgF = New DatEditDlgF()
		Dim anItem As ListViewItem = New ListViewItem()

		Dim nSelected As Integer = 0
		Dim idx As Integer = 0
		For idx = 0 To Items.Count - 1
			If (Items(idx).Selected) Then nSelected += 1
		Next
		If nSelected <> 1 Then
			MsgBox("Zum Ändern eine Koordinate auswählen")
			Exit Sub
		End If

		For idx = 0 To Items.Count - 1
			If (Items(idx).Selected) Then Exit For
		Next

		Dim pdat = getRowDat(idx)
		' The row index travels through the dialog's mPDat, so replacePdat writes the result back
		' to the same row.
		dlg.mPDat.index = idx

		dlg.TbNo.Text = pdat.no
		dlg.tbUF.Text = pdat.UF
		dlg.tbUT.Text = pdat.UT
		dlg.tbConfig.Text = pdat.Config
		dlg.tbXJ1.Text = pdat.XJ1
		dlg.tbYJ2.Text = pdat.YJ2
		dlg.tbZJ3.Text = pdat.ZJ3
		dlg.tbWJ4.Text = pdat.WJ4
		dlg.tbPJ5.Text = pdat.PJ5
		dlg.tbRJ6.Text = pdat.RJ6
		dlg.tbE1.Text = pdat.Gp1E1
		dlg.tbE2.Text = pdat.Gp1E2
		dlg.tbE3.Text = pdat.Gp1E3
		dlg.tbG2J1.Text = pdat.Gp2J
		dlg.tbG3J1.Text = pdat.Gp3J
		dlg.tbG4J1.Text = pdat.Gp4J
		dlg.tbG5J1.Text = pdat.Gp5J

		If (dlg.ShowDialog() = System.Windows.Forms.DialogResult.OK) Then

			mFolgeTextBox.SaveUndo()

			' Order matters: replacePdat changes the row texts, updateAll then reads every row
			' into the program unit, and only after that are the frame rows and numbering
			' recomputed and the text box redrawn.
			pdat = dlg.mPDat
			replacePdat(pdat)

			updateAll()
			mFolgeTextBox.mProgUnit.setFrameNumRows()
			mFolgeTextBox.mProgUnit.renumAllMain()
			mFolgeTextBox.UpdateView()
			mFolgeTextBox.setDirtyFlag()
		End If

	End Sub

	Private Sub tsChgPos_Click(sender As Object, e As EventArgs)

		ToolBaseVerschiebungF(mFolgeTextBox.mMainForm)


	End Sub

	''' <summary>
	''' Recalculates the selected Cartesian rows into another tool or base; it refuses to run while
	''' the main form's title shows the no-archive text.
	''' </summary>
	Public Sub ToolBaseVerschiebungF(ByVal aMainForm As MainFormExt)
		If aMainForm.Text = MyLocals.StrKeinArchiv Then
			MsgBox(MyLocals.MDBaseTool)
			Exit Sub
		End If
		Dim aBaseToolDlg As New BaseToolDlgAbb(aMainForm)
		If aBaseToolDlg.ShowDialog() <> DialogResult.OK Then Exit Sub
		mFolgeTextBox.SaveUndo()
		' getSelectedPos keeps only selected rows whose UT and UF cells equal the dialog's old
		' tool and base numbers; its count output is not used here.
		For Each aPDat As PDat In getSelectedPos(aBaseToolDlg.getToolNr(), aBaseToolDlg.getBaseNr(), 0)
			' Rows without an X in the first coordinate cell are left unchanged.
			If aPDat.isXyz Then
				' The angles go to recalc in R, P, W order and come back in the same order, so the
				' result array is unpacked as X, Y, Z, R, P, W.
				Dim aPos As String() = aBaseToolDlg.recalc({aPDat.XJ1, aPDat.YJ2, aPDat.ZJ3, aPDat.RJ6, aPDat.PJ5, aPDat.WJ4})
				aPDat.XJ1 = aPos(0) : aPDat.YJ2 = aPos(1) : aPDat.ZJ3 = aPos(2)
				aPDat.RJ6 = aPos(3) : aPDat.PJ5 = aPos(4) : aPDat.WJ4 = aPos(5)
				' replaceCoordData writes into the list only; updateAll afterwards stores all rows
				' in the program unit.
				replaceCoordData(aPDat)
			End If
		Next
		updateAll()
		mFolgeTextBox.UpdateView()
		mFolgeTextBox.setDirtyFlag()
	End Sub


	''' <summary>
	''' Splits a cell into prefix and number: name receives everything up to and including the first
	''' "=" or "[", and the result is the following run of digits, dots and minus signs, e.g.
	''' "X=-12.5,..." gives "X=" and "-12.5". Text with neither sign gives the whole text as name
	''' and an empty result, because the first loop leaves idx past the last character.
	''' </summary>
	Private Function getValue(ByVal text As String, Optional ByRef name As String = "") As String
		Dim numbers As String = ".-0123456789"
		name = ""
		Dim val As New StringBuilder(12)
		Dim idx As Integer = 0
		For idx = 0 To text.Length - 1
			If (("=[".Contains(text.Chars(idx)))) Then
				name &= text.Chars(idx)
				Exit For
			Else
				name &= text.Chars(idx)
			End If
		Next
		For idx = idx + 1 To text.Length - 1
			If Not (numbers.Contains(text.Chars(idx))) Then
				Exit For
			Else
				val.Append(text.Chars(idx))
			End If
		Next
		Return val.ToString
	End Function

	''' <summary>
	''' Returns the PDats of selected rows that match the given tool and frame, where "-1" accepts
	''' any value; n counts all selected rows, including those filtered out.
	''' </summary>
	Public Function getSelectedPos(ByVal oldTool As String, ByVal oldFrame As String, ByRef n As Integer) As List(Of PDat)

		Dim pdatList As New List(Of PDat)
		Dim pdat As PDat

		n = 0
		For idx As Integer = 0 To Items.Count - 1
			If (Items(idx).Selected = True) Then
				n += 1
				pdat = getRowDat(idx)
				If oldTool = "-1" OrElse pdat.UT = oldTool Then
					If oldFrame = "-1" OrElse pdat.UF = oldFrame Then
						pdatList.Add(pdat)
					End If
				End If
			End If
		Next
		Return pdatList

	End Function


	''' <summary>
	''' Keeps the text up to and including the first "=" and appends value, e.g. "X=100.0" with
	''' "5.0" gives "X=5.0"; when there is no "=" after the first character, the whole text becomes
	''' value.
	''' </summary>
	Private Sub replaceListValue(ByRef atext As String, value As String)

		Dim idx As Integer = atext.IndexOf("=")
		If idx > 0 Then
			atext = atext.Substring(0, idx + 1)
			atext = atext & value
		Else
			atext = value
		End If

	End Sub

	''' <summary>
	''' Writes a PDat into a row: plain cells are overwritten, while the coordinate and group J1
	''' cells keep their existing prefix through replaceListValue.
	''' </summary>
	Private Sub pasteCoordData(ByRef aItem As ListViewItem, aPDat As PDat)
		aItem.SubItems(3).Text = aPDat.Config
		aItem.SubItems(1).Text = aPDat.UF
		aItem.SubItems(2).Text = aPDat.UT
		replaceListValue(aItem.SubItems(4).Text, aPDat.XJ1)
		replaceListValue(aItem.SubItems(5).Text, aPDat.YJ2)
		replaceListValue(aItem.SubItems(6).Text, aPDat.ZJ3)
		replaceListValue(aItem.SubItems(7).Text, aPDat.WJ4)
		replaceListValue(aItem.SubItems(8).Text, aPDat.PJ5)
		replaceListValue(aItem.SubItems(9).Text, aPDat.RJ6)
		aItem.SubItems(10).Text = aPDat.Gp1E1
		aItem.SubItems(11).Text = aPDat.Gp1E2
		aItem.SubItems(12).Text = aPDat.Gp1E3

		aItem.SubItems(13).Text = aPDat.UF2
		aItem.SubItems(14).Text = aPDat.UT2
		replaceListValue(aItem.SubItems(15).Text, aPDat.Gp2J)

		aItem.SubItems(16).Text = aPDat.UF3
		aItem.SubItems(17).Text = aPDat.UT3
		replaceListValue(aItem.SubItems(18).Text, aPDat.Gp3J)

		aItem.SubItems(19).Text = aPDat.UF4
		aItem.SubItems(20).Text = aPDat.UT4
		replaceListValue(aItem.SubItems(21).Text, aPDat.Gp4J)

		aItem.SubItems(22).Text = aPDat.UF5
		aItem.SubItems(23).Text = aPDat.UT5
		replaceListValue(aItem.SubItems(24).Text, aPDat.Gp5J)

	End Sub

	''' <summary>
	''' Finds the first row whose point number, as getPNo reads it, equals pno as a string, e.g.
	''' "12" matches "P[12]"; returns Nothing when no row matches.
	''' </summary>
	Private Function getListItem(pno As String) As ListViewItem
		Dim anItem As ListViewItem = Nothing
		Dim idx As Integer = 0
		For idx = 0 To Items.Count - 1
			anItem = Items(idx)
			If (CStr(getPNo(anItem.Text)) = pno) Then
				Return anItem
			End If
		Next
		Return Nothing
	End Function


	''' <summary>
	''' Writes a PDat's coordinates back into the row at aPDat.index. On cells 4 to 8 the handOn
	''' flag decides the leading "R": it is added where a cell starts with neither "J" nor "R" when
	''' handOn is set, and stripped when it is not, matching getRowDat, which sets handOn from that
	''' letter on cell 4.
	''' </summary>
	Public Sub replaceCoordData(aPDat As PDat)
		Dim anItem As ListViewItem = Items(aPDat.index)
		Dim str As String = ""
		If TypeOf (anItem) Is ListViewItem Then
			If (aPDat.handOn) Then
				str = anItem.SubItems(4).Text
				If (Not str.StartsWith("J") AndAlso Not str.StartsWith("R")) Then
					str = "R" & str
					anItem.SubItems(4).Text = str
				End If
				str = anItem.SubItems(4).Text
				If (Not str.StartsWith("J") AndAlso Not str.StartsWith("R")) Then
					str = "R" & str
					anItem.SubItems(4).Text = str
				End If
				str = anItem.SubItems(5).Text
				If (Not str.StartsWith("J") AndAlso Not str.StartsWith("R")) Then
					str = "R" & str
					anItem.SubItems(5).Text = str
				End If
				str = anItem.SubItems(6).Text
				If (Not str.StartsWith("J") AndAlso Not str.StartsWith("R")) Then
					str = "R" & str
					anItem.SubItems(6).Text = str
				End If
				str = anItem.SubItems(7).Text
				If (Not str.StartsWith("J") AndAlso Not str.StartsWith("R")) Then
					str = "R" & str
					anItem.SubItems(7).Text = str
				End If
				str = anItem.SubItems(8).Text
				If (Not str.StartsWith("J") AndAlso Not str.StartsWith("R")) Then
					str = "R" & str
					anItem.SubItems(8).Text = str
				End If
				str = anItem.SubItems(9).Text
				If (Not str.StartsWith("J") AndAlso Not str.StartsWith("RR")) Then
					str = "R" & str
					anItem.SubItems(9).Text = str
				End If
			Else
				str = anItem.SubItems(4).Text
				If (str.StartsWith("R")) Then
					anItem.SubItems(4).Text = str.Substring(1)
				End If
				str = anItem.SubItems(5).Text
				If (str.StartsWith("R")) Then
					anItem.SubItems(5).Text = str.Substring(1)
				End If
				str = anItem.SubItems(6).Text
				If (str.StartsWith("R")) Then
					anItem.SubItems(6).Text = str.Substring(1)
				End If
				str = anItem.SubItems(7).Text
				If (str.StartsWith("R")) Then
					anItem.SubItems(7).Text = str.Substring(1)
				End If
				str = anItem.SubItems(8).Text
				If (str.StartsWith("R")) Then
					anItem.SubItems(8).Text = str.Substring(1)
				End If
				str = anItem.SubItems(9).Text
				If (str.StartsWith("RR")) Then
					anItem.SubItems(9).Text = str.Substring(1)
				End If
			End If
			' Only the numbers after each cell's "=" are replaced, so the labels taken from the
			' program text stay as they were.
			replaceListValue(anItem.SubItems(4).Text, aPDat.XJ1)
			replaceListValue(anItem.SubItems(5).Text, aPDat.YJ2)
			replaceListValue(anItem.SubItems(6).Text, aPDat.ZJ3)
			replaceListValue(anItem.SubItems(7).Text, aPDat.WJ4)
			replaceListValue(anItem.SubItems(8).Text, aPDat.PJ5)
			replaceListValue(anItem.SubItems(9).Text, aPDat.RJ6)
			anItem.SubItems(3).Text = aPDat.Config
			anItem.SubItems(10).Text = aPDat.Gp1E1
			anItem.SubItems(11).Text = aPDat.Gp1E2
			anItem.SubItems(12).Text = aPDat.Gp1E3
			anItem.SubItems(15).Text = aPDat.Gp2J.Trim()
			anItem.SubItems(18).Text = aPDat.Gp3J.Trim()
			anItem.SubItems(21).Text = aPDat.Gp4J.Trim()
			anItem.SubItems(24).Text = aPDat.Gp5J.Trim()

			' UT and UF cells are updated only when the PDat has a value, and the group cells 14,
			' 17, 20 and 13, 16, 19 only when they already hold text, so empty group columns stay
			' empty.
			If (aPDat.UT <> "") Then
				replaceListValue(anItem.SubItems(2).Text, aPDat.UT)
				If (anItem.SubItems(14).Text <> "") Then
					replaceListValue(anItem.SubItems(14).Text, aPDat.UT2)
				End If
				If (anItem.SubItems(17).Text <> "") Then
					replaceListValue(anItem.SubItems(17).Text, aPDat.UT3)
				End If
				If (anItem.SubItems(20).Text <> "") Then
					replaceListValue(anItem.SubItems(20).Text, aPDat.UT4)
				End If
			End If
			If (aPDat.UF <> "") Then
				replaceListValue(anItem.SubItems(1).Text, aPDat.UF)
				If (anItem.SubItems(13).Text <> "") Then
					replaceListValue(anItem.SubItems(13).Text, aPDat.UF2)
				End If
				If (anItem.SubItems(16).Text <> "") Then
					replaceListValue(anItem.SubItems(16).Text, aPDat.UF3)
				End If
				If (anItem.SubItems(19).Text <> "") Then
					replaceListValue(anItem.SubItems(19).Text, aPDat.UF4)
				End If
			End If
		End If

	End Sub


	''' <summary>
	''' Works like replaceCoordData and also renumbers the row label to aPDat.no through setPNo; it
	''' receives the edit dialog's result.
	''' </summary>
	Public Sub replacePdat(aPDat As PDat)
		Dim anItem As ListViewItem = Items(aPDat.index)
		Dim str As String = ""

		If TypeOf (anItem) Is ListViewItem Then
			anItem.Text = setPNo(anItem.Text, aPDat.no)

			If (aPDat.handOn) Then
				str = anItem.SubItems(4).Text
				If (Not str.StartsWith("J") AndAlso Not str.StartsWith("R")) Then
					str = "R" & str
					anItem.SubItems(4).Text = str
				End If
				str = anItem.SubItems(4).Text
				If (Not str.StartsWith("J") AndAlso Not str.StartsWith("R")) Then
					str = "R" & str
					anItem.SubItems(4).Text = str
				End If
				str = anItem.SubItems(5).Text
				If (Not str.StartsWith("J") AndAlso Not str.StartsWith("R")) Then
					str = "R" & str
					anItem.SubItems(5).Text = str
				End If
				str = anItem.SubItems(6).Text
				If (Not str.StartsWith("J") AndAlso Not str.StartsWith("R")) Then
					str = "R" & str
					anItem.SubItems(6).Text = str
				End If
				str = anItem.SubItems(7).Text
				If (Not str.StartsWith("J") AndAlso Not str.StartsWith("R")) Then
					str = "R" & str
					anItem.SubItems(7).Text = str
				End If
				str = anItem.SubItems(8).Text
				If (Not str.StartsWith("J") AndAlso Not str.StartsWith("R")) Then
					str = "R" & str
					anItem.SubItems(8).Text = str
				End If
				str = anItem.SubItems(9).Text
				If (Not str.StartsWith("J") AndAlso Not str.StartsWith("RR")) Then
					str = "R" & str
					anItem.SubItems(9).Text = str
				End If
			Else
				str = anItem.SubItems(4).Text
				If (str.StartsWith("R")) Then
					anItem.SubItems(4).Text = str.Substring(1)
				End If
				str = anItem.SubItems(5).Text
				If (str.StartsWith("R")) Then
					anItem.SubItems(5).Text = str.Substring(1)
				End If
				str = anItem.SubItems(6).Text
				If (str.StartsWith("R")) Then
					anItem.SubItems(6).Text = str.Substring(1)
				End If
				str = anItem.SubItems(7).Text
				If (str.StartsWith("R")) Then
					anItem.SubItems(7).Text = str.Substring(1)
				End If
				str = anItem.SubItems(8).Text
				If (str.StartsWith("R")) Then
					anItem.SubItems(8).Text = str.Substring(1)
				End If
				str = anItem.SubItems(9).Text
				If (str.StartsWith("RR")) Then
					anItem.SubItems(9).Text = str.Substring(1)
				End If
			End If
			replaceListValue(anItem.SubItems(4).Text, aPDat.XJ1)
			replaceListValue(anItem.SubItems(5).Text, aPDat.YJ2)
			replaceListValue(anItem.SubItems(6).Text, aPDat.ZJ3)
			replaceListValue(anItem.SubItems(7).Text, aPDat.WJ4)
			replaceListValue(anItem.SubItems(8).Text, aPDat.PJ5)
			replaceListValue(anItem.SubItems(9).Text, aPDat.RJ6)
			anItem.SubItems(3).Text = aPDat.Config
			anItem.SubItems(10).Text = aPDat.Gp1E1
			anItem.SubItems(11).Text = aPDat.Gp1E2
			anItem.SubItems(12).Text = aPDat.Gp1E3
			anItem.SubItems(15).Text = aPDat.Gp2J.Trim()
			anItem.SubItems(18).Text = aPDat.Gp3J.Trim()
			anItem.SubItems(21).Text = aPDat.Gp4J.Trim()
			anItem.SubItems(24).Text = aPDat.Gp5J.Trim()

			If (aPDat.UT <> "") Then
				replaceListValue(anItem.SubItems(2).Text, aPDat.UT)
				If (anItem.SubItems(14).Text <> "") Then
					replaceListValue(anItem.SubItems(14).Text, aPDat.UT2)
				End If
				If (anItem.SubItems(17).Text <> "") Then
					replaceListValue(anItem.SubItems(17).Text, aPDat.UT3)
				End If
				If (anItem.SubItems(20).Text <> "") Then
					replaceListValue(anItem.SubItems(20).Text, aPDat.UT4)
				End If
			End If
			If (aPDat.UF <> "") Then
				replaceListValue(anItem.SubItems(1).Text, aPDat.UF)
				If (anItem.SubItems(13).Text <> "") Then
					replaceListValue(anItem.SubItems(13).Text, aPDat.UF2)
				End If
				If (anItem.SubItems(16).Text <> "") Then
					replaceListValue(anItem.SubItems(16).Text, aPDat.UF3)
				End If
				If (anItem.SubItems(19).Text <> "") Then
					replaceListValue(anItem.SubItems(19).Text, aPDat.UF4)
				End If
			End If
		End If
	End Sub

	''' <summary>
	''' Reads row n into a new PDat: coordinate cells are reduced to their numbers by getValue, and
	''' the other cells are copied as raw text. isXyz is set when cell 4 contains an X in either
	''' case, and handOn when cell 4 starts with "R".
	''' </summary>
	Private Function getRowDat(ByVal n As Integer) As PDat
		Dim aPDat As PDat = New PDat

		Try


			Dim anItem As ListViewItem = Items(n)
			aPDat.index = n
			' The point number is the numeric run after the label's first "[" or "="; a label with
			' neither sign gives an empty number.
			aPDat.no = getValue(anItem.Text)
			aPDat.UF = anItem.SubItems(1).Text
			aPDat.UT = anItem.SubItems(2).Text
			aPDat.Config = anItem.SubItems(3).Text
			If (anItem.SubItems(4).Text.ToUpper.Contains("X")) Then
				aPDat.isXyz = True
			Else
				aPDat.isXyz = False
			End If
			If (anItem.SubItems(4).Text.StartsWith("R")) Then
				aPDat.handOn = True
			Else
				aPDat.handOn = False
			End If
			aPDat.XJ1 = getValue(anItem.SubItems(4).Text)
			aPDat.YJ2 = getValue(anItem.SubItems(5).Text)
			aPDat.ZJ3 = getValue(anItem.SubItems(6).Text)
			aPDat.WJ4 = getValue(anItem.SubItems(7).Text)
			aPDat.PJ5 = getValue(anItem.SubItems(8).Text)
			aPDat.RJ6 = getValue(anItem.SubItems(9).Text)
			aPDat.Gp1E1 = anItem.SubItems(10).Text
			aPDat.Gp1E2 = anItem.SubItems(11).Text
			aPDat.Gp1E3 = anItem.SubItems(12).Text
			aPDat.UF2 = anItem.SubItems(13).Text
			aPDat.UT2 = anItem.SubItems(14).Text
			aPDat.Gp2J = anItem.SubItems(15).Text
			aPDat.UF3 = anItem.SubItems(16).Text
			aPDat.UT3 = anItem.SubItems(17).Text
			aPDat.Gp3J = anItem.SubItems(18).Text
			aPDat.UF4 = anItem.SubItems(19).Text
			aPDat.UT4 = anItem.SubItems(20).Text
			aPDat.Gp4J = anItem.SubItems(21).Text
			aPDat.UF5 = anItem.SubItems(22).Text
			aPDat.UT5 = anItem.SubItems(23).Text
			aPDat.Gp5J = anItem.SubItems(24).Text


		Catch ex As Exception
			' Any failure, such as a row with fewer cells, is shown in a message, and the partly
			' filled PDat is still returned.
			MsgBox(ex.Message)
		End Try
		Return aPDat
	End Function


	''' <summary>
	''' Collects the label and the X, Y and Z numbers of the first two selected rows; the third loop
	''' only checks whether a third row is selected, so any count other than two, e.g. three, gives
	''' a message and Nothing.
	''' </summary>
	Private Function getDistdat() As DistDat

		Dim rDist As DistDat = New DistDat()
		Dim idx As Integer = 0
		Dim nSelected As Integer = 0
		Dim anItem As ListViewItem

		For idx = 0 To Items.Count - 1
			anItem = Items(idx)
			If anItem.Selected Then
				rDist.p1 = anItem.Text
				rDist.x1 = getValue(anItem.SubItems(4).Text)
				rDist.y1 = getValue(anItem.SubItems(5).Text)
				rDist.z1 = getValue(anItem.SubItems(6).Text)
				nSelected += 1
				Exit For
			End If
		Next
		' If the first loop found no selected row, idx is already Items.Count, and neither this
		' loop nor the next one runs.
		For idx = idx + 1 To Items.Count - 1
			anItem = Items(idx)
			If anItem.Selected Then
				rDist.p2 = anItem.Text
				rDist.x2 = getValue(anItem.SubItems(4).Text)
				rDist.y2 = getValue(anItem.SubItems(5).Text)
				rDist.z2 = getValue(anItem.SubItems(6).Text)
				nSelected += 1
				Exit For
			End If
		Next
		For idx = idx + 1 To Items.Count - 1
			anItem = Items(idx)
			If anItem.Selected Then
				nSelected += 1
				Exit For
			End If
		Next
		If nSelected <> 2 Then
			MsgBox(DLCSel2Points)
			Return Nothing
		End If
		Return rDist
	End Function


	''' <summary>
	''' Reads the group-3 UF and UT numbers out of a line into UF3 and UT3, appending to whatever
	''' they already hold; a missing "UF" or "UT" throws.
	''' </summary>
	Private Sub parseGb3Conf(ByRef aPdat As PDat, aLine As String)

		' "F" counts as a digit here, so the UF search starts three characters after "UF" to skip
		' its own F, e.g. "UF 2,UT 5" gives UF3 "2" and UT3 "5"; "UT" contains no such character
		' and is searched from its start.
		Dim numbers As String = "0123456789" & "F"
		Dim idx As Integer = 0
		Dim nidx As Integer = 0
		idx = aLine.IndexOf("UF")
		If idx = -1 Then Throw New Exception("UF not found")
		For idx = idx + 3 To aLine.Length - 1
			If numbers.Contains(aLine.Chars(idx)) Then Exit For
		Next
		For idx = idx To aLine.Length - 1
			If (numbers.Contains(aLine.Chars(idx))) Then
				aPdat.UF3 &= aLine.Chars(idx)
			Else
				Exit For
			End If
		Next
		idx = aLine.IndexOf("UT")
		If idx = -1 Then Throw New Exception("UT not found")
		For idx = idx To aLine.Length - 1
			If (numbers.Contains(aLine.Chars(idx))) Then Exit For
		Next
		For idx = idx To aLine.Length - 1
			If (numbers.Contains(aLine.Chars(idx))) Then
				aPdat.UT3 &= aLine.Chars(idx)
			Else
				Exit For
			End If
		Next
	End Sub

	''' <summary>
	''' Stores every row back into the program unit by its row index; the mirror, edit and
	''' recalculation paths rely on this after they change the list texts.
	''' </summary>
	Public Overrides Sub updateAll()
		Dim idx As Integer = 0
		For idx = 0 To Items.Count - 1
			Dim pdat As PDat = getRowDat(idx)
			mFolgeTextBox.mProgUnit.setPDat(idx, pdat)
		Next
	End Sub


	''' <summary>
	''' Returns each distinct pair of UF and UT cell texts once, in order of first appearance.
	''' </summary>
	Public Function getAllUFUT() As List(Of UfUt)

		Dim rList As New List(Of UfUt)

		For idx As Integer = 0 To Items.Count - 1
			Dim anItem As ListViewItem = Items(idx)
			Dim ufut As New UfUt(anItem.SubItems(1).Text, anItem.SubItems(2).Text)
			Dim vorhanden As Boolean = False
			For Each vufut In rList
				If ufut.Uf = vufut.Uf And ufut.Ut = vufut.Ut Then
					vorhanden = True
				End If
			Next
			If Not vorhanden Then rList.Add(ufut)
		Next

		Return rList

	End Function

	''' <summary>
	''' Handler for the parent's CopyPointsFSet event; applies the same rule as the constructor.
	''' </summary>
	Private Sub CopyPointsSet()

		If mMDIParent._CopyPointsF.Count > 0 Then
			tsPaste.Enabled = True
			tsReplacePoint.Enabled = True
		Else
			tsPaste.Enabled = False
			tsReplacePoint.Enabled = False
		End If

	End Sub

	''' <summary>
	''' After confirmation, deletes the selected points from the program unit by point number; the
	''' list is not changed inside the loop, so the indexes stay valid until updateView rebuilds it.
	''' </summary>
	Private Sub loeschen()
		If MsgBox(DLCAusgLoeschen, MsgBoxStyle.OkCancel) = MsgBoxResult.Ok Then
			mFolgeTextBox.SaveUndo()
			mFolgeTextBox.setDirtyFlag()
			Dim idx As Integer = 0
			For idx = 0 To Items.Count - 1
				Dim anItem As ListViewItem = Items(idx)
				If anItem.Selected Then
					Dim pno As String = getValue(anItem.Text)
					mFolgeTextBox.mProgUnit.deletePointUnit(pno)
				End If
			Next
			updateView()
		End If

	End Sub


	Private Sub tsLoeschen_Click(sender As Object, e As EventArgs)
		loeschen()
	End Sub

	''' <summary>
	''' Clears both of the parent's copy lists, moves the selected point units out of the program
	''' unit into a new list, and hands that list to MDIParent1.mCopyPointsF before rebuilding the
	''' rows.
	''' </summary>
	Private Sub cut()
		mFolgeTextBox.SaveUndo()
		mFolgeTextBox.setDirtyFlag()
		mMDIParent.mCopyMovsF.Clear()
		mMDIParent._CopyPointsF.Clear()
		Dim pointList As New List(Of SrcUnitBase)

		For idx As Integer = 0 To Items.Count - 1
			Dim anItem As ListViewItem = Items(idx)
			If anItem.Selected Then
				Dim pno As String = getValue(anItem.Text)
				Dim srcunit As SrcUnitF = mFolgeTextBox.mProgUnit.cutPointUnit(pno)
				pointList.Add(srcunit)
			End If
		Next
		MDIParent1.mCopyPointsF = pointList
		updateView()

	End Sub

	Private Sub tsCut_Click(sender As Object, e As EventArgs)
		cut()
	End Sub


	''' <summary>
	''' Copies the selected points: the program unit's copies go to the parent's copy list, and the
	''' six coordinate numbers of each row go to the clipboard as one tab-separated line.
	''' </summary>
	Private Sub copy()
		mMDIParent.mCopyMovsF.Clear()
		mMDIParent._CopyPointsF.Clear()
		Dim rText As String = ""

		' Declared As Object, so Selected, Text and SubItems are resolved by late binding.
		Dim anItem As Object
		Dim pointList As New List(Of SrcUnitBase)
		For idx As Integer = 0 To Items.Count - 1
			anItem = Items(idx)
			If anItem.Selected Then

				Dim pno As String = getValue(anItem.Text)
				Dim srcunit As SrcUnitF = mFolgeTextBox.mProgUnit.copyPointUnit(pno)
				pointList.Add(srcunit)

				rText = rText & getValue(anItem.SubItems(col.xj1).Text) & vbTab
				rText = rText & getValue(anItem.SubItems(col.yj2).Text) & vbTab
				rText = rText & getValue(anItem.SubItems(col.zj3).Text) & vbTab
				rText = rText & getValue(anItem.SubItems(col.wj4).Text) & vbTab
				rText = rText & getValue(anItem.SubItems(col.pj5).Text) & vbTab
				rText = rText & getValue(anItem.SubItems(col.rj6).Text) & vbCrLf
			End If
		Next
		' Each selected row adds at least tabs, so rText is empty only when nothing was selected;
		' the parent's lists were cleared in either case.
		If rText <> "" Then
			MDIParent1.mCopyPointsF = pointList
			' With the ExportKomma setting every dot becomes a comma, turning "12.5" into "12,5"
			' in the clipboard text.
			If mMDIParent.mSettings.ExportKomma Then rText = rText.Replace(".", ",")
			Windows.Forms.Clipboard.SetText(rText)
		End If


	End Sub

	Private Sub tsCopy_Click(sender As Object, e As EventArgs)
		copy()
	End Sub

	''' <summary>
	''' Pastes the copied point units after saving undo: into an empty list at point "1", otherwise
	''' at the point number of the single selected row; any other selection count shows a message.
	''' </summary>
	Private Sub Paste()

		mFolgeTextBox.SaveUndo()
		mFolgeTextBox.setDirtyFlag()
		Dim idx As Integer = 0
		Dim nSelected As Integer = 0
		Dim anItem As ListViewItem

		For idx = 0 To Items.Count - 1
			anItem = Items(idx)
			If anItem.Selected Then nSelected += 1
		Next
		If Items.Count = 0 Then
			mFolgeTextBox.mProgUnit.pastePointUnits("1")
			updateView()
			Exit Sub
		End If

		If nSelected <> 1 Then
			MsgBox("Zum Einfügen eine Koordinate auswählen")
			Exit Sub
		End If

		For idx = 0 To Items.Count - 1
			anItem = Items(idx)
			If anItem.Selected Then
				Dim pno As String = getValue(anItem.Text)
				mFolgeTextBox.mProgUnit.pastePointUnits(pno)
				updateView()
				Exit Sub
			End If
		Next

	End Sub

	Private Sub tsPaste_Click(sender As Object, e As EventArgs)
		Paste()
	End Sub

	''' <summary>
	''' A double-click opens the same edit dialog as the context menu.
	''' </summary>
	Private Sub DatListCtrl_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles Me.MouseDoubleClick
		DatenAendern()
	End Sub

	''' <summary>
	''' Replaces the selected points in row order with the copied points, the first selected row
	''' with copy 0 and so on; selected rows beyond the number of copies are left as they are.
	''' </summary>
	Private Sub replacePoint()


		mFolgeTextBox.SaveUndo()
		mFolgeTextBox.setDirtyFlag()
		Dim n As Integer = mMDIParent.mCopyPointsF.Count
		If n <> 0 Then
			Dim nr As Integer = 0
			For idx As Integer = 0 To Items.Count - 1
				Dim anItem As ListViewItem = Items(idx)
				If anItem.Selected AndAlso nr < n Then
					Dim pno As String = getValue(anItem.Text)
					mFolgeTextBox.mProgUnit.replacePointUnit(pno, MDIParent1.mCopyPointsF(nr))
					nr += 1
				End If
			Next
			updateView()
		End If
	End Sub

	Private Sub tsReplacePoint_Click(sender As Object, e As EventArgs)
		replacePoint()
	End Sub


	''' <summary>
	''' The path takes ".dat" for its extension. The file is overwritten
	''' and written in the system ANSI code page. Points follow the program order from getPointList.
	''' An unknown point number stops the export with a message and returns False.
	''' </summary>
	Public Function SaveForVisualize(ByVal aCoordPath As String) As Boolean
		Dim anItem As New ListViewItem
		Dim path As String = ""
		Try
			path = System.IO.Path.ChangeExtension(aCoordPath, ".dat")
			Dim aSW As New StreamWriter(path,
										 False, Encoding.Default)
			' The first line names the source file after "PFAD ".
			aSW.WriteLine("PFAD " & mFolgeTextBox.mFilename)
			Dim pointlist = mFolgeTextBox.getPointList()
			For Each pointno As String In pointlist
				anItem = getListItem(pointno)
				If anItem Is Nothing Then Throw New Exception("Punkt nicht gefunden: " & pointno)
				' Rows need at least six cells for the coordinate lookups below.
				If anItem.SubItems.Count > 5 Then
					' Only rows whose first coordinate cell starts with R or X are written; other
					' rows are skipped.
					If "RX".Contains(anItem.SubItems(4).Text(0)) Then
						Dim line As String = "DECL E6POS "
						line &= anItem.Text
						line &= "={X " & getValue(anItem.SubItems(4).Text)
						line &= ",Y " & getValue(anItem.SubItems(5).Text)
						line &= ",Z " & getValue(anItem.SubItems(6).Text)
						line &= ",A " & getValue(anItem.SubItems(7).Text)
						line &= ",B " & getValue(anItem.SubItems(8).Text)
						line &= ",C " & getValue(anItem.SubItems(9).Text) & "}"
						aSW.WriteLine(line)
					End If
				End If
			Next

			aSW.Close()
			Return True
		Catch ex As Exception
			MsgBox(ex.Message)
			Return False
		End Try
	End Function


	''' <summary>
	''' Asks the program unit to recalculate each selected point, passing the number getPNo reads
	''' from its label.
	''' </summary>
	Public Sub recalSelValues()

		Dim anItem As New ListViewItem
		Dim idx As Integer = 0
		For idx = 0 To Items.Count - 1
			anItem = Items(idx)
			If anItem.Selected Then
				Dim pno As String = getPNo(anItem.Text)
				mFolgeTextBox.mProgUnit.calValue(pno)
			End If
		Next
	End Sub


	Private Sub tsKalib_Click(sender As Object, e As EventArgs)
		KalibFanuc()
	End Sub

	''' <summary>
	''' Runs the calibration dialog. For this program it recalculates either all points or only the
	''' selected ones, and the selected-only choice is refused when the program unit reports hasJ.
	''' The all-programs option hands the work to the main form instead, without saving undo here.
	''' </summary>
	Public Sub KalibFanuc()
		Dim dlg As New CalDlgF

		If (dlg.ShowDialog() = DialogResult.OK) Then
			If (dlg.RbAllProgs.Checked = False) Then
				mFolgeTextBox.SaveUndo()
				If dlg.RbAll.Checked = True Then
					mFolgeTextBox.mProgUnit.calValues()
				Else
					If mFolgeTextBox.mProgUnit.hasJ Then
						' SaveUndo has already run at this point, while the rows and the dirty
						' flag stay unchanged.
						MsgBox(PUNoPose & vbCrLf & Path.GetFileName(mFolgeTextBox.mFilename))
						Exit Sub
					Else
						recalSelValues()
					End If
				End If
				updateView()
				mFolgeTextBox.setDirtyFlag()
			Else
				mFolgeTextBox.mMainForm.ShowAllFolgenF()
				mFolgeTextBox.mMainForm.calValuesAllF()

			End If
		End If


	End Sub


	''' <summary>
	''' Sends the point number of the first selected row to the text box so it can show that point;
	''' the handler runs for each item whose selection changes.
	''' </summary>
	Private Sub DatListCtrl_SelChanged(sender As Object, e As ListViewItemSelectionChangedEventArgs) Handles MyBase.ItemSelectionChanged

		Dim pnoName As String = ""
		Dim anItem As New ListViewItem

		For idx As Integer = 0 To Items.Count - 1
			anItem = Items(idx)
			If anItem.Selected Then Exit For
		Next
		pnoName = getPNo(anItem.Text)
		mFolgeTextBox.selViewPoint(pnoName)
	End Sub


End Class
