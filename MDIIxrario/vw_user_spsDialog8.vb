''' <summary>
''' Modal dialog that edits the parameter list of one UserSpsUnit. That list holds a main group and
''' subgroup taken from the UserIniFile, six analog parameters P1–P6 (each with a type and a value),
''' and a logic parameter P7 with an optional negation. The constructor fills the lists, then
''' preSelectItems loads mSpsParas into the controls. Choosing a main group repopulates the
''' subgroups, and choosing a subgroup rebuilds the P1–P7 option lists and labels and sets
''' mCurrentUnterGruppe. Validating events and validateAll check each value against the limits of
''' its type, and on OK updateUserParas rewrites the list in the same positional layout that
''' preSelectItems reads, so the two must stay in step.
''' </summary>
Public Class vw_user_spsDialog8
    ''' <summary>
    ''' Source of the main groups, their subgroups and the per-parameter option definitions that
    ''' fill the combo boxes.
    ''' </summary>
    Private mUserIniFile As UserIniFile
    ''' <summary>
    ''' Set by the main-group selection handler and read by the subgroup handler, which needs it to
    ''' look up the chosen subgroup.
    ''' </summary>
    Private mCurrentHauptGruppe As UserHauptGruppe
    ''' <summary>
    ''' Set each time the subgroup selection changes; fillP7 and preSelectItems read it, so a
    ''' subgroup must have been selected before either runs.
    ''' </summary>
    Private mCurrentUnterGruppe As UserUnterGruppe
    ''' <summary>
    ''' Unit being edited: preSelectItems reads its mSpsParas list and updateUserParas replaces it,
    ''' while its type and limit arrays drive the type lists and validation.
    ''' </summary>
    Public mUserSpsUnit8 As UserSpsUnit

    Public Sub New(ByVal aUserIniFile As UserIniFile, ByVal aUserSpsUnit8 As UserSpsUnit)

        mUserSpsUnit8 = aUserSpsUnit8
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        mUserIniFile = aUserIniFile
        ' The lists must be filled before preSelectItems, which selects entries in them by index
        ' and by text; selecting the stored group indexes there raises the selection handlers that
        ' build the P1–P7 lists.
        fillComponents()
        preSelectItems()
    End Sub

    ''' <summary>
    ''' Clears the group and value lists and fills the main groups and the type lists; the type
    ''' lists are appended to without being cleared, so a second call would add every type again.
    ''' </summary>
    Private Function fillComponents() As Boolean
        coHauptGruppe.Items.Clear()
        coUnterGruppe.Items.Clear()
        coP1.Items.Clear()
        coP2.Items.Clear()
        coP3.Items.Clear()
        coP4.Items.Clear()
        coP5.Items.Clear()
        coP6.Items.Clear()
        Dim idx As Integer

        For Each hg As UserHauptGruppe In mUserIniFile.mHauptGruppen
            coHauptGruppe.Items.Add(hg.mTitel)
        Next
        idx = 0
        ' The bound Length - 3 adds every analog type except the last two to each P1–P6 type list;
        ' with 8 types, for example, indices 0 to 5 are added.
        For idx = 0 To mUserSpsUnit8.AnalogTypes.Length - 3
            coP1UPType.Items.Add(mUserSpsUnit8.AnalogTypes(idx))
            coP2UPType.Items.Add(mUserSpsUnit8.AnalogTypes(idx))
            coP3UPType.Items.Add(mUserSpsUnit8.AnalogTypes(idx))
            coP4UPType.Items.Add(mUserSpsUnit8.AnalogTypes(idx))
            coP5UPType.Items.Add(mUserSpsUnit8.AnalogTypes(idx))
            coP6UPType.Items.Add(mUserSpsUnit8.AnalogTypes(idx))
        Next
        ' All logic types go into the P7 list here; fillP7 later rebuilds that list when a
        ' subgroup with a P7 definition is chosen.
        For idx = 0 To mUserSpsUnit8.LogicTypes.Length - 1
            coP7UPType.Items.Add(mUserSpsUnit8.LogicTypes(idx))
        Next

        ' Always returns True, and the constructor ignores the result.
        Return True
    End Function

    ''' <summary>
    ''' Rebuilds the P7 type list so its first two entries are the current subgroup's own labels,
    ''' formatted "EIN: name" and "AUS: name", followed by the logic types from index 2 on; entries
    ''' 0 and 1 of LogicTypes are replaced rather than shown.
    ''' </summary>
    Private Sub fillP7()
        coP7UPType.Items.Clear()
        ' The "EIN"/"AUS" text before the colon is what updateUserParas and preSelectItems later
        ' match on.
        Dim userPara As UserParaValuePair = mCurrentUnterGruppe.getUserParaValuePair(7, "EIN")
        Dim aName As String = ""
        aName = "EIN: " + userPara.mName
        coP7UPType.Items.Add(aName)
        userPara = mCurrentUnterGruppe.getUserParaValuePair(7, "AUS")
        aName = "AUS: " + userPara.mName
        coP7UPType.Items.Add(aName)
        For idx As Integer = 2 To mUserSpsUnit8.LogicTypes.Length - 1
            coP7UPType.Items.Add(mUserSpsUnit8.LogicTypes(idx))
        Next
    End Sub

    ''' <summary>
    ''' Appends one value to mSpsParas. An option picked from the list, shaped "code: name", is
    ''' stored as only the part before the colon. Empty text is stored as "0", and any other text,
    ''' including text with more than one colon, is stored unchanged. Examples: "12: Pump" gives
    ''' "12", "" gives "0", "7.5" stays "7.5".
    ''' </summary>
    Public Function handleCoParas(ByRef aText As String) As Boolean
        Dim split() As String = aText.Split(New Char() {":"c})

        If (split.Length = 2) Then
            mUserSpsUnit8.mSpsParas.Add(split(0))
        ElseIf (aText.Length = 0) Then
            mUserSpsUnit8.mSpsParas.Add("0")
        Else
            mUserSpsUnit8.mSpsParas.Add(aText)
        End If
        Return True

    End Function

    ''' <summary>
    ''' Rebuilds mSpsParas from the controls in fixed positions: 0 main group title, 1 subgroup
    ''' name, 2 combined group index, then type and value pairs for P1–P6 at positions 3–14, then
    ''' for P7 an optional "!", its type and its value. preSelectItems reads these positions back,
    ''' so the order here must not change.
    ''' </summary>
    Public Function updateUserParas() As Boolean
        mUserSpsUnit8.mSpsParas.Clear()
        mUserSpsUnit8.mSpsParas.Add(coHauptGruppe.Text)
        mUserSpsUnit8.mSpsParas.Add(coUnterGruppe.Text)
        ' Combined index from the ini file; preSelectItems splits it into all but the last two
        ' characters for the main group and the last two for the subgroup, both counting from 1.
        mUserSpsUnit8.mSpsParas.Add(mUserIniFile.getHauptUgrIndex(coHauptGruppe.Text, coUnterGruppe.Text))
        mUserSpsUnit8.mSpsParas.Add(coP1UPType.Text)
        handleCoParas(coP1.Text)
        mUserSpsUnit8.mSpsParas.Add(coP2UPType.Text)
        handleCoParas(coP2.Text)
        mUserSpsUnit8.mSpsParas.Add(coP3UPType.Text)
        handleCoParas(coP3.Text)
        mUserSpsUnit8.mSpsParas.Add(coP4UPType.Text)
        handleCoParas(coP4.Text)
        mUserSpsUnit8.mSpsParas.Add(coP5UPType.Text)
        handleCoParas(coP5.Text)
        mUserSpsUnit8.mSpsParas.Add(coP6UPType.Text)
        handleCoParas(coP6.Text)
        Dim aUPType As String = ""
        ' An entry containing neither "EIN" nor "AUS" is a logic type. Only then is the negation
        ' flag written, as an extra "!" entry before the type, which makes the list 18 entries
        ' long instead of 17.
        If ((coP7UPType.Text.Contains("EIN") = False) And (coP7UPType.Text.Contains("AUS") = False)) Then
            If (cbP7Not.CheckState = CheckState.Checked) Then
                mUserSpsUnit8.mSpsParas.Add("!")
            End If
            aUPType = coP7UPType.Text
        ElseIf coP7UPType.Text.Contains("EIN") Then
            aUPType = "EIN"
        ElseIf coP7UPType.Text.Contains("AUS") Then
            aUPType = "AUS"
        End If
        mUserSpsUnit8.mSpsParas.Add(aUPType)
        ' EIN and AUS carry no value, so an empty string still fills the final position, which
        ' preSelectItems reads as the P7 value.
        If (aUPType = "EIN") Or (aUPType = "AUS") Then
            mUserSpsUnit8.mSpsParas.Add("")
        Else
            mUserSpsUnit8.mSpsParas.Add(tbP7.Text)
        End If
        Return True
    End Function

    ''' <summary>
    ''' Loads mSpsParas into the controls using the layout written by updateUserParas. It returns
    ''' False after a message box when the list has fewer than 17 entries, when the combined index
    ''' is shorter than three characters, or when the stored group or subgroup is not in the ini
    ''' file.
    ''' </summary>
    Public Function preSelectItems() As Boolean
        If (mUserSpsUnit8.mSpsParas.Count < 17) Then
            Dim myMessage As String = "Falsche Parameterzahl in preSelectItems()"
            MsgBox(myMessage)
            Return False
        End If
        If (mUserSpsUnit8.mSpsParas(2).Length < 3) Then
            Dim myMessage As String = "204 Parameter ist zu kurz"
            MsgBox(myMessage)
            Return False
        End If
        ' Example: "1203" gives "12" for the main group and "03" for the subgroup, so list indexes
        ' 11 and 2 are selected; Integer.Parse throws on non-digit text.
        Dim hgStr As String = mUserSpsUnit8.mSpsParas(2).Substring(0, mUserSpsUnit8.mSpsParas(2).Length - 2)
        Dim HGindex As Integer = Integer.Parse(hgStr)
        ' Setting SelectedIndex raises the main-group handler, which fills coUnterGruppe and
        ' selects its first entry; that in turn rebuilds the P1–P7 lists and sets
        ' mCurrentUnterGruppe, which the code below relies on.
        coHauptGruppe.SelectedIndex = HGindex - 1
        Dim ugStr As String = mUserSpsUnit8.mSpsParas(2).Substring(mUserSpsUnit8.mSpsParas(2).Length - 2, 2)
        Dim UGindex As Integer = Integer.Parse(ugStr)
        ' Selecting the stored subgroup raises the subgroup handler again, so the value lists
        ' match it before they are searched. When the stored subgroup is the first one, no change
        ' event occurs, but the lists built for index 0 already belong to it.
        coUnterGruppe.SelectedIndex = UGindex - 1
        ' parameter checken
        ' --------------------------------------------------
        Dim userHg As UserHauptGruppe = mUserIniFile.getHauptGruppe(mUserSpsUnit8.mSpsParas(0))
        If (userHg Is Nothing) Then
            Dim myMessage As String = "User HauptGruppe wurde nicht gefunden"
            MsgBox(myMessage)
            Return False
        End If
        Dim userUg As UserUnterGruppe = userHg.getUnterGruppe(mUserSpsUnit8.mSpsParas(1))
        If (userUg Is Nothing) Then
            Dim myMessage As String = "User Untergruppe wurde nicht gefunden"
            MsgBox(myMessage)
            Return False
        End If
        ' ---------------------------------------------------
        ' parameter eintragen ....
        Dim idx As Integer
        Dim bGefunden As Boolean = False
        ' Each type is set as text. For each value, the list is searched for an entry that starts
        ' with the stored value plus a colon, so a stored "12" matches "12: Pump". Without a match
        ' the raw value becomes the combo text, which covers free numeric input.
        coP1UPType.Text = mUserSpsUnit8.mSpsParas(3)
        Dim vTextcoP1 As String = mUserSpsUnit8.mSpsParas(4)
        vTextcoP1 = vTextcoP1 + ":"
        ' The first matching entry wins, so of two options sharing the same code before the colon
        ' only the earlier one can be reselected.
        For idx = 0 To coP1.Items.Count - 1
            If (coP1.Items(idx).ToString.StartsWith(vTextcoP1)) Then
                coP1.SelectedIndex = idx
                bGefunden = True
                Exit For
            End If
        Next
        If (bGefunden = False) Then coP1.Text = mUserSpsUnit8.mSpsParas(4)
        ' The same search repeats for P2 to P6, reading the values from positions 6, 8, 10, 12 and
        ' 14.
        coP2UPType.Text = mUserSpsUnit8.mSpsParas(5)
        bGefunden = False
        vTextcoP1 = mUserSpsUnit8.mSpsParas(6)
        vTextcoP1 = vTextcoP1 + ":"
        For idx = 0 To coP2.Items.Count - 1
            If (coP2.Items(idx).ToString.StartsWith(vTextcoP1)) Then
                coP2.SelectedIndex = idx
                bGefunden = True
                Exit For
            End If
        Next
        If (bGefunden = False) Then coP2.Text = mUserSpsUnit8.mSpsParas(6)
        coP3UPType.Text = mUserSpsUnit8.mSpsParas(7)
        bGefunden = False
        vTextcoP1 = mUserSpsUnit8.mSpsParas(8)
        vTextcoP1 = vTextcoP1 + ":"
        For idx = 0 To coP3.Items.Count - 1
            If (coP3.Items(idx).ToString.StartsWith(vTextcoP1)) Then
                coP3.SelectedIndex = idx
                bGefunden = True
                Exit For
            End If
        Next
        If (bGefunden = False) Then coP3.Text = mUserSpsUnit8.mSpsParas(8)
        coP4UPType.Text = mUserSpsUnit8.mSpsParas(9)
        bGefunden = False
        vTextcoP1 = mUserSpsUnit8.mSpsParas(10)
        vTextcoP1 = vTextcoP1 + ":"
        For idx = 0 To coP4.Items.Count - 1
            If (coP4.Items(idx).ToString.StartsWith(vTextcoP1)) Then
                coP4.SelectedIndex = idx
                bGefunden = True
                Exit For
            End If
        Next
        If (bGefunden = False) Then coP4.Text = mUserSpsUnit8.mSpsParas(10)
        coP5UPType.Text = mUserSpsUnit8.mSpsParas(11)
        bGefunden = False
        vTextcoP1 = mUserSpsUnit8.mSpsParas(12)
        vTextcoP1 = vTextcoP1 + ":"
        For idx = 0 To coP5.Items.Count - 1
            If (coP5.Items(idx).ToString.StartsWith(vTextcoP1)) Then
                coP5.SelectedIndex = idx
                bGefunden = True
                Exit For
            End If
        Next
        If (bGefunden = False) Then coP5.Text = mUserSpsUnit8.mSpsParas(12)
        coP6UPType.Text = mUserSpsUnit8.mSpsParas(13)
        bGefunden = False
        vTextcoP1 = mUserSpsUnit8.mSpsParas(14)
        vTextcoP1 = vTextcoP1 + ":"
        For idx = 0 To coP6.Items.Count - 1
            If (coP6.Items(idx).ToString.StartsWith(vTextcoP1)) Then
                coP6.SelectedIndex = idx
                bGefunden = True
                Exit For
            End If
        Next
        If (bGefunden = False) Then coP6.Text = mUserSpsUnit8.mSpsParas(14)
        Dim userPara As UserParaValuePair
        userPara = mCurrentUnterGruppe.getUserParaValuePair(7, mUserSpsUnit8.mSpsParas(15))

        ' Position 15 holds "!" only when a negated logic type was saved; otherwise it holds the
        ' P7 type.
        If (mUserSpsUnit8.mSpsParas(15).Contains("!")) Then
            cbP7Not.CheckState = CheckState.Checked
        Else
            cbP7Not.CheckState = CheckState.Unchecked
        End If
        ' The P7 type and value are read from the last two positions, so both the 17- and 18-entry
        ' layouts work. Each entry is compared by its text before the first colon: "EIN: name"
        ' matches a stored "EIN", and a logic type without a colon must match in full. With no
        ' match the current selection stays.
        For idx = 0 To coP7UPType.Items.Count - 1
            Dim ts1 As String = coP7UPType.Items(idx).ToString
            Dim ts2() As String = ts1.Split(New Char() {":"c})
            If (ts2(0) = mUserSpsUnit8.mSpsParas(mUserSpsUnit8.mSpsParas.Count - 2)) Then
                coP7UPType.SelectedIndex = idx
                Exit For
            End If
        Next

        tbP7.Text = mUserSpsUnit8.mSpsParas(mUserSpsUnit8.mSpsParas.Count - 1)
        Return True
    End Function

    ''' <summary>
    ''' validateAll checks only P1–P6, and on a failed check the dialog stays open with the message
    ''' already shown. An exception from updateUserParas is reported and also keeps the dialog open
    ''' without setting DialogResult, and mSpsParas may then be partly rebuilt because it is cleared
    ''' first.
    ''' </summary>
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Dim e2 As New System.ComponentModel.CancelEventArgs
        validateAll(e2)
        If (e2.Cancel = False) Then
            Try
                updateUserParas()
            Catch ex As Exception
                MsgBox(ex.Message)
                Return
            End Try
            ' DialogResult is OK only after mSpsParas has been rebuilt from the controls.
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        End If
    End Sub
    ''' <summary>
    ''' Closes without calling updateUserParas, so mSpsParas keeps the contents it had when the
    ''' dialog opened.
    ''' </summary>
    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub coHauptGruppe_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles coHauptGruppe.SelectedIndexChanged
        coHauptGruppeSelectedIndexChanged()
    End Sub

    ''' <summary>
    ''' Looks up the group by its display title. If it is found, its subgroup names fill
    ''' coUnterGruppe and the first is selected, which raises the subgroup handler; index 0 is set
    ''' on the list just filled, so the group needs at least one subgroup.
    ''' </summary>
    Private Sub coHauptGruppeSelectedIndexChanged()
        coUnterGruppe.Items.Clear()
        mCurrentHauptGruppe = mUserIniFile.getHauptGruppe(coHauptGruppe.Text)
        ' An unknown title leaves the subgroup list empty and mCurrentHauptGruppe Nothing.
        If Not mCurrentHauptGruppe Is Nothing Then
            For Each uugr As UserUnterGruppe In mCurrentHauptGruppe.mUnterGruppen
                coUnterGruppe.Items.Add(uugr.mName)
            Next
            coUnterGruppe.SelectedIndex = 0
        End If
    End Sub

    Private Sub coUnterGruppe_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles coUnterGruppe.SelectedIndexChanged
        coUnterGruppeSelectedIndexChanged()
    End Sub

    ''' <summary>
    ''' Rebuilds the P1–P6 option lists and the P1–P7 labels for the chosen subgroup. Each [Pn]
    ''' definition is looked up only when the one before it exists, so a missing definition skips
    ''' every later parameter and leaves those controls in their previous enabled state.
    ''' </summary>
    Private Sub coUnterGruppeSelectedIndexChanged()
        coP1.Items.Clear()
        coP2.Items.Clear()
        coP3.Items.Clear()
        coP4.Items.Clear()
        coP5.Items.Clear()
        coP6.Items.Clear()
        coP1.Text = ""
        coP2.Text = ""
        coP3.Text = ""
        coP4.Text = ""
        coP5.Text = ""
        coP6.Text = ""
        LabelP1.Text = "[P1]"
        LabelP2.Text = "[P2]"
        LabelP3.Text = "[P3]"
        LabelP4.Text = "[P4]"
        LabelP5.Text = "[P5]"
        LabelP6.Text = "[P6]"
        LabelP7.Text = "[P7]"
        ' Needs mCurrentHauptGruppe, which the main-group handler sets before it selects a
        ' subgroup.
        mCurrentUnterGruppe = mCurrentHauptGruppe.getUnterGruppe(coUnterGruppe.Text)
        Dim userPara As UserIniFilePara
        Dim aText As String = ""
        userPara = mCurrentUnterGruppe.getUserIniFilePara("[P1]")
        If Not (userPara Is Nothing) Then
            If (userPara.mVisible = True) Then
                coP1.Enabled = True
                coP1UPType.Enabled = True
                ' fill p1
                For Each userParaValuePair As UserParaValuePair In userPara.mOptions
                    ' Options other than "num*n" are shown as their value without its first three
                    ' characters, then a colon and the name. For example, value "abc5" with name
                    ' "Pump" becomes "5: Pump", the form that handleCoParas and preSelectItems
                    ' split at the colon. Values shorter than three characters make Substring
                    ' throw.
                    If (userParaValuePair.mValue <> "num*n") Then
                        aText = userParaValuePair.mValue.Substring(3, userParaValuePair.mValue.Length - 3)
                        aText = aText + ": " + userParaValuePair.mName
                        coP1.Items.Add(aText)
                    End If
                Next
                ' The parameter name and unit are appended to the label, and a trailing "*" marks
                ' a parameter whose mEnum is False.
                LabelP1.Text += userPara.mName + userPara.mUnit
                If (userPara.mEnum = False) Then
                    LabelP1.Text += "*"
                End If
            Else
                coP1.Enabled = False
                coP1UPType.Enabled = False
            End If
            userPara = mCurrentUnterGruppe.getUserIniFilePara("[P2]")
            If Not userPara Is Nothing Then
                If (userPara.mVisible = True) Then
                    coP2.Enabled = True
                    coP2UPType.Enabled = True
                    For Each userParaValuePair As UserParaValuePair In userPara.mOptions
                        If (userParaValuePair.mValue <> "num*n") Then
                            aText = userParaValuePair.mValue.Substring(3, userParaValuePair.mValue.Length - 3)
                            aText = aText + ": " + userParaValuePair.mName
                            coP2.Items.Add(aText)
                        End If
                    Next
                    LabelP2.Text += userPara.mName + userPara.mUnit
                    If (userPara.mEnum = False) Then
                        LabelP2.Text += "*"
                    End If
                Else
                    coP2.Enabled = False
                    coP2UPType.Enabled = False
                End If
                userPara = mCurrentUnterGruppe.getUserIniFilePara("[P3]")
                If Not userPara Is Nothing Then
                    If (userPara.mVisible = True) Then
                        coP3.Enabled = True
                        coP3UPType.Enabled = True
                        For Each userParaValuePair As UserParaValuePair In userPara.mOptions
                            ' Unlike P1 and P2, a "num*n" option of P3–P6 is not listed; instead
                            ' it renames the label to "[P3] " plus the option name, before the
                            ' parameter name and unit are appended.
                            If (userParaValuePair.mValue = "num*n") Then
                                LabelP3.Text = "[P3] " + userParaValuePair.mName
                            Else
                                aText = userParaValuePair.mValue.Substring(3, userParaValuePair.mValue.Length - 3)
                                aText = aText + ": " + userParaValuePair.mName
                                coP3.Items.Add(aText)
                            End If
                        Next
                        LabelP3.Text += userPara.mName + userPara.mUnit
                        If (userPara.mEnum = False) Then
                            LabelP3.Text += "*"
                        End If
                    Else
                        coP3.Enabled = False
                        coP3UPType.Enabled = False
                    End If
                    userPara = mCurrentUnterGruppe.getUserIniFilePara("[P4]")
                    If Not userPara Is Nothing Then
                        If (userPara.mVisible = True) Then
                            coP4.Enabled = True
                            coP4UPType.Enabled = True
                            For Each userParaValuePair As UserParaValuePair In userPara.mOptions
                                If (userParaValuePair.mValue = "num*n") Then
                                    LabelP4.Text = "[P4] " + userParaValuePair.mName
                                Else
                                    aText = userParaValuePair.mValue.Substring(3, userParaValuePair.mValue.Length - 3)
                                    aText = aText + ": " + userParaValuePair.mName
                                    coP4.Items.Add(aText)
                                End If
                            Next
                            LabelP4.Text += userPara.mName + userPara.mUnit
                            If (userPara.mEnum = False) Then
                                LabelP4.Text += "*"
                            End If
                        Else
                            coP4.Enabled = False
                            coP4UPType.Enabled = False
                        End If
                        userPara = mCurrentUnterGruppe.getUserIniFilePara("[P5]")
                        If Not userPara Is Nothing Then
                            If (userPara.mVisible = True) Then
                                coP5.Enabled = True
                                coP5UPType.Enabled = True
                                For Each userParaValuePair As UserParaValuePair In userPara.mOptions
                                    If (userParaValuePair.mValue = "num*n") Then
                                        LabelP5.Text = "[P5] " + userParaValuePair.mName
                                    Else
                                        aText = userParaValuePair.mValue.Substring(3, userParaValuePair.mValue.Length - 3)
                                        aText = aText + ": " + userParaValuePair.mName
                                        coP5.Items.Add(aText)
                                    End If
                                Next
                                LabelP5.Text += userPara.mName + userPara.mUnit
                                If (userPara.mEnum = False) Then
                                    LabelP5.Text += "*"
                                End If
                            Else
                                coP5.Enabled = False
                                coP5UPType.Enabled = False
                            End If
                            userPara = mCurrentUnterGruppe.getUserIniFilePara("[P6]")
                            If Not userPara Is Nothing Then
                                If (userPara.mVisible = True) Then
                                    coP6.Enabled = True
                                    coP6UPType.Enabled = True
                                    For Each userParaValuePair As UserParaValuePair In userPara.mOptions
                                        If (userParaValuePair.mValue = "num*n") Then
                                            LabelP6.Text = "[P6] " + userParaValuePair.mName
                                        Else
                                            aText = userParaValuePair.mValue.Substring(3, userParaValuePair.mValue.Length - 3)
                                            aText = aText + ": " + userParaValuePair.mName
                                            coP6.Items.Add(aText)
                                        End If
                                    Next
                                    LabelP6.Text += userPara.mName + userPara.mUnit
                                    If (userPara.mEnum = False) Then
                                        LabelP6.Text += "*"
                                    End If
                                Else
                                    coP6UPType.Enabled = False
                                    coP6.Enabled = False
                                End If
                                userPara = mCurrentUnterGruppe.getUserIniFilePara("[P7]")
                                If Not userPara Is Nothing Then
                                    ' fillP7 runs even when P7 is hidden, so the EIN/AUS entries
                                    ' always belong to the current subgroup.
                                    fillP7()
                                    If (userPara.mVisible = True) Then
                                        cbP7Not.Enabled = True
                                        coP7UPType.Enabled = True
                                        tbP7.Enabled = True
                                    Else
                                        coP7UPType.Enabled = False
                                        cbP7Not.Enabled = False
                                        tbP7.Enabled = False
                                    End If
                                    LabelP7.Text = "[P7] EIN/AUS"
                                    ' Type selections are reset to the first entry only here, when
                                    ' the subgroup defines P7. Index 0 of the P7 list is the "EIN:
                                    ' name" entry, and the two lines after disable the value box
                                    ' and negation regardless of the visibility set above.
                                    coP1UPType.SelectedIndex = 0
                                    coP2UPType.SelectedIndex = 0
                                    coP3UPType.SelectedIndex = 0
                                    coP4UPType.SelectedIndex = 0
                                    coP5UPType.SelectedIndex = 0
                                    coP6UPType.SelectedIndex = 0
                                    coP7UPType.SelectedIndex = 0
                                    cbP7Not.Enabled = False
                                    tbP7.Enabled = False
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If

    End Sub


    Private Sub coP7UPType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles coP7UPType.SelectedIndexChanged
        ' The EIN and AUS entries take no numeric value or negation. For a logic type, an empty
        ' value is preset to "1", the lowest value tbP7_Validating accepts.
        If (coP7UPType.Text.Contains("EIN") Or coP7UPType.Text.Contains("AUS")) Then
            tbP7.Enabled = False
            cbP7Not.Enabled = False
        Else
            If (tbP7.Text = "") Then tbP7.Text = "1"
            tbP7.Enabled = True
            cbP7Not.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Compares the P7 type text with LogicTypes by position. Types 0 and 1 reject any value, and
    ''' types 2 to 7 need an integer from 1 up to the matching LogicLimits entry. A type equal to
    ''' none of these is not checked, and setting e.Cancel keeps focus in the box until the value
    ''' passes.
    ''' </summary>
    Private Sub tbP7_Validating(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles tbP7.Validating
        Dim currentType As String = coP7UPType.Text
        If (currentType = mUserSpsUnit8.LogicTypes(0)) Then
            ' EIN
            If (tbP7.Text.Length > 0) Then
                Dim myMessage As String
                myMessage = "Bei " + mUserSpsUnit8.LogicTypes(0) + " kein Zahlenwerte erlaubt"
                MsgBox(myMessage)
                e.Cancel = True
                Exit Sub
            End If
        ElseIf (currentType = mUserSpsUnit8.LogicTypes(1)) Then
            ' AUS
            If (tbP7.Text.Length > 0) Then
                Dim myMessage As String
                myMessage = "Bei " + mUserSpsUnit8.LogicTypes(1) + " kein Zahlenwerte erlaubt"
                MsgBox(myMessage)
                e.Cancel = True
                Exit Sub
            End If
        ElseIf (currentType = mUserSpsUnit8.LogicTypes(2)) Then
            ' Min < t^ Aus
            If (parseInteger(tbP7.Text, 1, mUserSpsUnit8.LogicLimits(2))) Then
                Dim myMessage As String = "P7 Grenzwerte 1 - " & CStr(mUserSpsUnit8.LogicLimits(2))
                MsgBox(myMessage)
                e.Cancel = True
                Exit Sub
            End If
        ElseIf (currentType = mUserSpsUnit8.LogicTypes(3)) Then
            ' Min < t^ Ein
            If (parseInteger(tbP7.Text, 1, mUserSpsUnit8.LogicLimits(3))) Then
                Dim myMessage As String = "P7 Grenzwerte 1 - " & CStr(mUserSpsUnit8.LogicLimits(3))
                MsgBox(myMessage)
                e.Cancel = True
                Exit Sub
            End If
        ElseIf (currentType = mUserSpsUnit8.LogicTypes(4)) Then
            ' Std < t^ Aus
            If (parseInteger(tbP7.Text, 1, mUserSpsUnit8.LogicLimits(4))) Then
                Dim myMessage As String = "P7 Grenzwerte 1 - " & CStr(mUserSpsUnit8.LogicLimits(4))
                MsgBox(myMessage)
                e.Cancel = True
                Exit Sub
            End If
        ElseIf (currentType = mUserSpsUnit8.LogicTypes(5)) Then
            ' Std < t^ Ein
            If (parseInteger(tbP7.Text, 1, mUserSpsUnit8.LogicLimits(5))) Then
                Dim myMessage As String = "P7 Grenzwerte 1 - " & CStr(mUserSpsUnit8.LogicLimits(5))
                MsgBox(myMessage)
                e.Cancel = True
                Exit Sub
            End If
        ElseIf (currentType = mUserSpsUnit8.LogicTypes(6)) Then
            ' T^ < Min Aus
            If (parseInteger(tbP7.Text, 1, mUserSpsUnit8.LogicLimits(6))) Then
                Dim myMessage As String = "P7 Grenzwerte 1 - " & CStr(mUserSpsUnit8.LogicLimits(6))
                MsgBox(myMessage)
                e.Cancel = True
                Exit Sub
            End If
        ElseIf (currentType = mUserSpsUnit8.LogicTypes(7)) Then
            ' T^ < Min Ein
            If (parseInteger(tbP7.Text, 1, mUserSpsUnit8.LogicLimits(7))) Then
                Dim myMessage As String = "P7 Grenzwerte 1 - " & CStr(mUserSpsUnit8.LogicLimits(7))
                MsgBox(myMessage)
                e.Cancel = True
                Exit Sub
            End If
        End If

    End Sub

    ''' <summary>
    ''' Runs validateParas for each enabled P1–P6 combo in order and stops at the first failure, so
    ''' only one message appears; P7 is checked only by tbP7_Validating.
    ''' </summary>
    Public Sub validateAll(ByVal e As System.ComponentModel.CancelEventArgs)
        If (coP1.Enabled = True) Then
            validateParas("P1", coP1.Text, coP1UPType.Text, e)
            If (e.Cancel = True) Then Exit Sub
        End If
        If (coP2.Enabled = True) Then
            validateParas("P2", coP2.Text, coP2UPType.Text, e)
            If (e.Cancel = True) Then Exit Sub
        End If
        If (coP3.Enabled = True) Then
            validateParas("P3", coP3.Text, coP3UPType.Text, e)
            If (e.Cancel = True) Then Exit Sub
        End If
        If (coP4.Enabled = True) Then
            validateParas("P4", coP4.Text, coP4UPType.Text, e)
            If (e.Cancel = True) Then Exit Sub
        End If
        If (coP5.Enabled = True) Then
            validateParas("P5", coP5.Text, coP5UPType.Text, e)
            If (e.Cancel = True) Then Exit Sub
        End If
        If (coP6.Enabled = True) Then
            validateParas("P6", coP6.Text, coP6UPType.Text, e)
            If (e.Cancel = True) Then Exit Sub
        End If

    End Sub
    ''' <summary>
    ''' Returns an inverted result: False when aText parses as an Integer within ugr to ogr
    ''' inclusive, and True when the value is out of range or cannot be parsed, including empty text
    ''' and numbers beyond the Integer range. Example: ("5", 1, 10) gives False, while ("0", 1, 10)
    ''' and ("", 1, 10) give True.
    ''' </summary>
    Public Function parseInteger(ByVal aText As String, ByVal ugr As Integer, ByVal ogr As Integer) As Boolean
        Dim i As Integer
        Try
            i = Integer.Parse(aText)
        Catch ex As Exception
            Return True
        End Try
        If (i >= ugr And i <= ogr) Then
            Return False
        End If
        Return True

    End Function

    ''' <summary>
    ''' Checks one parameter value against its type, chosen by comparing the type text with
    ''' AnalogTypes positions 0 to 7; on failure it shows the allowed range and sets e.Cancel. A
    ''' type matching none of these passes unchecked.
    ''' </summary>
    Private Sub validateParas(ByVal paraName As String, ByVal pText As String, ByVal pTypeText As String, ByVal e As System.ComponentModel.CancelEventArgs)
        Dim currentType As String = pTypeText
        ' Type 0 accepts either a list option "code: name", whose code must lie between 0 and
        ' AnalogLimits(0), or free input checked from -99999 up to the same limit. For example,
        ' "12: Pump" checks 12 and "-50" checks -50; text with two colons is checked on its part
        ' before the first colon.
        If (currentType = mUserSpsUnit8.AnalogTypes(0)) Then
            ' xxxx:yyyy
            Dim split() As String = pText.Split(New Char() {":"c})
            If (split.Length = 2) Then
                Dim aText As String = split(0)
                If (parseInteger(aText, 0, mUserSpsUnit8.AnalogLimits(0))) Then
                    Dim myMessage As String = paraName & " Grenzwerte 0 - " & CStr(mUserSpsUnit8.AnalogLimits(0))
                    MsgBox(myMessage)
                    e.Cancel = True
                    Exit Sub
                End If
            Else
                Dim aText As String = split(0)
                If (parseInteger(aText, -99999, mUserSpsUnit8.AnalogLimits(0))) Then
                    Dim myMessage As String = paraName & " Grenzwerte -99999 - " & CStr(mUserSpsUnit8.AnalogLimits(0))
                    MsgBox(myMessage)
                    e.Cancel = True
                    Exit Sub
                End If
            End If
        ElseIf (currentType = mUserSpsUnit8.AnalogTypes(1)) Then
            ' The other types parse the whole text as an integer from 1 up to their limit, so a
            ' list entry containing a colon fails here.
            If (parseInteger(pText, 1, mUserSpsUnit8.AnalogLimits(1))) Then
                Dim myMessage As String = paraName & " Grenzwerte 1 - " & CStr(mUserSpsUnit8.AnalogLimits(1))
                MsgBox(myMessage)
                e.Cancel = True
                Exit Sub
            End If
        ElseIf (currentType = mUserSpsUnit8.AnalogTypes(2)) Then
            If (parseInteger(pText, 1, mUserSpsUnit8.AnalogLimits(2))) Then
                Dim myMessage As String = paraName & " Grenzwerte 1 - " & CStr(mUserSpsUnit8.AnalogLimits(2))
                MsgBox(myMessage)
                e.Cancel = True
                Exit Sub
            End If
        ElseIf (currentType = mUserSpsUnit8.AnalogTypes(3)) Then
            If (parseInteger(pText, 1, mUserSpsUnit8.AnalogLimits(3))) Then
                Dim myMessage As String = paraName & " Grenzwerte 1 - " & CStr(mUserSpsUnit8.AnalogLimits(3))
                MsgBox(myMessage)
                e.Cancel = True
                Exit Sub
            End If
        ElseIf (currentType = mUserSpsUnit8.AnalogTypes(4)) Then
            If (parseInteger(pText, 1, mUserSpsUnit8.AnalogLimits(4))) Then
                Dim myMessage As String = paraName & " Grenzwerte 1 - " & CStr(mUserSpsUnit8.AnalogLimits(4))
                MsgBox(myMessage)
                e.Cancel = True
                Exit Sub
            End If
        ElseIf (currentType = mUserSpsUnit8.AnalogTypes(5)) Then
            If (parseInteger(pText, 1, mUserSpsUnit8.AnalogLimits(5))) Then
                Dim myMessage As String = paraName & " Grenzwerte 1 - " & CStr(mUserSpsUnit8.AnalogLimits(5))
                MsgBox(myMessage)
                e.Cancel = True
                Exit Sub
            End If
        ElseIf (currentType = mUserSpsUnit8.AnalogTypes(6)) Then
            If (parseInteger(pText, 1, mUserSpsUnit8.AnalogLimits(6))) Then
                Dim myMessage As String = paraName & " Grenzwerte 1 - " & CStr(mUserSpsUnit8.AnalogLimits(6))
                MsgBox(myMessage)
                e.Cancel = True
                Exit Sub
            End If
        ElseIf (currentType = mUserSpsUnit8.AnalogTypes(7)) Then
            If (parseInteger(pText, 1, mUserSpsUnit8.AnalogLimits(7))) Then
                Dim myMessage As String = paraName & " Grenzwerte 1 - " & CStr(mUserSpsUnit8.AnalogLimits(7))
                MsgBox(myMessage)
                e.Cancel = True
                Exit Sub
            End If
        End If
    End Sub

    ''' <summary>
    ''' The per-field Validating handlers share validateParas with validateAll, so a change to the
    ''' rules affects both the check on leaving a field and the check on OK.
    ''' </summary>
    Private Sub coP1_Validating(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles coP1.Validating
        validateParas("P1", coP1.Text, coP1UPType.Text, e)
    End Sub
    Private Sub coP2_Validating(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles coP2.Validating
        validateParas("P2", coP2.Text, coP2UPType.Text, e)
    End Sub
    Private Sub coP3_Validating(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles coP3.Validating
        validateParas("P3", coP3.Text, coP3UPType.Text, e)
    End Sub
    Private Sub coP4_Validating(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles coP4.Validating
        validateParas("P4", coP4.Text, coP4UPType.Text, e)
    End Sub
    Private Sub coP5_Validating(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles coP5.Validating
        validateParas("P5", coP5.Text, coP5UPType.Text, e)
    End Sub
    Private Sub coP6_Validating(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles coP6.Validating
        validateParas("P6", coP6.Text, coP6UPType.Text, e)
    End Sub
End Class
