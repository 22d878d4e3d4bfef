' Converts one user command fold between its start-line text and the parameter list mSpsParas, and
' writes the fold's start line and call lines back out. A constructor takes the text between "%P"
' and the next comma via getParaPart and passes it to getUserParas. getUserParas fills mSpsParas
' and resolves group names through the ini data held by mMainForm.mIoSettings. The createStartLine
' variants, createParaLine and the line builders then read mSpsParas, so they need the parsing
' step to have run first. mSpsParas holds the title at 0, the subgroup name at 1 and the group
' code at 2, then slot pairs 3..14 for P1..P6 and slot 15 onward for P7. UserSpsUnit8 swaps in the
' macro ini files and the macro line formats, and UserUnterGruppe answers the per-parameter
' lookups.
Imports System.Text.RegularExpressions

Public Class UserSpsUnit
    Inherits SpsUnit
    ''' <summary>
    ''' Number of user parameters. Both constructors overwrite the default 7 with the main form's
    ''' value, and createParaLine switches its slot indices when it is 10.
    ''' </summary>
    Public mUserParas As Integer = 7

    ''' <summary>
    ''' Parses the start line of an existing fold, so the fold is already held in aSrcUnit and only
    ''' mSpsParas has to be built.
    ''' </summary>
    Sub New(ByVal aSrcUnit As SrcUnit, ByVal aMainForm As MainFormExt, ByVal aArchivType As Globals.ArchivTypes, ByVal aSpsType As SpsUnit.SpsTypes)
        MyBase.New(aSrcUnit, aMainForm, aArchivType)
        mSpsType = aSpsType
        mUserParas = aMainForm.mUserParas

        getUserParas(getParaPart(aSrcUnit.mStartLine))
    End Sub
    ''' <summary>
    ''' Builds a fold from a single line of text: a new SrcUnit is created from it and given the
    ''' ";ENDFOLD" end line before the parameters are parsed.
    ''' </summary>
    Sub New(ByVal aLine As String, ByVal aMainForm As MainFormExt, ByVal aArchivType As Globals.ArchivTypes, ByVal aSpsType As SpsUnit.SpsTypes)
        MyBase.New(Nothing, aMainForm, aArchivType)
        mSpsType = aSpsType
        mUserParas = aMainForm.mUserParas
        mSrcUnit = New SrcUnit(aLine)
        mSrcUnit.mEndLine = ";ENDFOLD"
        getUserParas(getParaPart(aLine))
    End Sub
    ''' <summary>
    ''' Returns the trimmed parameter text of a start line. With "%P" present, it takes the text
    ''' after the first ":" that follows it, up to the next ",". For text written by
    ''' createStartLine, that is the part between " %P 2:" and ",3:USER". Without "%P", it drops a
    ''' leading run of spaces, digits and colons and keeps the rest up to "[", so "  12: abc [x"
    ''' gives "abc".
    ''' </summary>
    Function getParaPart(ByVal aLine As String) As String
        Dim aTest As String = " :0123456789"
        Dim aParaBuilder As New System.Text.StringBuilder(30)
        Dim i As Integer
        'Nur Parameternummer
        i = aLine.IndexOf("%P")

        'Falls keine Parameter vorhanden
        If i = -1 Then
            ' Stops at the first character that is not a space, colon or digit, so i is left on
            ' the first character of the text to keep.
            For i = 0 To aLine.Length - 1
                If Not aTest.Contains(aLine(i)) Then Exit For
            Next
            ' Copies up to, but not including, "[" or the end of the line.
            For i = i To aLine.Length - 1
                If aLine(i) = "[" Then Exit For
                aParaBuilder.Append(aLine(i))
            Next
        Else
            'Erste Parameter überlesen
            For i = i To aLine.Length - 1
                ' The scan begins at "%P" itself, so this finds the colon after the parameter
                ' number, as in "%P 2:". The step past it keeps the colon out of the result.
                If aLine(i) = ":" Then
                    i = i + 1
                    Exit For
                End If
            Next
            ' Collects until the first comma. Commas are not allowed inside the parameter text,
            ' because the first one ends it.
            For i = i To aLine.Length - 1
                If aLine(i) = "," Then Exit For
                aParaBuilder.Append(aLine(i))
            Next
        End If

        ' Trimming drops the space that createStartLine writes before ",3:USER" when there is no
        ' P8.
        getParaPart = aParaBuilder.ToString.Trim

    End Function
    ''' <summary>
    ''' Gets the main group digits from a group code. The first digit is always taken, and the
    ''' second as well only for a four-character code: "101" gives "1" and "1203" gives "12". The
    ''' last two digits are the subgroup, which getHauptUgrName reads.
    ''' </summary>
    Function getHauptgruppenZiffern(ByVal aPara As String) As String
        getHauptgruppenZiffern = ""
        getHauptgruppenZiffern &= aPara(0)
        If aPara.Length = 4 Then getHauptgruppenZiffern &= aPara(1)
        ' The whole code is parsed here, so a non-numeric code throws from Integer.Parse and a
        ' code of zero or below throws this exception.
        If Integer.Parse(aPara) < 1 Then Throw New Exception("Invalid UserMain Group number")
    End Function
    ''' <summary>
    ''' Rebuilds mSpsParas from a parameter block. The first three slots are reserved, then the six
    ''' analog parameters and the logic parameter are read from successive "=" signs. Blocks with a
    ''' dot also carry a P8 group code, which names the main group and subgroup through the ini
    ''' file.
    ''' </summary>
    Overridable Function getUserParas(ByVal aParaBlock As String) As Boolean
        Dim aStandard As Boolean = False
        Dim aRegX As New Regex("P\s*1\s*=") 'kann auch Leerzeichen haben
        Dim aCellBuilder As New System.Text.StringBuilder(30)
        Dim i As Integer
        Dim aMatch As Match
        mSpsParas.Clear()
        'Teilen nach %P, Nur Titel bei Standard User Parameter, ansonsten 1. Teil lesen(vor %P)

        If aParaBlock.Split(New Char() {"."c}).Length < 2 Then
            ' With no dot there is no "title.subgroup" pair, so the block is treated as a standard
            ' user parameter: the text before the first space becomes the title, and the group
            ' code defaults to "101".
            aStandard = True
            For i = 0 To aParaBlock.Length - 1
                If aParaBlock(i) = " " Then Exit For
                aCellBuilder.Append(aParaBlock(i))
            Next
            mSpsParas.Add(aCellBuilder.ToString)
            mSpsParas.Add("")
            mSpsParas.Add("101")
        Else
            'ersten Dummy 1. Parameter hinzufügen
            'Erster UserParameter ist der Titel welcher verwendet wird
            mSpsParas.Add("")
            ' Placeholders only: slots 0 and 1 are filled by getHauptUgrName and slot 2 by the
            ' group code read below.
            mSpsParas.Add("")
            mSpsParas.Add("Dummy für Letzten Parameter")
        End If

        ' The scan starts at "P1=" even if text before it contains "=". Without a match, i stays
        ' at 0 in the dotted case, or just past the title in the standard case.
        aMatch = aRegX.Match(aParaBlock)
        If aMatch.Success Then i = aMatch.Index

        '3*Alog P1 + 1 Vergleichswert pro Analogparameter lesen
        For j As Integer = 0 To 5
            ' Moves to the next "=", so each pass reads P1 through P6 in turn.
            For i = i To aParaBlock.Length - 1
                If aParaBlock(i) = "=" Then Exit For
            Next
            i = i + 1
            ' getAnaPara gets the position just after the "=". The next pass scans on from i, so
            ' the parameters are taken in the order they appear in the block.
            getAnaPara(i, aParaBlock)
        Next

        'Logik Parameter lesen
        aCellBuilder.Clear()
        ' The seventh "=" belongs to P7, which is read as a logic parameter. Later methods expect
        ' slots 15, 16 and sometimes 17 to hold it, giving 17 or 18 entries in all.
        For i = i To aParaBlock.Length - 1
            If aParaBlock(i) = "=" Then Exit For
        Next
        i = i + 1
        getLogicPara(i, aParaBlock)


        ' Only dotted blocks have a P8 group code after the logic parameter. In the standard case
        ' the title and "101" set above stay in place.
        If Not aStandard Then
            aCellBuilder.Clear()
            'Übergangene Rest lesen
            For i = i To aParaBlock.Length - 1
                If aParaBlock(i) = "=" Then Exit For
            Next

            ' Skips the "=" and any spaces after it, so "P8= 1203" and "P8=1203" read alike.
            For i = i + 1 To aParaBlock.Length - 1
                If aParaBlock(i) <> " " Then Exit For
            Next

            ' Reads the group code as the run of characters found in ziffern.
            For i = i To aParaBlock.Length - 1
                If Not ziffern.Contains(aParaBlock(i)) Then Exit For
                aCellBuilder.Append(aParaBlock(i))
            Next
            If aCellBuilder.Length <> 3 And aCellBuilder.Length = 0 Then aCellBuilder.Append("101")
            'Hauptgruppe/Untergruppe bestimmen
            Dim aHauptGruppenZiffern As String = getHauptgruppenZiffern(aCellBuilder.ToString)

            ' UserSpsUnit8 picks the ini file by mSpsType, while the base class always uses
            ' mUserIniFile7. The groups are zero-based, so code "1203" looks up main group index
            ' 11.
            If TypeOf Me Is UserSpsUnit8 Then
                Select Case CType(Me, UserSpsUnit8).mSpsType
                    Case SpsTypes.VW_USER
                        If mMainForm.mIoSettings.mUserIniFile7 Is Nothing Then Throw New Exception("vw_user.ini wurde nicht gelesen")
                        Dim aUserHauptGr As UserHauptGruppe = mMainForm.mIoSettings.mUserIniFile7.getHauptGruppe(Integer.Parse(aHauptGruppenZiffern) - 1)
                        getHauptUgrName(aCellBuilder.ToString, aUserHauptGr)
                    Case SpsTypes.VW_USR_S_Makro
                        If mMainForm.mIoSettings.mMakroUserSIniFile8 Is Nothing Then Throw New Exception("VW_USR_S_Makro.ini wurde nicht gelesen")
                        Dim aUserHauptGr As UserHauptGruppe = mMainForm.mIoSettings.mMakroUserSIniFile8.getHauptGruppe(Integer.Parse(aHauptGruppenZiffern) - 1)
                        getHauptUgrName(aCellBuilder.ToString, aUserHauptGr)
                    Case SpsTypes.VW_USR_R_Makro
                        If mMainForm.mIoSettings.mMakroUserRIniFile8 Is Nothing Then Throw New Exception("VW_USR_R_Makro.ini wurde nicht gelesen")
                        Dim aUserHauptGr As UserHauptGruppe = mMainForm.mIoSettings.mMakroUserRIniFile8.getHauptGruppe(Integer.Parse(aHauptGruppenZiffern) - 1)
                        getHauptUgrName(aCellBuilder.ToString, aUserHauptGr)
                End Select
            Else
                If mMainForm.mIoSettings.mUserIniFile7 Is Nothing Then Throw New Exception("vw_user.ini wurde nicht gelesen")
                Dim aUserHauptGr As UserHauptGruppe = mMainForm.mIoSettings.mUserIniFile7.getHauptGruppe(Integer.Parse(aHauptGruppenZiffern) - 1)

                getHauptUgrName(aCellBuilder.ToString, aUserHauptGr)
            End If


            ' Keeps the raw group code so that createStartLine and createParaLine can write it
            ' back as P8.
            mSpsParas(2) = aCellBuilder.ToString
        Else
            ' Without a loaded ini file, a standard block gets the fixed title "VW_USER" and no
            ' subgroup name lookup.
            If mMainForm.mIoSettings.mUserIniFile7 Is Nothing Then
                mSpsParas(0) = "VW_USER"
            Else
                ' The standard case always resolves to the first main group and its first
                ' subgroup, the same as code "101".
                Dim aUserHauptGr As UserHauptGruppe = mMainForm.mIoSettings.mUserIniFile7.getHauptGruppe(0)
                getHauptUgrName("101", aUserHauptGr)
            End If
        End If

        Return True
    End Function
    ''' <summary>
    ''' Fills mSpsParas(0) and mSpsParas(1) from the ini data. The subgroup is the last two digits
    ''' of the code, so "101" gives "01", which is subgroup index 0, and "1203" gives index 2. This
    ''' method expects slots 0 and 1 to exist already, and it throws when either group is missing.
    ''' </summary>
    Sub getHauptUgrName(ByVal aParameter As String, ByVal aHauptGruppe As UserHauptGruppe)
        If aHauptGruppe Is Nothing Then Throw New Exception(MyLocals.USHaupt & aParameter & MyLocals.USNotfound)
        ' The code must have at least two characters. A shorter code makes Substring throw.
        Dim aUgrpZiffer As String = aParameter.Substring(aParameter.Length - 2)
        If Integer.Parse(aUgrpZiffer) < 1 Then Throw New Exception("User Sub group number wrong")
        Dim aUserUntergr As UserUnterGruppe = aHauptGruppe.getUnterGruppe(Integer.Parse(aUgrpZiffer) - 1)
        If aUserUntergr Is Nothing Then Throw New Exception(MyLocals.USUnter & aParameter.Substring(1) & MyLocals.USNotfound)
        mSpsParas(0) = aHauptGruppe.mTitel
        mSpsParas(1) = aUserUntergr.mName
    End Sub
    ''' <summary>
    ''' Builds the readable part of the start line from the ini data: the visible parameters of
    ''' P1..P6 are shown either as "Pn=" plus the type and value, or as option text from the ini
    ''' file. P7 follows. The main group and subgroup are looked up by the names stored in slots 0
    ''' and 1.
    ''' </summary>
    Overridable Function getStartLinePart1() As String
        Dim aLine As String = ""
        'Titel und Menüname schreiben
        If mArchivType <> Globals.ArchivTypes.VKRC3 Or mSrcUnit.mArchivType = Globals.ArchivTypes.VKRC34 Then
            aLine = mSpsParas(0)
            aLine &= "_"
            aLine &= mSpsParas(1) & " "
        End If

        Dim aHauptGruppe As UserHauptGruppe = mMainForm.mIoSettings.mUserIniFile7.getHauptGruppe(mSpsParas(0))
        If aHauptGruppe Is Nothing Then Throw New Exception(MyLocals.UIHauptgr)
        Dim aUnterGruppe As UserUnterGruppe = aHauptGruppe.getUnterGruppe(mSpsParas(1))
        If aUnterGruppe Is Nothing Then Throw New Exception(MyLocals.USUnter & MyLocals.USNotfound)
        For i = 0 To 5
            Dim aIniFilePara As UserIniFilePara = aUnterGruppe.getUserIniFilePara("[P" & i + 1 & "]")
            If aIniFilePara.mVisible Then
                'Falls NormalVariable
                If mSpsParas(i * 2 + 3) <> "" Then
                    ' A non-empty type slot means a variable-style parameter, for example "P3="
                    ' followed by the contents of slots 7 and 8.
                    aLine &= "P" & i + 1 & "="
                    aLine &= mSpsParas(i * 2 + 3)
                    aLine &= mSpsParas(i * 2 + 4)
                Else
                    'Texteparameter
                    Dim aValuePair As UserParaValuePair = aUnterGruppe.getUserParaValuePair(i + 1, mSpsParas(i * 2 + 4))
                    'Text mit *Variable
                    If aValuePair.mName.Contains("*n") Then
                        ' An option text containing "*n" shows the stored value in place of "*n".
                        ' Otherwise the parameter name and the option text are written out.
                        aLine &= aValuePair.mName.Replace("*n", mSpsParas(i * 2 + 4))
                    Else
                        'Text ohne variable
                        aLine &= aIniFilePara.mName
                        aLine &= aValuePair.mName
                    End If
                End If
                ' The unit comes from the ini entry and follows the value with a space in between.
                If aIniFilePara.mUnit <> "" Then aLine &= " " & aIniFilePara.mUnit
                aLine &= " "
            End If
        Next


        Dim aIniFilePara6 As UserIniFilePara = aUnterGruppe.getUserIniFilePara("[P7]")
        'Falls letzter Boolean Variable
        If mSpsParas(15) = "EIN" Or mSpsParas(15) = "AUS" Then
            ' "EIN" or "AUS" in slot 15 is written on its own, and gets a "P7=" prefix only under
            ' this archive condition.
            If mArchivType = Globals.ArchivTypes.VKRC3 Or mSrcUnit.mArchivType = Globals.ArchivTypes.VKRC34 Then
                aLine &= "P7="
            End If

            aLine &= mSpsParas(15)
            'Zuweisung einer Variable oder ähnliches
        Else
            ' Every other P7 is written as an assignment from slots 15 and 16, plus slot 17 when
            ' the list has 18 entries.
            aLine &= ("P7=")
            aLine &= mSpsParas(15)
            aLine &= mSpsParas(16)
            If mSpsParas.Count = 18 Then
                aLine &= mSpsParas(17)
            End If
        End If

        Return aLine
    End Function


    ''' <summary>
    ''' Builds the VKRC3 text from mSpsParas alone, with no ini lookups, and always writes every
    ''' parameter as "Pn= " plus both of its slots.
    ''' </summary>
    Private Function getViewPart3() As String
        Dim aLine As String
        aLine = "VW_USER "
        For i As Integer = 0 To 5
            aLine &= "P" & i + 1 & "= "
            aLine &= mSpsParas(i * 2 + 3)
            aLine &= mSpsParas(i * 2 + 4)
            aLine &= " "
        Next


        aLine &= "P7="
        aLine &= mSpsParas(15)
        aLine &= mSpsParas(16)
        If mSpsParas.Count = 18 Then
            aLine &= mSpsParas(17)
        End If

        getViewPart3 = aLine
    End Function

    ''' <summary>
    ''' Writes a VKRC3 start line that holds the same text twice, once as the visible fold title and
    ''' once after " %P 2:". getParaPart reads back the second copy.
    ''' </summary>
    Function createStartLine3() As Boolean
        Dim aStartLinePart As String = getViewPart3()

        mSrcUnit.mStartLine = "      ;FOLD 1: "
        mSrcUnit.mStartLine &= aStartLinePart

        mSrcUnit.mStartLine &= " ;%{SE}%MKUKATPVW %CVW_SPS %VUSER %P 2:" & aStartLinePart _
            & ",3:    USER"


        Return True
    End Function


    ''' <summary>
    ''' Rewrites mSrcUnit.mStartLine from mSpsParas. The text after " %P 2:" is the format that
    ''' getParaPart and getUserParas parse, so the two must change together.
    ''' </summary>
    Overridable Function createStartLine() As Boolean

        ' Slots up to 16 are read below, so at least 17 entries are needed.
        If mSpsParas.Count < 17 Then Throw New Exception("Falsche Anzahl UserParameter in createStartLine(User)")
        ' The VKRC3 layout is used without the ini file, through createStartLine3.
        If mArchivType = Globals.ArchivTypes.VKRC3 Or mSrcUnit.mArchivType = Globals.ArchivTypes.VKRC34 And mMainForm.mIoSettings.mUserIniFile7 Is Nothing Then
            Return createStartLine3()
        End If
        'Parameter 1-7 in Startline schreiben
        mSrcUnit.mStartLine = "      ;FOLD 1: "
        mSrcUnit.mStartLine &= getStartLinePart1()
        mSrcUnit.mStartLine &= " ;%{SE}%MKUKATPVW %CVW_SPS %VUSER %P 2:"
        mSrcUnit.mStartLine &= mSpsParas(0)
        ' The dot between title and subgroup is what sends a reparse into the dotted branch of
        ' getUserParas. Archives up to VKRC32 get neither the dot nor P8, so they parse back as
        ' standard parameters, unless another part contains a dot.
        If mSpsParas(1) <> "" And mArchivType > Globals.ArchivTypes.VKRC32 Then mSrcUnit.mStartLine &= "."
        mSrcUnit.mStartLine &= mSpsParas(1) & " "
        For i As Integer = 0 To 5
            mSrcUnit.mStartLine &= "P" & i + 1 & "= "
            mSrcUnit.mStartLine &= mSpsParas(i * 2 + 3)
            mSrcUnit.mStartLine &= mSpsParas(i * 2 + 4)
            mSrcUnit.mStartLine &= " "
        Next


        mSrcUnit.mStartLine &= "P7="
        mSrcUnit.mStartLine &= mSpsParas(15)
        mSrcUnit.mStartLine &= mSpsParas(16)
        If mSpsParas.Count = 18 Then
            mSrcUnit.mStartLine &= mSpsParas(17)
        End If
        ' P8 carries the group code for newer archives. getUserParas reads it as the last "="
        ' value.
        If mArchivType > Globals.ArchivTypes.VKRC32 Then
            mSrcUnit.mStartLine &= " P8="
            mSrcUnit.mStartLine &= mSpsParas(2)
        End If
        ' The comma ends the text that getParaPart collects.
        mSrcUnit.mStartLine &= ",3:USER"

        Return True
    End Function


    ''' <summary>
    ''' Replaces the trigger rows with two calls of the same parameter line, one for VW_USER and one
    ''' for VW_USR_R. aParaLine is expected to end with the ")" that createParaLine appends.
    ''' </summary>
    Function createUserTrigLines(ByVal aParaLine As String) As Boolean
        mSrcUnit.mTrigRows.Clear()
        Dim aLine As String = "            VW_USER(#USR_TRIG,"
        Dim aMRLine As String = "            VW_USR_R(#USR_TRIG,"

        Dim aNewSrcUnit As New SrcUnit(aLine & aParaLine)
        Dim aMRSrcUnit As New SrcUnit(aMRLine & aParaLine)
        mSrcUnit.mTrigRows.Add(aNewSrcUnit)
        mSrcUnit.mTrigRows.Add(aMRSrcUnit)


        Return True
    End Function

    'Paraline in MAIN und ADV stehen alle Usersparameter drin 
    Function getUserMainLines(ByVal aParaLine As String) As List(Of SrcUnitBase)
        ' Unlike createUserTrigLines, this leaves mSrcUnit unchanged and returns new units for the
        ' caller to place.
        Dim aLine As String = "         VW_USER(#USR_MAIN,"
        Dim aMRLine As String = "         VW_USR_R(#USR_MAIN,"

        Dim aMainSrcUnit As New SrcUnit(aLine & aParaLine)
        Dim aMainMRSrcUnit As New SrcUnit(aMRLine & aParaLine)
        Dim aListe As New List(Of SrcUnitBase)
        aListe.Add(aMainSrcUnit)
        aListe.Add(aMainMRSrcUnit)
        Return aListe
    End Function

    ''' <summary>
    ''' Builds the same pair as getUserMainLines, with #USR_ADV instead of #USR_MAIN, and also
    ''' leaves mSrcUnit unchanged.
    ''' </summary>
    Function getUserAdvLines(ByVal aParaLine As String) As List(Of SrcUnitBase)
        Dim aLine As String = "         VW_USER(#USR_ADV,"
        Dim aMRLine As String = "         VW_USR_R(#USR_ADV,"

        Dim aAdvSrcUnit As New SrcUnit(aLine & aParaLine)
        Dim aAdvMRSrcUnit As New SrcUnit(aMRLine & aParaLine)
        Dim aListe As New List(Of SrcUnitBase)


        aListe.Add(aAdvSrcUnit)
        aListe.Add(aAdvMRSrcUnit)
        Return aListe
    End Function

    ''' <summary>
    ''' Builds the argument list for the call lines: an optional group code, one entry per analog
    ''' parameter, then the logic parameter and a closing ")". The result is also stored in
    ''' mSrcUnit.mUserParaRow.
    ''' </summary>
    Function createParaLine() As String
        ' Index of the slot checked for "!", and the minimum list size. With 7 parameters these
        ' are 15 and 17, and with 10 parameters they are 21 and 23.
        Dim aWaitFalse As Integer = 15
        Dim aWaittrue As Integer = 17
        If mUserParas = 10 Then
            aWaitFalse = 21
            aWaittrue = 23
        End If
        If mSpsParas.Count < aWaittrue Then Throw New Exception("Not enough Parameters for VWUser Paraline")

        Dim aParaLine As String = ""
        ' The group code is passed first only for archives newer than VKRC32, which matches where
        ' createStartLine writes P8.
        If mArchivType > Globals.ArchivTypes.VKRC32 Then aParaLine &= mSpsParas(2) & ","


        ' Covers every parameter except the last, which is the logic one. With 7 parameters, that
        ' is slots 3..14.
        For i = 0 To mUserParas - 2
            If mSpsParas(i * 2 + 3) = "" Then
                aParaLine &= mSpsParas(i * 2 + 4)
            Else
                ' A typed parameter is formatted with the AnalogVariable pattern at the same index
                ' as its type in AnalogTypes. An unknown type adds nothing, but its comma is still
                ' written, so the positions stay fixed.
                For j = 0 To AnalogTypes.Length - 1
                    If mSpsParas(i * 2 + 3) = AnalogTypes(j) Then
                        Dim aNewPara As String = String.Format(AnalogVariable(j), mSpsParas(i * 2 + 4))
                        aParaLine &= (aNewPara)
                        Exit For
                    End If
                Next
            End If
            aParaLine &= ","
        Next
        ' A "!" in the check slot negates the logic parameter with "NOT ".
        If mSpsParas(aWaitFalse) = "!" Then aParaLine &= ("NOT ")

        ' The logic type is taken from the second-to-last entry and its argument from the last.
        ' This works for both a 17-entry and an 18-entry list.
        If mSpsParas(mSpsParas.Count - 2) = LogicTypes(0) Then
            aParaLine &= LogicVariable(0)
        ElseIf mSpsParas(mSpsParas.Count - 2) = LogicTypes(1) Then
            aParaLine &= LogicVariable(1)
        Else
            For i = 2 To LogicTypes.Length - 1
                If mSpsParas(mSpsParas.Count - 2) = LogicTypes(i) Then
                    aParaLine &= String.Format(LogicVariable(i), mSpsParas(mSpsParas.Count - 1))
                End If
            Next
        End If
        ' This closes the "(" opened by the call prefixes in createUserTrigLines and the line
        ' builders.
        aParaLine &= (")")

        mSrcUnit.mUserParaRow = aParaLine
        Return aParaLine
    End Function
