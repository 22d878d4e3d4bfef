''' <summary>
''' User dialog for macro folds with ten parameters (VKRC83): P1 to P9 take a type and a value, P10
''' is the switching term. mSpsParas: 0 main group, 1 subgroup, 2 CN, 3 to 20 type and value of P1
''' to P9, then an optional "!", the P10 type and its value.
''' </summary>
Public Class vw_user_spsDialog83
    Inherits System.Windows.Forms.Form

    Private Const cAnaParas As Integer = 9
    Private mUserIniFile As UserIniFile
    Private mCurrentUnterGruppe As UserUnterGruppe
    Public mUserSpsUnit As UserSpsUnit83
    Friend WithEvents coHauptGruppe As New ComboBox
    Friend WithEvents coUnterGruppe As New ComboBox
    Friend WithEvents coP10UPType As New ComboBox
    Friend WithEvents cbP10Not As New CheckBox
    Friend WithEvents tbP10 As New TextBox
    Friend WithEvents OK_Button As New Button
    Friend WithEvents Cancel_Button As New Button
    ''' <summary>LabelP(9) belongs to P10.</summary>
    Private LabelP(cAnaParas) As Label
    Private coP(cAnaParas - 1) As ComboBox
    Private coPUPType(cAnaParas - 1) As ComboBox

    Public Sub New(ByVal aUserIniFile As UserIniFile, ByVal aUserSpsUnit As UserSpsUnit83)
        mUserIniFile = aUserIniFile
        mUserSpsUnit = aUserSpsUnit
        Me.Text = "User Dialog"
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowInTaskbar = False
        Me.StartPosition = FormStartPosition.CenterParent
        Me.ClientSize = New Size(800, 340)
        addControl(New Label With {.Text = "Hauptgruppe (Maingroup)", .AutoSize = True}, 20, 10)
        addControl(New Label With {.Text = "Untergruppe (Subgroup)", .AutoSize = True}, 400, 10)
        addControl(coHauptGruppe, 20, 28).Width = 360
        addControl(coUnterGruppe, 400, 28).Width = 360
        coHauptGruppe.DropDownStyle = ComboBoxStyle.DropDownList
        coUnterGruppe.DropDownStyle = ComboBoxStyle.DropDownList
        For i As Integer = 0 To cAnaParas - 1
            Dim x As Integer = 20 + (i \ 3) * 260, y As Integer = 65 + (i Mod 3) * 55
            LabelP(i) = addControl(New Label With {.AutoSize = True}, x, y)
            coPUPType(i) = addControl(New ComboBox With {.Width = 70}, x, y + 18)
            coP(i) = addControl(New ComboBox With {.Width = 165}, x + 75, y + 18)
            For t As Integer = 0 To mUserSpsUnit.AnalogTypes.Length - 3
                coPUPType(i).Items.Add(mUserSpsUnit.AnalogTypes(t))
            Next
        Next
        LabelP(cAnaParas) = addControl(New Label With {.AutoSize = True, .Text = "[P10]"}, 20, 240)
        addControl(cbP10Not, 20, 260).Text = "NOT!"
        cbP10Not.AutoSize = True
        addControl(coP10UPType, 80, 258).Width = 130
        addControl(tbP10, 220, 258).Width = 50
        addControl(New Label With {.AutoSize = True, .Text = "Bei * einen Wert eintragen, sonst aus der Liste auswählen" _
            & vbNewLine & "At *  please enter a value, else select a list item"}, 20, 300)
        addControl(OK_Button, 620, 305).Text = "OK"
        addControl(Cancel_Button, 705, 305).Text = "Abbrechen"
        Cancel_Button.DialogResult = DialogResult.Cancel
        Me.CancelButton = Cancel_Button
        For Each hg As UserHauptGruppe In mUserIniFile.mHauptGruppen
            coHauptGruppe.Items.Add(hg.mTitel)
        Next
        preSelectItems()
    End Sub

    Private Function addControl(Of T As Control)(ByVal aControl As T, ByVal x As Integer, ByVal y As Integer) As T
        aControl.Location = New Point(x, y)
        Me.Controls.Add(aControl)
        Return aControl
    End Function

    ''' <summary>
    ''' CN holds the 1-based main group before its last two digits and the 1-based subgroup in
    ''' them, e.g. "1203" is main group 12, subgroup 3. The stored values are applied after both
    ''' selections, since selecting refills the parameter lists.
    ''' </summary>
    Private Sub preSelectItems()
        Dim paras As List(Of String) = mUserSpsUnit.mSpsParas
        If paras.Count < 23 Then
            MsgBox("Falsche Parameterzahl in preSelectItems()")
            Return
        End If
        Dim cn As String = paras(2)
        If cn.Length < 3 Then
            MsgBox("204 Parameter ist zu kurz")
            Return
        End If
        coHauptGruppe.SelectedIndex = Integer.Parse(cn.Substring(0, cn.Length - 2)) - 1
        coUnterGruppe.SelectedIndex = Integer.Parse(cn.Substring(cn.Length - 2)) - 1
        For i As Integer = 0 To cAnaParas - 1
            coPUPType(i).Text = paras(3 + 2 * i)
            coP(i).Text = paras(4 + 2 * i)
            For Each item As String In coP(i).Items
                If item.StartsWith(paras(4 + 2 * i) & ":") Then
                    coP(i).SelectedItem = item
                    Exit For
                End If
            Next
        Next
        cbP10Not.Checked = (paras(21) = "!")
        For idx As Integer = 0 To coP10UPType.Items.Count - 1
            If coP10UPType.Items(idx).ToString.Split(":"c)(0) = paras(paras.Count - 2) Then
                coP10UPType.SelectedIndex = idx
                Exit For
            End If
        Next
        tbP10.Text = paras(paras.Count - 1)
    End Sub

    ''' <summary>
    ''' A list entry "12: name" is stored as "12", an empty field as "0". EIN and AUS carry no value
    ''' and no NOT marker.
    ''' </summary>
    Private Sub updateUserParas()
        Dim paras As List(Of String) = mUserSpsUnit.mSpsParas
        paras.Clear()
        paras.Add(coHauptGruppe.Text)
        paras.Add(coUnterGruppe.Text)
        paras.Add(mUserIniFile.getHauptUgrIndex(coHauptGruppe.Text, coUnterGruppe.Text))
        For i As Integer = 0 To cAnaParas - 1
            paras.Add(coPUPType(i).Text)
            Dim split() As String = coP(i).Text.Split(":"c)
            If split.Length = 2 Then
                paras.Add(split(0))
            ElseIf coP(i).Text = "" Then
                paras.Add("0")
            Else
                paras.Add(coP(i).Text)
            End If
        Next
        Dim logicType As String = coP10UPType.Text.Split(":"c)(0)
        If logicType = "EIN" Or logicType = "AUS" Then
            paras.Add(logicType)
            paras.Add("")
        Else
            If cbP10Not.Checked Then paras.Add("!")
            paras.Add(logicType)
            paras.Add(tbP10.Text)
        End If
    End Sub

    Private Sub coHauptGruppe_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles coHauptGruppe.SelectedIndexChanged
        coUnterGruppe.Items.Clear()
        Dim hg As UserHauptGruppe = mUserIniFile.getHauptGruppe(coHauptGruppe.Text)
        If hg Is Nothing Then Return
        For Each ug As UserUnterGruppe In hg.mUnterGruppen
            coUnterGruppe.Items.Add(ug.mName)
        Next
        If coUnterGruppe.Items.Count > 0 Then coUnterGruppe.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Fills P1 to P9 from the subgroup's [Pn] entries (options "num12" become "12: name"; "*"
    ''' marks a field that takes a typed value) and P10 with its EIN and AUS names and the timed
    ''' logic types.
    ''' </summary>
    Private Sub coUnterGruppe_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles coUnterGruppe.SelectedIndexChanged
        mCurrentUnterGruppe = mUserIniFile.getHauptGruppe(coHauptGruppe.Text).getUnterGruppe(coUnterGruppe.Text)
        For i As Integer = 0 To cAnaParas - 1
            Dim para As UserIniFilePara = mCurrentUnterGruppe.getUserIniFilePara("[P" & i + 1 & "]")
            Dim visible As Boolean = para IsNot Nothing AndAlso para.mVisible
            LabelP(i).Text = "[P" & i + 1 & "]"
            coP(i).Items.Clear()
            coP(i).Text = ""
            coP(i).Enabled = visible
            coPUPType(i).Enabled = visible
            coPUPType(i).SelectedIndex = 0
            If visible Then
                For Each pair As UserParaValuePair In para.mOptions
                    If pair.mValue <> "num*n" Then coP(i).Items.Add(pair.mValue.Substring(3) & ": " & pair.mName)
                Next
                LabelP(i).Text &= para.mName & para.mUnit & If(para.mEnum, "", "*")
            End If
        Next
        Dim p10 As UserIniFilePara = mCurrentUnterGruppe.getUserIniFilePara("[P10]")
        coP10UPType.Items.Clear()
        coP10UPType.Enabled = p10 IsNot Nothing AndAlso p10.mVisible
        If p10 Is Nothing Then Return
        LabelP(cAnaParas).Text = "[P10] EIN/AUS"
        coP10UPType.Items.Add("EIN: " & mCurrentUnterGruppe.getUserParaValuePair(10, "EIN").mName)
        coP10UPType.Items.Add("AUS: " & mCurrentUnterGruppe.getUserParaValuePair(10, "AUS").mName)
        For t As Integer = 2 To mUserSpsUnit.LogicTypes.Length - 1
            coP10UPType.Items.Add(mUserSpsUnit.LogicTypes(t))
        Next
        coP10UPType.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' EIN and AUS take no value; a timed type needs one from 1, so an empty field gets "1".
    ''' </summary>
    Private Sub coP10UPType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles coP10UPType.SelectedIndexChanged
        Dim onOff As Boolean = coP10UPType.SelectedIndex < 2
        If Not onOff And tbP10.Text = "" Then tbP10.Text = "1"
        tbP10.Enabled = Not onOff
        cbP10Not.Enabled = Not onOff
    End Sub

    ''' <summary>
    ''' Range check as in the seven-parameter dialog: type "" allows a list value from 0 or a typed
    ''' one from -99999, the other analog types 1 up to their AnalogLimits, the timed logic types 1
    ''' up to their LogicLimits.
    ''' </summary>
    Private Function checkParas() As Boolean
        For i As Integer = 0 To cAnaParas - 1
            Dim t As Integer = Array.IndexOf(mUserSpsUnit.AnalogTypes, coPUPType(i).Text)
            If Not coP(i).Enabled Or t < 0 Or t > 7 Then Continue For
            Dim split() As String = coP(i).Text.Split(":"c)
            If t = 0 Then
                If Not inLimits("P" & i + 1, split(0), If(split.Length = 2, 0, -99999), mUserSpsUnit.AnalogLimits(0)) Then Return False
            ElseIf Not inLimits("P" & i + 1, coP(i).Text, 1, mUserSpsUnit.AnalogLimits(t)) Then
                Return False
            End If
        Next
        Dim lt As Integer = Array.IndexOf(mUserSpsUnit.LogicTypes, coP10UPType.Text)
        Return Not tbP10.Enabled Or lt < 2 OrElse inLimits("P10", tbP10.Text, 1, mUserSpsUnit.LogicLimits(lt))
    End Function

    Private Function inLimits(ByVal aName As String, ByVal aText As String, ByVal ugr As Integer, ByVal ogr As Integer) As Boolean
        Dim value As Integer
        If Integer.TryParse(aText, value) AndAlso value >= ugr AndAlso value <= ogr Then Return True
        MsgBox(aName & " Grenzwerte " & CStr(ugr) & " - " & CStr(ogr))
        Return False
    End Function

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        If Not checkParas() Then Return
        Try
            updateUserParas()
        Catch ex As Exception
            MsgBox(ex.Message)
            Return
        End Try
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub
End Class
