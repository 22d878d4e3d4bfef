''' <summary>
''' UserParaF holds one parameter description, and UserSpsUnit83 converts the base class's flat
''' mSpsParas list to and from start-line text. The start-line builders read that list as: index 0
''' main group name, 1 subgroup name, 2 CN number, P1 to P9 as pairs at i*2+3 and i*2+4, and P10 at
''' 21, 22 and an optional 23. getUserParas fills the list from a parameter block. getStartLinePart1
''' uses the INI file chosen by mSpsType to make the readable text, and createStartLine and
''' createStartLineM wrap that text with the raw values into mSrcUnit.mStartLine.
''' </summary>
Public Class UserParaF
    Public mParaNo As String
    Public mParaType As String
    Public mVisible As Boolean = True  'tritt nur bei N auf
    Public mOptions As New List(Of UserParaValuePair)
    Public Sub New(ByVal aType As String, ByVal aNo As String)
        mParaType = aType
        mParaNo = aNo
    End Sub
End Class

''' <summary>
''' mSpsParas, mSpsType, mMainForm and mSrcUnit used below are inherited from UserSpsUnit8.
''' </summary>
Public Class UserSpsUnit83
    Inherits UserSpsUnit8

    Public Sub New(ByVal aSrcUnit As SrcUnit, ByVal aMainForm As MainFormExt, ByVal aArchivType As Globals.ArchivTypes, ByVal aSpsType As SpsUnit.SpsTypes)
        MyBase.New(aSrcUnit, aMainForm, aArchivType, aSpsType)
    End Sub

    Public Sub New(ByVal aLine As String, ByVal aMainForm As MainFormExt, ByVal aArchivType As Globals.ArchivTypes, ByVal aSpsType As SpsUnit.SpsTypes)
        MyBase.New(aLine, aMainForm, aArchivType, aSpsType)
    End Sub

    ''' <summary>
    ''' teile des StartLine TempStart
    ''' </summary>
    ''' <returns>den teil läng lesbar als string</returns>
    ''' <remarks></remarks>
    Public Overrides Function getStartLinePart1() As String
        Dim myReturn As String = ""
        'haupt und unterbenachbarung
        myReturn = mSpsParas(0)
        myReturn += " " + mSpsParas(1) + " "
        Dim tempHGruppe As UserHauptGruppe = Nothing
        ' Any mSpsType other than these three leaves tempHGruppe as Nothing and ends in the
        ' exception below; groups are matched by title, not position.
        Select Case mSpsType
            Case SpsUnit.SpsTypes.UserPara_10
                tempHGruppe = mMainForm.mIoSettings.mUserIniFile10.getHauptGruppe(mSpsParas(0))
            Case SpsUnit.SpsTypes.Makro_User_R
                tempHGruppe = mMainForm.mIoSettings.mMakroUserRIniFile83.getHauptGruppe(mSpsParas(0))
            Case SpsUnit.SpsTypes.Makro_User_S
                tempHGruppe = mMainForm.mIoSettings.mMakroUserSIniFile83.getHauptGruppe(mSpsParas(0))
        End Select
        If tempHGruppe Is Nothing Then
            Throw New Exception(MyLocals.USHaupt + MyLocals.USNotfound)
        End If
        Dim tempuntergruppe As UserUnterGruppe = tempHGruppe.getUnterGruppe(mSpsParas(1))
        If tempuntergruppe Is Nothing Then
            Throw New Exception(MyLocals.USUnter + MyLocals.USNotfound)
        End If
        ' For P(i+1) the value sits at i*2+3 and its second part at i*2+4; P4 (i=3) reads indexes
        ' 9 and 10.
        For i = 0 To 8
            ' The section found is used without a Nothing check, so the subgroup must define [P1]
            ' to [P9].
            Dim tempumetxt As UserIniFilePara = tempuntergruppe.getUserIniFilePara("[P" + CStr(i + 1) + "]")
            If tempumetxt.mVisible Then
                ' A non-empty first slot marks a numeric value, printed as "P4=" followed by both
                ' slots.
                If mSpsParas.Item(i * 2 + 3) <> "" Then
                    'numerischen Parameter
                    myReturn += "P" + CStr(i + 1) + "="
                    myReturn += mSpsParas.Item(i * 2 + 3)
                    myReturn += mSpsParas.Item(i * 2 + 4)
                Else
                    ' With an empty first slot, the second slot selects one of the parameter's
                    ' option pairs, and the pair's mName supplies the display text.
                    Dim pvwert As UserParaValuePair = tempuntergruppe.getUserParaValuePair(i + 1, mSpsParas(i * 2 + 4))
                    'look for "*n"
                    If pvwert.mName.Contains("*n") Then
                        ' "*n" in the option text is replaced by a space and the raw value.
                        ' "Greifer *n" with value "3" becomes "Greifer  3".
                        myReturn += pvwert.mName.Replace("*n", " " + mSpsParas.Item(i * 2 + 4))
                    Else
                        myReturn += tempumetxt.mName + " "
                        myReturn += pvwert.mName
                    End If

                End If
                ' The unit from the INI section follows either form.
                If tempumetxt.mUnit <> "" Then
                    myReturn += " " + tempumetxt.mUnit
                End If
                myReturn += " "
            End If
        Next

        'für p10
        Dim tempump10 As UserIniFilePara = tempuntergruppe.getUserIniFilePara("[P10]")
        ' In Visual Basic string comparison Nothing equals "", so a P10 section without a NAME
        ' line adds no name.
        If tempump10.mName <> "" Then
            myReturn += tempump10.mName + " "
        End If
        ' Only EIN or AUS are looked up as options; any other P10 value is printed raw, with index
        ' 23 added when the list has exactly 24 entries.
        If mSpsParas.Item(21) <> "EIN" And mSpsParas.Item(21) <> "AUS" Then
            myReturn += "P10="
            myReturn += mSpsParas.Item(21)
            myReturn += mSpsParas.Item(22)
            If mSpsParas.Count = 24 Then
                myReturn += mSpsParas.Item(23)
            End If
        Else
            Dim pvwert As UserParaValuePair = tempuntergruppe.getUserParaValuePair(10, mSpsParas(21))
            If pvwert.mName = "*n" Then
                myReturn += mSpsParas(21)
            Else
                myReturn += pvwert.mName
            End If
        End If

        Return myReturn
    End Function

    Public Overrides Function createStartLineM() As Boolean
        ' The FOLD line carries the "%{E}" marker, always joins the names with ".", writes "Pn= "
        ' with a space and ends with ",3:USER". It returns True, unlike createStartLine.
        mSrcUnit.mStartLine = ("   " + ";FOLD ")
        mSrcUnit.mStartLine += getStartLinePart1()
        mSrcUnit.mStartLine += " " + ";%{E}%MKUKATPVW %CVW_SPS %VUSER %P 2:"
        'für die Bennenung
        mSrcUnit.mStartLine += mSpsParas.Item(0) + "."
        mSrcUnit.mStartLine += mSpsParas.Item(1) + " "
        ' The subgroup name already ends with a space, so two spaces come before "CN=".
        mSrcUnit.mStartLine += " " + "CN=" + mSpsParas.Item(2) + " "
        For i = 0 To 8
            mSrcUnit.mStartLine += "P" + CStr(i + 1) + "= "
            mSrcUnit.mStartLine += mSpsParas.Item(i * 2 + 3)
            mSrcUnit.mStartLine += mSpsParas.Item(i * 2 + 4)
            mSrcUnit.mStartLine += " "
        Next
        mSrcUnit.mStartLine += "P10="
        mSrcUnit.mStartLine += mSpsParas.Item(21)
        mSrcUnit.mStartLine += mSpsParas.Item(22)
        If mSpsParas.Count = 24 Then
            mSrcUnit.mStartLine += mSpsParas.Item(23)
        End If
        mSrcUnit.mStartLine += ",3:USER"

        Return True
    End Function

    Public Overrides Function createStartLine() As Boolean
        'definieren der Startlines
        mSrcUnit.mStartLine = ("      " + ";FOLD 1: ")
        mSrcUnit.mStartLine += getStartLinePart1()
        mSrcUnit.mStartLine += " " + ";%{SE}%MKUKATPVW %CVW_SPS %VUSER %P 2:"
        mSrcUnit.mStartLine += mSpsParas.Item(0)
        If mSpsParas(1) <> "" Then
            mSrcUnit.mStartLine += "."
        End If
        mSrcUnit.mStartLine += mSpsParas.Item(1)
        mSrcUnit.mStartLine += " " + "CN=" + mSpsParas(2) + " "
        For i = 0 To 8
            mSrcUnit.mStartLine += "P" + CStr(i + 1) + "="
            mSrcUnit.mStartLine += mSpsParas.Item(i * 2 + 3)
            mSrcUnit.mStartLine += mSpsParas.Item(i * 2 + 4)
            mSrcUnit.mStartLine += " "
        Next
        mSrcUnit.mStartLine += "P10="
        mSrcUnit.mStartLine += mSpsParas.Item(21)
        mSrcUnit.mStartLine += mSpsParas.Item(22)
        If mSpsParas.Count = 24 Then
            mSrcUnit.mStartLine += mSpsParas.Item(23)
        End If
        mSrcUnit.mStartLine += ",3: USER"
        Return False
    End Function

    Public Overrides Function getUserParas(ByVal aParaBlock As String) As Boolean
        Dim cmnRegEx As New System.Text.RegularExpressions.Regex("CN=")
        'jetzt die parameter einlesen
        'structure abgleich: hg . ug_name CN= p1 name = wert p2 ... name = wert p10 = ON
        mSpsParas.Clear()
        Dim tempStr As String = ""
        Dim i As Integer = 0
        ' The block must contain at least one "."; otherwise parsing stops with an exception.
        Dim tempStrArray() As String = aParaBlock.Split("."c)
        If tempStrArray.Length < 2 Then
            Throw New Exception("'.' fehlt")
        End If
        ' Two empty entries reserve indexes 0 and 1, so the CN digits land at index 2 as the
        ' start-line builders expect.
        mSpsParas.Add("")
        mSpsParas.Add("")
        Dim mresu As System.Text.RegularExpressions.Match = cmnRegEx.Match(aParaBlock)
        If mresu.Success Then
            ' Without "CN=" the scan starts at 0 and uses the first "=" in the block.
            i = mresu.Index
        End If

        'welche hg
        tempStr = ""
        For i = i To aParaBlock.Length - 1
            If aParaBlock.Chars(i) = "=" Then
                Exit For
            End If
        Next
        i += 1
        For i = i To aParaBlock.Length - 1
            If aParaBlock.Chars(i) <> " " Then
                Exit For
            End If
        Next
        ' Collects the unbroken run of characters contained in ziffern after the "=" and any
        ' spaces; for "CN=101 P1=" this gives "101".
        For i = i To aParaBlock.Length - 1
            If ziffern.Contains(aParaBlock.Chars(i)) Then
                tempStr += aParaBlock.Chars(i)
            Else
                Exit For
            End If
        Next
        'die Hg einlesen
        mSpsParas.Add(tempStr)

        Dim hgNum As String = getHauptgruppenZiffern(tempStr)
        ' Me always passes this test because the class inherits UserSpsUnit8. Integer.Parse throws
        ' when hgNum is not numeric, and subtracting 1 turns the 1-based number into a list
        ' position.
        If TypeOf Me Is UserSpsUnit8 Then
            Dim tempHg As UserHauptGruppe = Nothing
            Select Case mSpsType
                Case SpsUnit.SpsTypes.UserPara_10
                    tempHg = mMainForm.mIoSettings.mUserIniFile10.getHauptGruppe(Integer.Parse(hgNum) - 1)
                    getHauptUgrName(tempStr, tempHg)
                Case SpsUnit.SpsTypes.Makro_User_S
                    tempHg = mMainForm.mIoSettings.mMakroUserSIniFile83.getHauptGruppe(Integer.Parse(hgNum) - 1)
                    getHauptUgrName(tempStr, tempHg)
                Case SpsUnit.SpsTypes.Makro_User_R
                    tempHg = mMainForm.mIoSettings.mMakroUserRIniFile83.getHauptGruppe(Integer.Parse(hgNum) - 1)
                    getHauptUgrName(tempStr, tempHg)
            End Select
        End If
        'start ug -> '='
        For paraIdx As Integer = 0 To 8
            ' Each pass looks for the next "=" from the current i and starts the parameter parse
            ' just after it.
            For i = i To aParaBlock.Length - 1
                If aParaBlock.Chars(i) = "=" Then
                    Exit For
                End If
            Next
            i += 1
            getAnaPara(i, aParaBlock)
        Next paraIdx

        'die zweite logik
        tempStr = ""
        ' P10 is read after the next "=" by the logic parser, not the analog one.
        For i = i To aParaBlock.Length - 1
            If aParaBlock.Chars(i) = "=" Then
                Exit For
            End If
        Next
        i += 1
        getLogicPara(i, aParaBlock)

        Return True
    End Function
End Class