End Class
''' <summary>
''' Macro variant: looks up groups in the ini file chosen by mSpsType, and writes the macro start
''' line and the macro call lines.
''' </summary>
Public Class UserSpsUnit8
    Inherits UserSpsUnit
    Sub New(ByVal aSrcUnit As SrcUnit, ByVal aMainForm As MainFormExt, ByVal aArchvType As Globals.ArchivTypes, ByVal aSpsType As SpsUnit.SpsTypes)
        MyBase.New(aSrcUnit, aMainForm, aArchvType, aSpsType)
    End Sub
    Sub New(ByVal aLine As String, ByVal aMainForm As MainFormExt, ByVal aKRCType As Globals.ArchivTypes, ByVal aSpsType As SpsUnit.SpsTypes)
        MyBase.New(aLine, aMainForm, aKRCType, aSpsType)
        ' The base constructor already sets this end line.
        mSrcUnit.mEndLine = ";ENDFOLD"
    End Sub

    ''' <summary>
    ''' Same layout as the base version, except that the title and subgroup are joined by a space,
    ''' the group file depends on mSpsType, and the P7 name and option text come from the ini file.
    ''' </summary>
    Overrides Function getStartLinePart1() As String
        Dim aLine As String = ""
        'Titel und Menüname schreiben

        aLine = mSpsParas(0)
        aLine &= " "
        aLine &= mSpsParas(1) & " "


        Dim aHauptGruppe As UserHauptGruppe = Nothing
        ' Only the three handled types set aHauptGruppe. Any other type leaves it Nothing, which
        ' makes the next check throw.
        Select Case mSpsType
            Case SpsTypes.VW_USER
                aHauptGruppe = mMainForm.mIoSettings.mUserIniFile7.getHauptGruppe(mSpsParas(0))
            Case SpsTypes.VW_USR_R_Makro
                aHauptGruppe = mMainForm.mIoSettings.mMakroUserRIniFile8.getHauptGruppe(mSpsParas(0))
            Case SpsTypes.VW_USR_S_Makro
                aHauptGruppe = mMainForm.mIoSettings.mMakroUserSIniFile8.getHauptGruppe(mSpsParas(0))
        End Select

        If aHauptGruppe Is Nothing Then Throw New Exception(MyLocals.USHaupt & MyLocals.USNotfound)
        Dim aUnterGruppe As UserUnterGruppe = aHauptGruppe.getUnterGruppe(mSpsParas(1))
        If aUnterGruppe Is Nothing Then Throw New Exception(MyLocals.USUnter & MyLocals.USNotfound)
        For i = 0 To 5
            Dim aIniFilePara As UserIniFilePara = aUnterGruppe.getUserIniFilePara("[P" & i + 1 & "]")
            If aIniFilePara.mVisible Then
                'Falls NormalVariable
                If mSpsParas(i * 2 + 3) <> "" Then
                    aLine &= "P" & i + 1 & "="
                    aLine &= mSpsParas(i * 2 + 3)
                    aLine &= mSpsParas(i * 2 + 4)
                Else
                    'Texteparameter
                    Dim aValuePair As UserParaValuePair = aUnterGruppe.getUserParaValuePair(i + 1, mSpsParas(i * 2 + 4))
                    'Text mit *Variable
                    If aValuePair.mName.Contains("*n") Then
                        ' Unlike the base class, a space is put in before the value that replaces
                        ' "*n".
                        aLine &= aValuePair.mName.Replace("*n", " " & mSpsParas(i * 2 + 4))
                    Else
                        'Text ohne variable
                        aLine &= aIniFilePara.mName & " "
                        aLine &= aValuePair.mName
                    End If
                End If
                If aIniFilePara.mUnit <> "" Then aLine &= " " & aIniFilePara.mUnit
                aLine &= " "
            End If
        Next

        Dim aIniFilePara6 As UserIniFilePara = aUnterGruppe.getUserIniFilePara("[P7]")
        ' A named P7 is labelled with its ini name before its value.
        If aIniFilePara6.mName <> "" Then
            aLine &= aIniFilePara6.mName & " "

        End If


        'Falls letzter Boolean Variable
        If mSpsParas(15) <> "EIN" And mSpsParas(15) <> "AUS" Then
            aLine &= ("P7=")
            aLine &= mSpsParas(15)
            aLine &= mSpsParas(16)
            If mSpsParas.Count = 18 Then
                aLine &= mSpsParas(17)
            End If
            'Zuweisung einer Variable  oder so
        Else
            ' For "EIN" or "AUS", the P7 option text is shown, unless that text is just "*n", in
            ' which case the raw value is written.
            Dim aValuePair As UserParaValuePair = aUnterGruppe.getUserParaValuePair(7, mSpsParas(15))
            If aValuePair.mName = "*n" Then
                aLine &= mSpsParas(15)
            Else
                aLine &= aValuePair.mName
            End If

        End If

        Return aLine
    End Function

    ''' <summary>
    ''' Macro start line: the dot and P8 are always written, whatever the archive type. That way
    ''' getUserParas always takes the dotted branch on reparse.
    ''' </summary>
    Overridable Function createStartLineM() As Boolean
        If mSpsParas.Count < 17 Then Throw New Exception("Falsche Anzahl UserParameter in createStartLine(User)")
        'Parameter 1-7 in Startline schreiben
        mSrcUnit.mStartLine = "   ;FOLD "
        mSrcUnit.mStartLine &= getStartLinePart1()
        mSrcUnit.mStartLine &= " ;%{E}%MKUKATPVW %CVW_SPS %VUSER %P 2:"
        mSrcUnit.mStartLine &= mSpsParas(0) & "."
        mSrcUnit.mStartLine &= mSpsParas(1) & " "
        For i As Integer = 0 To 5
            mSrcUnit.mStartLine &= "P" & i + 1 & "= "
            mSrcUnit.mStartLine &= mSpsParas(i * 2 + 3)
            mSrcUnit.mStartLine &= mSpsParas(i * 2 + 4)
            mSrcUnit.mStartLine &= " "
        Next


        mSrcUnit.mStartLine &= "P7="
        mSrcUnit.mStartLine &= mSpsParas(15)
        mSrcUnit.mStartLine &= mSpsParas(16)
        If mSpsParas.Count = 18 Then
            mSrcUnit.mStartLine &= mSpsParas(17)
        End If
        mSrcUnit.mStartLine &= " P8="
        mSrcUnit.mStartLine &= mSpsParas(2)
        mSrcUnit.mStartLine &= ",3:USER"

        Return True
    End Function
    ''' <summary>
    ''' Replaces both the trigger rows and the child source units with a single VW_USR_R macro call,
    ''' indented by mGap1.
    ''' </summary>
    Function createUserTrigLineMR(ByVal aParaLine As String) As Boolean
        mSrcUnit.mTrigRows.Clear()
        mSrcUnit.mSrcUnits.Clear()
        Dim aLine As String = mGap1 & "VW_USR_R (#USR_MAKRO,"
        Dim aTrigSrcUnit As New SrcUnit(aLine & aParaLine)
        mSrcUnit.mSrcUnits.Add(aTrigSrcUnit)
        Return True
    End Function
    ''' <summary>
    ''' The call label depends on where the unit sits: a macro step takes precedence over a macro
    ''' trigger, and anywhere else is rejected.
    ''' </summary>
    Function createUserTrigLineMS(ByVal aParaLine As String) As Boolean
        mSrcUnit.mTrigRows.Clear()
        mSrcUnit.mSrcUnits.Clear()
        Dim aLine As String = mGap1

        If mIsMakroStep Then
            aLine &= "VW_USR_S (#USR_MAKRO_STEP,"
        ElseIf mIsMakroTrigger Then
            aLine &= "VW_USR_S (#USR_MAKRO_TRIG,"
        Else
            Throw New Exception("UserMakroS nur in MakroStep oder MakroTrigger erlaubt")
        End If
        Dim aTrigSrcUnit As New SrcUnit(aLine & aParaLine)
        mSrcUnit.mSrcUnits.Add(aTrigSrcUnit)
        Return True
    End Function
