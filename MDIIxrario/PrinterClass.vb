''' <summary>
''' Base text control for robot program files, with two separate ways to colour syntax. The shared
''' highlight functions turn plain text into an RTF body whose \cfN codes index the colour table in
''' mRtfColors; this body follows the header that initializeRtf builds in mRtf, and callers ask once
''' with lenBuf 0 for the length and again to fill buf. zeileFaerben instead recolours one edited
''' row in place through the selection: checkWordEndRow and checkLineEndRow close whichever token
''' start index is open, and setTextColor applies the colour while StopRefresh holds painting back.
''' The control also closes its tab from a context menu and writes the archive type or version to
''' the status bar on Leave.
''' </summary>
Public MustInherit Class PrinterClass
    Inherits BaseTextBox

	Public mErrClass As ErrClass

	Private Structure STRUCT_RECT
		Public left As Integer
		Public top As Integer
		Public right As Integer
		Public bottom As Integer
	End Structure

	''' <summary>
	''' Win32 message that turns painting of the window off (wParam 0) or on (wParam 1); StopRefresh
	''' and ResumeRefresh send it.
	''' </summary>
	Public Const WM_SETREDRAW As Integer = &HB

	Public mLinesOld As Integer = 0				 'Anzahl der Zeilen bei letztem Update
	Public mCurrentRow As Integer = 0

	Private mRtfSchrift As String = "{\rtf1\ansi\ansicpg1252\deff0\deflang1031{\fonttbl{\f0\fnil\fcharset0 Microsoft Sans Serif;}}" ' Kennung
	''' <summary>
	''' Colour table indexed by \cfN. The leading ";" makes entry 0 the default, then 1 is black, 2
	''' orange red, 3 dark blue, 4 blue, 5 green, 6 red and 7 violet; highlight uses these for text,
	''' operators, numbers, keywords, comments, strings and fold rows.
	''' </summary>
	Private mRtfColors As String = "{\colortbl ;\red0\green0\blue0;\red255\green69\blue0;\red0\green0\blue139;\red0\green0\blue255;\red0\green128\blue0;\red255\green0\blue0;\red238\green130\blue238;}"
	Private mRtfExtra As String = "\viewkind4\uc1\pard\cf1\f0\fs17" ' Default Schrift : Microsoft Sans Serif
	Private mWort As String
	Private mCharPos As Integer = 0  'Position des Zeichens der zu bearbeitenden Zeile, 1. Spalte = 0
	Private mFirstCharPos As Integer = 0
    Public mZiffern As String = ".0123456789"
    Public mRechenZeichen As String = "[],()=+-*{}\/<>#&!$"
	''' <summary>
	''' checkWordEndRow calls IsMatch on this for every finished word, so it has to be set before
	''' zeileFaerben meets a word. The pattern sees the uppercased word between blanks, for example
	''' " ENDIF ".
	''' </summary>
	Public mRxKeyword As System.Text.RegularExpressions.Regex = Nothing
    Public mToolTip As New ToolTip
    Public mMousePoint As Point

	Private mZiffernStart As Integer = -1		 ' Anfangsindex von Ziffernfolge
	Private mWordStart As Integer = -1			  ' Anfangsindex von variablem Text
	Private mCommentStart As Integer = -1	' Anfangsindex von Kommentaren
	Private mLabelStart As Integer = -1			 ' Anfangsindex von Labels zwischen ""
	Private mLabel As String = """"
	Private mRechenzeichenStart As Integer = -1	' Anfangsindex von RechenZeichen

	Public mCommentChar As Char = Nothing		 ' Kommentarzeichen
	Public mRtf As String				' Kopfdaten für Formatieren von Programmzeilen

    ''' <summary>
    ''' Keywords as the editors' mrxBlau lists have them, each between blanks.
    ''' </summary>
    Private Const mKrlWorte As String = " GOTO TRUE FALSE DEFDAT EXT ENDDAT EXTFCT UNTIL LOOP ENDLOOP REPEAT BOOL CHAR ELSE AND OR DEF CASE SWITCH ENDSWITCH IF NOT THEN DEFAULT ENDIF CONTINUE WHILE ENDWHILE WAIT SEC DECL END FOR TO ENDFOR INT REAL FRAME DEFFCT WHEN DO ENDFCT GLOBAL RETURN STRUC ENUM SIGNAL DEFSCRIPT ENDSCRIPT DEFTP ENDTP "
    ''' <summary>
    ''' Like mKrlWorte, these lists start and end with a blank, so the padded lookup in highlight
    ''' matches whole words only; " OR " is not found inside " FOR ".
    ''' </summary>
    Private Const mAbbWorte As String = " ENDFUNC FUNC RETURN VAR ENDRECORD RECORD PERS ENDMODULE ENDPROC PROC CONST LOCAL MODULE GOTO TRUE FALSE DEFDAT EXT ENDDAT EXTFCT UNTIL LOOP ENDLOOP REPEAT BOOL CHAR ELSE ELSEIF AND OR DEF CASE TEST ENDTEST IF NOT THEN DEFAULT ENDIF CONTINUE WHILE ENDWHILE WAIT SEC DECL END FOR TO ENDFOR INT REAL FRAME DEFFCT WHEN DO ALIAS TRAP ENDTRAP EXIT "
    Private Const mVkrcWorte As String = " PTP LIN CIRC KLIN KCIRC SUCHEN WARTE BIS ZEIT ONL GOTO SPSLABEL REPEAT UP MAKRO SPSMAKRO N STOP EIN AUS FB PSPS PULS VERR PRIO DANN ZANGE SERVOZANGE PENDELN SCHRITT TRIGGER IBGN VEXPERT "
    Private Const mFanucWorte As String = " J L C P PR R DI DO RI RO GI GO AI AO SI SO UI UO F M ON OFF PULSE WAIT IF SELECT ELSE ENDIF FOR ENDFOR TO DOWNTO CALL JMP LBL END FINE CNT ACC SKIP OFFSET TOOL_OFFSET CONDITION TIMER START STOP RESET UFRAME UTOOL UFRAME_NUM UTOOL_NUM PAYLOAD AND OR DIV MOD THEN TIMEOUT RUN PAUSE ABORT MESSAGE OVERRIDE "

    ''' <summary>
    ''' Two passes: with lenBuf 0 only the length of the RTF body is returned, with that length buf
    ''' gets the body for the header of initializeRtf. KRL and plain text: ";" comments, FOLD lines.
    ''' </summary>
    Public Shared Function highlightText(ByVal text As String, ByVal buf As System.Text.StringBuilder, ByVal lenBuf As Integer) As Integer
        ' The comment pattern matches the longest prefix that ends before a ";" outside double
        ' quotes. For A="x;y" ;c the match is 8 characters long, so the ";" inside the string does
        ' not start the comment.
        Return highlight(text, buf, lenBuf, "^([^"";]|""[^""]*"")*(?=;)", "^\s*;\s*(END)?FOLD\b", mKrlWorte, ".0123456789", "[],()=+-*{}\/<>#&!$")
    End Function

    Public Shared Function highlightAbb(ByVal text As String, ByVal buf As System.Text.StringBuilder, ByVal lenBuf As Integer) As Integer
        ' ABB has no fold pattern, and ";" is counted among the digits, so it is coloured like a
        ' number.
        Return highlight(text, buf, lenBuf, "^([^""!]|""[^""]*"")*(?=!)", "", mAbbWorte, ";.0123456789", "[],()=+-*{}\/<>#&$:")
    End Function

    ''' <summary>
    ''' VKRC rows: a comment runs from the first "--", expert folds show as "VEXPERT".
    ''' </summary>
    Public Shared Function highlightVkrc(ByVal text As String, ByVal buf As System.Text.StringBuilder, ByVal lenBuf As Integer) As Integer
        Return highlight(text, buf, lenBuf, "^.*?(?=--)", "^[\s\d:]*VEXPERT\b", mVkrcWorte, ".0123456789", "[],()=+-*{}\/<>#&!$")
    End Function

    ''' <summary>
    ''' Fanuc rows: "!" or "//" right after the row number starts a comment; "/PROG", "/MN" and the
    ''' other section lines are marked like folds.
    ''' </summary>
    Public Shared Function highlightFanuc(ByVal text As String, ByVal buf As System.Text.StringBuilder, ByVal lenBuf As Integer) As Integer
        ' A comment is found only when the marker directly follows the row number and colon. For "
        ' 12:  ! text" the comment starts at the "!", while a "!" later in a row is coloured as an
        ' operator.
        Return highlight(text, buf, lenBuf, "^\s*\d*\s*:\s*(?=!|//)", "^/", mFanucWorte, ".0123456789", "[],()=+-*{}\/<>#&!$")
    End Function

    ''' <summary>
    ''' Splits each row as zeileFaerben does and colours with the entries of mRtfColors: the match
    ''' length of rxKommentar is where the comment (\cf5) starts, a row matching rxFold is \cf7.
    ''' </summary>
    Private Shared Function highlight(ByVal text As String, ByVal buf As System.Text.StringBuilder, ByVal lenBuf As Integer, ByVal rxKommentar As String, ByVal rxFold As String, ByVal worte As String, ByVal ziffern As String, ByVal rechenzeichen As String) As Integer
        Dim rtf As New System.Text.StringBuilder("\cf1 ")
        Dim farbe As Integer = 1
        ' These characters end a plain word: digits, operators, the quote, blank and tab. So
        ' "VAR1" splits into the word "VAR" and the number "1".
        Dim trenner As String = ziffern & rechenzeichen & """ " & vbTab
        Dim zeilen() As String = text.Replace(vbCrLf, vbLf).Replace(vbCr, vbLf).Split(CChar(vbLf))
        For z As Integer = 0 To zeilen.Length - 1
            Dim s As String = zeilen(z)
            Dim ende As Integer = s.Length
            Dim restFarbe As Integer = 5
            Dim m As System.Text.RegularExpressions.Match = System.Text.RegularExpressions.Regex.Match(s, rxKommentar)
            ' A fold row takes precedence over a comment: ende 0 leaves no tokens, and the whole
            ' row gets colour 7.
            If rxFold <> "" AndAlso System.Text.RegularExpressions.Regex.IsMatch(s, rxFold, System.Text.RegularExpressions.RegexOptions.IgnoreCase) Then
                ende = 0
                restFarbe = 7
            ElseIf m.Success Then
                ' Because the pattern ends in a lookahead, the match length equals the index of
                ' the comment mark, and tokenising stops there.
                ende = m.Length
            End If
            Dim i As Integer = 0
            While i < ende
                Dim j As Integer = i + 1
                Dim f As Integer = farbe
                If ziffern.Contains(s(i)) Then
                    While j < ende AndAlso ziffern.Contains(s(j)) : j += 1 : End While
                    f = 3
                ElseIf rechenzeichen.Contains(s(i)) Then
                    While j < ende AndAlso rechenzeichen.Contains(s(j)) : j += 1 : End While
                    f = 2
                ElseIf s(i) = """"c Then
                    ' A string runs through the next quote. Without one, IndexOf gives -1, so j
                    ' becomes 0 and is clamped to ende, as it is when the closing quote lies
                    ' inside the comment.
                    j = s.IndexOf(""""c, j) + 1
                    If j = 0 OrElse j > ende Then j = ende
                    f = 6
                ElseIf s(i) <> " "c AndAlso s(i) <> vbTab Then
                    While j < ende AndAlso Not trenner.Contains(s(j)) : j += 1 : End While
                    ' The lookup ignores case through ToUpper and is padded with blanks, so
                    ' "endif" is found as " ENDIF ".
                    f = If(worte.Contains(" " & s.Substring(i, j - i).ToUpper & " "), 4, 1)
                End If
                rtfAnhaengen(rtf, farbe, f, s.Substring(i, j - i))
                i = j
            End While
            If ende < s.Length Then rtfAnhaengen(rtf, farbe, restFarbe, s.Substring(ende))
            If z < zeilen.Length - 1 Then rtf.Append("\par" & vbCrLf)
        Next
        rtf.Append("}")
        ' At most lenBuf characters are copied, but the full length is always returned, so a first
        ' call with lenBuf 0 tells the caller how large the second call's buffer must be.
        If lenBuf > 0 Then buf.Append(rtf.ToString, 0, Math.Min(lenBuf, rtf.Length))
        Return rtf.Length
    End Function

    Private Shared Sub rtfAnhaengen(ByVal rtf As System.Text.StringBuilder, ByRef farbe As Integer, ByVal f As Integer, ByVal teil As String)
        If f <> farbe Then
            rtf.Append("\cf" & f & " ")
            farbe = f
        End If
        For Each c As Char In teil
            If c = "\"c OrElse c = "{"c OrElse c = "}"c Then
                rtf.Append("\"c).Append(c)
            ElseIf c = vbTab Then
                rtf.Append("\tab ")
            ElseIf AscW(c) > 127 Then
                rtf.Append("\u" & CShort(AscW(c) - If(AscW(c) > 32767, 65536, 0)) & "?")
            Else
                rtf.Append(c)
            End If
        Next
    End Sub

	Private SCF_SELECTION As Integer = &H1
	Private SCF_WORD As Integer = &H2
	Private SCF_ALL As Integer = &H4

	Const CFM_BOLD As Long = &H1
	Const CFM_ITALIC As Long = &H2
	Const CFM_UNDERLINE As Long = &H4
	Const CFM_STRIKEOUT As Long = &H8
	Const CFM_PROTECTED As Long = &H10
	Const CFM_LINK As Long = &H20
	Const CFM_SIZE As Long = &H80000000L
	Const CFM_COLOR As Long = &H40000000
	Const CFM_FACE As Long = &H20000000
	Const CFM_OFFSET As Long = &H10000000
	Const CFM_CHARSET As Long = &H8000000

	Const CFE_BOLD As Long = &H1
	Const CFE_ITALIC As Long = &H2
	Const CFE_UNDERLINE As Long = &H4
	Const CFE_STRIKEOUT As Long = &H8
	Const CFE_PROTECTED As Long = &H10
	Const CFE_LINK As Long = &H20
	Const CFE_AUTOCOLOR As Long = &H40000000

    Public Sub New(ByVal aMainForm As MainFormExt, ByVal aFilename As String)
        MyBase.New(aMainForm, aFilename)
		Dim aArchivyp As Globals.ArchivTypes = Globals.getArchivType(aFilename)
		mMainForm = aMainForm
		' Without word wrap each displayed line is one entry of Lines, which zeileFaerben relies
		' on when it pairs GetFirstCharIndexFromLine with Lines.
		WordWrap = False
        Dim cm As New ContextMenuStrip
        Dim ts As New ToolStripMenuItem
        ts.Text = MTCSchliessen
        cm.Items.Add(ts)
        ContextMenuStrip = cm
        AddHandler ts.Click, AddressOf tsSchliessen_Click

    End Sub

    ''' <summary>
    ''' A temporary RichTextBox with this control's current font produces RTF for a single blank.
    ''' The first line of that RTF is kept, mRtfColors is inserted after it, and the second line up
    ''' to its first blank is appended. If the RTF has only one line, the fixed header is used
    ''' instead; if the second line has no blank, mRtf keeps its previous value.
    ''' </summary>
    Sub initializeRtf()

        Dim rtfhelper As New System.Windows.Forms.RichTextBox
        rtfhelper.Font = Me.Font
        rtfhelper.Text = " "
        Dim sl() = rtfhelper.Rtf.Split(Chr(13))
        rtfhelper.Dispose()
        If sl.Length > 1 Then
            Dim dl() = sl(1).Split(" ")
            If dl.Length > 1 Then
                mRtf = sl(0) & mRtfColors & dl(0)
            End If
        Else
            mRtf = mRtfSchrift & mRtfColors & mRtfExtra
        End If

    End Sub

    Private Function HundredthInchToTwips(ByVal n As Integer) As Integer
        ' An inch is 1440 twips, so one hundredth of an inch is 14.4 twips; 100 gives 1440.
        Return Convert.ToInt32(n * 14.4)
    End Function

    Sub StopRefresh()
        SendMessage(Handle, WM_SETREDRAW, 0, 0)
    End Sub

    Sub ResumeRefresh()
        SendMessage(Handle, WM_SETREDRAW, 1, 0)
        Refresh()
    End Sub

    Overridable Sub ClearDirtyFlag()
        MsgBox("ClearDirty() in PrinterClass aufgerufen")
    End Sub

    Private Sub InitializeComponent()
        SuspendLayout()
        Font = New Drawing.Font("Courier New", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        ResumeLayout(False)

    End Sub

    Private Sub PrinterClass_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Enter
        OnEnterTextBox()
    End Sub

    Private Sub PrinterClass_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Leave
        mMainForm.updatePathInfo()
        UpdateFileVersion()

    End Sub
    Private Sub tsSchliessen_Click(ByVal sender As Object, ByVal e As EventArgs)
        closeTab()
    End Sub
    Overridable Sub closeTab()
        MDIParent1.Schliessen()
    End Sub
    ''' <summary>
    ''' Without mSrcUnit the status field shows the archive type derived from the file name;
    ''' otherwise it shows the unit's TPVW version.
    ''' </summary>
    Public Overrides Sub UpdateFileVersion()
        If mSrcUnit Is Nothing Then
            Select Case Globals.getArchivType(mFilename)
                Case Globals.ArchivTypes.Krc
                    Globals.mMDIParent.ToolStripStatusCursorPos.Text = "KRC"
                Case Globals.ArchivTypes.Fanuc
                    Globals.mMDIParent.ToolStripStatusCursorPos.Text = "Fanuc"
                Case Globals.ArchivTypes.Abb
                    Globals.mMDIParent.ToolStripStatusCursorPos.Text = "Abb"
                Case Else
                    Globals.mMDIParent.ToolStripStatusCursorPos.Text = "Unknown"
            End Select
        Else
            Globals.mMDIParent.ToolStripStatusCursorPos.Text = "TPVW-Version " & mSrcUnit.mTPVW_Version
        End If
    End Sub
#Region "Farbanpassung"

    ''' <summary>
    ''' Recolours only row mLastModifiedRow. The uppercased row is scanned once, and every character
    ''' that begins a new kind of token first calls checkWordEndRow to colour the token still open,
    ''' so outside a comment at most one start index is set. Caret and colour are restored
    ''' afterwards, and -1 in mLastModifiedRow means no row is pending.
    ''' </summary>
    Public Sub zeileFaerben()
		mRechenzeichenStart = -1
		mZiffernStart = -1			 ' Anfangsindex von Ziffernfolge
		mWordStart = -1			  ' Anfangsindex von VariablenNamen
		mCommentStart = -1		   ' Anfangsindex von Kommentaren
		mLabelStart = -1			 ' Anfangsindex von Labels zwischen ""
		Dim col As Color = SelectionColor
		Dim zps As Integer = SelectionStart
		StopRefresh()
		mWort = " "
		If mLastModifiedRow < Lines.Length Then

			mFirstCharPos = GetFirstCharIndexFromLine(mLastModifiedRow)
			Dim s As String = Lines(mLastModifiedRow).ToUpper
			With Me
				' The loop counter is a field: after the loop it equals s.Length (0 for an empty
				' row), which checkLineEndRow uses as the end of the row.
				For .mCharPos = 0 To s.Length - 1
					If mZiffern.Contains(s(.mCharPos)) Then ' Ziffern markieren
						If mLabelStart = -1 And mZiffernStart = -1 Then
							checkWordEndRow()
							.mZiffernStart = .mCharPos
						End If
					Else
						If mRechenZeichen.Contains(s(.mCharPos)) Then ' Rechenzeichen markieren
							If mLabelStart = -1 And mRechenzeichenStart = -1 Then
								checkWordEndRow()
								.mRechenzeichenStart = .mCharPos
							End If
						Else
							' Digits and operators are tested first, so a comment character that
							' also appears in mZiffern or mRechenZeichen, such as "!" in the
							' default operator set, is coloured as a digit or operator instead.
							If s(.mCharPos) = mCommentChar Then 'Kommentare markieren
								If mLabelStart = -1 And mCommentStart = -1 Then
									checkWordEndRow()
									.mCommentStart = .mCharPos
								End If
							Else
								If s(.mCharPos) = ControlChars.Tab Then
									If mLabelStart = -1 Then
										checkWordEndRow()
									End If
								Else
									If s(.mCharPos) = " " Then
										If mLabelStart = -1 Then
											checkWordEndRow()
										End If
									Else
										' The second quote closes the label, and checkWordEndRow
										' colours it through that quote. Until then every other
										' character of the row is skipped.
										If s(.mCharPos) = mLabel Then ' Label markieren
											If mLabelStart = -1 Then
												checkWordEndRow()
												.mLabelStart = .mCharPos
											Else
												checkWordEndRow()
											End If
										Else ' alles übrige als Variable erkennen
											If mLabelStart = -1 Then
												If mWordStart = -1 Then
													checkWordEndRow()
													.mWordStart = .mCharPos
												End If
												mWort += s(.mCharPos)
											End If
										End If
									End If
								End If
							End If
						End If
					End If
				Next
			End With
			checkLineEndRow()
		End If
		mLastModifiedRow = -1
		SelectionStart = zps
		SelectionLength = 0
		SelectionColor = col
		ResumeRefresh()
		' The undo buffer is emptied after each recolouring, so Undo cannot step back past it.
		ClearUndo()
	End Sub
    Private Sub checkLineEndRow()
        ' An open comment is coloured from its start to the end of the row, and all token state is
        ' reset for the next row.
        If mCommentStart <> -1 Then
            setTextColor(mFirstCharPos + mCommentStart, mFirstCharPos + mCharPos, Color.Green)
            mRechenzeichenStart = -1
            mZiffernStart = -1
            mLabelStart = -1
            mCommentStart = -1
            mWordStart = -1
            mWort = " "
        Else
            checkWordEndRow()
        End If
    End Sub
    Private Sub checkWordEndRow()
		Dim ob As Boolean
		' Inside a comment nothing is closed. Otherwise only the first open token in the order
		' word, digits, operators, label is coloured up to mCharPos; a label also includes the
		' closing quote at mCharPos.
		If mCommentStart = -1 Then
			If mWordStart <> -1 Then
				mWort += " "
				ob = mRxKeyword.IsMatch(mWort)
				If ob Then
					setTextColor(mFirstCharPos + mWordStart, mFirstCharPos + mCharPos, Color.Blue)
				Else
					setTextColor(mFirstCharPos + mWordStart, mFirstCharPos + mCharPos, Color.Black)
				End If
				mWordStart = -1
				mWort = " "
			Else
				If mZiffernStart <> -1 Then
					setTextColor(mFirstCharPos + mZiffernStart, mFirstCharPos + mCharPos, Color.DarkBlue)
					mZiffernStart = -1
				Else
					If mRechenzeichenStart <> -1 Then
						setTextColor(mFirstCharPos + mRechenzeichenStart, mFirstCharPos + mCharPos, Color.OrangeRed)
						mRechenzeichenStart = -1
					Else
						If mLabelStart <> -1 Then
							setTextColor(mFirstCharPos + mLabelStart, mFirstCharPos + mCharPos + 1, Color.Red)
							mLabelStart = -1
						End If
					End If
				End If
			End If
		End If
	End Sub

	Private Sub setTextColor(ByVal start As Integer, ByVal ende As Integer, ByVal aColor As Color)
		SelectionStart = start
		SelectionLength = ende - start
		SelectionColor = aColor
		SelectionLength = 0
	End Sub

#End Region

End Class
