Imports System.Collections.Generic
Imports System.Windows.Forms

Partial Public Class DatListCtrlAbb
    Inherits BaseListView

    ''' <summary>
    ''' Text box the rows are read from in updateView and written back to in updateAll.
    ''' </summary>
    Private mFolgeTextBox As AbbTextBox

    ''' <summary>
    ''' Column indices of the list: pos is the item Text at 0, and the rest match the SubItems
    ''' positions used by getRowDat and setRowdat.
    ''' </summary>
    Public Enum col
        pos = 0
        x = 1
        y = 2
        z = 3
        q1 = 4
        q2 = 5
        q3 = 6
        q4 = 7
        cf1 = 8
        cf4 = 9
        cf6 = 10
        cfx = 11
        eax_a = 12
        eax_b = 13
        eax_c = 14
        eax_d = 15
        eax_e = 16
        eax_f = 17
    End Enum

    Public Sub New(ByVal aTextBox As AbbTextBox)
        MyBase.New()

        Me.View = View.Details
        Me.FullRowSelect = True
        Me.GridLines = True
        Me.HideSelection = False
        Me.mFolgeTextBox = aTextBox

        ' Column order must match the order of SubItems.Add in updateView and the indices in
        ' getRowDat and setRowdat.
        With Me.Columns
            .Add("Punkt", 50, HorizontalAlignment.Right)
            .Add("x", 70, HorizontalAlignment.Right)
            .Add("y", 70, HorizontalAlignment.Right)
            .Add("z", 70, HorizontalAlignment.Right)
            .Add("q1w", 70, HorizontalAlignment.Right)
            .Add("q2", 70, HorizontalAlignment.Right)
            .Add("q3", 70, HorizontalAlignment.Right)
            .Add("q4", 70, HorizontalAlignment.Right)
            .Add("cf1", 30, HorizontalAlignment.Right)
            .Add("cf4", 30, HorizontalAlignment.Right)
            .Add("cf6", 30, HorizontalAlignment.Right)
            .Add("cfx", 30, HorizontalAlignment.Right)
            .Add("eax_a", 40, HorizontalAlignment.Right)
            .Add("eax_b", 40, HorizontalAlignment.Right)
            .Add("eax_c", 40, HorizontalAlignment.Right)
            .Add("eax_d", 40, HorizontalAlignment.Right)
            .Add("eax_e", 40, HorizontalAlignment.Right)
            .Add("eax_f", 40, HorizontalAlignment.Right)

        End With

        ' Context menu holding a select-all entry and an entry that opens the tool/base shift
        ' dialog.
        Dim tsMenu As ContextMenuStrip = New ContextMenuStrip
        Me.ContextMenuStrip = tsMenu

        Dim tsAll As ToolStripMenuItem = New ToolStripMenuItem
        With tsAll
            .Text = MyLocals.DLCSelectAll
            .ShortcutKeys = Keys.Control Or Keys.A
            .ShowShortcutKeys = True
            tsMenu.Items.Add(tsAll)
        End With

        Dim tsChgPos As ToolStripMenuItem = New ToolStripMenuItem
        With tsChgPos
            .Text = MyLocals.DLCFrameToolv
            tsMenu.Items.Add(tsChgPos)
        End With

        AddHandler tsAll.Click, AddressOf tsSelectall_Click
        AddHandler tsChgPos.Click, AddressOf tsChgPos_Click
    End Sub

    ''' <summary>
    ''' Rebuilds the list from the text box's robtarget list, one row per position, adding subitems
    ''' in the same order as the columns.
    ''' </summary>
    Public Overrides Sub updateView()
        Dim item As ListViewItem
        Dim aRobtargetList As List(Of AbbPos)

        Me.Items.Clear()
        aRobtargetList = Me.mFolgeTextBox.getRobtargetList()
        For Each aAbbPos As AbbPos In aRobtargetList

            item = New ListViewItem
            With item
                .Text = aAbbPos.pos

                Dim aFrame As AbbFrame = aAbbPos.frame

                .SubItems.Add(aFrame.x)
                .SubItems.Add(aFrame.y)
                .SubItems.Add(aFrame.z)

                .SubItems.Add(aFrame.q1w)
                .SubItems.Add(aFrame.q2)
                .SubItems.Add(aFrame.q3)
                .SubItems.Add(aFrame.q4)

                aFrame = Nothing

                With aAbbPos
                    item.SubItems.Add(.cf1)
                    item.SubItems.Add(.cf4)
                    item.SubItems.Add(.cf6)
                    item.SubItems.Add(.cfx)
                    item.SubItems.Add(.eax_a)
                    item.SubItems.Add(.eax_b)
                    item.SubItems.Add(.eax_c)
                    item.SubItems.Add(.eax_d)
                    item.SubItems.Add(.eax_e)
                    item.SubItems.Add(.eax_f)
                End With
                Me.Items.Add(item)

            End With
        Next 'aRobtargetList

    End Sub

    Private Sub tsSelectall_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim q As EulerQuaternion = New EulerQuaternion(0, 90, 0)
        Console.WriteLine(q.mQ.W & " " & q.mQ.X & " " & q.mQ.Y & " " & q.mQ.Z)
        Me.selectAll()
    End Sub

    ''' <summary>
    ''' Reads row n back into a new AbbPos, with index set so setRowdat can find the row again. Any
    ''' exception, such as n out of range or a short row, is swallowed: fields read so far are kept
    ''' and the rest stay empty from the AbbPos constructor.
    ''' </summary>
    Private Function getRowDat(ByVal n As Integer) As AbbPos
        Dim result As New AbbPos
        result.index = n
        Try
            Dim item As ListViewItem = Me.Items(n)
            result.pos = item.Text
            With result
                .frame.x = item.SubItems(1).Text
                .frame.y = item.SubItems(2).Text
                .frame.z = item.SubItems(3).Text

                .frame.q1w = item.SubItems(4).Text
                .frame.q2 = item.SubItems(5).Text
                .frame.q3 = item.SubItems(6).Text
                .frame.q4 = item.SubItems(7).Text
                .cf1 = item.SubItems(8).Text
                .cf4 = item.SubItems(9).Text
                .cf6 = item.SubItems(10).Text
                .cfx = item.SubItems(11).Text
                .eax_a = item.SubItems(12).Text
                .eax_b = item.SubItems(13).Text
                .eax_c = item.SubItems(14).Text
                .eax_d = item.SubItems(15).Text
                .eax_e = item.SubItems(16).Text
                .eax_f = item.SubItems(17).Text

            End With
        Catch ex As Exception
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Writes every value column of the row at aAbbPos.index; the pos name in column 0 is not
    ''' changed. An out-of-range index throws from the Items indexer before the type check.
    ''' </summary>
    Public Sub setRowdat(ByVal aAbbPos As AbbPos)
        Dim item As ListViewItem = Me.Items(aAbbPos.index)
        If TypeOf item Is ListViewItem Then
            With item

                With aAbbPos
                    item.SubItems(1).Text = .frame.x
                    item.SubItems(2).Text = .frame.y
                    item.SubItems(3).Text = .frame.z
                End With

                item.SubItems(4).Text = aAbbPos.frame.q1w
                item.SubItems(5).Text = aAbbPos.frame.q2
                item.SubItems(6).Text = aAbbPos.frame.q3
                item.SubItems(7).Text = aAbbPos.frame.q4
                item.SubItems(8).Text = aAbbPos.cf1
                item.SubItems(9).Text = aAbbPos.cf4
                item.SubItems(10).Text = aAbbPos.cf6
                item.SubItems(11).Text = aAbbPos.cfx
                item.SubItems(12).Text = aAbbPos.eax_a
                item.SubItems(13).Text = aAbbPos.eax_b
                item.SubItems(14).Text = aAbbPos.eax_c
                item.SubItems(15).Text = aAbbPos.eax_d
                item.SubItems(16).Text = aAbbPos.eax_e
                item.SubItems(17).Text = aAbbPos.eax_f
            End With
        End If
    End Sub

    ''' <summary>
    ''' Returns the selected rows in list order, each with its row index.
    ''' </summary>
    Public Function getSelectedPos() As List(Of AbbPos)
        Dim result As List(Of AbbPos) = New List(Of AbbPos)
        For i As Integer = 0 To Items.Count - 1
            If Me.Items(i).Selected Then result.Add(Me.getRowDat(i))
        Next
        Return result
    End Function

    ''' <summary>
    ''' Takes every row, including edits made in the list, hands the full list to the text box and
    ''' then refreshes the text box view.
    ''' </summary>
    Public Overrides Sub updateAll()
        Dim updatedList As List(Of AbbPos) = New List(Of AbbPos)
        Dim aAbbPos As AbbPos
        For n As Integer = 0 To Me.Items.Count - 1
            aAbbPos = Me.getRowDat(n)
            updatedList.Add(aAbbPos)
        Next
        mFolgeTextBox.updateAllAbbPos(updatedList)
        mFolgeTextBox.UpdateView()
    End Sub

    ''' <summary>
    ''' Does nothing for this list.
    ''' </summary>
    Public Overrides Sub selectItem(ByVal point1 As String, ByVal point2 As String)
    End Sub

    Private Sub tsChgPos_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ToolBaseVerschiebungAbb()
    End Sub

    ''' <summary>
    ''' Refused with a message when the main form caption equals StrKeinArchiv; otherwise the shift
    ''' dialog is shown modally on the main form.
    ''' </summary>
    Private Sub ToolBaseVerschiebungAbb()
        If mFolgeTextBox.mMainForm.Text = MyLocals.StrKeinArchiv Then
            MsgBox("Tool-Base Verschiebung nur mit Archiv")
            Exit Sub
        End If
        Dim aBaseToolDlgAbb As New BaseToolDlgAbb(mFolgeTextBox.mMainForm)
        aBaseToolDlgAbb.ShowDialog()
    End Sub


End Class