End Class
''' <summary>
''' A subgroup from the user ini data: its name plus the UserIniFilePara entries searched by
''' getUserIniFilePara.
''' </summary>
Public Class UserUnterGruppe
    Public mName As String
    Public mUserIniFileParas As New ArrayList

    Sub New(ByVal aName As String)
        MyBase.New()
        mName = aName
    End Sub
    ''' <summary>
    ''' Linear search by exact name such as "[P3]". It returns Nothing when there is no entry.
    ''' </summary>
    Function getUserIniFilePara(ByVal aParaName As String) As UserIniFilePara
        For Each aIniPara As UserIniFilePara In mUserIniFileParas
            If aIniPara.mParaName = aParaName Then Return aIniPara
        Next
        Return Nothing
    End Function
    ''' <summary>
    ''' Finds the option for a parameter value, in this order: the exact "num" plus value, then the
    ''' wildcard "num*n", then an option whose value equals the raw value. For value "5", it tries
    ''' "num5", then "num*n", then "5".
    ''' </summary>
    Function getUserParaValuePair(ByVal aParaIndex As Integer, ByVal aNumber As String) As UserParaValuePair
        Dim aParaName As String = "[P" & aParaIndex & "]"
        Dim aIniPara As UserIniFilePara = getUserIniFilePara(aParaName)
        Dim aTarget As String = "num" & aNumber
        For Each aValuePair As UserParaValuePair In aIniPara.mOptions
            If aTarget = aValuePair.mValue Then Return aValuePair
        Next
        aTarget = "num*n"
        For Each aValuePair As UserParaValuePair In aIniPara.mOptions
            If aTarget = aValuePair.mValue Then Return aValuePair
        Next

        For Each aValuePair As UserParaValuePair In aIniPara.mOptions
            If aNumber = aValuePair.mValue Then Return aValuePair
        Next

        ' With no match, a parameter index below the entry count gets a "*n" pair built from the
        ' parameter's name, so callers show the name with the value. Higher indices get a pair
        ' made of the value itself.
        If aParaIndex < mUserIniFileParas.Count Then
            Return New UserParaValuePair(aIniPara.mName & "*n", "num*n")
        Else
            Return New UserParaValuePair(aNumber, aNumber)
        End If
    End Function
End Class
