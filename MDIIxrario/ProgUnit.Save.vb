' Turns the in-memory program back into file text and keeps its header and point data consistent
' before saving. Row handlers re-emit FOR, ENDFOR and --eg rows in a fixed layout, and the header
' helpers rewrite the /PROG, FILE_NAME, COMMENT and CONTROL_CODE lines held in mHeader. setPDat
' rebuilds one point's GP blocks from a PDat. setFrameNumRows calls getUtUfSets to fill mUtUfSets,
' then rebuilds mMovSrcUnit's rows so that each frame/tool change has its number rows. saveFile
' writes mHeader, the motion lines, the position lines and "/END", in that order.
Option Strict On

Imports System.Text.RegularExpressions
Partial Public Class ProgUnit

    ''' <summary>
    ''' Re-emits a "FOR R[n]=start TO end" row after the prefix from initSb, dropping extra spaces.
    ''' Each token is checked in turn and a wrong or missing token throws.
    ''' </summary>
    Private Function handleForRow(ByVal aLine As String, ByRef iMain As Int32, ByRef iSub As Int32) As String
        Dim res As New System.Text.StringBuilder(30)
        initSb(res, CStr(iMain), CStr(iSub))
        Dim i As Integer = 0
        ' Scanning starts just past the first "FOR" in the line, so any earlier text is ignored.
        i = aLine.IndexOf("FOR") : res.Append("  FOR ") : i += 3
        For i = i To aLine.Length - 1
            If aLine(i) <> " " Then Exit For
        Next
        ' Only the register form is accepted, and "[" must follow "R" directly because no spaces
        ' are skipped between them.
        If aLine(i) = "R" Then
            res.Append("R")
        Else
            Throw New Exception("'R' expected")
        End If
        i += 1
        If aLine(i) <> "[" Then
            Throw New Exception("'[' expected")
        End If

        res.Append("[") : i += 1
        Dim zahl As String = ""
        For i = i To aLine.Length - 1
            If Not ziffern.Contains(aLine(i)) Then Exit For
            zahl += aLine(i)
        Next
        ' The register index goes to checkInteger with the bounds 1 and 16383 before it is
        ' written.
        checkInteger(zahl, 1, 16383)
        res.Append(zahl)
        If aLine(i) <> "]" Then
            Throw New Exception("']' expected")
        End If
        res.Append("]")
        i += 1
        For i = i To aLine.Length - 1
            If aLine(i) <> " " Then Exit For
        Next
        If aLine(i) <> "=" Then
            Throw New Exception("'=' expected")
        End If
        res.Append("=") : i += 1
        For i = i To aLine.Length - 1
            If aLine(i) <> " " Then Exit For
        Next
        ' The start value must be at least one character from ziffern; a leading sign stops the
        ' scan, so a signed start throws "Numbers expected".
        zahl = ""
        'Startwert
        For i = i To aLine.Length - 1
            If Not ziffern.Contains(aLine(i)) Then Exit For
            zahl += aLine(i)
        Next
        If zahl.Length = 0 Then
            Throw New Exception("Numbers expected")
        End If
        res.Append(zahl)
        zahl = ""
        For i = i To aLine.Length - 1
            If aLine(i) <> " " Then Exit For
        Next
        ' Reads the next token up to a space and requires it to be exactly "TO". For example "1TO
        ' 10" passes because digit reading stops at T, but "1 TO10" fails because the token
        ' becomes "TO10".
        Do While i <= aLine.Length - 1
            If aLine(i) = " " Then
                Exit Do
            End If
            zahl += aLine(i)
            i += 1
        Loop
        If zahl <> "TO" Then
            Throw New Exception("'TO' expected")
        End If
        res.Append(" TO ")
        For i = i To aLine.Length - 1
            If aLine(i) <> " " Then Exit For
        Next
        zahl = ""
        For i = i To aLine.Length - 1
            If Not ziffern.Contains(aLine(i)) Then Exit For
            zahl += aLine(i)
        Next
        If zahl.Length = 0 Then
            Throw New Exception("Numbers expected")
        End If
        res.Append(zahl)

        ' Trace: "FOR R[3] = 1 TO 10" gives "  FOR R[3]=1 TO 10", and checkEnd then handles
        ' whatever follows position i.
        res.Append(checkEnd(i, aLine))
        Return res.ToString
    End Function
    ''' <summary>
    ''' Emits a fixed "  ENDFOR" and passes the text after the first "ENDFOR" to checkEnd.
    ''' </summary>
    Private Function handleEndForRow(ByVal aLine As String, ByRef iMain As Int32, ByRef iSub As Int32) As String
        Dim res As New System.Text.StringBuilder(30)
        initSb(res, CStr(iMain), CStr(iSub))
        res.Append("  ENDFOR")
        Dim i As Int32 = aLine.IndexOf("ENDFOR") : i += 6
        res.Append(checkEnd(i, aLine))

        Return res.ToString
    End Function
    ''' <summary>
    ''' Re-emits a "--eg:" row. The colon must follow "--eg" directly, and the text up to ";" is
    ''' copied unchanged, spaces included.
    ''' </summary>
    Private Function handleEgRow(ByVal aLine As String, ByRef iMain As Int32, ByRef iSub As Int32) As String
        Dim res As New System.Text.StringBuilder(30)
        initSb(res, CStr(iMain), CStr(iSub))
        res.Append("  --eg")
        Dim i As Int32 = aLine.IndexOf("--eg") : i += 4
        If aLine(i) = ":" Then
            res.Append(":")
        Else
            Throw New Exception("':' expected")
        End If
        i += 1
        Do While i <= aLine.Length - 1
            If aLine(i) = ";" Then
                Exit Do
            End If
            res.Append(aLine(i)) : i += 1
        Loop

        ' The loop stops on ";" or at the end of the line, so checkEnd starts at the semicolon
        ' when there is one.
        res.Append(checkEnd(i, aLine))
        Return res.ToString
    End Function

    ''' <summary>
    ''' Puts the file name, without its extension and upper-cased, into the header. For example
    ''' "weld1.ls" becomes "WELD1".
    ''' </summary>
    Public Sub setFilename(ByVal aFilename As String)

        Dim dateiohne As String = IO.Path.GetFileNameWithoutExtension(aFilename).ToUpper
        For i As Int32 = 0 To mHeader.Count - 1
            Dim s As String = mHeader(i)
            If s.StartsWith("/PROG") Then
                Dim name As String = ""
                Dim namen As New List(Of String)
                Dim j As Int32 = 0
                ' Splits the /PROG line into at most three space-separated tokens. The first token
                ' is "/PROG", the second is the old name and the third is an optional trailing
                ' attribute.
                For j = 0 To s.Length - 1
                    If s.Chars(j) <> " "c Then Exit For
                Next
                For j = j To s.Length - 1
                    If s.Chars(j) = " "c Then Exit For
                    name += s.Chars(j)
                Next
                If name <> "" Then namen.Add(name)
                For j = j To s.Length - 1
                    If s.Chars(j) <> " "c Then Exit For
                Next
                name = ""
                For j = j To s.Length - 1
                    If s.Chars(j) = " "c Then Exit For
                    name += s.Chars(j)
                Next
                If name <> "" Then namen.Add(name)
                For j = j To s.Length - 1
                    If s.Chars(j) <> " "c Then Exit For
                Next
                name = ""
                For j = j To s.Length - 1
                    If s.Chars(j) = " "c Then Exit For
                    name += s.Chars(j)
                Next
                ' The third token is added even when it is empty, so namen reaches 3 whenever the
                ' old name is present. The rewritten line then ends with four spaces plus that
                ' token, which may be empty.
                namen.Add(name)
                mHeader(i) = "/PROG  " + dateiohne
                If namen.Count = 3 Then mHeader(i) += ("    " + namen(2))
            End If

            ' The test uses the unmodified s, so the /PROG rewrite above cannot affect it.
            If s.StartsWith("FILE_NAME") Then
                mHeader(i) = "FILE_NAME" + vbTab + "= " & dateiohne & ";"
            End If
        Next
    End Sub

    ''' <summary>
    ''' The output order is header, motion lines, position lines, then "/END". An I/O error is shown
    ''' in a message box and reported as False instead of being thrown.
    ''' </summary>
    Public Function saveFile(ByVal aFilename As String) As Boolean
        Dim lines As New List(Of String)(mHeader)
        lines.AddRange(mMovSrcUnit.GetLines())
        lines.AddRange(mPosSrcUnit.GetLines())
        lines.Add("/END")
        Try
            ' Encoding.Default is the system's ANSI code page, so the bytes written depend on the
            ' machine.
            IO.File.WriteAllLines(aFilename, lines.ToArray, System.Text.Encoding.Default)
            Return True
        Catch ex As Exception
            MsgBox(ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Returns the text between the first and second double quotes. With one quote it returns the
    ''' rest of the row; with none, i is left at Length, the second loop is skipped and "" comes
    ''' back.
    ''' </summary>
    Public Shared Function getString(ByVal aRow As String) As String
        Dim res As String = ""
        Dim i As Int32 = 0
        For i = 0 To aRow.Length - 1
            If aRow(i) = """"c Then Exit For
        Next i
        i += 1
        For i = i To aRow.Length - 1
            If aRow(i) = """"c Then Exit For
            res += aRow(i)
        Next i
        Return res
    End Function
    ''' <summary>
    ''' Every header line starting with COMMENT, in any case, overwrites res, so the last such line
    ''' wins and "" means none was found.
    ''' </summary>
    Public Function getComment() As String
        Dim res As String = ""
        For Each s As String In mHeader
            If s.ToUpper.StartsWith("COMMENT") Then
                res = getString(s)
            End If
        Next
        Return res
    End Function
    ''' <summary>
    ''' Reads a flag from the first header line containing CONTROL_CODE. The flag is the character
    ''' seven positions after the first ziffern character, which is the eighth character of a
    ''' contiguous run. Without such a line the result is False.
    ''' </summary>
    Public Function isExtTool() As Boolean
        For Each s As String In mHeader
            If s.Contains("CONTROL_CODE") Then
                Dim i As Int32 = 0
                For i = 0 To s.Length - 1
                    If ziffern.Contains(s.Chars(i)) Then Exit For
                Next i
                ' If no ziffern character is found, i is already at Length and s.Chars(i) throws.
                i += 7
                If s.Chars(i) = "0"c Then Return False
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Writes "1" or "0" at the same position that isExtTool reads, and changes only the first
    ''' CONTROL_CODE line.
    ''' </summary>
    Public Sub setExtTool(ByVal isExt As Boolean)
        For i As Int32 = 0 To mHeader.Count - 1
            If mHeader(i).Contains("CONTROL_CODE") Then
                Dim j As Int32 = 0
                For j = 0 To mHeader(i).Length - 1
                    If ziffern.Contains(mHeader(i).Chars(j)) Then Exit For
                Next j
                ' The suffix starts after that position and the prefix runs up to it, so exactly
                ' one character is replaced.
                Dim s As String = mHeader(i).Substring(j + 8, mHeader(i).Length - j - 8)
                mHeader(i) = mHeader(i).Substring(0, j + 7)
                If isExt = True Then
                    mHeader(i) += ("1")
                Else
                    mHeader(i) += ("0")
                End If
                mHeader(i) += s
                Exit For
            End If
        Next
        ' mIsExtTool is updated even when no CONTROL_CODE line exists.
        mIsExtTool = isExt
    End Sub

    ''' <summary>
    ''' Left-pads val so that its "." lands at index n. For example "12.5" with n=5 gets three
    ''' spaces, giving "   12.5".
    ''' </summary>
    Private Function fillD(ByVal val As String, ByVal n As Int32) As String
        Dim res As New System.Text.StringBuilder(10)
        Dim i As Int32 = val.IndexOf(".")

        Do While res.Length + i < n
            res.Append(" ")
        Loop
        res.Append(val)
        Return res.ToString
    End Function
    ''' <summary>
    ''' Right-aligns val in a field of width n. For example "1.5" with n=10 gets seven spaces, and
    ''' values already n long or longer are unchanged.
    ''' </summary>
    Private Function fill(ByVal val As String, ByVal n As Int32) As String
        Dim res As New System.Text.StringBuilder(10)
        Dim i As Int32 = val.Length
        Do While res.Length + i < n
            res.Append(" ")
        Loop
        res.Append(val)
        Return res.ToString
    End Function

    ''' <summary>
    ''' Returns True if any point has a group-1 block whose second child line begins with "J", which
    ''' is the joint layout setPDat writes; otherwise False.
    ''' </summary>
    Public Function hasJ() As Boolean
        Dim res As Boolean = False
        For Each ppse As SrcUnitBase In mPosSrcUnit.mSrcUnits
            For Each pse As SrcUnitF In ppse.mSrcUnits
                Dim s As String = ""
                For j As Int32 = 0 To pse.mStartLine.Length - 1
                    If ziffern.Contains(pse.mStartLine(j)) Then s += pse.mStartLine(j)
                Next
                ' Only a block whose start line contains the single digit "1", such as "   GP1:",
                ' is examined.
                If s = "1" Then
                    ' Index 1 is the value line after the UF/UT line in setPDat's layout. A block
                    ' with fewer than two children would throw here.
                    If pse.mSrcUnits(1).mStartLine.Trim.StartsWith("J") Then Return True
                End If
            Next
        Next

        Return res
    End Function

    ''' <summary>
    ''' Replaces the whole child tree of a point unit with text built from aPDat. Any earlier GP
    ''' blocks and the closing "};" are discarded first.
    ''' </summary>
    Public Sub setPDat(ByVal aPointUnit As SrcUnitF, ByVal aPDat As PDat)
        aPointUnit.mSrcUnits.Clear()
        ' The start line is renumbered to aPDat.no, and -1 is passed as the second number.
        setPointNo(aPointUnit.mStartLine, CInt(aPDat.no), CInt("-1"))
        ' An empty UF means no group-1 block is written, and its E1 to E3 lines are skipped as
        ' well.
        If aPDat.UF <> "" Then
            Dim r As New SrcUnitF("   GP1:")
            aPointUnit.addSrcUnit(r)
            ' Cartesian data goes through getValue and uses RX..RR labels when handOn is set, or
            ' X..R labels otherwise. Joint data is written as J1..J6 from the raw strings.
            If aPDat.isXyz Then
                If aPDat.handOn Then
                    Dim r2 As New SrcUnitF(vbTab + "UF : " & aPDat.UF & ", UT : " & aPDat.UT & "," & vbTab & vbTab & "CONFIG : '" & aPDat.Config & "',")
                    r.addSrcUnit(r2)
                    Dim r3 As New SrcUnitF(vbTab + "RX =" + fill(getValue(aPDat.XJ1), 10) & "  mm," & vbTab & "RY =" & fill(getValue(aPDat.YJ2), 10) & "  mm," & vbTab & "RZ =" & fill(getValue(aPDat.ZJ3), 10) & "  mm,")
                    r.addSrcUnit(r3)
                    Dim r4 As New SrcUnitF(vbTab + "RW =" + fill(getValue(aPDat.WJ4), 10) & " deg," & vbTab & "RP =" & fill(getValue(aPDat.PJ5), 10) & " deg," & vbTab & "RR =" & fill(getValue(aPDat.RJ6), 10) & " deg")
                    r.addSrcUnit(r4)
                Else
                    Dim r2 As New SrcUnitF(vbTab + "UF : " & aPDat.UF & ", UT : " & aPDat.UT & "," & vbTab & vbTab & "CONFIG : '" & aPDat.Config & "',")
                    r.addSrcUnit(r2)
                    Dim r3 As New SrcUnitF(vbTab + "X =" + fill(getValue(aPDat.XJ1), 10) & "  mm," & vbTab & "Y =" & fill(getValue(aPDat.YJ2), 10) & "  mm," & vbTab & "Z =" & fill(getValue(aPDat.ZJ3), 10) & "  mm,")
                    r.addSrcUnit(r3)
                    Dim r4 As New SrcUnitF(vbTab + "W =" + fill(getValue(aPDat.WJ4), 10) & " deg," & vbTab & "P =" & fill(getValue(aPDat.PJ5), 10) & " deg," & vbTab & "R =" & fill(getValue(aPDat.RJ6), 10) & " deg")
                    r.addSrcUnit(r4)
                End If
            Else
                Dim r2 As New SrcUnitF(vbTab + "UF : " & aPDat.UF & ", UT : " & aPDat.UT & "," & vbTab)
                r.addSrcUnit(r2)
                Dim r3 As New SrcUnitF(vbTab + "J1=" + fill(aPDat.XJ1, 10) & " deg," & vbTab & "J2=" & fill(aPDat.YJ2, 10) & " deg," & vbTab & "J3=" & fill(aPDat.ZJ3, 10) & " deg,")
                r.addSrcUnit(r3)
                Dim r4 As New SrcUnitF(vbTab + "J4=" + fill(aPDat.WJ4, 10) & " deg," & vbTab & "J5=" & fill(aPDat.PJ5, 10) & " deg," & vbTab & "J6=" & fill(aPDat.RJ6, 10) & " deg")
                r.addSrcUnit(r4)
            End If
            ' Each extended axis first appends "," to the current last line, so the block's final
            ' line stays without a comma. For example a final "... deg" line becomes "... deg,"
            ' before "E1=" is added.
            If aPDat.Gp1E1 <> "" Then
                Dim r2 As SrcUnitF
                CType(r.mSrcUnits(r.mSrcUnits.Count - 1), SrcUnitF).mStartLine += ","
                r2 = New SrcUnitF(vbTab + "E1=" + fill(aPDat.Gp1E1, 10) & " " & mGp1E1Dimension)
                r.addSrcUnit(r2)
            End If
            If aPDat.Gp1E2 <> "" Then
                Dim r2 As SrcUnitF
                CType(r.mSrcUnits(r.mSrcUnits.Count - 1), SrcUnitF).mStartLine += ","
                r2 = New SrcUnitF(vbTab + "E2=" + fill(aPDat.Gp1E2, 10) & " " & mGp1E2Dimension)
                r.addSrcUnit(r2)
            End If
            If aPDat.Gp1E3 <> "" Then
                Dim r2 As SrcUnitF
                CType(r.mSrcUnits(r.mSrcUnits.Count - 1), SrcUnitF).mStartLine += ","
                r2 = New SrcUnitF(vbTab + "E3=" + fill(aPDat.Gp1E3, 10) & " " & mGp1E3Dimension)
                r.addSrcUnit(r2)
            End If
        End If

        ' Groups 2 to 5 are each written only when their J value is set, with UF and UT
        ' right-aligned to width 2 and a single J1 line.
        If aPDat.Gp2J <> "" Then
            Dim r As New SrcUnitF("   GP2:")
            Dim r2 As New SrcUnitF(vbTab + "UF :" + fill(aPDat.UF2, 2) & ", UT :" + fill(aPDat.UT2, 2) & "," & vbTab)
            r.addSrcUnit(r2)
            Dim r3 As New SrcUnitF(vbTab + "J1=" + fill(aPDat.Gp2J, 10) + "  " & mGp2J1Dimension)
            r.addSrcUnit(r3)
            aPointUnit.addSrcUnit(r)
        End If

        If aPDat.Gp3J <> "" Then
            Dim r As New SrcUnitF("   GP3:")
            Dim r2 As New SrcUnitF(vbTab + "UF :" + fill(aPDat.UF3, 2) & ", UT :" + fill(aPDat.UT3, 2) & "," & vbTab)
            r.addSrcUnit(r2)
            Dim r3 As New SrcUnitF(vbTab + "J1=" + fill(aPDat.Gp3J, 10) + "  " & mGp3J1Dimension)
            r.addSrcUnit(r3)
            aPointUnit.addSrcUnit(r)
        End If
        If aPDat.Gp4J <> "" Then
            Dim r As New SrcUnitF("   GP4:")
            Dim r2 As New SrcUnitF(vbTab + "UF :" + fill(aPDat.UF4, 2) & ", UT :" + fill(aPDat.UT4, 2) & "," & vbTab)
            r.addSrcUnit(r2)
            Dim r3 As New SrcUnitF(vbTab + "J1=" + fill(aPDat.Gp4J, 10) + "  " & mGp4J1Dimension)
            r.addSrcUnit(r3)
            aPointUnit.addSrcUnit(r)
        End If
        If aPDat.Gp5J <> "" Then
            Dim r As New SrcUnitF("   GP5:")
            Dim r2 As New SrcUnitF(vbTab + "UF :" + fill(aPDat.UF5, 2) & ", UT :" + fill(aPDat.UT5, 2) & "," & vbTab)
            r.addSrcUnit(r2)
            Dim r3 As New SrcUnitF(vbTab + "J1=" + fill(aPDat.Gp5J, 10) + "  " & mGp5J1Dimension)
            r.addSrcUnit(r3)
            aPointUnit.addSrcUnit(r)
        End If
        ' "};" is added as the last child of the point, after all groups.
        Dim r6 As New SrcUnitF("};")
        aPointUnit.addSrcUnit(r6)
    End Sub

    ''' <summary>
    ''' Looks up the i-th position unit by index and delegates to the overload above. An index
    ''' outside the list throws before the Nothing check.
    ''' </summary>
    Public Sub setPDat(ByVal i As Int32, ByVal aPdat As PDat)
        Dim pu As SrcUnitF = CType(mPosSrcUnit.mSrcUnits(i), SrcUnitF)
        If pu Is Nothing Then Throw New Exception("PunktUnit not Found")
        setPDat(pu, aPdat)
    End Sub

    ''' <summary>
    ''' Takes the first run of ziffern characters as UF and the second as UT. For example "\tUF : 2,
    ''' UT : 5," gives uf "2" and returns "5". UF is appended to the ByRef argument, so the caller
    ''' passes it empty.
    ''' </summary>
    Private Function getUfUt(ByVal aRow As String, ByRef uf As String) As String
        Dim ut As String = ""
        Dim i As Int32 = 0
        For i = 0 To aRow.Length - 1
            If ziffern.Contains(aRow.Chars(i)) Then Exit For
        Next
        For i = i To aRow.Length - 1
            If ziffern.Contains(aRow.Chars(i)) = False Then Exit For
            uf += aRow.Chars(i)
        Next
        For i = i To aRow.Length - 1
            If ziffern.Contains(aRow.Chars(i)) Then Exit For
        Next
        For i = i To aRow.Length - 1
            If Not ziffern.Contains(aRow.Chars(i)) Then Exit For
            ut += aRow.Chars(i)
        Next
        Return ut
    End Function

    ''' <summary>
    ''' Rebuilds mUtUfSets from the motion rows that match rxMov, in program order. It reads each
    ''' row's point, its first block and that block's UF/UT line.
    ''' </summary>
    Private Sub getUtUfSets()
        Dim ufAlt As String
        Dim utAlt As String
        mUtUfSets.Clear()
        ufAlt = "" : utAlt = ""
        For Each su As SrcUnitF In mMovSrcUnit.mSrcUnits
            If rxMov.IsMatch(su.mStartLine) Then
                Dim pointNo As String = ""
                Dim uf As String = ""
                pointNo = getPointNo(su.mStartLine, uf)
                Dim pu As SrcUnitF = getPointUnit(pointNo)
                If pu IsNot Nothing Then
                    If pu.mSrcUnits.Count > 0 Then
                        Dim r As SrcUnitF = CType(pu.mSrcUnits(0), SrcUnitF)
                        If r.mSrcUnits.Count > 0 Then
                            Dim r2 As New UfUtSets
                            r2.pos = pointNo
                            r2.ut = getUfUt(r.mSrcUnits(0).mStartLine, r2.uf)
                            ' A set is recorded only when UF or UT differs from the previous
                            ' recorded one, so the list marks the points where the frame or tool
                            ' changes. A point whose UF and UT are both empty matches the initial
                            ' values and is not recorded at the start.
                            If ufAlt <> r2.uf Or utAlt <> r2.ut Then
                                Me.mUtUfSets.Add(r2)
                                ufAlt = r2.uf : utAlt = r2.ut
                            End If
                        End If
                    End If
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Rebuilds the motion rows so that UFRAME_NUM and UTOOL_NUM rows sit before each point where
    ''' the frame or tool changes. j carries across sets, so each row is visited in one forward
    ''' pass.
    ''' </summary>
    Public Sub setFrameNumRows()
        getUtUfSets()
        Dim uf As SrcUnitF = Nothing
        Dim ut As SrcUnitF = Nothing
        Dim pos As SrcUnitF = Nothing
        Dim res As New List(Of SrcUnitBase)
        Dim j As Int32 = 0
        For i As Int32 = 0 To mUtUfSets.Count - 1
            Dim usets As UfUtSets = mUtUfSets.Item(i)
            'Pas nun uf und ut-Varable auf die Col einer moegliche Pos
            'An passender Stelle die nummern einsetzen
            For j = j To mMovSrcUnit.mSrcUnits.Count - 1
                Dim suf As SrcUnitF = CType(mMovSrcUnit.mSrcUnits(j), SrcUnitF)
                Dim typ As Int32 = getRowType(suf.mStartLine)
                ' A newer frame or tool row replaces the pending one in res, so only the latest
                ' before a motion row can survive.
                If typ = RowTypes.UframeNumType Then
                    If TypeOf (uf) Is SrcUnitF Then
                        res.Remove(uf)
                    End If
                    uf = suf : res.Add(uf)
                ElseIf typ = RowTypes.UtoolNumType Then
                    If TypeOf (ut) Is SrcUnitF Then
                        res.Remove(ut)
                    End If
                    ut = suf : res.Add(ut)
                ElseIf rxMov.IsMatch(suf.mStartLine) Then
                    pos = suf
                    Dim po As String = ""
                    Dim s As String = getPointNo(pos.mStartLine, po)
                    ' At the change point, a pending number row is rewritten in place; otherwise a
                    ' new row is appended.
                    If s = usets.pos Then
                        If TypeOf (uf) Is SrcUnitF Then
                            uf.mStartLine = "   1:  UFRAME_NUM=" + usets.uf + " ;" : uf = Nothing
                        Else
                            Dim su As New SrcUnitF("   1:  UFRAME_NUM=" + usets.uf + " ;")
                            res.Add(su)
                        End If
                        If TypeOf (ut) Is SrcUnitF Then
                            ut.mStartLine = "   2:  UTOOL_NUM=" + usets.ut + " ;" : ut = Nothing
                        Else
                            Dim su As New SrcUnitF("   2:  UTOOL_NUM=" + usets.ut + " ;")
                            res.Add(su)
                        End If
                        ' Exit For leaves j on this motion row without adding it. The next set's
                        ' scan or the final loop adds it through the non-matching branch, after
                        ' the number rows.
                        Exit For
                    Else
                        ' A motion row that is not a change point discards pending, unrewritten
                        ' number rows, so they are dropped from the result.
                        If TypeOf (uf) Is SrcUnitF Then res.Remove(uf) : uf = Nothing
                        If TypeOf (ut) Is SrcUnitF Then res.Remove(ut) : ut = Nothing
                        res.Add(pos)
                    End If
                Else
                    res.Add(suf)
                End If
            Next
        Next
        ' Rows after the last change point are copied, except any containing "_NUM=". If some
        ' set's point was never found, j is already at Count and nothing more is added.
        For j = j To mMovSrcUnit.mSrcUnits.Count - 1
            If mMovSrcUnit.mSrcUnits.Item(j).mStartLine.Contains("_NUM=") = False Then
                res.Add(mMovSrcUnit.mSrcUnits.Item(j))
            End If
        Next
        mMovSrcUnit.mSrcUnits = res
    End Sub
    ''' <summary>
    ''' Reads the first number in para and returns it plus val, formatted by FtoString. For example
    ''' "X = 100.5 mm" with val 2 gives FtoString(102.5).
    ''' </summary>
    Public Function addvalues(ByVal para As String, ByVal val As Double) As String
        Dim _value As String
        Dim zahl As String = "-.0123456789"
        _value = ""
        ' Scanning starts after the first "=", or at index 0 if there is none, and takes one run
        ' of characters from "-.0123456789".
        Dim i As Int32 = para.IndexOf("=") : If i < 0 Then i = 0 Else i += 1
        For i = i To para.Length - 1
            If zahl.Contains(para.Chars(i)) Then Exit For
        Next
        For i = i To para.Length - 1
            If zahl.Contains(para.Chars(i)) = False Then Exit For
            _value += para.Chars(i)
        Next
        ' When no number is found, the result is simply val.
        If _value = "" Then _value = "0"
        Return FtoString(Globals.parseDouble(_value) + val)
    End Function
    ''' <summary>
    ''' Flips the sign of the value and keeps the text up to and including "=". Anything after the
    ''' value, such as a unit, is not kept.
    ''' </summary>
    Public Function vorzwechsel(ByVal para As String) As String
        If para = "" Then Return ""
        Dim res As String = ""
        Dim _val As String = getValue(para)
        Dim d As Double = Double.Parse(_val)
        ' A zero value returns para unchanged, so no "-0" is produced.
        If d <> 0 Then
            Dim j As Int32 = 0
            j = para.IndexOf("=")
            ' The prefix is kept only when "=" is past index 0; otherwise the result is just the
            ' flipped value.
            If j > 0 Then res = para.Substring(0, j + 1)
            j = _val.IndexOf("-")
            ' A minus sign is removed along with anything before it, and a value without one gets
            ' "-" prepended. For example a value of "-12.5" with prefix "X=" becomes "X=12.5".
            If j >= 0 Then
                res += _val.Substring(j + 1)
            Else
                res += "-" + _val
            End If
        Else
            Return para
        End If
        Return res
    End Function

End Class
