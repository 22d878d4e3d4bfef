''' <summary>
''' Dialog for a Fanuc "CALL VW_USER(...)" row: main group, subgroup, six values and the last
''' parameter (DO[4], !DI[5], ON, OFF, 0 or 1). With a loaded user file the groups and value lists
''' come from it, shown as "name: number"; without one the raw values are edited. mLine is the row
''' with the new call parameters.
''' </summary>
Public Class UserSpsDlgF
    Inherits System.Windows.Forms.Form

    Public mLine As String
    Private mMainForm As MainFormExt
    Private mUserIniFile As UserIniFileF
    Friend WithEvents coHauptGruppe As New ComboBox
    Friend WithEvents coUnterGruppe As New ComboBox
    Friend WithEvents tbP7 As New TextBox
    Friend WithEvents OK_Button As New Button
    Friend WithEvents Cancel_Button As New Button
    Private LabelP(6) As Label
    Private coP(5) As ComboBox

    Public Sub New(ByVal aMainForm As MainFormExt, ByVal aLine As String)
        mMainForm = aMainForm
        mLine = aLine
        mUserIniFile = aMainForm.mIoSettings.mUserIniFileF
        Me.Text = "User Dialog"
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowInTaskbar = False
        Me.StartPosition = FormStartPosition.CenterParent
        Me.ClientSize = New Size(540, 300)
        Dim lbHg As New Label With {.Text = "Hauptgruppe (Maingroup)", .AutoSize = True, .Location = New Point(20, 10)}
        Dim lbUg As New Label With {.Text = "Untergruppe (Subgroup)", .AutoSize = True, .Location = New Point(280, 10)}
        coHauptGruppe.SetBounds(20, 28, 240, 21)
        coUnterGruppe.SetBounds(280, 28, 240, 21)
        Me.Controls.AddRange(New Control() {lbHg, lbUg, coHauptGruppe, coUnterGruppe, tbP7, OK_Button, Cancel_Button})
        For i As Integer = 0 To 6
            LabelP(i) = New Label With {.AutoSize = True, .Location = New Point(20 + (i \ 4) * 260, 65 + (i Mod 4) * 50)}
            Me.Controls.Add(LabelP(i))
            If i < 6 Then
                coP(i) = New ComboBox
                coP(i).SetBounds(LabelP(i).Left, LabelP(i).Top + 18, 240, 21)
                Me.Controls.Add(coP(i))
            End If
        Next
        tbP7.SetBounds(LabelP(6).Left, LabelP(6).Top + 18, 240, 20)
        OK_Button.SetBounds(370, 265, 70, 23)
        OK_Button.Text = "OK"
        Cancel_Button.SetBounds(450, 265, 70, 23)
        Cancel_Button.Text = "Abbrechen"
        Cancel_Button.DialogResult = DialogResult.Cancel
        Me.CancelButton = Cancel_Button

        Dim vals As List(Of String) = getCallParas()
        If mUserIniFile IsNot Nothing Then
            For Each hg As UserHauptGrF In mUserIniFile.mHauptGruppen
                coHauptGruppe.Items.Add(hg.mName & ": " & hg.mNumber)
            Next
        End If
        selectValue(coHauptGruppe, vals(0))
        selectValue(coUnterGruppe, vals(1))
        For i As Integer = 0 To 5
            selectValue(coP(i), vals(i + 2))
        Next
        tbP7.Text = vals(8)
    End Sub

    ''' <summary>
    ''' The nine values between the brackets of the call; a part written as name=value keeps only
    ''' the value. Missing ones are empty.
    ''' </summary>
    Private Function getCallParas() As List(Of String)
        Dim vals As New List(Of String)
        Dim i1 As Integer = mLine.IndexOf("(")
        Dim i2 As Integer = mLine.IndexOf(")")
        If i1 >= 0 And i2 > i1 Then
            For Each part As String In mLine.Substring(i1 + 1, i2 - i1 - 1).Split(","c)
                Dim splt() As String = part.Split("="c)
                vals.Add(splt(splt.Length - 1).Trim)
            Next
        End If
        While vals.Count < 9
            vals.Add("")
        End While
        Return vals
    End Function

    Private Function valueOf(ByVal aText As String) As String
        Dim splt() As String = aText.Split(":"c)
        Return splt(splt.Length - 1).Trim
    End Function

    Private Sub selectValue(ByVal aCombo As ComboBox, ByVal aValue As String)
        For idx As Integer = 0 To aCombo.Items.Count - 1
            If valueOf(aCombo.Items(idx).ToString) = aValue Then
                aCombo.SelectedIndex = idx
                Return
            End If
        Next
        aCombo.Text = aValue
    End Sub

    Private Sub coHauptGruppe_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles coHauptGruppe.SelectedIndexChanged
        coUnterGruppe.Items.Clear()
        coUnterGruppe.Text = ""
        Dim hg As UserHauptGrF = mUserIniFile.getHauptGruppe(coHauptGruppe.Text)
        If hg Is Nothing Then Return
        For Each ug As UserUnterGrF In hg.mUnterGruppen
            coUnterGruppe.Items.Add(ug.mName & ": " & ug.mNumber)
        Next
    End Sub

    ''' <summary>
    ''' A V parameter offers its options as "name: value"; an N or B parameter shows its operand
    ''' name in the label and takes a typed value. The seventh parameter's name labels tbP7.
    ''' </summary>
    Private Sub coUnterGruppe_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles coUnterGruppe.SelectedIndexChanged
        Dim hg As UserHauptGrF = mUserIniFile.getHauptGruppe(coHauptGruppe.Text)
        Dim ug As UserUnterGrF = Nothing
        If hg IsNot Nothing Then ug = hg.getUnterGr(coUnterGruppe.Text)
        For i As Integer = 0 To 6
            LabelP(i).Text = "P" & CStr(i + 1)
            If i < 6 Then coP(i).Items.Clear()
            If ug Is Nothing OrElse i >= ug.mUserParas.Count Then Continue For
            Dim para As UserParaF = ug.mUserParas(i)
            If para.mParaType = "V" And i < 6 Then
                For Each pair As UserParaValuePair In para.mOptions
                    coP(i).Items.Add(pair.mName & ": " & pair.mValue)
                Next
            ElseIf para.mOptions.Count > 0 Then
                LabelP(i).Text &= " " & para.mOptions(0).mName
            End If
        Next
    End Sub

    ''' <summary>
    ''' The new parameters replace those between the brackets. For the newer argument name format
    ''' they are written with their names, as the program reader writes them.
    ''' </summary>
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Dim vals As New List(Of String)
        vals.Add(valueOf(coHauptGruppe.Text))
        vals.Add(valueOf(coUnterGruppe.Text))
        For i As Integer = 0 To 5
            vals.Add(valueOf(coP(i).Text))
        Next
        vals.Add(tbP7.Text.Trim)
        Dim i1 As Integer = mLine.IndexOf("(")
        Dim i2 As Integer = mLine.IndexOf(")")
        Try
            Dim body As String = String.Join(",", vals)
            If mUserIniFile IsNot Nothing AndAlso mMainForm.mFanucTyp2 Then body = mUserIniFile.createResult2(vals)
            mLine = mLine.Substring(0, i1 + 1) & body & mLine.Substring(i2)
        Catch ex As Exception
            MsgBox(ex.Message)
            Return
        End Try
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub
End Class
