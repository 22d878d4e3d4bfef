' Splits a motion program into a header, a motion section (mMovSrcUnit) and a position section
' (mPosSrcUnit), then reads and rewrites the point numbers written as P[n] in those units' start
' lines. getPointNo and setPointNo parse and rewrite one or two bracketed numbers per line.
' checkPointsRegular and renumAllPoints use them to test or force consecutive numbering, where a C
' motion takes two numbers. The lookup, cut, replace and delete methods find positions by their
' number text, while pastePointUnits takes a list position instead. handleRow classifies one
' program row through getRowType and replaces it with what the matching handler returns.
Imports System.Text
Imports System.Text.RegularExpressions
Imports ICSharpCode.SharpZipLib.Core
Imports ICSharpCode.SharpZipLib.Zip
Partial Public Class ProgUnit

    ''' <summary>
    ''' Walks the lines once and sorts each one into mHeader, mMovSrcUnit or mPosSrcUnit. The flags
    ''' statusMov and statusPos, together with the last created movU, locU and pointU, decide where
    ''' an unmarked line goes. mHeader and both root units are reset first, so a second call starts
    ''' from scratch.
    ''' </summary>
    Private Sub createMovUnits(ByVal aLines As List(Of String))
        'schneidet die Datei in Bewegungsunits ein
        Dim rxLinmot As New Regex(Chr(58) & ("\s*(//)*J .*P-SPS|:\s*(//)*L .*P-SPS|:\s*(//)*C .*P-SPS"))
        ' The motion pattern above matches a J, L or C line with P-SPS after a colon, optionally
        ' commented out with //; Chr(58) supplies the colon for its first alternative. A position
        ' entry starts at column 0 with P[ and digits. Lines starting with GP and digits, or with
        ' };, open a group inside the current position.
        Dim rxPoin As New Regex("^P\[\d+")
        Dim rxLoc As New Regex("^\s*GP\d+|^\};")
        Dim movU, locU, pointU As SrcUnitF
        mMovSrcUnit = New SrcUnitF("/MN")
        mPosSrcUnit = New SrcUnitF("/POS")
        mHeader.Clear()
        movU = Nothing : locU = Nothing : pointU = Nothing
        Dim statusMov As Boolean = False
        Dim statusPos As Boolean = False
        Dim l As String
        Try
            For Each l In aLines
                ' The KOMMENTAR test is a separate If, so such a line is still sorted by the chain
                ' below.
                If l.StartsWith("KOMMENTAR") Then
                    mEnglish = False
                    MsgBox(MyLocals.FTBEnglish)
                End If
                'movU suchen
                If l.StartsWith("/MN") Then
                    ' /MN opens the motion section: its list is emptied, and statusMov sends the
                    ' following unmarked lines straight into mMovSrcUnit until a motion line
                    ' appears.
                    mMovSrcUnit.mSrcUnits.Clear()
                    statusMov = True
                ElseIf rxLinmot.IsMatch(l) Then
                    ' A motion line ends section-level collecting; its follow-up lines become
                    ' children of this movU until an end-SPS line.
                    statusMov = False
                    movU = New SrcUnitF(l)
                    mMovSrcUnit.mSrcUnits.Add(movU)
                ElseIf l.StartsWith("/POS") Then
                    ' /POS switches to the position section for the rest of the input; statusPos
                    ' is never reset. statusMov is cleared because it is tested before statusPos
                    ' below.
                    statusMov = False
                    statusPos = True
                    mPosSrcUnit.mSrcUnits.Clear()
                ElseIf rxPoin.IsMatch(l) Then
                    ' The new position becomes locU, and the group lines that follow attach to it.
                    locU = New SrcUnitF(l)
                    mPosSrcUnit.addSrcUnit(locU)
                ElseIf rxLoc.IsMatch(l) Then
                    ' Needs a preceding P[ line: while locU is still Nothing, the exception ends
                    ' the loop at the Catch, and the remaining lines are not sorted.
                    pointU = New SrcUnitF(l)
                    locU.addSrcUnit(pointU)
                ElseIf rxEndSps.IsMatch(l) Then
                    ' The end-SPS line closes the current motion unit. statusMov then sends the
                    ' following lines, such as those between two motions, to the section level.
                    movU.mSrcUnits.Add(New SrcUnitF(l))
                    statusMov = True
                ElseIf l.StartsWith("/END") Then
                Else
                    ' Order of tests: motion-section lines first, then position lines into the
                    ' current group pointU, then lines of an open motion, otherwise the header.
                    If statusMov Then
                        'beim Hinzufügen neuer Zeilen ist movU Nothing!
                        mMovSrcUnit.addSrcUnit(New SrcUnitF(l))
                    ElseIf statusPos Then
                        pointU.addSrcUnit(New SrcUnitF(l))
                    Else
                        If movU IsNot Nothing Then
                            movU.addSrcUnit(New SrcUnitF(l))
                        Else
                            mHeader.Add(l)
                        End If
                    End If
                End If
            Next
        Catch ex As Exception
            ' A failure only shows the message; whatever was sorted before it stays in place.
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the digits of the first bracket as text. For a row that also matches rxMovC, it
    ''' appends the digits of the next bracket to p2; p2 is appended to, not reset, so callers pass
    ''' an empty string. Example: a C row with P[5:A] and P[6] gives "5" and p2 "6".
    ''' </summary>
    Function getPointNo(ByVal aRow As String, ByRef p2 As String) As String
        'ermittelt die Punktliste aus einer SPS-Zeile
        Dim p1 As String = ""
        Dim i As Integer = aRow.IndexOf("[")
        ' Only a '[' after the first column counts. Characters between it and the first digit,
        ' such as spaces, are skipped, and the number stops at the first non-digit, so a label
        ' after ':' is left out.
        If i > 0 Then 'P[5]
            For i = i To aRow.Length - 1               'aller Zeichen hinter [ ( leerzeichen P [5:Label
                If ziffern.Contains(aRow(i)) Then Exit For
            Next
            'i zeigt auf die 1.Ziffer der Punktnummer
            'gehen bis zum Non-Ziffern Zeichen
            For i = i To aRow.Length - 1
                If Not ziffern.Contains(aRow(i)) Then Exit For
                p1 &= aRow(i)
            Next
        End If
        ' The search for the second bracket continues from where the first number ended, so it
        ' finds the next '[' to the right.
        If rxMovC.IsMatch(aRow) Then 'C LIN P[5], P[6]
            For i = i To aRow.Length - 1               'aller Zeichen hinter C LIN P
                If aRow(i) = "[" Then i += 1 : Exit For
            Next
            'i zeigt auf nach dem eckigen Klammer auf von P[
            For i = i To aRow.Length - 1               'aller Zeichen hinter P[
                If ziffern.Contains(aRow(i)) Then Exit For
            Next
            For i = i To aRow.Length - 1
                If Not ziffern.Contains(aRow(i)) Then Exit For
                p2 &= aRow(i)
            Next
        End If
        Return p1
    End Function


    ''' <summary>
    ''' Rebuilds the row with n1 in the first bracket and, unless n2 is -1, n2 in the second,
    ''' copying everything else, including any ':label'. Example: ':J P[5:Home] 100%' with n1 = 7
    ''' and n2 = -1 becomes ':J P[7:Home] 100%'. Each edited bracket is expected to be closed by
    ''' ']'.
    ''' </summary>
    Sub setPointNo(ByRef aRow As String, ByVal n1 As Integer, ByVal n2 As Integer)
        'ersetzt die Punktnummer in einer SPS-Zeile

        'P[5] durch P[6] ersetzen //Label drangehängt
        Dim i As Integer = 0
        Dim sbErsatz As New StringBuilder(50)
        For i = i To aRow.Length - 1               'aller Zeichen hinter [ ( leerzeichen P [5:Label
            If aRow(i) = "[" Then sbErsatz.Append("[") : Exit For
            sbErsatz.Append(aRow(i))
        Next
        ' Steps past '[' to the old digits, which are skipped, not copied, up to ':' or ']'.
        i += 1
        sbErsatz.Append(n1.ToString)
        For i = i To aRow.Length - 1
            If ":]".Contains(aRow(i)) Then Exit For
        Next
        ' With a label, the text from ':' through ']' is kept unchanged; without one, only ']' is
        ' written.
        If aRow(i) = ":" Then
            For i = i To aRow.Length - 1
                If aRow(i) = "]" Then
                    sbErsatz.Append("]")
                    Exit For
                End If
                sbErsatz.Append(aRow(i))
            Next
        Else
            sbErsatz.Append("]")
        End If
        ' i now points behind the closing bracket, where the second search or the final copy
        ' continues.
        i += 1

        'C LIN P[5], P[6] durch C LIN P[6], P[7] ersetzen
        If n2 <> -1 Then
            For i = i To aRow.Length - 1               'aller Zeichen hinter C LIN P
                If aRow(i) = "[" Then sbErsatz.Append("[") : Exit For
                sbErsatz.Append(aRow(i))
            Next
            i += 1
            sbErsatz.Append(n2.ToString)
            For i = i To aRow.Length - 1               'aller ziffern
                If ":]".Contains(aRow(i)) Then Exit For
            Next
            If aRow(i) = ":" Then
                For i = i To aRow.Length - 1
                    If aRow(i) = "]" Then
                        sbErsatz.Append("]")
                        Exit For
                    End If
                    sbErsatz.Append(aRow(i))
                Next
            Else
                sbErsatz.Append("]")
            End If
            i += 1
        End If
        ' Copies the rest of the row after the last replaced bracket.
        For i = i To aRow.Length - 1
            sbErsatz.Append(aRow(i))
        Next
        aRow = sbErsatz.ToString
    End Sub

    ''' <summary>
    ''' Checks that motions use consecutive numbers from 1 in list order and that there are as many
    ''' positions as numbers used. A J or L motion uses one number and a C motion two. Example: J
    ''' P[1], C P[2] P[3], L P[4] gives Jnummer 4 and needs exactly 4 positions.
    ''' </summary>
    Function checkPointsRegular() As Boolean
        Dim isRegular As Boolean = True
        ' (//)* lets commented-out motions count as well.
        Dim rxJ As New Regex(Chr(58) & "\s*(//)*J\s*P\s*\[|:\s*(//)*L\s*P\s*\[")
        Dim rxC As New Regex(Chr(58) & "\s*(//)*C\s*P\s*\[")
        Dim Jnummer As Integer = 0
        Dim Pnummer As Integer = 0
        For Each mov As SrcUnitBase In mMovSrcUnit.mSrcUnits
            If rxJ.IsMatch(mov.mStartLine) Then
                Jnummer += 1
                Dim n1 As String = ""
                ' The text result is compared with the integer counter through Visual Basic's
                ' implicit conversion.
                If getPointNo(mov.mStartLine, n1) <> Jnummer Then
                    isRegular = False
                End If
            ElseIf rxC.IsMatch(mov.mStartLine) Then
                ' A C motion uses the next two numbers: its first point must equal Jnummer - 1 and
                ' its second Jnummer.
                Jnummer += 2
                Dim n2 As String = ""
                If Not (getPointNo(mov.mStartLine, n2) = Jnummer - 1) Or Not (n2 = Jnummer) Then
                    isRegular = False
                End If

            End If
        Next
        ' For positions, only the count of non-Nothing units is compared; their own numbers are
        ' not checked against anything here.
        For Each pPoint As SrcUnitBase In mPosSrcUnit.mSrcUnits
            If pPoint IsNot Nothing Then
                Pnummer += 1
                Dim n As String = ""
                getPointNo(pPoint.mStartLine, n)
            End If
        Next

        If Pnummer <> Jnummer Then
            isRegular = False
        End If
        Return isRegular
    End Function

    ''' <summary>
    ''' Overwrites the numbers in the motion start lines with 1, 2, 3… in list order, two for each C
    ''' motion. It then numbers the positions 1, 2, 3… in their own list order, independently, so
    ''' motion and position numbers line up only as far as both lists share the same order.
    ''' </summary>
    Sub renumAllPoints()
        'alle Position neu durchnummerieren
        Dim rxJ As New Regex(Chr(58) & "\s*(//)*J\s*P\s*\[|:\s*(//)*L\s*P\s*\[")
        Dim rxC As New Regex(Chr(58) & "\s*(//)*C\s*P\s*\[")

        'als erstes Bewegungen neu
        Dim newPnummer As Integer = 1
        For Each mov As SrcUnitBase In mMovSrcUnit.mSrcUnits
            If rxJ.IsMatch(mov.mStartLine) Then
                setPointNo(mov.mStartLine, newPnummer, -1)
                newPnummer += 1
            ElseIf rxC.IsMatch(mov.mStartLine) Then
                setPointNo(mov.mStartLine, newPnummer, newPnummer + 1)
                newPnummer += 2
            End If
        Next

        'als zweites Positionen 
        newPnummer = 1
        ' Nothing entries are skipped and take no number.
        For Each pPoint As SrcUnitF In mPosSrcUnit.mSrcUnits
            If pPoint IsNot Nothing Then
                setPointNo(pPoint.mStartLine, newPnummer, -1)
                newPnummer += 1
            End If
        Next

    End Sub
    ''' <summary>
    ''' Returns the stored unit found by getPointUnit itself, or Nothing when no position has that
    ''' number.
    ''' </summary>
    Function copyPointUnit(ByVal no As String) As SrcUnitF
        copyPointUnit = getPointUnit(no)
    End Function

    ''' <summary>
    ''' Puts the result of copySrcUnit for aPointUnit into the list slot of the position numbered
    ''' no. The new unit keeps its own P[...] text; no only chooses the slot.
    ''' </summary>
    Sub replacePointUnit(ByVal no As String, aPointUnit As SrcUnitF)
        Dim product As Integer
        Dim newPoint As SrcUnitF
        Dim i As Integer
        Dim delPoint As SrcUnitF

        'ersetzen des Punktes
        product = Integer.Parse(no)
        'Durch Insert wird original aPointUnit verändert! (über Referenzen)
        newPoint = aPointUnit.copySrcUnit
        ' Parsing and converting back strips leading zeros, so "05" looks up "5"; non-numeric text
        ' throws from Integer.Parse.
        delPoint = getPointUnit(CStr(product))
        ' A position with that number must exist for this index to refer to its slot.
        i = mPosSrcUnit.mSrcUnits.IndexOf(delPoint)
        'Delete/ remove verschlechtert die Performance: vgl. 08,11,2004 auf einem AMD 1600 3000 Punkte 10 -15 s --> <2 s
        mPosSrcUnit.mSrcUnits(i) = newPoint
    End Sub
    ''' <summary>
    ''' Removes the position numbered no and returns it, or returns Nothing and leaves the list
    ''' alone when no such number exists.
    ''' </summary>
    Function cutPointUnit(ByVal no As String) As SrcUnitF
        'einen Punkt ausschneiden
        Dim delPoint As SrcUnitF
        Dim l As String

        'holen des Punktes
        delPoint = getPointUnit(no)
        ' TypeOf ... Is is False for Nothing, so it doubles as the not-found test. deletePointUnit
        ' then repeats the lookup and removes the first match, which is this same unit.
        If TypeOf delPoint Is SrcUnitF Then
            'deleten
            deletePointUnit(no)
            cutPointUnit = delPoint
        Else
            cutPointUnit = Nothing
        End If

    End Function

    ''' <summary>
    ''' Unlike the other point methods, no is a 1-based list position, not a point number: the new
    ''' units go before the unit at index no - 1, so "3" inserts at index 2. They keep whatever
    ''' numbers they carried in the buffer.
    ''' </summary>
    Sub pastePointUnits(ByVal no As String)
        'einen Punkt aus dem Punktebuffer einfügen
        Dim i As Integer = 1
        Int32.TryParse(no, i)
        Dim newPoints As New List(Of SrcUnitBase)
        ' Units come from MDIParent1._CopyPointsF in buffer order, each passed through
        ' copySrcUnit.
        For Each p As SrcUnitF In MDIParent1._CopyPointsF
            Dim newp As SrcUnitF = p.copySrcUnit
            newPoints.Add(newp)
        Next
        mPosSrcUnit.mSrcUnits.InsertRange(i - 1, newPoints)
    End Sub
    ''' <summary>
    ''' Removes the first position whose number text equals no; nothing happens when none matches.
    ''' </summary>
    Sub deletePointUnit(ByVal no As String)
        'Einen Punkt löschen
        Dim delPoint As SrcUnitF
        'holen des Punktes
        delPoint = getPointUnit(no)
        If TypeOf delPoint Is SrcUnitF Then
            'deleten
            mPosSrcUnit.mSrcUnits.Remove(delPoint)
        End If
    End Sub
    ''' <summary>
    ''' Returns the first non-Nothing position whose start line has a '[' after column 0 and whose
    ''' digits there equal no as text. Example: 'P[12:Weld]' yields "12", while "05" never finds
    ''' P[5]. The scan is the same as the first part of getPointNo.
    ''' </summary>
    Function getPointUnit(ByVal no As String) As SrcUnitF
        Dim s As String
        Dim p1 As String
        Dim i As Integer

        'holen des Punktes
        For Each pPoint As SrcUnitF In mPosSrcUnit.mSrcUnits
            If pPoint IsNot Nothing Then
                s = ""
                p1 = ""
                i = pPoint.mStartLine.IndexOf("[")
                If i > 0 Then 'P[5]
                    For i = i To pPoint.mStartLine.Length - 1               'aller Zeichen hinter [ ( leerzeichen P [5:Label
                        If ziffern.Contains(pPoint.mStartLine(i)) Then Exit For
                    Next
                    'i zeigt auf die 1.Ziffer der Punktnummer
                    'gehen bis zum Non-Ziffern Zeichen
                    For i = i To pPoint.mStartLine.Length - 1
                        If Not ziffern.Contains(pPoint.mStartLine(i)) Then Exit For
                        p1 &= pPoint.mStartLine(i)
                    Next
                    If p1 = no Then
                        Return pPoint
                    End If
                End If
            End If
        Next
        ' Reached only when no position matched.
        getPointUnit = Nothing
    End Function

    ''' <summary>
    ''' Returns the highest position number plus one, so gaps are not reused: numbers 1, 4, 2 give
    ''' 5, and an empty list gives 1.
    ''' </summary>
    Function getNextFreePoint() As Integer
        '--- nächste freien Punkt suchen
        Dim max As Integer = 0
        Dim s As String = ""
        For Each pPoint As SrcUnitF In mPosSrcUnit.mSrcUnits
            Dim p1 As String = getPointNo(pPoint.mStartLine, s)
            Dim i As Integer = 0
            ' A start line without a readable number counts as 0 and never raises the maximum.
            Int32.TryParse(p1, i)
            If i > max Then max = i
        Next
        Return max + 1
    End Function

    ''' <summary>
    ''' Returns the index of the first pattern in mRowtypeRx that matches, so when several match,
    ''' the earlier one wins. handleRow converts this index to RowTypes, so pattern order and enum
    ''' values must agree. A line matching none gives 88.
    ''' </summary>
    Function getRowType(ByVal aLine As String) As Integer

        Dim i As Integer
        For i = 0 To mRowtypeRx.Count - 1
            If mRowtypeRx(i).IsMatch(aLine) Then Return i
        Next
        Return 88
        'wird nur telweise bei Zeilen ausgeführt, bei denen doppelpunkt zu Beginn der Zeile verloren gegangen ist
    End Function

    ''' <summary>
    ''' Upper-cases the row outside square brackets, so text inside brackets keeps its case.
    ''' Brackets are not counted: every ']' switches back to upper case. Example: 'j p[5:home] 100%'
    ''' becomes 'J P[5:home] 100%'.
    ''' </summary>
    Private Function ToUpperOhneLangtext(ByVal aLine As String) As String

        'Großschreibung der Zeile außer dem Text in eckigen Klammern
        Dim sb As New StringBuilder(50)
        Dim bUpper As Boolean = True
        For i As Integer = 0 To aLine.Length - 1
            If aLine(i) = "[" Then bUpper = False
            If aLine(i) = "]" Then bUpper = True
            If bUpper Then
                Dim c As Char = Char.ToUpper(aLine(i))
                sb.Append(c)
            Else
                sb.Append(aLine(i))
            End If
        Next
        Return sb.ToString
    End Function
    ''' <summary>
    ''' Normalises one program row and replaces it in place with the result of the handler for its
    ''' type. Most handlers get the upper-cased copy; those for user calls, comments, empty rows,
    ''' messages, linear max speed and eg get the original text. Returns True only for the end-SPS
    ''' row; every other path reaches End Function and yields False.
    ''' </summary>
    Function handleRow(ByRef aLine As String, ByVal iMain As Integer, ByVal iSub As Integer) As Boolean
        'a, handle a row
        'get tht row type, handle the coresponding function

        mRowNum += 1
        ' Trailing blanks are removed before anything else, so both the upper-cased copy and the
        ' handlers see the trimmed row.
        aLine = aLine.TrimEnd
        'aLine kann doppelpunkte in Kommentarzeilen enthalten,
        'deshalb zuerst blanks ahead von Nummer.Buchstabe finden,
        'dahinter muss Doppelpunkt stehen
        'b, find the row type
        Dim newLine As String = ToUpperOhneLangtext(aLine)
        'Suchen nach dem Doppelpunkt
        'Aufbau einer Sps-Zeile Blanks UINTnummer BUCHSTABE[OPTIONAL] Gnummer OBJEKT :Langtext
        'Aufbau einer Sps-Zeile LEERZEICHEN UINTnummer   LEERZEICHEN   BUCHSTABE [korrigiert 04.01.09]
        Dim i As Integer = 0
        For i = i To aLine.Length - 1           'aller blanks am Anfang
            If aLine(i) <> " " Then Exit For
        Next i

        ' Reads the digits after the leading blanks as the row number; here they only tell
        ' numbered rows apart from the rest.
        Dim sbZiffer As New StringBuilder(10)
        'i zeigt auf 1 Zeichen
        'auf der Suche nach der Zeilennummer
        For i = i To aLine.Length - 1
            If Not ziffern.Contains(aLine(i)) Then Exit For
            sbZiffer.Append(aLine(i))
        Next i

        'HandleType
        If sbZiffer.ToString = "" Then
            ' A row without a number is either the end-SPS row, which resets mSpsLabels and is
            ' replaced by a fixed marker line, or it must continue with ':' after blanks;
            ' otherwise processing stops with an exception.
            If rxEndSps.IsMatch(aLine) Then
                mSpsLabels.Clear()
                aLine = "       ------ ;"
                Return True
            End If
            'es kann eine Kommentarzeile sein, dann muss ' : stehen
            For i = i To aLine.Length - 1           'aller Blanks bis zum Beginn des Ausdrucken -> ' :' 
                If aLine(i) <> " " Then Exit For
            Next
            'i zeigt auf Buchstaben oder Doppelpunkt
            If aLine(i) <> ":" Then Throw New Exception(Chr(39) & ":" & Chr(39) & " oder " & Chr(39) & "------ ;" & Chr(39) & " erwartet")
        End If

        ' Classification uses the upper-cased copy, so the patterns in mRowtypeRx see upper case
        ' outside brackets.
        Dim rowType As RowTypes = getRowType(newLine)

        'TaxiLine: handle row (nicht umstellen!)
        Select Case rowType

            'lines must be ordered as in function getRowType !!
            Case RowTypes.JType : aLine = handleJRow(newLine, iMain, iSub)
            Case RowTypes.LType : aLine = handleLRow(newLine, iMain, iSub)
            Case RowTypes.KType : aLine = handleCRow(newLine, iMain, iSub)

            Case RowTypes.DoType : aLine = handleDoRow(newLine, iMain, iSub)
            Case RowTypes.MType : aLine = handleMRow(newLine, iMain, iSub)
            Case RowTypes.FType : aLine = handleFRow(newLine, iMain, iSub)

            Case RowTypes.AiType : aLine = handleAiRow(newLine, iMain, iSub)
            Case RowTypes.AoType : aLine = handleAoRow(newLine, iMain, iSub)

            Case RowTypes.GoType : aLine = handleGoRow(newLine, iMain, iSub)
            Case RowTypes.GiType : aLine = handleGiRow(newLine, iMain, iSub)

            ' This handler and the few others that receive aLine work on the row in its original
            ' case.
            Case RowTypes.CallUserType : aLine = handleCallUserRow(aLine, iMain, iSub)
            Case RowTypes.CallType : aLine = handleCallRow(newLine, iMain, iSub)
            Case RowTypes.IfType : aLine = handleIfRow(newLine, iMain, iSub)
            Case RowTypes.SelectType : aLine = handleSelectRow(newLine, iMain, iSub)
            Case RowTypes.TconlType : aLine = handleTcOnlRow(newLine, iMain, iSub)
            Case RowTypes.TimerType : aLine = handleTimerRow(newLine, iMain, iSub)
            Case RowTypes.WaitType : aLine = handleWaitRow(newLine, iMain, iSub)
            Case RowTypes.CommentType : aLine = handleCommentRow(aLine, iMain, iSub)
            Case RowTypes.LblType : aLine = handleLblRow(newLine, iMain, iSub)
            Case RowTypes.JmpType : aLine = handleJmpRow(newLine, iMain, iSub)
            Case RowTypes.RType : aLine = handleRRow(newLine, iMain, iSub)
            Case RowTypes.RoType : aLine = handleRoRow(newLine, iMain, iSub)
            Case RowTypes.PrType : aLine = handlePrRow(newLine, iMain, iSub)
            Case RowTypes.RsrType : aLine = handleRsrRow(newLine, iMain, iSub)
            Case RowTypes.LeerType : aLine = handleEmptyRow(aLine, iMain, iSub)
            Case RowTypes.UalmType : aLine = handleUalmRow(newLine, iMain, iSub)

            Case RowTypes.OverrideType : aLine = handleOverrideRow(newLine, iMain, iSub)
            Case RowTypes.ParaType : aLine = handleParaRow(newLine, iMain, iSub)
            Case RowTypes.MessageType : aLine = handleMessageRow(aLine, iMain, iSub)

            Case RowTypes.JMaxSpeedType : aLine = handleJointMaxSpeed(newLine, iMain, iSub)
            Case RowTypes.LMaxSpeedType : aLine = handleLinearMaxSpeed(aLine, iMain, iSub)

            Case RowTypes.LockType : aLine = handleLockRow(newLine, iMain, iSub)
            Case RowTypes.WeaveType : aLine = handleWeaveRow(newLine, iMain, iSub)
            Case RowTypes.SkipType : aLine = handleSkipRow(newLine, iMain, iSub)
            Case RowTypes.PayloadType : aLine = handlePayloadRow(newLine, iMain, iSub)
            Case RowTypes.OfsCondType : aLine = handleOffsetCondRow(newLine, iMain, iSub)

            Case RowTypes.UframeNumType : aLine = handleUframeNumRow(newLine, iMain, iSub)
            Case RowTypes.UtoolNumType : aLine = handleUToolNumRow(newLine, iMain, iSub)
            Case RowTypes.UFrameType : aLine = handleUFRAMERow(newLine, iMain, iSub)
            Case RowTypes.UToolType : aLine = handleUTOOLRow(newLine, iMain, iSub)

            Case RowTypes.RunType : aLine = handleRunRow(newLine, iMain, iSub)
            Case RowTypes.PauseType : aLine = handlePauseRow(newLine, iMain, iSub)
            Case RowTypes.AbortType : aLine = handleAbortRow(newLine, iMain, iSub)
            Case RowTypes.ErrorType : aLine = handleErrorRow(newLine, iMain, iSub)
            Case RowTypes.ResumeType : aLine = handleResumeProg(newLine, iMain, iSub)

            Case RowTypes.EnterType : aLine = handleEnterRow(newLine, iMain, iSub)
            Case RowTypes.ExitType : aLine = handleExitRow(newLine, iMain, iSub)
            Case RowTypes.SafeType : aLine = handleSafeRow(newLine, iMain, iSub)
            Case RowTypes.ToolOffsType : aLine = handleToolOffsRow(newLine, iMain, iSub)

            Case RowTypes.LockPregType : aLine = handleLockPregRow(newLine, iMain, iSub)
            Case RowTypes.UnlockPregType : aLine = handleUnlockPregRow(newLine, iMain, iSub)

            Case RowTypes.ColDetOnType : aLine = handleColDetOnRow(newLine, iMain, iSub)
            Case RowTypes.ColDetOffType : aLine = handleColDetOffRow(newLine, iMain, iSub)
            Case RowTypes.ColGuardType : aLine = handleColGuardRow(newLine, iMain, iSub)

            Case RowTypes.MonitorType : aLine = handleMonitorRow(newLine, iMain, iSub)
            Case RowTypes.MonEndType : aLine = handleMonEndRow(newLine, iMain, iSub)

            Case RowTypes.StickDetOnType : aLine = handleStickDetOnRow(newLine, iMain, iSub)
            Case RowTypes.StickDetOffType : aLine = handleStickDetOffRow(newLine, iMain, iSub)

            Case RowTypes.PsType : aLine = handlePsRow(newLine, iMain, iSub)
            Case RowTypes.CaseType : aLine = handleCaseRow(newLine, iMain, iSub)
            Case RowTypes.ElseType : aLine = handleElseRow(newLine, iMain, iSub)
            Case RowTypes.EndIfType : aLine = handleEndIfRow(newLine, iMain, iSub)
            Case RowTypes.EndType : aLine = handleEndRow(newLine, iMain, iSub)

            Case RowTypes.IbType : aLine = handleIbRow(newLine, iMain, iSub)

            Case RowTypes.PnioType : aLine = handlePnioRow(newLine, iMain, iSub)

            Case RowTypes.MakroType : aLine = handleMakroRow(newLine, iMain, iSub)

            Case RowTypes.DefencType : aLine = handleDefencRow(newLine, iMain, iSub)

            'Zeit ab Verriegelung löschen
            Case RowTypes.GoneTimeType : aLine = handleGoneTimeRow(newLine, iMain, iSub)

            'LineTrack V3
            Case RowTypes.LineType : aLine = handleLineRow(newLine, iMain, iSub)
            Case RowTypes.LineSimType : aLine = handleLinesimRow(newLine, iMain, iSub)
            Case RowTypes.LineCountType : aLine = handleLinecountRow(newLine, iMain, iSub)
            Case RowTypes.LineRateType : aLine = handleLinerateRow(newLine, iMain, iSub)
            Case RowTypes.LineStopType : aLine = handleLineStopRow(newLine, iMain, iSub)

            Case RowTypes.SetTrigType : aLine = handleSettrigRow(newLine, iMain, iSub)
            Case RowTypes.SetBoundType : aLine = handleSetboundRow(newLine, iMain, iSub)
            Case RowTypes.SelBoundType : aLine = handleSelboundRow(newLine, iMain, iSub)
            Case RowTypes.SetExtrmType : aLine = handleSetextrmRow(newLine, iMain, iSub)

            Case RowTypes.AccutrigType : aLine = handleAccutrigRow(newLine, iMain, iSub)

            Case RowTypes.TrkuFrameType : aLine = handleTrkuframeRow(newLine, iMain, iSub)
            Case RowTypes.VisuFrameType : aLine = handleVisuframeRow(newLine, iMain, iSub)
            'SampleTracking
            Case RowTypes.SampleStart : aLine = handleSampleStartRow(newLine, iMain, iSub)
            Case RowTypes.SampleEnd : aLine = handleSampleEndRow(newLine, iMain, iSub)
            'BearBox
            Case RowTypes.GunType : aLine = handleGunRow(newLine, iMain, iSub)
            Case RowTypes.PressMotn : aLine = handlePressMotnRow(newLine, iMain, iSub)
            Case RowTypes.ForLoop : aLine = handleForRow(newLine, iMain, iSub)
            Case RowTypes.EndFor : aLine = handleEndForRow(newLine, iMain, iSub)
            'Error-Managemant
            Case RowTypes.egType : aLine = handleEgRow(aLine, iMain, iSub)

            ' A row that matched no known type pattern stops processing with a localized message.
            Case RowTypes.none
                Throw New Exception(MyLocals.PUUnknown)
        End Select
    End Function

End Class
