' Turns one control-logic row of a robot program into a fold header line plus generated controller
' statements, and reads a short display row back out of an existing fold header. The row kind is
' found by matching the text against the parallel tables mSpsRxStrings and mSpsTypes. Each
' get…Paras method fills mSpsParas from the row text. The matching create…ViewPart and
' create…TrigRows methods then read mSpsParas, so a get call must come before them. The handle…
' methods run this chain and write the results into mSrcUnit: the fold header goes to mStartLine,
' the generated statements to mTrigRows and, in the S and M variants, also to mSrcUnits. The
' archive type passed to the constructor picks indentation, timer numbers and statement forms.
Imports System.Text.RegularExpressions
Partial Public Class SpsUnit

    ''' <summary>
    ''' Holds a placeholder unit until the constructor replaces it with the unit this object edits.
    ''' </summary>
    Public mSrcUnit As New SrcUnit("dummy")

    Public ziffern As String = "0123456789"

    ''' <summary>
    ''' Characters of a leading row numbering such as "12: ", which several methods skip or collect
    ''' before the real content.
    ''' </summary>
    Private nummerierungsZeichen As String = " :0123456789"

    Public aziffern As String = "-0123456789"
    Public gZeichen As String = "!abcdefghijklmnopqrstuvwxyzABCDEFGHIJKLMNOPQRSTUVWXYZ"
    Public ioZeichen As String = "abcdefghijklmnopqrstuvwxyzABCDEFGHIJKLMNOPQRSTUVWXYZ"
    Public kZeichen As String = "_abcdefghijklmnopqrstuvwxyzT"
    Private rZeichen As String = "+-*/"

    Private mOpenBrackets As Integer = 0


    ''' <summary>
    ''' Shared parameter list written by the get…Paras methods: index 0 holds the kind text, index 1
    ''' the number, and index 2 onward the logic part that getLogicTrigPart(2) and
    ''' getLogicViewPart(2, 0) render.
    ''' </summary>
    Public mSpsType As Integer = -1
    Public mSpsParas As List(Of String) = New List(Of String)
    ''' <summary>
    ''' Indentation placed before generated trigger rows (mGap1) and before the ";FOLD 1:" header
    ''' (mGap0); the constructor empties both for archives older than krc1Arc.
    ''' </summary>
    Public mGap1 As String = "            "
    Public mGap0 As String = "      "
    ''' <summary>
    ''' Timer index used in the "$TIMER[n]&lt;0" term of the FB trigger rows; the constructor sets
    ''' it to 15 for archives below krc1Arc and to 61 from krc2Arc on.
    ''' </summary>
    Public mCycTimer As String = "31"
    Public mIsMakroTrigger As Boolean = False
    Public mIsMakroStep As Boolean = False

    Public mSpsRx As New ArrayList
    ''' <summary>
    ''' One type name per entry of mSpsRxStrings, at the same index; both arrays and mInsertOrder
    ''' have 46 entries, so adding a row kind means adding to all three at the same position.
    ''' </summary>
    Public mSpsTypes() As String = _
    {"Out", "bsSps", "bsAnaBinSps", "Flag", "FBSps", "WarteBisSps", "TimerSps", _
    "RepeatUpSps", "UpSps", "BinSps", "GotoSps", "RepeatMakroSps", "CommentSps", _
     "Makro", "UserSps", "LabelSps", "TStopSps", "LeerSps", "MerkerSps", _
     "CounterSps", "ZangeSps", "PosFlagSps", "VergleichSps", _
     "PulsSps", "FBOnlSps", "WarteOnlSps", "WarteZeitSps", "VerrigelungEinSps", _
     "anaKonstSps", "anaVpropDelaySps", "anaVpropSps", "anaKstpSps", "pendelnSps", "verriegelungAusSps", "IBusAlternativ", _
      "MakroAnfang", "Servozange", "WarteZeit3", "SchrittIst", "Schritt", "Ibgn", "Trigger", _
      "UserS", "UserR", "ExpertFold", "Endfold"}
    ''' <summary>
    ''' The "(?&lt;!--.*)" lookbehind makes a pattern fail where "--" appears earlier on the line,
    ''' so commented-out text is not taken as a command. No RegexOptions are given, so matching is
    ''' case-sensitive and these lowercase patterns only match lowercase text.
    ''' </summary>
    Public mSpsRxStrings() As String = { _
    "^(?<!--.*)a\d+\s*=", "(?<!--.*)bs (a|f)\d+", "(?<!--.*)bs (ana|bin)", "^(?<!--.*)f\d+\s*=", "^(?<!--.*)fb psps", _
            "(?<!--.*)(?<!(verr).*)warte bis", "^(?<!--.*)t\s*\d+.+\[\s*1/10sek\s*\]", "(?<!--.*)repeat up\d+ n=", _
            "(?<!--.*)(?<!(repeat)\s)up\d+\s*=", "^(?<!--.*)(?<!(bs)\s*)bin\d+\s*\(.+\)\s*=", "(?<!--.*)goto", "(?<!--.*)repeat makro", _
            "^(\d+:\s+)*--.+--", "(?<!--.*)spsmakro\d+", "(?<!--.*).*p1.*p2.*p3.*p4.*p5.*p6.*p7.*", "(?<!--.*)spslabel", _
            "^(?<!--.*)t\s*\d+.+stop", "^\s*(\d+:)*\s*($|;%{se})", "^(?<!--.*)m\d+\s*=", "^(?<!--.*)i\s*\d+\s*\(.+\)\s*=", "(?<!--.*)zange\d+", _
            "^(?<!--.*)f\d+\s*=\s*(AXIS_|EXAX_)", "^(?<!--.*)f\d+\s*= .+(<|>|=| ! |<=|>=)", "(?<!--.*)puls", "(?<!--.*)fb onl", _
            "(?<!--.*)warte onl", "(?<!--.*)warte\s*(!|\().+zeit", "(?<!--.*)verr.+prio", "(?<!--.*)ana\d+.+konst:", _
            "(?<!--.*)ana\d+.+vprop:.+delay:", "(?<!--.*)ana\d+.+vprop:", "(?<!--.*)ana\d+.+(kst\+p):.+(pendel):", "(?<!--.*)pendeln.+figur.+amplitude.+periode", _
            "(?<!--.*)verr.+aus", "(?<!--.*)ibg\s*\d+", "makro anfang", "(?<!--.*)servozange", "(?<!--.*)warte\s+zeit", _
            "(?<!--.*)schritt\s*(\d+|\?)\s*=", "(?<!--.*)schritt\s*(\d+|\?)\s*$", "(?<!--.*)ibgn", "(?<!--.*)trigger\s*\d+\s*:", "users", "userr", "vexpert", "endfold"}

    ''' <summary>
    ''' Recompiles every pattern into mSpsRx in table order, so mSpsRx(i) always belongs to
    ''' mSpsTypes(i).
    ''' </summary>
    Public Sub renewRx()
        mSpsRx.Clear()
        For i As Integer = 0 To mSpsRxStrings.Length - 1 Step 1
            Dim r As New Regex(mSpsRxStrings(i))
            mSpsRx.Add(r)
        Next
    End Sub
    ''' <summary>
    ''' Any "=", "&lt;", "&gt;" or " ! " counts as a comparison here, so a bare "=" on the
    ''' right-hand side is enough to match.
    ''' </summary>
    Private mRxVergleich As New Regex("(<|>|=| ! |<=|>=)")
    Private mRxPosFlag As New Regex("(AXIS_|EXAX_)\d")
    Public mInsertOrder() As Integer = {5, 2, 2, 5, 5, 5, 5, 7, 7, 5, 5, 5, 5, 5, 5, 5, 5, _
                        0, 5, 5, 5, 5, _
                        5, 5, 1, 3, 5, 4, 5, 5, _
                        5, 5, 6, 5, 5, _
                        0, 5, 5, 5, 5, 8, 5, 5, 5, 5, 5}

    Public AnalogTypes() As String = {"", "i", "bin", "t", "ana", "anain", "binin", "p", "ana_vprop", "ana_offs"}
    ''' <summary>
    ''' Each entry holds a {0} slot that takes the channel number; the arrays starting with
    ''' AnalogTypes line up by index.
    ''' </summary>
    Public AnalogVariable() As String = {"", "$COUNT_I[{0}]", "$B_OUT[{0}]", "$TIMER[{0}]*0.01", "$ANOUT[{0}]*10000", "$ANIN[{0}]*10000", "$B_IN[{0}]", "PROCPAR[{0}]"}
    Public AnalogLimits() As Integer = {99999, 22, 20, 30, 16, 16, 20, 256, 16, 16}
    Private CompareOps() As String = {">", "<", "=", "!", ">=", "<="}
    Public LogicTypes() As String = {"EIN", "AUS", "E", "A", "M", "F", "T", "S"}
    Public LogicVariable() As String = {"TRUE", "FALSE", "$IN[{0}]", "$OUT[{0}]", "$CYCFLAG[{0}]", "$FLAG[{0}]", "$TIMER_FLAG[{0}]", "S[{0}]"}
    Public SprungTypeBackValues() As String = {"1", "2", "3", "4", "5", "6", "7", "8"}
    Public LogicNot As String = "NOT"
    ''' <summary>
    ''' -1 marks the EIN and AUS constants, which take no number; the constructor can overwrite
    ''' entries 2, 3 and 6.
    ''' </summary>
    Public LogicLimits() As Integer = {-1, -1, 2048, 2048, 200, 999, 30, 32}
    Private mWarteBis As String = "WARTE BIS "

    ''' <summary>
    ''' Compiles the patterns first, then adjusts timer, gap and wait text for the archive type.
    ''' Limits from the main form's IO settings apply only when a form is given; with Nothing, the
    ''' built-in defaults stay.
    ''' </summary>
    Public Sub New(ByVal aSrcUnit As SrcUnit, ByVal aMainForm As MainFormExt, ByVal aKRCType As ArchivTypes)
        renewRx()
        mArchivType = aKRCType
        If mArchivType >= ArchivTypes.krc2Arc Then
            mCycTimer = "61"
            mWarteBis = "Warte bis "
        Else
            If mArchivType < ArchivTypes.krc1Arc Then
                mCycTimer = "15"
                mGap1 = ""
                mGap0 = ""
            End If
        End If
        mSrcUnit = aSrcUnit
        mMainForm = aMainForm
        If mMainForm IsNot Nothing Then
            AnalogLimits(1) = mMainForm.mIoSettings.mILimit
            AnalogLimits(2) = mMainForm.mIoSettings.mBinLimit
            AnalogLimits(3) = mMainForm.mIoSettings.mTLimit
            AnalogLimits(6) = mMainForm.mIoSettings.mBinInLimit
            LogicLimits(2) = mMainForm.mIoSettings.mIoLimit
            LogicLimits(3) = mMainForm.mIoSettings.mIoLimit
            LogicLimits(6) = mMainForm.mIoSettings.mTLimit
        End If
    End Sub

    ''' <summary>
    ''' Builds the short display text for a user fold from mStartLine. It collects the numbering
    ''' right after ";FOLD ", skips blanks, takes the name up to ";", then takes the value after the
    ''' next ":" up to ",". Example: ";FOLD 3: Greifer;%VUSER %P 1:7,2:x" gives nummer "3: ", ziel
    ''' "Greifer" and ziffer "7", so the result is "     3: 7     [Greifer]".
    ''' </summary>
    Public Function getShortUserRow() As String
        Dim ziel As String = ""
        Dim ziffer As String = ""
        Dim nummer As String = ""
        Dim sb As New System.Text.StringBuilder
        Dim i As Integer = 0
        ' The +6 steps past ";FOLD" and the following blank, onto the first character of the
        ' display text.
        i = mSrcUnit.mStartLine.IndexOf(";FOLD") + 6
        If nummerierungsZeichen.Contains(mSrcUnit.mStartLine(i)) Then
            For i = i To mSrcUnit.mStartLine.Length - 1 Step 1
                If Not nummerierungsZeichen.Contains(mSrcUnit.mStartLine(i)) Then
                    Exit For
                End If
                nummer &= mSrcUnit.mStartLine(i)
            Next
        End If
        For i = i To mSrcUnit.mStartLine.Length - 1 Step 1
            If Not mSrcUnit.mStartLine(i) = " " Then Exit For
        Next

        For i = i To mSrcUnit.mStartLine.Length - 1 Step 1
            If mSrcUnit.mStartLine(i) = ";" Then Exit For
            ziel &= mSrcUnit.mStartLine(i)
        Next
        For i = i To mSrcUnit.mStartLine.Length - 1 Step 1
            If mSrcUnit.mStartLine(i) = ":" Then Exit For
        Next
        ' Steps over the ":" so that the collected value starts after it.
        i += 1
        For i = i To mSrcUnit.mStartLine.Length - 1 Step 1
            If mSrcUnit.mStartLine(i) = "," Then Exit For
            ziffer &= mSrcUnit.mStartLine(i)
        Next
        Return "     " & nummer & ziffer & "     [" & ziel & "]"
    End Function

    ''' <summary>
    ''' Replaces the display text of the header and keeps everything from ";%" on. A header with no
    ''' ";%", or with ";%" at position 0, is left unchanged.
    ''' </summary>
    Public Sub setShortSpsRow(ByVal aRow As String)
        Dim posVK As Integer = -1
        posVK = mSrcUnit.mStartLine.IndexOf(";%")

        If posVK > 0 Then
            mSrcUnit.mStartLine = "   ;FOLD " & aRow & mSrcUnit.mStartLine.Substring(posVK)
        End If
    End Sub


    ''' <summary>
    ''' Adds the long text of each IO name-plus-number pair, in quotes, directly after the pair.
    ''' Letters build the name and digits the number. A blank, "(", ")" or "[" ends a pair. Other
    ''' characters are copied without ending a pair. Example: "A12 = E5" becomes "A12'…' = E5'…'"
    ''' when AllScanner knows both; the last pair is handled after the loop because no separator
    ''' follows it.
    ''' </summary>
    Private Function getRowWithComment(ByVal aRow As String) As String
        Dim myAllScanner = New AllScanner(mMainForm)
        Dim mysb = New System.Text.StringBuilder(40)
        Dim ioName = ""
        Dim zahlText = ""
        Dim vergleichsZeichen = False
        Dim i = 0
        Dim ioTyp As String
        Dim langText As String

        For i = 0 To aRow.Length - 1
            If Me.ioZeichen.Contains(aRow(i)) Then
                ' The first letter after a separator starts a new name, so "E" in " = E5" does not
                ' join an earlier name.
                If vergleichsZeichen Then
                    vergleichsZeichen = False
                    ioName = ""
                End If
                ioName &= aRow(i)
            ElseIf Me.ziffern.Contains(aRow(i)) Then
                zahlText &= aRow(i)
            ElseIf " ()[".Contains(aRow(i)) Then
                vergleichsZeichen = True

                ' Digits collected without a name are thrown away at the separator, and the name
                ' is cleared only when a lookup was tried.
                If (ioName <> "") And (zahlText <> "") Then
                    Dim intValue As Integer = 0
                    If Int32.TryParse(zahlText, intValue) Then
                        ioTyp = ioName
                        langText = myAllScanner.getLangtext(ioTyp, intValue)

                        If langText <> "" Then
                            mysb.Append("'")
                            mysb.Append(langText)
                            mysb.Append("'")
                        End If
                    End If
                    ioName = ""
                End If
                zahlText = ""
            End If
            mysb.Append(aRow(i))
        Next

        If (ioName <> "") And (zahlText <> "") Then
            Dim intValue As Integer = 0
            If Int32.TryParse(zahlText, intValue) Then
                ioTyp = ioName
                langText = myAllScanner.getLangtext(ioTyp, intValue)
                If langText <> "" Then
                    mysb.Append("'")
                    mysb.Append(langText)
                    mysb.Append("'")
                End If
            End If
        End If
        Return mysb.ToString
    End Function

    ''' <summary>
    ''' Returns the trimmed text between "FOLD" and ";%", or an empty string when there is no ";%".
    ''' </summary>
    Private Function getShortVexpertRow() As String
        Dim fehlerText As String = ""
        Dim i1 As Integer = mSrcUnit.mStartLine.IndexOf("FOLD")
        Dim i2 As Integer = mSrcUnit.mStartLine.IndexOf(";%")
        If i2 > -1 Then
            fehlerText = mSrcUnit.mStartLine.Substring(i1 + 4, i2 - i1 - 4).Trim
        End If
        Return fehlerText
    End Function

    ''' <summary>
    ''' Chooses the display form from the header: %VUSER headers use the user layout, VEXPERT
    ''' headers use the bare fold text, and all others get five leading blanks. The long-text
    ''' comments are added only when the UebersetzenLang setting is on.
    ''' </summary>
    Public Function getShortSpsRow() As String
        Dim fehlerText As String = ""
        If mSrcUnit.mStartLine.Contains("%VUSER") Then
            fehlerText = getShortUserRow()
            Return fehlerText
        End If
        If mSrcUnit.mStartLine.Contains("VEXPERT") Then
            fehlerText = getShortVexpertRow()
        Else
            Dim i1 As Integer = mSrcUnit.mStartLine.IndexOf("FOLD")

            Dim i2 As Integer = mSrcUnit.mStartLine.IndexOf(";%")
            If i2 > -1 Then
                fehlerText = "     " & mSrcUnit.mStartLine.Substring(i1 + 4, i2 - i1 - 4).Trim
            End If
            If Globals.mMDIParent.mSettings.UebersetzenLang Then
                fehlerText = getRowWithComment(fehlerText)
            End If
        End If
        Return fehlerText
    End Function
    ''' <summary>
    ''' Returns the parameter text that follows "%P 2:" up to the first comma, for example "A5 = E3"
    ''' from "%P 2:A5 = E3, 3: BOASG". The result is empty when there is no "%P 2:".
    ''' </summary>
    Public Function getBackParaBlock() As String
        Dim bstF As Integer = mSrcUnit.mStartLine.IndexOf("%P 2:")
        Dim pbs As New System.Text.StringBuilder(50)
        Dim searchendsign As String = ","
        If bstF = -1 Then Return ""

        For i As Integer = bstF + 5 To mSrcUnit.mStartLine.Length - 1
            If mSrcUnit.mStartLine(i) = searchendsign Then Exit For
            pbs.Append(mSrcUnit.mStartLine(i))
        Next
        Return pbs.ToString
    End Function

    ''' <summary>
    ''' Expects text of the form "SPSMAKRO&lt;n&gt; = &lt;logic&gt;". Index 8 is the first character
    ''' after "SPSMAKRO". The digits found there pass through parseInteger with the range 0 to 999
    ''' and are stored at index 1. The text after the next "=" goes to getLogicParas, which adds the
    ''' logic part.
    ''' </summary>
    Public Function getMakroParas(ByVal aParaBlock As String) As Boolean
        mSpsParas.Clear()
        mSpsParas.Add("SPSMAKRO")
        Dim i As Integer = 8
        Dim makroNummer As String = ""
        For i = i To aParaBlock.Length - 1
            If Not ziffern.Contains(aParaBlock(i)) Then Exit For
            makroNummer &= aParaBlock(i)
        Next
        makroNummer = parseInteger(makroNummer, 0, 999)
        mSpsParas.Add(makroNummer)
        For i = i To aParaBlock.Length - 1
            If aParaBlock(i) = "=" Then Exit For
        Next
        i += 1
        getLogicParas(aParaBlock.Substring(i))
        Return True
    End Function

    ''' <summary>
    ''' Writes one trigger row, "SEL_RES=SELECT(#MAKRO,&lt;n&gt;,&lt;logic&gt;,,,,,FALSE)". The
    ''' return value is False, and handleMakroSps passes it on.
    ''' </summary>
    Public Function createMakroTrigRows() As Boolean
        mSrcUnit.mTrigRows.Clear()
        Dim tr As String = mGap1 & "SEL_RES=SELECT(#MAKRO,"
        tr &= mSpsParas(1) & ","
        tr &= getLogicTrigPart(2)
        tr &= ",,,,,FALSE)"

        Dim tr2 As New SrcUnit(tr)
        mSrcUnit.mTrigRows.Add(tr2)

        Return False
    End Function


    ''' <summary>
    ''' Shorter SELECT row without SEL_RES, used for archives older than krc1Arc.
    ''' </summary>
    Public Function createMakroTrigRows3() As Boolean
        mSrcUnit.mTrigRows.Clear()
        Dim tr As String = mGap1 & "SELECT(#MAKRO,"
        tr &= mSpsParas(1) & ","
        tr &= getLogicTrigPart(2) & ")"
        Dim tr2 As New SrcUnit(tr)
        mSrcUnit.mTrigRows.Add(tr2)
        Return False
    End Function

    Public Function createMakroViewPart() As String
        Dim vp As String = "SPSMAKRO" & mSpsParas(1) & " = "
        vp &= getLogicViewPart(2, 0)
        Return vp
    End Function

    ''' <summary>
    ''' Takes the parameters from the existing header's "%P 2:" block and only rebuilds the trigger
    ''' rows; the header text stays as it is.
    ''' </summary>
    Public Function handleMakroSps() As Boolean
        getMakroParas(getBackParaBlock)
        If mArchivType < ArchivTypes.krc1Arc Then
            Return createMakroTrigRows3()
        Else
            Return createMakroTrigRows()
        End If
    End Function
    ''' <summary>
    ''' The S and M variants differ only in the header: S uses six blanks and %{SE}, M uses three
    ''' blanks and %{E}. Both then copy the trigger rows into mSrcUnits.
    ''' </summary>
    Public Function handleMakroSpsS(ByVal aRow As String) As Boolean
        getMakroParas(aRow)
        Dim viewPart As String = createMakroViewPart()
        mSrcUnit.mStartLine = "      ;FOLD " & viewPart & " ;%{SE}%MKUKATPVW %CVW_SPS %VMAKRO %P 2:" & viewPart & ", 3: MAKRO"
        If mArchivType < ArchivTypes.krc1Arc Then
            createMakroTrigRows3()
        Else
            createMakroTrigRows()
        End If
        mSrcUnit.mSrcUnits.Clear()
        mSrcUnit.mSrcUnits.AddRange(mSrcUnit.mTrigRows)
        Return True
    End Function
    Public Function handleMakroSpsM(ByVal aRow As String) As Boolean
        getMakroParas(aRow)
        Dim viewPart As String = createMakroViewPart()
        mSrcUnit.mStartLine = "   ;FOLD " & viewPart & " ;%{E}%MKUKATPVW %CVW_SPS %VMAKRO %P 2:" & viewPart & ", 3: MAKRO"
        If mArchivType < ArchivTypes.krc1Arc Then
            createMakroTrigRows3()
        Else
            createMakroTrigRows()
        End If
        mSrcUnit.mSrcUnits.Clear()
        mSrcUnit.mSrcUnits.AddRange(mSrcUnit.mTrigRows)
        Return True
    End Function
    ''' <summary>
    ''' Skips leading numbering such as "12: " before parsing. It then writes a ";FOLD 1:" header
    ''' indented by mGap0 and rebuilds mTrigRows, but leaves mSrcUnits alone.
    ''' </summary>
    Public Function handleMakroSps(ByVal aRow As String) As Boolean
        Dim i As Integer
        For i = 0 To aRow.Length - 1 Step 1
            If Not nummerierungsZeichen.Contains(aRow(i)) Then Exit For
        Next
        Dim sRow As String = aRow.Substring(i)
        getMakroParas(sRow)
        Dim viewPart As String = createMakroViewPart()
        mSrcUnit.mStartLine = mGap0 & ";FOLD 1: " & viewPart & " ;%{SE}%MKUKATPVW %CVW_SPS %VMAKRO %P 2:" & viewPart & ",3:MAKRO"
        If mArchivType < ArchivTypes.krc1Arc Then
            Return createMakroTrigRows3()
        Else
            Return createMakroTrigRows()
        End If
    End Function

    ''' <summary>
    ''' Writes "$OUT[&lt;n&gt;] = &lt;logic&gt;" from mSpsParas, so getOutParas must run first.
    ''' </summary>
    Public Function createOutSpsTrigRow() As Boolean
        mSrcUnit.mTrigRows.Clear()
        Dim tr As String = mGap1 & "$OUT[" & mSpsParas(1) & "] = "
        tr &= getLogicTrigPart(2)
        Dim tr2 As New SrcUnit(tr)
        mSrcUnit.mTrigRows.Add(tr2)
        Return True
    End Function

    Public Function createOutViewPart() As String
        Dim vp As String = "A" & mSpsParas(1) & " = "
        vp &= getLogicViewPart(2, 0)
        Return vp
    End Function

    ''' <summary>
    ''' getLogicPara reads the output name and number at the row start. The scan then moves past the
    ''' first "=", and the rest goes to getLogicParas. The exception is thrown when that scan stops
    ''' on the last character, which happens when "=" stands second to last.
    ''' </summary>
    Public Function getOutParas(ByVal aRow As String) As Boolean
        mSpsParas.Clear()
        Dim i As Integer = 0
        getLogicPara(i, aRow)
        For i = i To aRow.Length - 1
            If aRow(i) = "=" Then
                i += 1
                Exit For
            End If
        Next
        If i = aRow.Length - 1 Then
            Throw New Exception(MyLocals.MUIsExp)
        End If
        Return (getLogicParas(aRow.Substring(i)))
    End Function

    Public Function handleOutSpsS(ByVal aRow As String) As Boolean
        getOutParas(aRow)
        Dim viewPart As String = createOutViewPart()
        mSrcUnit.mStartLine = "      ;FOLD " & viewPart & " ;%{SE}%MKUKATPVW %CVW_SPS %VBOASG %P 2:" & viewPart & ", 3: BOASG"
        createOutSpsTrigRow()
        mSrcUnit.mSrcUnits.Clear()
        mSrcUnit.mSrcUnits.AddRange(mSrcUnit.mTrigRows)
        Return True
    End Function
    Public Function handleOutSpsM(ByVal aRow As String) As Boolean
        getOutParas(aRow)
        Dim viewPart As String = createOutViewPart()
        mSrcUnit.mStartLine = "   ;FOLD " & viewPart & " ;%{E}%MKUKATPVW %CVW_SPS %VBOASG %P 2:" & viewPart & ", 3: BOASG"
        createOutSpsTrigRow()
        mSrcUnit.mSrcUnits.Clear()
        mSrcUnit.mSrcUnits.AddRange(mSrcUnit.mTrigRows)
        Return True
    End Function

    ''' <summary>
    ''' Like handleMakroSps(aRow), this strips numbering, writes a ";FOLD 1:" header and rebuilds
    ''' only mTrigRows.
    ''' </summary>
    Public Function handleOutSps(ByVal aRow As String) As Boolean
        Dim i As Integer
        For i = 0 To aRow.Length - 1 Step 1
            If Not nummerierungsZeichen.Contains(aRow(i)) Then Exit For
        Next
        Dim sRow As String = aRow.Substring(i)
        getOutParas(sRow)
        Dim viewPart As String = createOutViewPart()
        mSrcUnit.mStartLine = mGap0 & ";FOLD 1: " & viewPart & " ;%{SE}%MKUKATPVW %CVW_SPS %VBOASG %P 2:" & viewPart & ",3:BOASG"
        Return createOutSpsTrigRow()
    End Function

    ''' <summary>
    ''' Same parsing as getOutParas; the target here is a flag.
    ''' </summary>
    Public Function getFlagParas(ByVal aRow As String) As Boolean
        mSpsParas.Clear()
        Dim i As Integer = 0
        getLogicPara(i, aRow)
        For i = i To aRow.Length - 1
            If aRow(i) = "=" Then
                i += 1
                Exit For
            End If
        Next
        If i = aRow.Length - 1 Then
            Throw New Exception(MyLocals.MUIsExp)
        End If
        Return (getLogicParas(aRow.Substring(i)))
    End Function


    ''' <summary>
    ''' Writes "$FLAG[&lt;n&gt;] = &lt;logic&gt;" from mSpsParas.
    ''' </summary>
    Public Function createFlagTrigRows() As Boolean
        mSrcUnit.mTrigRows.Clear()
        Dim tr As String = mGap1 & "$FLAG[" & mSpsParas(1) & "] = "
        tr &= getLogicTrigPart(2)
        Dim tr2 As New SrcUnit(tr)
        mSrcUnit.mTrigRows.Add(tr2)
        Return True
    End Function

    Public Function createFlagViewPart() As String
        Dim vp As String = "F" & mSpsParas(1) & " = "
        vp &= getLogicViewPart(2, 0)
        Return vp
    End Function

    ''' <summary>
    ''' True when the row contains AXIS_ or EXAX_ followed by a digit.
    ''' </summary>
    Public Function isPosFlag(ByVal aRow As String) As Boolean
        Return (mRxPosFlag.IsMatch(aRow))
    End Function

    ''' <summary>
    ''' Looks only at the text after the first "=". A row counts as a comparison when that text
    ''' holds a comparison operator. If it holds "!", the row counts only when isAnaPara accepts the
    ''' text after the "!". Example: "F3 = ANA2 &gt; 5" leaves " ANA2 &gt; 5", which matches "&gt;"
    ''' and holds no "!", so the result is True.
    ''' </summary>
    Public Function isVergleichSps(ByVal aRow As String) As Boolean
        Dim i As Integer
        For i = 0 To aRow.Length - 1 Step 1
            If aRow(i) = "=" Then Exit For
        Next
        i += 1
        Dim s As String = aRow.Substring(i)
        If mRxVergleich.IsMatch(s) Then
            i = s.IndexOf("!")
            If i > -1 Then
                If isAnaPara(i + 1, s) Then
                    Return True
                Else
                    Return False
                End If
            Else
                Return True
            End If
        Else
            Return False
        End If
    End Function


    ''' <summary>
    ''' Comparison rows go to the comparison handler before any flag parsing; this variant does not
    ''' check for position flags.
    ''' </summary>
    Public Function handleFlagSpsS(ByVal aRow As String) As Boolean
        If isVergleichSps(aRow) Then
            Return handleVergleichSpsS(aRow)
        End If
        getFlagParas(aRow)
        Dim viewPart As String = createFlagViewPart()
        mSrcUnit.mStartLine = "      ;FOLD " & viewPart & " ;%{SE}%MKUKATPVW %CVW_SPS %VBOASG %P 2:" & viewPart & ", 3: BOASG"
        createFlagTrigRows()
        mSrcUnit.mSrcUnits.Clear()
        mSrcUnit.mSrcUnits.AddRange(mSrcUnit.mTrigRows)
        Return True
    End Function

    ''' <summary>
    ''' Position flags are checked first. A row holding AXIS_ and also a comparison therefore goes
    ''' to handlePositionsFlagM.
    ''' </summary>
    Public Function handleFlagSpsM(ByVal aRow As String) As Boolean
        If isPosFlag(aRow) Then
            Return handlePositionsFlagM(aRow)
        End If
        If isVergleichSps(aRow) Then
            Return handleVergleichSpsM(aRow)
        End If
        getFlagParas(aRow)
        Dim viewPart As String = createFlagViewPart()
        mSrcUnit.mStartLine = "   ;FOLD " & viewPart & " ;%{E}%MKUKATPVW %CVW_SPS %VBOASG %P 2:" & viewPart & ", 3: BOASG"
        createFlagTrigRows()
        mSrcUnit.mSrcUnits.Clear()
        mSrcUnit.mSrcUnits.AddRange(mSrcUnit.mTrigRows)
        Return True
    End Function

    ''' <summary>
    ''' The comparison test uses the row with its numbering, since it only looks after the "="; the
    ''' numbering is stripped afterward for flag parsing.
    ''' </summary>
    Public Function handleFlagSps(ByVal aRow As String) As Boolean
        If isVergleichSps(aRow) Then
            Return handleVergleichSps(aRow)
        End If
        Dim i As Integer
        For i = 0 To aRow.Length - 1 Step 1
            If Not nummerierungsZeichen.Contains(aRow(i)) Then Exit For
        Next
        Dim sRow As String = aRow.Substring(i)
        getFlagParas(sRow)
        Dim viewPart As String = createFlagViewPart()
        mSrcUnit.mStartLine = mGap0 & ";FOLD 1: " & viewPart & " ;%{SE}%MKUKATPVW %CVW_SPS %VBOASG %P 2:" & viewPart & ",3:BOASG"
        Return createFlagTrigRows()
    End Function

    ''' <summary>
    ''' Stores "FB" and "PSPS" as the first two parameters. The search for "=" starts at index 6,
    ''' inside the "FB PSPS" prefix. Blanks after the "=" are skipped before the logic text goes to
    ''' getLogicParas.
    ''' </summary>
    Public Function getFbParas(ByVal aParaBlock As String) As Boolean
        mSpsParas.Clear()
        mSpsParas.Add("FB") : mSpsParas.Add("PSPS")
        Dim i As Integer
        For i = 6 To aParaBlock.Length - 1
            If aParaBlock(i) = "=" Then
                i += 1
                Exit For
            End If
        Next
        For i = i To aParaBlock.Length - 1
            If Not aParaBlock(i) = " " Then Exit For
        Next
        getLogicParas(aParaBlock.Substring(i))
        Return True
    End Function

    ''' <summary>
    ''' Form using cycle flags 30 and 31. It first reads the display text between the header's first
    ''' "=" and the next ";" and stores it in $CYC_DEF30[]. That text is trimmed unless it contains
    ''' EIN or AUS. Without an "=" after position 0, the stored text is empty. Three more rows
    ''' follow: the old flag value is saved, the flag is recomputed with a timer override, and
    ''' VW(#FB_CHECK,TRUE) is written.
    ''' </summary>
    Public Function createFbTrigRows3() As Boolean
        mSrcUnit.mTrigRows.Clear()
        Dim zeitString As String = ""
        Dim i As Integer = mSrcUnit.mStartLine.IndexOf("=")
        Dim tr As SrcUnit
        Dim fb As String
        If i > 0 Then
            For i = i + 1 To mSrcUnit.mStartLine.Length - 1 Step 1
                If mSrcUnit.mStartLine(i) = ";" Then Exit For
                zeitString &= mSrcUnit.mStartLine(i)
            Next
            Dim r As New Regex("EIN|AUS")
            If Not r.IsMatch(zeitString) Then
                zeitString = zeitString.Trim
            End If
        End If
        tr = New SrcUnit(mGap1 & "$CYC_DEF30[]= """ & zeitString & """")
        mSrcUnit.mTrigRows.Add(tr)
        tr = New SrcUnit(mGap1 & "VALCYCFL30=$CYCFLAG[30]")
        mSrcUnit.mTrigRows.Add(tr)
        fb = mGap1 & "$CYCFLAG[30]=("
        fb &= getLogicTrigPart(2)
        fb &= ") AND $CYCFLAG[31] OR ($TIMER[" & mCycTimer & "]<0)"
        tr = New SrcUnit(fb)
        mSrcUnit.mTrigRows.Add(tr)
        tr = New SrcUnit(mGap1 & "VW(#FB_CHECK,TRUE)")
        mSrcUnit.mTrigRows.Add(tr)

        Return True
    End Function

    ''' <summary>
    ''' Same flag logic as createFbTrigRows3, but on cycle flags 254 and 255, and without the
    ''' $CYC_DEF row.
    ''' </summary>
    Public Function createFbTrigRows() As Boolean
        mSrcUnit.mTrigRows.Clear()
        Dim tr As New SrcUnit(mGap1 & "VALCYCFL30=$CYCFLAG[254]")
        mSrcUnit.mTrigRows.Add(tr)
        Dim fb As String = mGap1 & "$CYCFLAG[254]=("
        fb &= getLogicTrigPart(2)
        fb &= ") AND $CYCFLAG[255] OR ($TIMER[" & mCycTimer & "]<0)"
        tr = New SrcUnit(fb)
        mSrcUnit.mTrigRows.Add(tr)

        tr = New SrcUnit(mGap1 & "VW(#FB_CHECK,TRUE)")
        mSrcUnit.mTrigRows.Add(tr)

        Return True
    End Function

    ''' <summary>
    ''' Builds the display text "FB PSPS = " followed by the logic part from index 2 of mSpsParas.
    ''' </summary>
    Public Function createFbViewPart() As String
        Dim vp As String = "FB PSPS = "
        vp &= getLogicViewPart(2, 0)
        Return vp
    End Function

End Class
