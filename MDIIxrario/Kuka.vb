' Reads and rewrites single robot data declaration lines such as DECL E6POS P1={X 10,Y 0,...}, and
' converts between Euler angles in degrees and quaternions. CoordUnitKrc keeps the line in mLine.
' Its getters cut the text inside the braces into name/value pairs, into an AxPos record, or into
' the point name and number, and its setters rebuild the body after the first "{" and store the
' result back in mLine. CalValues joins the two sides: it reads the pairs, shifts each coordinate
' by the matching entry of Globals.mCalValues, and writes the pairs back. EulerQuaternion converts
' angles to and from Windows.Media.Media3D.Quaternion without using the parsing code.
Imports System.Text.RegularExpressions
Imports System.Text
Imports System.Math
Imports System.Collections.Generic
Imports MDIIxrario.Extensions
Imports RobLib

''' <summary>
''' Every getter reads mLine and every setter replaces it, so the line only changes through the set
''' methods or by assigning mLine directly.
''' </summary>
Public Class CoordUnitKrc
    Public mLine As String
    ''' <summary>
    ''' Characters getValue accepts as part of a number: the sign, the decimal point and the ten
    ''' digits.
    ''' </summary>
    Private dziffern As String
    Public Sub New(ByRef aLine As String)
        dziffern = "-.0123456789"
        mLine = aLine
    End Sub

    ''' <summary>
    ''' Returns the pairs in the order they appear, or an empty list after a message when the line
    ''' is Nothing or empty.
    ''' </summary>
    Public Function getDatValuePairsOfSrcUnit() As ArrayList
        Dim cvp As CoordValuePair
        Dim result As New ArrayList

        If mLine Is Nothing Then
            MsgBox(MyLocals.CUEmptyRow)
            Return result
        End If
        If mLine = "" Then
            MsgBox(MyLocals.CUEmptyRow)
            Return result
        End If

        'DECL VW_MPARA_TYP P2_D = {TOOL_NO 1, BASE_NO 0, VB 1160, VE 0, ACC 1, TRG_TIME 0, MOVE_TYPE #PATH_MOTION}
        Dim dts As String = mLine.Split("="c)(1)
        ' Keeps only the text between the first "{" and the first "}" after the first "=", so
        ' "{TOOL_NO 1, VB 1160}" becomes "TOOL_NO 1, VB 1160".
        dts = dts.Substring(dts.IndexOf("{") + 1, dts.IndexOf("}") - (dts.IndexOf("{") + 1))

        Dim name As String = ""
        Dim value As String = ""

        ' Each item is read as leading spaces, a name up to the next space, more spaces, then a
        ' value up to the next space. " VB 1160" gives name "VB" and value "1160". An empty item,
        ' such as one after a trailing comma, gives an empty name and an empty value.
        For Each dt As String In dts.Split(","c)
            name = ""
            value = ""

            Dim i As Integer = 0

            For i = 0 To dt.Length - 1
                If dt(i) <> " "c Then Exit For
            Next
            For i = i To dt.Length - 1
                If dt(i) = " "c Then Exit For
                name = name & dt(i)
            Next

            For i = i To dt.Length - 1
                If dt(i) <> " "c Then Exit For
            Next

            For i = i To dt.Length - 1
                If dt(i) = " "c Then Exit For
                value = value & dt(i)
            Next
            cvp = New CoordValuePair(name, value)
            cvp.isValid()
            result.Add(cvp)

        Next
        Return result
    End Function
    ''' <summary>
    ''' Returns the number that follows item, or "" when item is missing. A match at index 0 is also
    ''' ignored because of the i &gt; 0 test.
    ''' </summary>
    Public Function getValue(ByVal aLine As String, ByVal item As String) As String
        Dim builder As New System.Text.StringBuilder(10)

        Dim i As Integer = aLine.IndexOf(item)

        ' Starting at the match, the scan moves to the first space, which is the one ending item's
        ' own text, then skips spaces and copies characters while they are in dziffern. For "{X
        ' 50,Y 0" with item "{X " the result is "50", and the copy stops at the comma.
        If i > 0 Then
            For i = i To aLine.Length - 1
                If aLine(i) = " "c Then Exit For
            Next

            For i = i To aLine.Length - 1
                If aLine(i) <> " "c Then Exit For
            Next

            For i = i To aLine.Length - 1
                If dziffern.Contains(aLine(i)) = False Then Exit For
                builder.Append(aLine(i))
            Next
        End If

        Return builder.ToString
    End Function
    ''' <summary>
    ''' The type keyword is searched in the upper-cased copy sa, while the point name is copied from
    ''' aLine so that its case is kept. The lengths match, so an index found in sa also points into
    ''' aLine.
    ''' </summary>
    Public Function getAxPosOfSrcUnit(Optional ByVal aLine As String = "") As AxPos
        If aLine = "" Then aLine = Me.mLine
        Dim sa As String = aLine.ToUpper

        getAxPosOfSrcUnit = New AxPos

        'DECL VW_MAXISPOS_TYP P0_APOS={X 50, Y 0, Z 0, Q1 0, Q2 0, Q3 0, Q4 1, FC1 0, FC2 0, FC3 0}
        'DECL E6AXIS P0_APOS={X 50, Y 0, Z 0, Q1 0, Q2 0, Q3 0, Q4 1, FC1 0, FC2 0, FC3 0}

        'DECL VW_MAXISPOS_TYP P0_APOS={A1 50, A2 0, A3 0, A4 0, A5 0, A6 1,}
        'DECL E6AXIS P0_APOS={A1 50, A2 0, A3 0, A4 0, A5 0, A6 1,}

        Dim i As Integer = 0

        ' The longer keywords are tested first. Searching for "POS" or "AXIS" first would also
        ' match inside "E6POS" and "E6AXIS" and give the wrong type.
        i = sa.IndexOf("E6AXIS")
        If i <> -1 Then
            getAxPosOfSrcUnit.type = "E6AXIS"
            i = i + 6
        End If

        If i = -1 Then
            i = sa.IndexOf("E6POS")
            If i <> -1 Then
                getAxPosOfSrcUnit.type = "E6POS"
                i = i + 5
            End If
        End If

        ' A type that holds both AXIS and POS, such as VW_MAXISPOS_TYP, is an AXIS line when its
        ' values start with A1.
        If i = -1 And Not sa.Contains("{A1 ") Then
            i = sa.IndexOf("POS")
            If i <> -1 Then
                getAxPosOfSrcUnit.type = "POS"
                i = i + 3
            End If
        End If

        ' "AXIS" is tried last, so a line that contains both "AXIS" and "POS" is only an axis line
        ' when the "{A1 " test above skipped the "POS" search.
        If i = -1 Then
            i = sa.IndexOf("AXIS")
            If i <> -1 Then
                getAxPosOfSrcUnit.type = "AXIS"
                i = i + 4
            End If
        End If

        ' The rest of the type name, such as "_TYP", is not part of the point name.
        For i = i To aLine.Length - 1
            If aLine(i) = " "c Then Exit For
        Next
        ' For "DECL VW_MAXISPOS_TYP P0_APOS={X 50,..." the type is "POS". The scan runs past
        ' "_TYP" and the space, and the name becomes "P0_APOS". Any spaces before "=" stay in the
        ' name.
        For i = i To aLine.Length - 1
            If aLine(i) <> " "c Then Exit For
        Next

        'read name
        For i = i To aLine.Length - 1
            If aLine(i) = "="c Then Exit For
            getAxPosOfSrcUnit.name &= aLine(i)
        Next

        ' Each axis value is found by its first occurrence of "A1 " to "A6 " anywhere in the
        ' upper-cased line.
        If getAxPosOfSrcUnit.type = "E6AXIS" Or getAxPosOfSrcUnit.type = "AXIS" Then
            With getAxPosOfSrcUnit
                .xa1 = getValue(sa, "A1 ")
                .ya2 = getValue(sa, "A2 ")
                .za3 = getValue(sa, "A3 ")
                .aa4 = getValue(sa, "A4 ")
                .ba5 = getValue(sa, "A5 ")
                .ca6 = getValue(sa, "A6 ")
            End With

        Else
            ' The Cartesian keys, apart from X, need a comma directly before the letter. A body
            ' written as ", Y 0" therefore yields "" for Y, while ",Y 0" yields "0".
            With getAxPosOfSrcUnit
                .xa1 = getValue(sa, "{X ")
                .ya2 = getValue(sa, ",Y ")
                .za3 = getValue(sa, ",Z ")
                .aa4 = getValue(sa, ",A ")
                .ba5 = getValue(sa, ",B ")
                .ca6 = getValue(sa, ",C ")

                .s = getValue(sa, ",S ")
                .t = getValue(sa, ",T ")
            End With
        End If

        ' External axes are read only for the E6 types. For POS and AXIS, e1 to e6 keep their
        ' defaults.
        If getAxPosOfSrcUnit.type.StartsWith("E6") Then
            With getAxPosOfSrcUnit
                .e1 = getValue(sa, "E1 ")
                .e2 = getValue(sa, "E2 ")
                .e3 = getValue(sa, "E3 ")
                .e4 = getValue(sa, "E4 ")
                .e5 = getValue(sa, "E5 ")
                .e6 = getValue(sa, "E6 ")
            End With
        End If
    End Function
    Public Sub setE6PosToSrcUnit(aE6Pos As E6Pos)
        ' The declaration head is kept and the body is replaced whatever the line held before.
        ' E1 to E6 are written only when _E1 is non-empty. The pairs are joined by a bare comma,
        ' the form getAxPosOfSrcUnit reads.
        Dim dts As String = Me.mLine.Split("{"c)(0)
        If aE6Pos._E1 <> "" Then
            dts &= "{X " & aE6Pos._X & ",Y " & aE6Pos._Y & ",Z " & aE6Pos._Z & ",A " & aE6Pos._A & ",B " & aE6Pos._B & ",C " & aE6Pos._C & ",S " & aE6Pos._S & ",T " & aE6Pos._T & ",E1 " & aE6Pos._E1 & ",E2 " & aE6Pos._E2 & ",E3 " & aE6Pos._E3 & ",E4 " & aE6Pos._E4 & ",E5 " & aE6Pos._E5 & ",E6 " & aE6Pos._E6 & "}"
        Else
            dts &= "{X " & aE6Pos._X & ",Y " & aE6Pos._Y & ",Z " & aE6Pos._Z & ",A " & aE6Pos._A & ",B " & aE6Pos._B & ",C " & aE6Pos._C & ",S " & aE6Pos._S & ",T " & aE6Pos._T & "}"
        End If

        Me.mLine = dts

    End Sub
    ''' <summary>
    ''' Returns False and leaves mLine unchanged unless the line starts, after optional spaces and
    ''' any number of "DECL ", with E6POS.
    ''' </summary>
    Public Function setDatValuePairsOfSrcUnit(ByVal newCoordValuePairs As ArrayList) As Boolean
        Dim first As Boolean = True

        If Regex.IsMatch(mLine, "^\s*(DECL )*E6POS") = False Then
            MsgBox(MyLocals.CUNoData)
            Return False
        End If

        ' Everything before the first "{" is kept, so the head and "=" stay unchanged. The pairs
        ' are written in list order as name, space, value, separated by ", ". An empty list gives
        ' "{}".
        Dim returnstring As String = Me.mLine.Split("{"c)(0)
        returnstring &= "{"

        For Each cvp As CoordValuePair In newCoordValuePairs
            If first = False Then
                returnstring &= ", "
            End If
            first = False
            returnstring &= cvp.mName
            returnstring &= " "
            returnstring &= cvp.mValue
        Next

        returnstring &= "}"
        Me.mLine = returnstring
        Return True
    End Function
    ''' <summary>
    ''' String.Replace changes every occurrence of the old name anywhere in the line, not only in
    ''' the declaration head.
    ''' </summary>
    Public Sub setPointName(ByVal aName As String)
        Dim [on] As String = getPointName()
        Me.mLine = Me.mLine.Replace([on], aName)
    End Sub
    ''' <summary>
    ''' The search is case-sensitive. "DECL E6POS P12={..." gives "12", and "" is returned when
    ''' "E6POS P" is missing or no digit follows it.
    ''' </summary>
    Public Function getPointNum() As String
        Dim digits As String = "0123456789"
        Dim nname As String = ""

        Dim i As Integer = mLine.IndexOf("E6POS P")
        If i < 0 Then Return nname
        For i = i + 7 To mLine.Length - 1
            If digits.Contains(mLine(i)) = False Then Exit For
            nname &= mLine(i)
        Next
        Return nname
    End Function
    ''' <summary>
    ''' The name starts after "POS X", so "DECL E6POS XP3={..." gives "P3". Everything up to "=" is
    ''' copied, including any spaces.
    ''' </summary>
    Public Function getPointName() As String
        Dim nname As String = ""

        Dim i As Integer = mLine.IndexOf("POS X")
        If i < 0 Then Return nname
        For i = i + 5 To mLine.Length - 1
            If mLine(i) = "="c Then Exit For
            nname &= mLine(i)
        Next
        Return nname
    End Function
    Public Function getDefaultPtpDatSrcUnits() As List(Of SrcUnitBase)
        Dim result As New List(Of SrcUnitBase)
        Dim sru As New SrcUnit("DECL VW_MPARA_TYP P0_D = {TOOL_NO 1,BASE_NO 0,VB 100,VE 0,ACC 100,TRG_TIME 0,MOVE_TYPE #PTP_MOTION}")

        result.Add(sru)
        Return result
    End Function
    Public Function getDefaultLinDatSrcUnits() As List(Of SrcUnitBase)
        Dim result As New List(Of SrcUnitBase)
        Dim sru As New SrcUnit("DECL VW_MPARA_TYP P2_D = {TOOL_NO 1,BASE_NO 0,VB 1750,VE 0,ACC 1,TRG_TIME 0,MOVE_TYPE #PATH_MOTION}")

        result.Add(sru)
        Return result
    End Function
    Public Function getDefaultCirDatSrcUnits() As List(Of SrcUnitBase)
        Dim result As New List(Of SrcUnitBase)
        Dim sru0 As New SrcUnit("DECL VW_MPARA_TYP P2_D = {TOOL_NO 1,BASE_NO 0,VB 1750,VE 0,ACC 1,TRG_TIME 0,MOVE_TYPE #PATH_MOTION}")
        Dim sru As New SrcUnit("DECL VW_MPARA_TYP P2_D = {TOOL_NO 1,BASE_NO 0,VB 1750,VE 0,ACC 1,TRG_TIME 0,MOVE_TYPE #PATH_MOTION}")

        result.Add(sru0)
        result.Add(sru)

        Return result
    End Function
    Public Function getDefaultKlinDatSrcUnits() As List(Of SrcUnitBase)
        Dim result As New List(Of SrcUnitBase)
        Dim sru As New SrcUnit("DECL VW_MPARA_TYP P5_D = {TOOL_NO 1,BASE_NO 0,VB 1750,VE 4711,ACC 1,TRG_TIME 0,MOVE_TYPE #GLUE_MOTION}")

        result.Add(sru)
        Return result
    End Function
    Public Function getDefaultKcircDatSrcUnits() As List(Of SrcUnitBase)
        Dim result As New List(Of SrcUnitBase)
        Dim sru0 As New SrcUnit("DECL VW_MPARA_TYP P2_D = {TOOL_NO 1,BASE_NO 0,VB 1750,VE 0,ACC 1,TRG_TIME 0,MOVE_TYPE #GLUE_MOTION}")
        Dim sru As New SrcUnit("DECL VW_MPARA_TYP P2_D = {TOOL_NO 1,BASE_NO 0,VB 1750,VE 0,ACC 1,TRG_TIME 0,MOVE_TYPE #GLUE_MOTION}")

        result.Add(sru0)
        result.Add(sru)

        Return result
    End Function

    ''' <summary>
    ''' Maps a move-type code to freshly built default parameter lines. Codes 4 and 32 give two
    ''' identical lines, code 64 reuses the code 2 defaults, and any other code returns Nothing.
    ''' </summary>
    Public Function getDefaultDatSrcUnits(ByVal aMoveType As Integer) As List(Of SrcUnitBase)
        Select Case aMoveType
            Case 1 'ptp
                Return getDefaultPtpDatSrcUnits()
            Case 2 'lin
                Return getDefaultLinDatSrcUnits()
            Case 4 'cir
                Return getDefaultCirDatSrcUnits()
            Case 16
                Return getDefaultKlinDatSrcUnits()
            Case 32
                Return getDefaultKcircDatSrcUnits()
            Case 64 'glin
                Return getDefaultLinDatSrcUnits()
            Case Else
                Return Nothing
        End Select
    End Function

    ''' <summary>
    ''' Works on the value's text. set and add format the number with three decimals and turn a
    ''' culture comma into ".". Up to two trailing zeros are then cut, so 12.5 becomes "12.5", 3
    ''' becomes "3.0" and 1.25 becomes "1.25".
    ''' </summary>
    Private Function recalValue(ByVal sValue As String, ByVal arec As Calrec) As String
        Dim kValue As Double = Globals.parseDouble(sValue)

        Select Case arec.mode
            Case CalcMode.set
                kValue = arec.value
                sValue = String.Format("{0:0.000}", kValue)
                sValue = sValue.Replace(",", ".")
                If sValue.EndsWith("0") Then sValue = sValue.Substring(0, sValue.Length - 1)
                If sValue.EndsWith("0") Then sValue = sValue.Substring(0, sValue.Length - 1)
            Case CalcMode.add
                kValue += arec.value
                sValue = String.Format("{0:0.000}", kValue)
                sValue = sValue.Replace(",", ".")
                If sValue.EndsWith("0") Then sValue = sValue.Substring(0, sValue.Length - 1)
                If sValue.EndsWith("0") Then sValue = sValue.Substring(0, sValue.Length - 1)
            ' switchsign changes only the leading minus of the original text, so the number is not
            ' reformatted. A value that parses as zero, such as "0.0", is left as it is.
            Case CalcMode.switchsign
                If kValue <> 0 Then
                    If sValue.Trim.StartsWith("-") Then
                        sValue = sValue.Substring(1)
                    Else
                        sValue = "-" & sValue
                    End If
                End If
            Case CalcMode.none
                'do nothing
        End Select

        Return sValue
    End Function
    ''' <summary>
    ''' For S and T. Integer.Parse throws on text that is not a whole number. switchsign is not
    ''' handled here, so the text comes back unchanged.
    ''' </summary>
    Private Function recalInt(ByVal sValue As String, ByVal arec As Calrec) As String
        Dim kValue As Integer = Integer.Parse(sValue)

        Select Case arec.mode
            Case CalcMode.set
                ' CInt rounds half to even. Adding 1.5 to 2 gives CInt(3.5) = 4, and setting 2.5
                ' gives 2.
                kValue = CInt(arec.value)
                sValue = kValue.ToString
            Case CalcMode.add
                kValue = CInt(kValue + arec.value)
                sValue = kValue.ToString
            Case CalcMode.none
                'do nothing
        End Select

        Return sValue
    End Function
    ''' <summary>
    ''' Names are matched without regard to case. Pairs not listed here, such as A1 or VB, keep
    ''' their value.
    ''' </summary>
    Private Sub recalPair(ByRef aValuePair As CoordValuePair)
        Dim key As String = aValuePair.mName.ToUpper
        Select Case key
            Case "X"
                aValuePair.mValue = recalValue(aValuePair.mValue, Globals.mCalValues.xdat)
            Case "Y"
                aValuePair.mValue = recalValue(aValuePair.mValue, Globals.mCalValues.ydat)
            Case "Z"
                aValuePair.mValue = recalValue(aValuePair.mValue, Globals.mCalValues.zdat)
            Case "A"
                aValuePair.mValue = recalValue(aValuePair.mValue, Globals.mCalValues.adat)
            Case "B"
                aValuePair.mValue = recalValue(aValuePair.mValue, Globals.mCalValues.bdat)
            Case "C"
                aValuePair.mValue = recalValue(aValuePair.mValue, Globals.mCalValues.cdat)
            Case "S"
                aValuePair.mValue = recalInt(aValuePair.mValue, Globals.mCalValues.sdat)
            Case "T"
                aValuePair.mValue = recalInt(aValuePair.mValue, Globals.mCalValues.tdat)
            Case "E1"
                aValuePair.mValue = recalValue(aValuePair.mValue, Globals.mCalValues.e1dat)
            Case "E2"
                aValuePair.mValue = recalValue(aValuePair.mValue, Globals.mCalValues.e2dat)
            Case "E3"
                aValuePair.mValue = recalValue(aValuePair.mValue, Globals.mCalValues.e3dat)
            Case "E4"
                aValuePair.mValue = recalValue(aValuePair.mValue, Globals.mCalValues.e4dat)
            Case "E5"
                aValuePair.mValue = recalValue(aValuePair.mValue, Globals.mCalValues.e5dat)
            Case "E6"
                aValuePair.mValue = recalValue(aValuePair.mValue, Globals.mCalValues.e6dat)
        End Select
    End Sub

    ''' <summary>
    ''' The order matters: the pairs are read from mLine before any change, every pair is
    ''' recalculated, and only then is the whole body rewritten in one step.
    ''' </summary>
    Public Function CalValues() As Boolean
        Dim cvp As ArrayList = getDatValuePairsOfSrcUnit()
        For Each avp As CoordValuePair In cvp
            recalPair(avp)
        Next
        ' For lines that are not E6POS the write-back returns False and mLine keeps its old body.
        ' CalValues still returns True.
        setDatValuePairsOfSrcUnit(cvp)
        Return True
    End Function
