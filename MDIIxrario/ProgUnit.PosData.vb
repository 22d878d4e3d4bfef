' Reads, recalculates and writes back position data held in a tree of source units. getPDat walks
' one position unit and its child lines, pulling out the point number, the numeric value of each
' group 2–5 and their UF/UT settings into a PDat. recalPdat then rewrites each axis and group
' field of that PDat according to the per-field modes held in mCalValuesF. calValues and calValue
' run this read, recalculate and write cycle, through setPDat, for every unit or for one point.
' The mGpNJ1Dimensionload flags are class members that persist between calls, so each group's
' dimension text is captured from the first unit that shows one and is then kept.
Imports System.Math
Imports System.IO

Partial Public Class ProgUnit

    ''' <summary>
    ''' Returns the numeric token after the first "=": spaces are skipped, then characters from
    ''' "-.0123456789" are collected until any other character. For "J1 = -12.5 deg" the result is
    ''' "-12.5". If there is no "=", or it is the first character, the input comes back unchanged.
    ''' </summary>
    Public Function getValue(ByVal para As String) As String

        Dim ziffern As String = "-.0123456789"
        Dim param1 As String = para
        Dim i As Integer = para.IndexOf("=")

        ' IndexOf gives -1 when there is no "=", so both that case and "=" at position 0 fall
        ' through, and "=5" is returned as "=5".
        If i > 0 Then
            param1 = ""
            i += 1
            For i = i To para.Length - 1
                If para.Chars(i) <> " " Then Exit For
            Next
            ' The characters are not checked as a number, so "1-2" or "1..2" are kept as they
            ' stand.
            For i = i To para.Length - 1
                If Not ziffern.Contains(para.Chars(i)) Then Exit For
                param1 += para.Chars(i)
            Next
        End If

        Return (param1)
    End Function

    ''' <summary>
    ''' Works on the caller's PDat, since it is passed ByRef. Each field is handled on its own by
    ''' its entry in mCalValuesF: mode 1 replaces it with FtoString of the dialog value, mode 2
    ''' passes field and value to addvalues, and mode 3 passes the field to vorzwechsel.
    ''' </summary>
    Public Sub recalPdat(ByRef aPDat As PDat)

        Dim xCalValues As CalDlgRecF

        xCalValues = mCalValuesF

        If xCalValues.xdat.mode = 1 Then
            aPDat.XJ1 = FtoString(xCalValues.xdat.value)
        ElseIf xCalValues.xdat.mode = 2 Then
            aPDat.XJ1 = addvalues(aPDat.XJ1, xCalValues.xdat.value)
        ElseIf xCalValues.xdat.mode = 3 Then
            aPDat.XJ1 = vorzwechsel(aPDat.XJ1)
        Else
            aPDat.XJ1 = getValue(aPDat.XJ1)
        End If

        If xCalValues.ydat.mode = 1 Then
            aPDat.YJ2 = FtoString(xCalValues.ydat.value)
        ElseIf xCalValues.ydat.mode = 2 Then
            aPDat.YJ2 = addvalues(aPDat.YJ2, xCalValues.ydat.value)
        ElseIf xCalValues.ydat.mode = 3 Then
            aPDat.YJ2 = vorzwechsel(aPDat.YJ2)
        Else
            aPDat.YJ2 = getValue(aPDat.YJ2)
        End If

        If xCalValues.zdat.mode = 1 Then
            aPDat.ZJ3 = FtoString(xCalValues.zdat.value)
        ElseIf xCalValues.zdat.mode = 2 Then
            aPDat.ZJ3 = addvalues(aPDat.ZJ3, xCalValues.zdat.value)
        ElseIf xCalValues.zdat.mode = 3 Then
            aPDat.ZJ3 = vorzwechsel(aPDat.ZJ3)
        Else
            aPDat.ZJ3 = getValue(aPDat.ZJ3)
        End If

        If xCalValues.wdat.mode = 1 Then
            aPDat.WJ4 = FtoString(xCalValues.wdat.value)
        ElseIf xCalValues.wdat.mode = 2 Then
            aPDat.WJ4 = addvalues(aPDat.WJ4, xCalValues.wdat.value)
        ElseIf xCalValues.wdat.mode = 3 Then
            aPDat.WJ4 = vorzwechsel(aPDat.WJ4)
        Else
            aPDat.WJ4 = getValue(aPDat.WJ4)
        End If

        If xCalValues.pdat.mode = 1 Then
            aPDat.PJ5 = FtoString(xCalValues.pdat.value)
        ElseIf xCalValues.pdat.mode = 2 Then
            aPDat.PJ5 = addvalues(aPDat.PJ5, xCalValues.pdat.value)
        ElseIf xCalValues.pdat.mode = 3 Then
            aPDat.PJ5 = vorzwechsel(aPDat.PJ5)
        Else
            aPDat.PJ5 = getValue(aPDat.PJ5)
        End If

        If xCalValues.rdat.mode = 1 Then
            aPDat.RJ6 = FtoString(xCalValues.rdat.value)
        ElseIf xCalValues.rdat.mode = 2 Then
            aPDat.RJ6 = addvalues(aPDat.RJ6, xCalValues.rdat.value)
        ElseIf xCalValues.rdat.mode = 3 Then
            aPDat.RJ6 = vorzwechsel(aPDat.RJ6)
        Else
            aPDat.RJ6 = getValue(aPDat.RJ6)
        End If

        ' The group fields have no Else branch, so any mode other than 1–3 leaves them exactly as
        ' read, with no getValue clean-up.
        If xCalValues.g1E1.mode = 1 Then
            aPDat.Gp1E1 = FtoString(xCalValues.g1E1.value)
        ElseIf xCalValues.g1E1.mode = 2 Then
            aPDat.Gp1E1 = addvalues(aPDat.Gp1E1, xCalValues.g1E1.value)
        ElseIf xCalValues.g1E1.mode = 3 Then
            aPDat.Gp1E1 = vorzwechsel(aPDat.Gp1E1)
        End If

        If xCalValues.g1E2.mode = 1 Then
            aPDat.Gp1E2 = FtoString(xCalValues.g1E2.value)
        ElseIf xCalValues.g1E2.mode = 2 Then
            aPDat.Gp1E2 = addvalues(aPDat.Gp1E2, xCalValues.g1E2.value)
        ElseIf xCalValues.g1E2.mode = 3 Then
            aPDat.Gp1E2 = vorzwechsel(aPDat.Gp1E2)
        End If

        If xCalValues.g1E3.mode = 1 Then
            aPDat.Gp1E3 = FtoString(xCalValues.g1E3.value)
        ElseIf xCalValues.g1E3.mode = 2 Then
            aPDat.Gp1E3 = addvalues(aPDat.Gp1E3, xCalValues.g1E3.value)
        ElseIf xCalValues.g1E3.mode = 3 Then
            aPDat.Gp1E3 = vorzwechsel(aPDat.Gp1E3)
        End If

        If xCalValues.g2dat.mode = 1 Then
            aPDat.Gp2J = FtoString(xCalValues.g2dat.value)
        ElseIf xCalValues.g2dat.mode = 2 Then
            aPDat.Gp2J = addvalues(aPDat.Gp2J, xCalValues.g2dat.value)
        ElseIf xCalValues.g2dat.mode = 3 Then
            aPDat.Gp2J = vorzwechsel(aPDat.Gp2J)
        End If

        ' A group value that is set must have its own UF2/UT2. Empty ones inherit the group 1
        ' UF/UT, or "1" when those are empty too. Existing values are never overwritten.
        If aPDat.Gp2J <> "" Then
            If aPDat.UF2 = "" Then
                If aPDat.UF <> "" Then
                    aPDat.UF2 = aPDat.UF
                Else
                    aPDat.UF2 = "1"
                End If
            End If
            If aPDat.UT2 = "" Then
                If aPDat.UT <> "" Then
                    aPDat.UT2 = aPDat.UT
                Else
                    aPDat.UT2 = "1"
                End If
            End If
        End If


        If xCalValues.g3dat.mode = 1 Then
            aPDat.Gp3J = FtoString(xCalValues.g3dat.value)
        ElseIf xCalValues.g3dat.mode = 2 Then
            aPDat.Gp3J = addvalues(aPDat.Gp3J, xCalValues.g3dat.value)
        ElseIf xCalValues.g3dat.mode = 3 Then
            aPDat.Gp3J = vorzwechsel(aPDat.Gp3J)
        End If
        ' Groups 3, 4 and 5 repeat the same defaulting of UFn/UTn once their value is set.
        If aPDat.Gp3J <> "" Then
            If aPDat.UF3 = "" Then
                If aPDat.UF <> "" Then
                    aPDat.UF3 = aPDat.UF
                Else
                    aPDat.UF3 = "1"
                End If
            End If
            If aPDat.UT3 = "" Then
                If aPDat.UT <> "" Then
                    aPDat.UT3 = aPDat.UT
                Else
                    aPDat.UT3 = "1"
                End If
            End If
        End If
        If xCalValues.g4dat.mode = 1 Then
            aPDat.Gp4J = FtoString(xCalValues.g4dat.value)
        ElseIf xCalValues.g4dat.mode = 2 Then
            aPDat.Gp4J = addvalues(aPDat.Gp4J, xCalValues.g4dat.value)
        ElseIf xCalValues.g4dat.mode = 3 Then
            aPDat.Gp4J = vorzwechsel(aPDat.Gp4J)
        End If
        If aPDat.Gp4J <> "" Then
            If aPDat.UF4 = "" Then
                If aPDat.UF <> "" Then
                    aPDat.UF4 = aPDat.UF
                Else
                    aPDat.UF4 = "1"
                End If
            End If
            If aPDat.UT4 = "" Then
                If aPDat.UT <> "" Then
                    aPDat.UT4 = aPDat.UT
                Else
                    aPDat.UT4 = "1"
                End If
            End If
        End If
        If xCalValues.g5dat.mode = 1 Then
            aPDat.Gp5J = FtoString(xCalValues.g5dat.value)
        ElseIf xCalValues.g5dat.mode = 2 Then
            aPDat.Gp5J = addvalues(aPDat.Gp5J, xCalValues.g5dat.value)
        ElseIf xCalValues.g5dat.mode = 3 Then
            aPDat.Gp5J = vorzwechsel(aPDat.Gp5J)
        End If
        If aPDat.Gp5J <> "" Then
            If aPDat.UF5 = "" Then
                If aPDat.UF <> "" Then
                    aPDat.UF5 = aPDat.UF
                Else
                    aPDat.UF5 = "1"
                End If
            End If
            If aPDat.UT5 = "" Then
                If aPDat.UT <> "" Then
                    aPDat.UT5 = aPDat.UT
                Else
                    aPDat.UT5 = "1"
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Returns False without touching any unit when hasJ() reports true, after showing the
    ''' localised message with the file name. Return 0 converts to False.
    ''' </summary>
    Public Function calValues() As Boolean

        If hasJ() Then
            MsgBox(MyLocals.PUNoPose & vbNewLine & Path.GetFileName(mFileName))
            calValues = False
            Return 0
        End If

        Dim i As Integer = 0

        ' The counter follows the enumeration order of mPosSrcUnit.mSrcUnits, so setPDat(i, …)
        ' writes each recalculated PDat back to the position it was read from.
        For Each xPunit As SrcUnitF In mPosSrcUnit.mSrcUnits
            Dim pDat As PDat = getPDat(xPunit)
            recalPdat(pDat)
            setPDat(i, pDat)
            i += 1
        Next

        calValues = True

    End Function

    ''' <summary>
    ''' Returns True even when getPointUnit finds no unit for aPNr, so the result does not tell the
    ''' caller whether anything changed.
    ''' </summary>
    Public Function calValue(ByVal aPNr As String) As Boolean

        Dim aunit As SrcUnitF
        Dim pDat As PDat
        aunit = getPointUnit(aPNr)
        If Not aunit Is Nothing Then
            pDat = getPDat(aunit)
            recalPdat(pDat)
            setPDat(aunit, pDat)
        End If
        calValue = True
    End Function
    ''' <summary>
    ''' Builds a new PDat from one position unit. The point number comes from its start line and the
    ''' group data from its children. DOFS lists the letters that make up the dimension text taken
    ''' from a group's value line.
    ''' </summary>
    Public Function getPDat(ByVal aPosSrcUnit As SrcUnitF) As PDat

        Dim i As Integer = 0
        Dim DOFS As String = "mdeg"

        Dim PDat As New PDat
        i = 0
        PDat.handOn = isExtTool()
        ' The point number is the first unbroken run of characters found in the class-level
        ' ziffern set. Leading characters outside that set are skipped.
        For i = 0 To aPosSrcUnit.mStartLine.Length - 1
            If ziffern.Contains(aPosSrcUnit.mStartLine.Chars(i)) Then Exit For
        Next
        For i = i To aPosSrcUnit.mStartLine.Length - 1
            If Not ziffern.Contains(aPosSrcUnit.mStartLine.Chars(i)) Then Exit For
            PDat.No &= aPosSrcUnit.mStartLine.Chars(i)
        Next

        ' Each child line is classified by concatenating every ziffern character anywhere in it,
        ' not just the first run. A branch is taken only when that concatenation is exactly "1" to
        ' "5". Other lines are ignored.
        For Each xSrcUnit As SrcUnitF In aPosSrcUnit.mSrcUnits
            Dim xs As String = ""
            For i = 0 To xSrcUnit.mStartLine.Length - 1
                If ziffern.Contains(xSrcUnit.mStartLine.Chars(i)) Then xs &= xSrcUnit.mStartLine.Chars(i)
            Next
            If xs = "1" Then
                parseGp1(PDat, xSrcUnit)
            ElseIf xs = "2" Then
                ' For groups 2–5, child 0 holds the UF/UT line and child 1 the value line.
                If xSrcUnit.mSrcUnits.Count > 0 Then
                    parseGbnConf(PDat.UF2, PDat.UT2, xSrcUnit.mSrcUnits(0).mStartLine)
                    PDat.Gp2J = getValue(xSrcUnit.mSrcUnits(1).mStartLine)
                    ' The dimension is looked up only until one has been found for this group. The
                    ' flag is a class member, so later units and later calls skip the scan.
                    If Not mGp2J1Dimensionload Then
                        For i = 0 To xSrcUnit.mSrcUnits(1).mStartLine.Length - 1
                            If DOFS.Contains(xSrcUnit.mSrcUnits(1).mStartLine.Chars(i)) Then
                                mGp2J1Dimensionload = True
                                Exit For
                            End If
                        Next
                        ' If no DOFS letter occurs, i already equals the length. The dimension
                        ' stays "" and the flag stays False, so the next unit tries again.
                        mGp2J1Dimension = ""
                        ' From the first hit to the end of the line, every character in "mdeg" is
                        ' appended and others are skipped. "J1 = 30.0 deg" gives "deg", while
                        ' "deg, mm" would give "degmm".
                        For i = i To xSrcUnit.mSrcUnits(1).mStartLine.Length - 1
                            If DOFS.Contains(xSrcUnit.mSrcUnits(1).mStartLine.Chars(i)) Then mGp2J1Dimension &= xSrcUnit.mSrcUnits(1).mStartLine.Chars(i)
                        Next

                    End If
                End If
            ElseIf xs = "3" Then
                ' Group 3, and below it groups 4 and 5, repeat the group 2 logic with their own
                ' fields and dimension flags.
                If xSrcUnit.mSrcUnits.Count > 0 Then
                    parseGbnConf(PDat.UF3, PDat.UT3, xSrcUnit.mSrcUnits(0).mStartLine)
                    PDat.Gp3J = getValue(xSrcUnit.mSrcUnits(1).mStartLine)
                    If Not mGp3J1Dimensionload Then
                        For i = 0 To xSrcUnit.mSrcUnits(1).mStartLine.Length - 1
                            If DOFS.Contains(xSrcUnit.mSrcUnits(1).mStartLine.Chars(i)) Then
                                mGp3J1Dimensionload = True
                                Exit For
                            End If
                        Next
                        mGp3J1Dimension = ""
                        For i = i To xSrcUnit.mSrcUnits(1).mStartLine.Length - 1
                            If DOFS.Contains(xSrcUnit.mSrcUnits(1).mStartLine.Chars(i)) Then mGp3J1Dimension &= xSrcUnit.mSrcUnits(1).mStartLine.Chars(i)
                        Next


                    End If
                End If
            ElseIf xs = "4" Then
                If xSrcUnit.mSrcUnits.Count > 0 Then
                    parseGbnConf(PDat.UF4, PDat.UT4, xSrcUnit.mSrcUnits(0).mStartLine)
                    PDat.Gp4J = getValue(xSrcUnit.mSrcUnits(1).mStartLine)
                    If Not mGp4J1Dimensionload Then
                        For i = 0 To xSrcUnit.mSrcUnits(1).mStartLine.Length - 1
                            If DOFS.Contains(xSrcUnit.mSrcUnits(1).mStartLine.Chars(i)) Then
                                mGp4J1Dimensionload = True
                                Exit For
                            End If
                        Next
                        mGp4J1Dimension = ""
                        For i = i To xSrcUnit.mSrcUnits(1).mStartLine.Length - 1
                            If DOFS.Contains(xSrcUnit.mSrcUnits(1).mStartLine.Chars(i)) Then mGp4J1Dimension &= xSrcUnit.mSrcUnits(1).mStartLine.Chars(i)
                        Next

                    End If
                End If
            ElseIf xs = "5" Then
                If xSrcUnit.mSrcUnits.Count > 0 Then
                    parseGbnConf(PDat.UF5, PDat.UT5, xSrcUnit.mSrcUnits(0).mStartLine)
                    PDat.Gp5J = getValue(xSrcUnit.mSrcUnits(1).mStartLine)
                    If Not mGp5J1Dimensionload Then
                        For i = 0 To xSrcUnit.mSrcUnits(1).mStartLine.Length - 1
                            If DOFS.Contains(xSrcUnit.mSrcUnits(1).mStartLine.Chars(i)) Then
                                mGp5J1Dimensionload = True
                                Exit For
                            End If
                        Next
                        mGp5J1Dimension = ""
                        For i = i To xSrcUnit.mSrcUnits(1).mStartLine.Length - 1
                            If DOFS.Contains(xSrcUnit.mSrcUnits(1).mStartLine.Chars(i)) Then mGp5J1Dimension &= xSrcUnit.mSrcUnits(1).mStartLine.Chars(i)
                        Next

                    End If
                End If
            End If
        Next
        Return PDat

    End Function
    ''' <summary>
    ''' Appends the digits or "F" after "UF" and after "UT" in aLine to the ByRef strings. A missing
    ''' marker raises an exception. Since getPDat passes fields of a new PDat, they normally start
    ''' empty.
    ''' </summary>
    Private Sub parseGbnConf(ByRef UF As String, ByRef UT As String, ByVal aLine As String)

        Dim zchn As String = "0123456789F"
        Dim i As Integer = 0
        i = aLine.IndexOf("UF")
        If i = -1 Then Throw New Exception("UF not found")
        ' The +3 steps over "UF" and one more character. This is needed because "F" is in zchn and
        ' would otherwise be taken as the first value character. For "UF=1, UT=2" scanning starts
        ' at "1".
        i += 3
        For i = i To aLine.Length - 1
            If zchn.Contains(aLine(i)) Then Exit For
        Next
        For i = i To aLine.Length - 1
            If Not zchn.Contains(aLine(i)) Then Exit For
            UF &= aLine.Chars(i)
        Next
        ' No skip is needed here: neither "U" nor "T" is in zchn, so scanning from the marker
        ' itself reaches the value. "UT=2" yields "2".
        i = aLine.IndexOf("UT")
        If i = -1 Then
            Throw New Exception("UT not found")
        End If
        For i = i To aLine.Length - 1
            If zchn.Contains(aLine(i)) Then Exit For
        Next
        For i = i To aLine.Length - 1
            If Not zchn.Contains(aLine(i)) Then Exit For
            UT &= aLine.Chars(i)
        Next

    End Sub
    ''' <summary>
    ''' Does the same UF/UT extraction as parseGbnConf, but writes into aPDat.UF and UT and returns
    ''' False instead of throwing. It also reads the text between the next pair of single quotes
    ''' after the UT value into Config.
    ''' </summary>
    Private Function parseGp1Conf(ByRef aPDat As PDat, ByVal aSrcUnit As SrcUnitF) As Boolean

        Dim zchn As String = "0123456789F"
        Dim i As Integer = 0
        ' A blank line, a missing "UF" or a missing "UT" returns False. When "UT" is missing, UF
        ' has already been appended to.
        If aSrcUnit.mStartLine.Trim = "" Then Return False
        i = aSrcUnit.mStartLine.IndexOf("UF")
        If i = -1 Then
            Return False
        End If
        i += 3
        For i = i To aSrcUnit.mStartLine.Length - 1
            If zchn.Contains(aSrcUnit.mStartLine(i)) Then Exit For
        Next
        For i = i To aSrcUnit.mStartLine.Length - 1
            If Not zchn.Contains(aSrcUnit.mStartLine(i)) Then Exit For
            aPDat.UF &= aSrcUnit.mStartLine.Chars(i)
        Next
        i = aSrcUnit.mStartLine.IndexOf("UT")
        If i = -1 Then
            Return False
        End If
        For i = i To aSrcUnit.mStartLine.Length - 1
            If zchn.Contains(aSrcUnit.mStartLine(i)) Then Exit For
        Next
        For i = i To aSrcUnit.mStartLine.Length - 1
            If Not zchn.Contains(aSrcUnit.mStartLine(i)) Then Exit For
            aPDat.UT &= aSrcUnit.mStartLine.Chars(i)
        Next


        ' Without a quote, i ends past the line, the Config loop never runs and Config is
        ' unchanged, yet True is still returned. For "UF=1 UT=2 'abc'" Config gets "abc".
        For i = i To aSrcUnit.mStartLine.Length - 1
            If aSrcUnit.mStartLine(i) = "'" Then Exit For
        Next
        i += 1
        For i = i To aSrcUnit.mStartLine.Length - 1
            If aSrcUnit.mStartLine(i) = "'" Then Exit For
            aPDat.Config &= aSrcUnit.mStartLine.Chars(i)
        Next

        Return True

    End Function

End Class
