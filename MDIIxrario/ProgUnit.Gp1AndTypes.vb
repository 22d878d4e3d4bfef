' Parses the first motion group of a point record into a PDat and builds a default point record,
' alongside the row, move-extra and parameter types used across the ProgUnit partial class.
' parseGp1 walks the group's child lines in a fixed order: a configuration line via parseGp1Conf,
' an X/Y/Z line and a W/P/R line via getPosPara, then lines carrying E1, E2 and E3 values. Each
' stage resumes at the child after the one the previous stage consumed, so the lines must appear
' in that order. The unit suffix of each extended axis is stored in class fields from the first
' point that carries one.
Imports System.Text

Partial Public Class ProgUnit

    ''' <summary>
    ''' Fills aPDat from the child units of a GP1 group. The three Do...Loop While stages test their
    ''' condition only after the body, so each reads index i before comparing it with the count: the
    ''' group must hold the configuration, position and orientation lines. A blank line makes the
    ''' row parsers return False, so that stage moves on to the next child.
    ''' </summary>
    Private Sub parseGp1(ByRef aPDat As PDat, ByVal gp1SrcUnit As SrcUnitF)

        ' Each character is tested on its own, so any of m, d, e or g marks the start of a unit;
        ' in "deg" the scan stops at d.
        Dim Merkdim As String = "mdeg"
        Dim i As Integer
        i = 0
        Dim contParse As Boolean = False
        Do
            contParse = parseGp1Conf(aPDat, CType(gp1SrcUnit.mSrcUnits(i), SrcUnitF))
            i += 1
        Loop While i < gp1SrcUnit.mSrcUnits.Count And (Not contParse)
        Do
            contParse = parseGp1xRow(aPDat, CType(gp1SrcUnit.mSrcUnits(i), SrcUnitF))
            i += 1
        Loop While i < gp1SrcUnit.mSrcUnits.Count And (Not contParse)
        Do
            contParse = parseGp1WRow(aPDat, CType(gp1SrcUnit.mSrcUnits(i), SrcUnitF))
            i += 1
        Loop While i < gp1SrcUnit.mSrcUnits.Count And (Not contParse)
        ' contParse is reset so each extended-axis stage stops only on its own value. If no E1
        ' value is found, i reaches the count and the E2 and E3 stages never run.
        contParse = False

        Do While (i < gp1SrcUnit.mSrcUnits.Count) And (Not contParse)
            ' IndexOf must return more than 0, so E1 at the very start of the line is not taken as
            ' an axis entry.
            Dim ind As Integer = gp1SrcUnit.mSrcUnits(i).mStartLine.IndexOf("E1")
            If ind > 0 Then
                Dim Typechars As String = "-.0123456789"
                ' Skips E1 and the one character after it, normally '='. For "  E1=  12.5  mm,"
                ' the scan then passes the spaces, appends 12.5 and stops at the space before mm.
                ind += 3
                Do While (ind <= gp1SrcUnit.mSrcUnits(i).mStartLine.Length - 1)
                    If Typechars.Contains(gp1SrcUnit.mSrcUnits(i).mStartLine(ind)) Then
                        Exit Do
                    End If
                    ind = ind + 1
                Loop
                Do While (ind <= gp1SrcUnit.mSrcUnits(i).mStartLine.Length - 1)
                    If Typechars.Contains(gp1SrcUnit.mSrcUnits(i).mStartLine(ind)) Then
                        ' Characters are appended to whatever Gp1E1 already holds. contParse
                        ' becomes True only once a numeric character is found, so an E1 line
                        ' without a number lets the search continue with the next child.
                        aPDat.Gp1E1 += gp1SrcUnit.mSrcUnits(i).mStartLine(ind)
                        contParse = True
                    Else
                        Exit Do
                    End If
                    ind = ind + 1
                Loop

                ' The unit is read only while the class-level flag is False, so later points leave
                ' mGp1E1Dimension unchanged. If no unit letter follows the number, the flag stays
                ' False and the dimension is cleared to empty.
                If Not mGp1E1Dimensionload Then
                    Do While (ind <= gp1SrcUnit.mSrcUnits(i).mStartLine.Length - 1)
                        If (Merkdim.Contains(gp1SrcUnit.mSrcUnits(i).mStartLine(ind))) Then
                            mGp1E1Dimensionload = True
                            Exit Do
                        End If
                        ind = ind + 1
                    Loop
                    mGp1E1Dimension = ""
                    ' Copies every non-space character from the unit letter to the end of the
                    ' line, so "E1=  12.5  mm," gives the dimension "mm," including the trailing
                    ' comma.
                    Do While (ind <= gp1SrcUnit.mSrcUnits(i).mStartLine.Length - 1)
                        If gp1SrcUnit.mSrcUnits(i).mStartLine(ind) <> " " Then
                            mGp1E1Dimension += gp1SrcUnit.mSrcUnits(i).mStartLine(ind)
                        End If
                        ind = ind + 1
                    Loop
                End If

            End If
            ' i advances even after a hit, so the E2 search starts on the child after the E1 line.
            i += 1
        Loop

        contParse = False

        ' Same extraction as for E1, starting after the E1 line and filling Gp1E2 and the E2 unit
        ' fields.
        Do While (i < gp1SrcUnit.mSrcUnits.Count) And (Not contParse)
            Dim ind As Integer = gp1SrcUnit.mSrcUnits(i).mStartLine.IndexOf("E2")
            If ind > 0 Then
                Dim Typechars As String = "-.0123456789"
                ind += 3
                Do While (ind <= gp1SrcUnit.mSrcUnits(i).mStartLine.Length - 1)
                    If Typechars.Contains(gp1SrcUnit.mSrcUnits(i).mStartLine(ind)) Then
                        Exit Do
                    End If
                    ind = ind + 1
                Loop
                Do While (ind <= gp1SrcUnit.mSrcUnits(i).mStartLine.Length - 1)
                    If Typechars.Contains(gp1SrcUnit.mSrcUnits(i).mStartLine(ind)) Then
                        aPDat.Gp1E2 += gp1SrcUnit.mSrcUnits(i).mStartLine(ind)
                        contParse = True
                    Else
                        Exit Do
                    End If
                    ind = ind + 1
                Loop

                If Not mGp1E2Dimensionload Then
                    Do While (ind <= gp1SrcUnit.mSrcUnits(i).mStartLine.Length - 1)
                        If (Merkdim.Contains(gp1SrcUnit.mSrcUnits(i).mStartLine(ind))) Then
                            mGp1E2Dimensionload = True
                            Exit Do
                        End If
                        ind = ind + 1
                    Loop
                    mGp1E2Dimension = ""
                    Do While (ind <= gp1SrcUnit.mSrcUnits(i).mStartLine.Length - 1)
                        If gp1SrcUnit.mSrcUnits(i).mStartLine(ind) <> " " Then
                            mGp1E2Dimension += gp1SrcUnit.mSrcUnits(i).mStartLine(ind)
                        End If
                        ind = ind + 1
                    Loop
                End If

            End If
            i += 1
        Loop

        contParse = False

        ' Same extraction again for E3, starting after the E2 line.
        Do While (i < gp1SrcUnit.mSrcUnits.Count) And (Not contParse)
            Dim ind As Integer = gp1SrcUnit.mSrcUnits(i).mStartLine.IndexOf("E3")
            If ind > 0 Then
                Dim Typechars As String = "-.0123456789"
                ind += 3
                Do While (ind <= gp1SrcUnit.mSrcUnits(i).mStartLine.Length - 1)
                    If Typechars.Contains(gp1SrcUnit.mSrcUnits(i).mStartLine(ind)) Then
                        Exit Do
                    End If
                    ind = ind + 1
                Loop
                Do While (ind <= gp1SrcUnit.mSrcUnits(i).mStartLine.Length - 1)
                    If Typechars.Contains(gp1SrcUnit.mSrcUnits(i).mStartLine(ind)) Then
                        aPDat.Gp1E3 += gp1SrcUnit.mSrcUnits(i).mStartLine(ind)
                        contParse = True
                    Else
                        Exit Do
                    End If
                    ind = ind + 1
                Loop

                If Not mGp1E3Dimensionload Then
                    Do While (ind <= gp1SrcUnit.mSrcUnits(i).mStartLine.Length - 1)
                        If (Merkdim.Contains(gp1SrcUnit.mSrcUnits(i).mStartLine(ind))) Then
                            mGp1E3Dimensionload = True
                            Exit Do
                        End If
                        ind = ind + 1
                    Loop
                    mGp1E3Dimension = ""
                    Do While (ind <= gp1SrcUnit.mSrcUnits(i).mStartLine.Length - 1)
                        If gp1SrcUnit.mSrcUnits(i).mStartLine(ind) <> " " Then
                            mGp1E3Dimension += gp1SrcUnit.mSrcUnits(i).mStartLine(ind)
                        End If
                        ind = ind + 1
                    Loop
                End If

            End If
            i += 1
        Loop

    End Sub

    ''' <summary>
    ''' The three getPosPara calls share ind, so each starts where the previous one stopped. For "X
    ''' =  0.0  mm,&lt;tab&gt;Y = 0.0  mm,&lt;tab&gt;Z =  0.0  mm," the fields become X=0.0, Y=0.0
    ''' and Z=0.0; a joint line gives J1=…, J2=…, J3=…. Returns False only for a blank line.
    ''' </summary>
    Private Function parseGp1xRow(ByRef aPdat As PDat, ByVal aSrcUnit As SrcUnitF) As Boolean
        Dim xRowTypeChars As String = "RXYZJ123"
        If aSrcUnit.mStartLine.Trim = "" Then
            Return False
        Else
            Dim ind As Integer = 0
            aPdat.XJ1 = getPosPara(ind, xRowTypeChars, aSrcUnit.mStartLine)
            aPdat.YJ2 = getPosPara(ind, xRowTypeChars, aSrcUnit.mStartLine)
            aPdat.ZJ3 = getPosPara(ind, xRowTypeChars, aSrcUnit.mStartLine)
        End If

        Return True
    End Function

    ''' <summary>
    ''' Same scheme for the orientation line. In "W =    0.0 deg," the letters of deg are not name
    ''' characters, so the next call moves on to P.
    ''' </summary>
    Private Function parseGp1WRow(ByRef aPdat As PDat, ByVal aSrcUnit As SrcUnitF) As Boolean
        Dim xRowTypeChars As String = "WPRJ456"

        If aSrcUnit.mStartLine.Trim = "" Then
            Return False
        Else
            Dim ind As Integer = 0

            aPdat.WJ4 = getPosPara(ind, xRowTypeChars, aSrcUnit.mStartLine)
            aPdat.PJ5 = getPosPara(ind, xRowTypeChars, aSrcUnit.mStartLine)
            aPdat.RJ6 = getPosPara(ind, xRowTypeChars, aSrcUnit.mStartLine)
        End If

        Return True
    End Function

    ''' <summary>
    ''' Extracts one name=value pair from aLine starting at i and leaves i just past the value for
    ''' the next call. It skips to the first name character, collects name characters while ignoring
    ''' spaces, then collects the first run of digits, '-', '.' or '*'. With no pair left in aLine
    ''' the result is "=" alone.
    ''' </summary>
    Private Function getPosPara(ByRef i As Integer, ByVal typeChars As String, ByVal aLine As String) As String
        Dim startChars As String = "-.0123456789*"
        Dim s As Text.StringBuilder
        s = New Text.StringBuilder(15)
        Do While (i <= aLine.Length - 1)
            If typeChars.Contains(aLine(i)) Then
                Exit Do
            End If
            i = i + 1
        Loop
        Do While (i <= aLine.Length - 1)
            If typeChars.Contains(aLine(i)) Then
                s.Append(aLine(i))
            ElseIf aLine(i) <> " " Then
                Exit Do
            End If
            i = i + 1
        Loop
        ' Steps over the character that ended the name, normally '='.
        i = i + 1
        s.Append("=")
        Do While (i <= aLine.Length - 1)
            If startChars.Contains(aLine(i)) Then
                Exit Do
            End If
            i = i + 1
        Loop
        Do While (i <= aLine.Length - 1)
            If Not startChars.Contains(aLine(i)) Then
                Exit Do
            End If
            s.Append(aLine(i))
            i = i + 1
        Loop
        Return s.ToString
    End Function


    ''' <summary>
    ''' Builds a zero point P[1]. Its GP1 group holds the configuration, X/Y/Z and W/P/R lines in
    ''' the order parseGp1 reads them. A GP2 group holds one J1 axis whose unit text comes from
    ''' mGp2J1Dimension, and the record ends with "};". Assigning to the function name sets the
    ''' returned value.
    ''' </summary>
    Public Function getDefaultPoint() As SrcUnitF
        Dim analog As SrcUnitF
        getDefaultPoint = New SrcUnitF("P[1]{")

        analog = New SrcUnitF("   GP1:")
        analog.mSrcUnits.Add(New SrcUnitF("UF : 0, UT : 1," + vbTab + vbTab + "CONFIG : 'N U T, 0, 0, 0',"))
        analog.mSrcUnits.Add(New SrcUnitF("X =  0.0  mm," + vbTab + "Y = 0.0  mm," + vbTab + "Z =  0.0  mm,"))
        analog.mSrcUnits.Add(New SrcUnitF(vbTab + "W =    0.0 deg," + vbTab + "P =    0.0 deg," + vbTab + "R =   0.0 deg"))
        getDefaultPoint.mSrcUnits.Add(analog)

        analog = New SrcUnitF("   GP2:")
        analog.mSrcUnits.Add(New SrcUnitF("    UF : 0, UT : 0," + vbTab))
        analog.mSrcUnits.Add(New SrcUnitF("    J1=   0.0  " + mGp2J1Dimension))
        getDefaultPoint.mSrcUnits.Add(analog)

        getDefaultPoint.mSrcUnits.Add(New SrcUnitF("};"))
    End Function

    ''' <summary>
    ''' Rewrites every header line that starts with COMMENT. If no header line starts with COMMENT,
    ''' nothing is added.
    ''' </summary>
    Public Sub setComment(ByVal aComment As String)
        For i As Integer = 0 To mHeader.Count - 1
            If mHeader(i).StartsWith("COMMENT") Then
                mHeader(i) = "COMMENT     = """ + aComment + """;"
            End If
        Next
    End Sub

    Public Class UfUtSets
        Public pos As String
        Public uf As String
        Public ut As String
    End Class

    ''' <summary>
    ''' Pairs an op string with a paraType value, both set by the constructor.
    ''' </summary>
    Public Class ParaOp
        Public op As String
        Public paratype As paraType

        Public Sub New(ByVal aOp As String, ByVal aParaType As paraType)
            op = aOp
            paratype = aParaType
        End Sub
    End Class

    Public Enum MovExtras
        accext
        skipext
        breakext
        pspdext
        tooloffsetext
        offsetext
        incext
        tbext
        taext
        dbext
        pthext
        wjntext
        rtcpext
        seext
        ssext
        spotext
        endext
    End Enum

    Public Enum RowTypes
        JType
        LType
        KType
        DoType
        DiType
        MType
        FType
        AiType 'irgendein Analog-Eingang
        AoType 'irgendein Analog-Ausgang
        GoType
        GiType
        CallUserType
        CallType
        IfType
        SelectType
        TconlType
        TimerType
        WaitType
        CommentType
        LblType 'Marke
        JmpType
        ParaType 'irgendeine Parametrierung
        RType
        RoType
        PrType 'programm-reset
        RsrType
        LeerType
        UalmType
        OverrideType
        MessageType
        JMaxSpeedType
        LMaxSpeedType
        WeaveType
        SkipType
        PayloadType
        OfsCondType
        UframeNumType
        UtoolNumType
        UFrameType
        UToolType
        RunType
        PauseType
        AbortType
        ErrorType
        ResumeType
        EnterType
        ExitType
        SafeType
        ToolOffsType
        UnlockPregType
        LockPregType
        LockType
        ColDetOnType
        ColDetOffType
        ColGuardType
        MonitorType
        MonEndType
        StickDetOnType
        StickDetOffType
        PsType
        CaseType
        ElseType
        EndIfType
        EndType
        IbType
        PnioType
        MakroType
        DefencType
        GoneTimeType
        LineType
        LineSimType
        LineCountType
        LineRateType
        LineStopType
        SetTrigType
        SetBoundType
        SelBoundType
        SetExtrmType
        AccutrigType
        TrkuFrameType
        VisuFrameType
        SampleStart
        SampleEnd
        GunType
        PressMotn
        ForLoop
        EndFor
        egType
        none
    End Enum

    Public Enum paraType
        log
        ana
        comp
        null
    End Enum

End Class
