''' <summary>
''' Edits a VKRC move in place. Each "Key=ValueUnit" part of the move's view row, e.g. "VB=100%",
''' gets a box for its value. OK rebuilds the row and lets the move parse it, which checks the
''' values and writes them into mParas and the "%P" part; a rejected row leaves the move as it was
''' and the dialog open. PTP, LIN, CIR, KLIN and KCIR may change into each other: the move then
''' gets the default line of the new type (setDefaultStartLine) and the boxes its default values.
''' </summary>
Public Class MovEditDlg

    Private Shared ReadOnly mChangeable() As MovUnit.movTypes = {MovUnit.movTypes.Ptp, MovUnit.movTypes.Lin, MovUnit.movTypes.Circ, MovUnit.movTypes.Klin, MovUnit.movTypes.Kcirc}
    Private mMovUnit As MovUnit
    Private mTypes As New List(Of MovUnit.movTypes)
    Private mKeys As New List(Of String)
    Private mUnits As New List(Of String)
    Private mRowControls As New List(Of Control)

    Public Sub New(ByVal aMovUnit As MovUnit)
        InitializeComponent()
        mMovUnit = aMovUnit
        Dim lType As MovUnit.movTypes = aMovUnit.mMovType
        If Array.IndexOf(mChangeable, lType) >= 0 Then
            mTypes.AddRange(mChangeable)
        Else
            mTypes.Add(lType)
        End If
        For Each lItemType As MovUnit.movTypes In mTypes
            aMovUnit.mMovType = lItemType
            CoMovType.Items.Add(aMovUnit.getMoveName())
        Next
        aMovUnit.mMovType = lType
        CoMovType.SelectedIndex = mTypes.IndexOf(lType)
    End Sub

    Private Sub setMovType(ByVal aType As MovUnit.movTypes)
        If aType <> mMovUnit.mMovType Then
            mMovUnit.mMovType = aType
            mMovUnit.setDefaultStartLine(aType)
        End If
    End Sub

    Private Sub restore(ByVal aType As Integer, ByVal aStartLine As String)
        mMovUnit.mMovType = aType
        mMovUnit.mSrcUnit.mStartLine = aStartLine
        mMovUnit.getMovValuesOfSrcUnit()
    End Sub

    ''' <summary>
    ''' Shows the view row of the selected type: the move's own row, or the default row of another
    ''' type. Parts without "=" (the flag letters) get no box.
    ''' </summary>
    Private Sub CoMovType_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CoMovType.SelectedIndexChanged
        Dim lType As Integer = mMovUnit.mMovType
        Dim lStartLine As String = mMovUnit.mSrcUnit.mStartLine
        setMovType(mTypes(CoMovType.SelectedIndex))
        Dim lRow As String = mMovUnit.getShortMovRow().Substring(CoMovType.Text.Length)
        restore(lType, lStartLine)

        For Each lControl As Control In mRowControls
            Controls.Remove(lControl)
        Next
        mRowControls.Clear()
        mKeys.Clear()
        mUnits.Clear()
        Dim lY As Integer = 45
        For Each lPart As String In lRow.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
            Dim lKeyEnd As Integer = lPart.IndexOf("=") + 1
            If lKeyEnd = 0 Then Continue For
            Dim lUnitStart As Integer = lPart.IndexOfAny(New Char() {"%"c, "["c}, lKeyEnd)
            If lUnitStart < 0 Then lUnitStart = lPart.Length
            mKeys.Add(lPart.Substring(0, lKeyEnd))
            mUnits.Add(lPart.Substring(lUnitStart))
            mRowControls.Add(New Label With {.Text = lPart.Substring(0, lKeyEnd - 1), .Location = New Point(12, lY + 3), .AutoSize = True})
            mRowControls.Add(New TextBox With {.Text = lPart.Substring(lKeyEnd, lUnitStart - lKeyEnd), .Location = New Point(100, lY), .Size = New Size(70, 20), .TabIndex = mKeys.Count})
            mRowControls.Add(New Label With {.Text = mUnits(mUnits.Count - 1), .Location = New Point(175, lY + 3), .AutoSize = True})
            lY += 26
        Next
        Controls.AddRange(mRowControls.ToArray)
        OK_Button.Top = lY + 10
        Cancel_Button.Top = lY + 10
        ClientSize = New Size(ClientSize.Width, lY + 45)
    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Dim lRow As String = CoMovType.Text
        For i As Integer = 0 To mKeys.Count - 1
            lRow &= " " & mKeys(i) & mRowControls(3 * i + 1).Text.Trim & mUnits(i)
        Next
        Dim lType As Integer = mMovUnit.mMovType
        Dim lStartLine As String = mMovUnit.mSrcUnit.mStartLine
        Try
            setMovType(mTypes(CoMovType.SelectedIndex))
            mMovUnit.parseMovValues(lRow)
        Catch ex As Exception
            restore(lType, lStartLine)
            MsgBox(ex.Message)
            Exit Sub
        End Try
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

End Class
