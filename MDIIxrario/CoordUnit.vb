' Reads and rewrites the coordinate text in a SrcUnit's mStartLine, a line shaped like "DECL E6POS
' XP1={X 1.5, Y 2, ...}". getDatValuePairsOfSrcUnit splits the braced part into name/value pairs,
' and setDatValuePairsOfSrcUnit and setE6PosToSrcUnit rebuild it while keeping everything before
' the first "{". CalValues chains these steps: it parses the pairs, sets, shifts or negates each
' one using the mCalValues entry picked by its axis name, and writes the list back. Other members
' read or replace the point name and number in the same line, or build default parameter
' declarations for a move type.
Imports System.Text.RegularExpressions

Public Class CoordUnit

    ''' <summary>
    ''' Every method reads or overwrites this unit's mStartLine; only the two pair methods check it
    ''' for Nothing before use.
    ''' </summary>
    Public mSrcUnit As SrcUnit

    Public Sub New(ByRef aSrcUnit As SrcUnit)
        Me.mSrcUnit = aSrcUnit
    End Sub

    ''' <summary>
    ''' Returns CoordValuePair objects in the order they appear inside the braces; on a missing unit
    ''' or empty line it shows a message and returns an empty list.
    ''' </summary>
    Public Function getDatValuePairsOfSrcUnit() As ArrayList
        Dim result As New ArrayList

        If mSrcUnit Is Nothing Then
            MsgBox(MyLocals.CUEmptyRow)
            Return result
        End If
        If mSrcUnit.mStartLine = "" Then
            MsgBox(MyLocals.CUEmptyRow)
            Return result
        End If

        ' Keeps the text after the first "=" and then the text between the first "{" and first
        ' "}", e.g. "DECL E6POS XP1={X 216.5, Y 156.9}" gives "X 216.5, Y 156.9". A line without
        ' "=" makes the index (1) throw.
        Dim sDat As String = mSrcUnit.mStartLine.Split("=")(1)
        sDat = sDat.Substring(sDat.IndexOf("{") + 1, sDat.IndexOf("}") - (sDat.IndexOf("{") + 1))
        Dim newPair As CoordValuePair
        Dim parts = sDat.Split(",")
        For Each part As String In parts

            Dim newName As String = ""
            Dim newValue As String = ""

            ' Four scans share the index i: skip leading spaces, collect the name up to a space,
            ' skip spaces, collect the value up to a space. " Y 156.9" gives name "Y" and value
            ' "156.9"; a part with no space gives an empty value, and text after a second word is
            ' dropped.
            Dim i As Integer = 0
            For i = 0 To part.Length - 1
                Dim aChar As String = part.Chars(i)
                If aChar = " " Then Continue For
                Exit For
            Next
            For i = i To part.Length - 1
                Dim aChar As String = part.Chars(i)
                If aChar = " " Then Exit For
                newName &= aChar
            Next
            For i = i To part.Length - 1
                Dim aChar As String = part.Chars(i)
                If aChar = " " Then Continue For
                Exit For
            Next
            For i = i To part.Length - 1
                Dim aChar As String = part.Chars(i)
                If aChar = " " Then Exit For
                newValue &= aChar
            Next

            newPair = New CoordValuePair(newName, newValue)

            newPair.isValid()

            result.Add(newPair)
        Next

        Return result
    End Function

    ''' <summary>
    ''' Rebuilds the braces from the E6Pos fields in fixed order X..T; the six E axes are written
    ''' only when _E1 is not empty.
    ''' </summary>
    Public Sub setE6PosToSrcUnit(ByVal aE6Pos As E6Pos)
        Dim sLine As String = mSrcUnit.mStartLine.Split("{")(0)

        If aE6Pos._E1 <> "" Then
            sLine &= "{X " & aE6Pos._X & ", Y " & aE6Pos._Y & ", Z " & aE6Pos._Z & ", A " & aE6Pos._A & ", B " & aE6Pos._B & ", C " & aE6Pos._C & ", S " & aE6Pos._S & ", T " & aE6Pos._T & ", E1 " & aE6Pos._E1 & ", E2 " & aE6Pos._E2 & ", E3 " & aE6Pos._E3 & ", E4 " & aE6Pos._E4 & ", E5 " & aE6Pos._E5 & ", E6 " & aE6Pos._E6 & "}"
        Else
            sLine &= "{X " & aE6Pos._X & ", Y " & aE6Pos._Y & ", Z " & aE6Pos._Z & ", A " & aE6Pos._A & ", B " & aE6Pos._B & ", C " & aE6Pos._C & ", S " & aE6Pos._S & ", T " & aE6Pos._T & "}"
        End If

        mSrcUnit.mStartLine = sLine
    End Sub

    ''' <summary>
    ''' Accepts only lines that start, after optional whitespace and any number of "DECL " prefixes,
    ''' with "E6POS"; otherwise it shows a message and returns False without touching the line.
    ''' </summary>
    Public Function setDatValuePairsOfSrcUnit(ByVal newCoordValuePairs As ArrayList) As Boolean
        Dim first As Boolean = True
        Dim sLine As String
        Dim reg As New Regex("^\s*(DECL )*E6POS")
        If mSrcUnit Is Nothing OrElse mSrcUnit.mStartLine Is Nothing OrElse Not reg.IsMatch(mSrcUnit.mStartLine) Then
            MsgBox(MyLocals.CUNoData)
            Return False
        End If


        ' Everything before the first "{" (declaration and name) is kept as is.
        sLine = mSrcUnit.mStartLine.Split("{")(0)
        sLine &= "{"
        '{X 216.580506, Y 156.932846, Z -36.27595, A -0.839778829, B -1.27261066, C 3.57414556}

        For Each aPair As CoordValuePair In newCoordValuePairs
            ' Pairs are joined as "name value" with ", " between them and none before the first;
            ' an empty list yields "{}".
            If first = False Then
                sLine &= ", "
            End If
            first = False
            sLine &= aPair.mName
            sLine &= " "
            sLine &= aPair.mValue
        Next

        sLine &= "}"

        mSrcUnit.mStartLine = sLine
        Return True
    End Function

    ''' <summary>
    ''' Replaces every occurrence of the current name anywhere in the line, not only in the
    ''' declaration part. When no name is found, pName is empty, and String.Replace throws
    ''' ArgumentException for an empty search value.
    ''' </summary>
    Public Sub setPointName(ByVal aName As String)

        Dim pName As String = getPointName()


        mSrcUnit.mStartLine = mSrcUnit.mStartLine.Replace(pName, aName)
    End Sub

    ''' <summary>
    ''' Collects the digits straight after "E6POS P", e.g. "DECL E6POS P12=..." gives "12"; returns
    ''' an empty string when the marker is absent or no digit follows.
    ''' </summary>
    Public Function getPointNum() As String
        Dim nums As String = "0123456789"
        Dim retNum As String = ""


        Dim pposend As Integer = mSrcUnit.mStartLine.IndexOf("E6POS P")
        If pposend >= 0 Then

            For i As Integer = (pposend + 7) To mSrcUnit.mStartLine.Length - 1
                If nums.Contains(mSrcUnit.mStartLine.Chars(i)) = False Then Exit For
                retNum &= mSrcUnit.mStartLine.Chars(i)
            Next
        End If
        Return retNum
    End Function

    ''' <summary>
    ''' Takes the text after "POS X" up to the first "=", so "DECL E6POS XP1={...}" gives "P1";
    ''' spaces before "=" stay in the result.
    ''' </summary>
    Public Function getPointName() As String
        Dim result As String = ""


        Dim pposend As Integer = mSrcUnit.mStartLine.IndexOf("POS X")
        If pposend >= 0 Then
            For i As Integer = (pposend + 5) To mSrcUnit.mStartLine.Length - 1
                If mSrcUnit.mStartLine.Chars(i) = "=" Then Exit For
                result &= mSrcUnit.mStartLine.Chars(i)
            Next
        End If
        Return result
    End Function



    ''' <summary>
    ''' Each call builds new SrcUnit objects from fixed declaration text, so callers get independent
    ''' units they can edit.
    ''' </summary>
    Public Function getDefaultPtpDatSrcUnits() As List(Of SrcUnitBase)
        Dim result As New List(Of SrcUnitBase)
        Dim newDatUnit As SrcUnit = New SrcUnit("DECL VW_MPARA_TYP P0_D = {TOOL_NO 1,BASE_NO 0,VB 100,VE 0,ACC 100,TRG_TIME 0,MOVE_TYPE #PTP_MOTION}")
        result.Add(newDatUnit)
        Return result
    End Function

    Public Function getDefaultLinDatSrcUnits() As List(Of SrcUnitBase)
        Dim result As New List(Of SrcUnitBase)
        Dim newDatUnit As SrcUnit = New SrcUnit("DECL VW_MPARA_TYP P2_D = {TOOL_NO 1,BASE_NO 0,VB 1750,VE 0,ACC 1,TRG_TIME 0,MOVE_TYPE #PATH_MOTION}")
        result.Add(newDatUnit)
        Return result
    End Function

    ''' <summary>
    ''' Returns two units with identical text, one per declaration the circular move needs.
    ''' </summary>
    Public Function getDefaultCirDatSrcUnits() As List(Of SrcUnitBase)
        Dim result As New List(Of SrcUnitBase)
        Dim newDatUnit1 As SrcUnit = New SrcUnit("DECL VW_MPARA_TYP P2_D = {TOOL_NO 1,BASE_NO 0,VB 1750,VE 0,ACC 1,TRG_TIME 0,MOVE_TYPE #PATH_MOTION}")
        Dim newDatUnit2 As SrcUnit = New SrcUnit("DECL VW_MPARA_TYP P2_D = {TOOL_NO 1,BASE_NO 0,VB 1750,VE 0,ACC 1,TRG_TIME 0,MOVE_TYPE #PATH_MOTION}")
        result.Add(newDatUnit1)
        result.Add(newDatUnit2)
        Return result
    End Function


    Public Function getDefaultKlinDatSrcUnits() As List(Of SrcUnitBase)
        Dim result As New List(Of SrcUnitBase)
        Dim newDatUnit As SrcUnit = New SrcUnit("DECL VW_MPARA_TYP P5_D = {TOOL_NO 1,BASE_NO 0,VB 1750,VE 4711,ACC 1,TRG_TIME 0,MOVE_TYPE #GLUE_MOTION}")
        result.Add(newDatUnit)
        Return result
    End Function

    Public Function getDefaultKcircDatSrcUnits() As List(Of SrcUnitBase)
        Dim result As New List(Of SrcUnitBase)
        Dim newDatUnit1 As SrcUnit = New SrcUnit("DECL VW_MPARA_TYP P2_D = {TOOL_NO 1,BASE_NO 0,VB 1750,VE 0,ACC 1,TRG_TIME 0,MOVE_TYPE #GLUE_MOTION}")
        Dim newDatUnit2 As SrcUnit = New SrcUnit("DECL VW_MPARA_TYP P2_D = {TOOL_NO 1,BASE_NO 0,VB 1750,VE 0,ACC 1,TRG_TIME 0,MOVE_TYPE #GLUE_MOTION}")
        result.Add(newDatUnit1)
        result.Add(newDatUnit2)
        Return result
    End Function

    ''' <summary>
    ''' Maps the move type to its builder; MTBckLin reuses the linear defaults, and any other value
    ''' returns Nothing, which callers have to check.
    ''' </summary>
    Public Function getDefaultDatSrcUnits(ByVal aMoveType As Integer) As List(Of SrcUnitBase)
        Select Case aMoveType
            Case Is = MTEnum.MTPtp
                Return getDefaultPtpDatSrcUnits()
            Case Is = MTEnum.MTLin
                Return getDefaultLinDatSrcUnits()
            Case Is = MTEnum.MTCirc
                Return getDefaultCirDatSrcUnits()
            Case Is = MTEnum.MTKlin
                Return getDefaultKlinDatSrcUnits()
            Case Is = MTEnum.MTKcirc
                Return getDefaultKcircDatSrcUnits()
            Case Is = MTEnum.MTBckLin
                Return getDefaultLinDatSrcUnits()
            Case Else
                Return Nothing
        End Select

    End Function

    '**************************************************************************

    Private Function recalValue(ByVal sValue As String, ByVal arec As Calrec) As String
        ' cmAbs replaces and cmPlus adds the offset, then the number is written with three
        ' decimals, a comma separator turned into ".", and up to two trailing zeros cut: 1.5 +
        ' 0.25 gives "1.750" then "1.75", and 2 gives "2.000" then "2.0".
        Dim aValue As Double = parseDouble(sValue)
        Select Case arec.mode
            Case Is = CalMode.cmAbs
                aValue = arec.value
                sValue = String.Format("{0:0.000}", aValue)
                sValue = sValue.Replace(",", ".")
                If sValue.EndsWith("0") Then
                    sValue = sValue.Substring(0, sValue.Length - 1)
                End If
                If sValue.EndsWith("0") Then
                    sValue = sValue.Substring(0, sValue.Length - 1)
                End If
            Case Is = CalMode.cmPlus
                aValue += arec.value
                sValue = String.Format("{0:0.000}", aValue)
                sValue = sValue.Replace(",", ".")
                If sValue.EndsWith("0") Then
                    sValue = sValue.Substring(0, sValue.Length - 1)
                End If
                If sValue.EndsWith("0") Then
                    sValue = sValue.Substring(0, sValue.Length - 1)
                End If
            ' Negation flips the sign on the original text instead of reformatting, so "-3.5"
            ' becomes "3.5" and "3.5" becomes "-3.5"; a value parsing to zero is left alone so no
            ' "-0" appears.
            Case Is = CalMode.cmNeg
                If aValue <> 0 Then
                    If sValue.Trim.StartsWith("-") = True Then
                        sValue = sValue.Substring(1)
                    Else
                        sValue = "-" & sValue
                    End If
                End If
            ' cmNone, and any mode not listed, returns the text unchanged.
            Case Is = CalMode.cmNone
                '//nothing
        End Select

        Return sValue
    End Function

    ''' <summary>
    ''' Integer variant used for S and T; Integer.Parse throws on text that is not a whole number,
    ''' and there is no negation case, so cmNeg leaves the value unchanged.
    ''' </summary>
    Private Function recalInt(ByVal sValue As String, ByVal arec As Calrec) As String
        Dim aValue As Integer = Integer.Parse(sValue)
        Select Case arec.mode
            Case Is = CalMode.cmAbs
                aValue = arec.value
                sValue = aValue.ToString
            Case Is = CalMode.cmPlus
                aValue += arec.value
                sValue = aValue.ToString
            Case Is = CalMode.cmNone
                '//nothing
        End Select

        Return sValue

    End Function
    ''' <summary>
    ''' Picks the calibration entry by the upper-cased pair name; names outside X..T and E1..E6 are
    ''' left untouched.
    ''' </summary>
    Private Sub recalPair(ByRef aValuePair As CoordValuePair)
        Select Case aValuePair.mName.ToUpper
            Case Is = "X"
                aValuePair.mValue = recalValue(aValuePair.mValue, mCalValues.xdat)
            Case Is = "Y"
                aValuePair.mValue = recalValue(aValuePair.mValue, mCalValues.ydat)
            Case Is = "Z"
                aValuePair.mValue = recalValue(aValuePair.mValue, mCalValues.zdat)
            Case Is = "A"
                aValuePair.mValue = recalValue(aValuePair.mValue, mCalValues.adat)
            Case Is = "B"
                aValuePair.mValue = recalValue(aValuePair.mValue, mCalValues.bdat)
            Case Is = "C"
                aValuePair.mValue = recalValue(aValuePair.mValue, mCalValues.cdat)
            Case Is = "S"
                aValuePair.mValue = recalInt(aValuePair.mValue, mCalValues.sdat)
            Case Is = "T"
                aValuePair.mValue = recalInt(aValuePair.mValue, mCalValues.tdat)
            Case Is = "E1"
                aValuePair.mValue = recalValue(aValuePair.mValue, mCalValues.e1dat)
            Case Is = "E2"
                aValuePair.mValue = recalValue(aValuePair.mValue, mCalValues.e2dat)
            Case Is = "E3"
                aValuePair.mValue = recalValue(aValuePair.mValue, mCalValues.e3dat)
            Case Is = "E4"
                aValuePair.mValue = recalValue(aValuePair.mValue, mCalValues.e4dat)
            Case Is = "E5"
                aValuePair.mValue = recalValue(aValuePair.mValue, mCalValues.e5dat)
            Case Is = "E6"
                aValuePair.mValue = recalValue(aValuePair.mValue, mCalValues.e6dat)
        End Select
    End Sub

    ''' <summary>
    ''' Parses the pairs, hands each one to recalPair, and gives the same list to
    ''' setDatValuePairsOfSrcUnit, which rejects lines not starting with E6POS. The write-back's
    ''' result is not passed on, so this returns True in every case.
    ''' </summary>
    Public Function CalValues() As Boolean
        Dim ValuePairs As ArrayList = getDatValuePairsOfSrcUnit()
        For Each aPair As CoordValuePair In ValuePairs
            recalPair(aPair)
        Next
        setDatValuePairsOfSrcUnit(ValuePairs)
        Return True
    End Function
End Class