End Class

''' <summary>
''' roll, pitch and yaw are in degrees. Which fields are filled depends on the constructor used.
''' </summary>
Public Class EulerQuaternion
    Public roll As Double
    Public pitch As Double
    Public yaw As Double
    Public mQ As Windows.Media.Media3D.Quaternion
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Only roll, pitch and yaw are filled here; mQ keeps its default value.
    ''' </summary>
    Public Sub New(ByVal aq As Windows.Media.Media3D.Quaternion)
        QuaternionToEuler(aq, roll, pitch, yaw)
    End Sub
    ''' <summary>
    ''' a becomes roll, b becomes pitch and c becomes yaw. Only mQ is set, and the angle fields stay
    ''' 0.
    ''' </summary>
    Public Sub New(ByVal a As Double, ByVal b As Double, ByVal c As Double)
        mQ = EulerToQuaternion(c, b, a)
    End Sub
    ''' <summary>
    ''' The angles are taken in degrees and converted to half-angles in radians. All angles 0 give
    ''' W=1, X=Y=Z=0. Roll 90 alone gives W≈0.7071 and X≈0.7071.
    ''' </summary>
    Public Shared Function EulerToQuaternion(ByVal yaw As Double, ByVal pitch As Double, ByVal roll As Double) As Windows.Media.Media3D.Quaternion
        Dim result As New Windows.Media.Media3D.Quaternion
        Dim pitchRadians As Double = Math.PI * pitch / 180
        Dim rollRadians As Double = Math.PI * roll / 180
        Dim yawRadians As Double = Math.PI * yaw / 180
        Dim cosYaw As Double = Math.Cos(yawRadians * 0.5)
        Dim sinYaw As Double = Math.Sin(yawRadians * 0.5)
        Dim cosPitch As Double = Math.Cos(pitchRadians * 0.5)
        Dim sinPitch As Double = Math.Sin(pitchRadians * 0.5)
        Dim cosRoll As Double = Math.Cos(rollRadians * 0.5)
        Dim sinRoll As Double = Math.Sin(rollRadians * 0.5)
        ' Yaw is the turn about Z, pitch about Y and roll about X, combined in the order yaw, then
        ' pitch, then roll.
        result.W = cosYaw * cosRoll * cosPitch + sinYaw * sinRoll * sinPitch
        result.X = cosYaw * sinRoll * cosPitch - sinYaw * cosRoll * sinPitch
        result.Y = sinYaw * sinRoll * cosPitch + cosYaw * cosRoll * sinPitch
        result.Z = sinYaw * cosRoll * cosPitch - cosYaw * sinRoll * sinPitch
        Return result
    End Function
    ''' <summary>
    ''' Reverses EulerToQuaternion. Roll and yaw come from Atan2 and lie between -180 and 180, and
    ''' pitch lies between -90 and 90. W≈0.7071 with X≈0.7071 gives Atan2(1, 0), which is a roll of
    ''' 90.
    ''' </summary>
    Public Shared Sub QuaternionToEuler(ByVal q As Windows.Media.Media3D.Quaternion, _
                                        ByRef roll As Double, ByRef pitch As Double, ByRef yaw As Double)
        Dim qPitch As Double = 2 * CDbl((q.W * q.X + q.Y * q.Z))
        Dim qRoll As Double = 1 - 2 * CDbl((q.X * q.X + q.Y * q.Y))
        Dim rollRadians As Double = Math.Atan2(qPitch, qRoll)
        roll = rollRadians / Math.PI * 180
        Dim qYaw As Double = 2 * CDbl((q.W * q.Y - q.Z * q.X))
        Dim pitchRadians As Double
        ' Rounding can push qYaw slightly past ±1, where Asin would return NaN, so such values are
        ' clamped to a pitch of ±90 degrees.
        If Math.Abs(qYaw) >= 1 Then
            If qYaw >= 0 Then
                pitchRadians = Math.PI / 2
            Else
                pitchRadians = Math.PI / -2.0
            End If
        Else
            pitchRadians = Math.Asin(qYaw)
        End If
        pitch = pitchRadians / Math.PI * 180
        Dim qRall As Double = 2 * CDbl((q.W * q.Z + q.X * q.Y))
        Dim qPall As Double = 1 - 2 * CDbl((q.Y * q.Y + q.Z * q.Z))
        Dim yawRadians As Double = Math.Atan2(qRall, qPall)
        yaw = yawRadians / Math.PI * 180
    End Sub

End Class
