Imports System.Text.RegularExpressions

''' <summary>
''' Base of the program editors that work on units (FolgeTextBox, FolgeTextBoxF, MakroTextBox,
''' SchrittTextBox, TriggerTextBox): the unit commands of the Bearbeiten menu, the SPS rows, the
''' long texts of the IOs that the program uses, and the demo edition's save answers. A command
''' that an editor does not know falls back to the plain text command or says it is not
''' available.
''' </summary>
Public MustInherit Class EditorBase
    Inherits PrinterClass

    Public Const maxIo As Integer = 4095
    Public mSpsUnit As SpsUnit
    Public mDatFilenameLong As String
    ' The IO names that refreshLangtexts looks for.
    Public mrxLangtextZeichen As New Regex("(A|E|M|F|T|i|t|anain|ana|p|bin|binin|SPSMAKRO|UP)")
    ' Which IOs of each kind the program uses, by number.
    Public mLTDigitAusgaenge(maxIo) As Boolean
    Public mLTDigitEingaenge(maxIo) As Boolean
    Public mLTDigitMerker(maxIo) As Boolean
    Public mLTDigitFlags(maxIo) As Boolean
    Public mLTAnalogEingaenge(maxIo) As Boolean
    Public mLTAnalogAusgaenge(maxIo) As Boolean
    Public mLTBinAusgaenge(maxIo) As Boolean
    Public mLTBinEingaenge(maxIo) As Boolean
    Public mLTMakros(maxIo) As Boolean
    Public mLTUps(maxIo) As Boolean
    Private mrxUpMakro As New Regex("(SPSMAKRO|UP)\s*(\d+)")

    Public Sub New(ByVal aMainForm As MainFormExt, ByVal aFilename As String)
        MyBase.New(aMainForm, aFilename)
    End Sub

#Region "Model"
    ''' <summary>
    ''' Reads the text into the units; False when the text has an error.
    ''' </summary>
    Public MustOverride Function updateAll() As Boolean

    Public Overridable Function updateParaBlocks() As Boolean
        Return True
    End Function

    Public Overridable Sub saveDataModelIntoFile()
        MsgBox(StrNotSave)
    End Sub

    Public Function getLines() As String()
        Return Lines
    End Function

    ''' <summary>
    ''' Translates the file as Commit does and tells whether that went without error.
    ''' </summary>
    Public Function CommitTest() As Boolean
        mErrClass = Nothing
        Commit(False)
        Return mErrClass Is Nothing
    End Function

    Public Sub UpdateStatus()
        If mErrClass Is Nothing Then
            mStatusText = EBReady
        Else
            mStatusText = mErrClass.GetErrText
        End If
    End Sub

    ''' <summary>
    ''' The cyclic timer that vw.src names for the archive, once the main form has read it.
    ''' </summary>
    Public Sub setCycTimer()
        Dim lCycTimer As String = mMainForm.mIoSettings.mCycTimer
        If lCycTimer <> "" AndAlso lCycTimer <> "?" Then mSpsUnit.mCycTimer = lCycTimer
    End Sub

    ''' <summary>
    ''' Gives the program's DEF line the name of aFilename.
    ''' </summary>
    Public Sub setNewDefName(ByVal aSrcUnit As SrcUnit, ByVal aFilename As String)
        Dim lRegEx As New Regex("^(\s*(GLOBAL\s+)?DEF\s+)\w+", RegexOptions.IgnoreCase)
        For Each lSrcUnit As SrcUnit In aSrcUnit.mSrcUnits
            If lRegEx.IsMatch(lSrcUnit.mStartLine) Then
                lSrcUnit.mStartLine = lRegEx.Replace(lSrcUnit.mStartLine, "${1}" & IO.Path.GetFileNameWithoutExtension(aFilename))
                Exit For
            End If
        Next
    End Sub

    Public Function getFolgeTabPage() As BaseTabPage
        Dim lControl As Control = Parent
        While lControl IsNot Nothing AndAlso Not TypeOf lControl Is BaseTabPage
            lControl = lControl.Parent
        End While
        Return CType(lControl, BaseTabPage)
    End Function
#End Region

#Region "Commands"
    ''' <summary>
    ''' False when no whole units were copied; the selected text is on the clipboard then.
    ''' </summary>
    Public Overridable Function copyUnits() As Boolean
        Copy()
        Return False
    End Function

    Public Overridable Function cutUnits() As Boolean
        Cut()
        setDirtyFlag()
        Return True
    End Function

    Public Overridable Function pasteUnits() As Boolean
        Paste()
        setDirtyFlag()
        Return True
    End Function

    Public Overridable Function deleteUnit() As Boolean
        Return False
    End Function

    Public Overridable Function deleteUnits() As Boolean
        delete()
        Return True
    End Function

    Public Overridable Function insertNewExpertRow() As Boolean
        MsgBox("Command not available here")
        Return False
    End Function

    ''' <summary>
    ''' Puts the default row of the SPS type below the caret's row and reads the text again.
    ''' mLastModifiedRow is the row above the new one.
    ''' </summary>
    Public Overridable Function insertSpsRow(ByVal aSpsType As SpsUnit.SpsTypes) As Boolean
        Dim lSrcUnit As SrcUnit = mSpsUnit.getDefaultSpsSrcUnit(aSpsType)
        If lSrcUnit Is Nothing Then Return False
        mSpsUnit.mSrcUnit = lSrcUnit
        Dim lLines As New List(Of String)(Lines)
        mLastModifiedRow = Math.Min(Math.Max(mCurrentRow, 0), lLines.Count)
        lLines.Insert(Math.Min(mLastModifiedRow + 1, lLines.Count), mSpsUnit.getShortSpsRow.Trim)
        SaveUndo()
        mText = String.Join(vbLf, lLines.ToArray)
        Text = mText
        Commit(False)
        setDirtyFlag()
        Return True
    End Function

    Public Overridable Sub handleRightclick()
        ContextMenuStrip.Show(Cursor.Position)
    End Sub

    ''' <summary>
    ''' Adds an entry of that text to the context menu, once, which opens the UP or macro that the
    ''' caret's row calls.
    ''' </summary>
    Public Sub hasMenuItem(ByVal aText As String)
        For Each lItem As ToolStripItem In ContextMenuStrip.Items
            If lItem.Text = aText Then Return
        Next
        ContextMenuStrip.Items.Add(aText, Nothing, Sub(sender As Object, e As EventArgs) openUpMakro(Lines(mCurrentRow)))
    End Sub

    ''' <summary>
    ''' Opens the UP (KRC\R1\UPs\UPn.src) or macro (KRC\R1\Makros\MAKROn.src) that the row calls.
    ''' </summary>
    Public Overridable Sub openUpMakro(ByVal aLine As String)
        Dim lMatch As Match = mrxUpMakro.Match(aLine.ToUpper)
        If Not lMatch.Success Then Return
        Dim lPath As String = mMainForm.mUnzippedPath & "\KRC\R1\"
        If lMatch.Groups(1).Value = "UP" Then
            lPath &= "UPs\UP" & lMatch.Groups(2).Value & ".src"
        Else
            lPath &= "Makros\MAKRO" & lMatch.Groups(2).Value & ".src"
        End If
        If IO.File.Exists(lPath) Then
            mMainForm.addTab(lPath)
        Else
            MsgBox("Not existing: " & lPath)
        End If
    End Sub

    Public Overridable Sub BewegungUmdrehen()
        MsgBox("Command not available here")
    End Sub
#End Region

#Region "Long texts"
    ''' <summary>
    ''' Collects the IOs of every row again and shows them.
    ''' </summary>
    Public Sub refreshLangtexts()
        For Each lFlags As Boolean() In New Boolean()() {mLTDigitAusgaenge, mLTDigitEingaenge, mLTDigitMerker, mLTDigitFlags, mLTAnalogEingaenge, mLTAnalogAusgaenge, mLTBinAusgaenge, mLTBinEingaenge, mLTMakros, mLTUps}
            Array.Clear(lFlags, 0, lFlags.Length)
        Next
        For Each lLine As String In Lines
            Dim lPos As Integer = 0
            While lPos < lLine.Length
                Dim lStart As Integer = lPos
                addToCurrentLangtextList(getNextIO(lLine, lPos))
                If lPos = lStart Then lPos += 1
            End While
        Next
        fillCurrentInfo()
    End Sub

    ''' <summary>
    ''' The next IO name and number from pos on; pos ends behind it. n is -1 without a number.
    ''' </summary>
    Public Overridable Function getNextIO(ByVal aLine As String, ByRef pos As Integer) As AllScanner.IoType
        Dim lMatch As Match = mrxLangtextZeichen.Match(aLine, pos)
        getNextIO.n = -1
        If Not lMatch.Success Then
            pos = aLine.Length
            Return getNextIO
        End If
        getNextIO.typ = lMatch.Value
        pos = lMatch.Index + lMatch.Length
        Dim lDigits As Match = Regex.Match(aLine.Substring(pos), "^\[?(\d+)")
        If lDigits.Success Then
            getNextIO.n = Integer.Parse(lDigits.Groups(1).Value)
            pos += lDigits.Length
        End If
    End Function

    Public Overridable Sub addToCurrentLangtextList(ByVal aLangtext As AllScanner.IoType)
        If aLangtext.n < 0 Or aLangtext.n > maxIo Then Exit Sub
        Select Case aLangtext.typ
            Case "SPSMAKRO"
                mLTMakros(aLangtext.n) = True
            Case "UP"
                mLTUps(aLangtext.n) = True
        End Select
    End Sub

    Public Overridable Sub fillLTMakros()
        fillLT(mLTMakros, "MAKRO", mMainForm.mLangTexteTree.mLTMakros)
    End Sub

    Public Sub fillLTUps()
        fillLT(mLTUps, "UP", mMainForm.mLangTexteTree.mLTUps)
    End Sub

    Private Sub fillLT(ByVal aUsed() As Boolean, ByVal aName As String, ByVal aTexts() As String)
        For n As Integer = 0 To maxIo
            If aUsed(n) Then mMainForm.mLangTexteList.Items.Add(aName & n.ToString("000") & vbTab & aTexts(n))
        Next
    End Sub
#End Region

#Region "Demo edition"
    Public Overrides Sub Save()
        If isDirty Then
            MsgBox(StrNotSave)
            ClearDirtyFlag()
        End If
    End Sub

    ''' <summary>
    ''' True lets the file close; Cancel keeps it open.
    ''' </summary>
    Public Overrides Function saveOrSaveAs(ByVal closeType As saveTypes) As Boolean
        If Not isDirty Then Return True
        Select Case MsgBox(CBTSysFile1 + mFilename + CBTSysFile2, vbQuestion + vbYesNoCancel, CBTSysFile3)
            Case MsgBoxResult.Yes
                Save()
            Case MsgBoxResult.Cancel
                Return False
        End Select
        Return True
    End Function

    Public Overrides Sub setDirtyFlag()
        If Not isDirty Then
            Dim lTabPage As BaseTabPage = getFolgeTabPage()
            If lTabPage IsNot Nothing Then lTabPage.Text &= "*"
            isDirty = True
            mMainForm.mDirtyArchiv = True
        End If
    End Sub
#End Region

#Region "Text"
    Public Overrides Sub delete()
        If SelectionLength > 0 Then
            SaveUndo()
            SelectedText = ""
            Commit(False)
            setDirtyFlag()
        End If
    End Sub

    Public Overrides Sub replaceAll(ByVal aRegExpression As String, ByVal replacetext As String)
        SaveUndo()
        mText = New Regex(aRegExpression).Replace(Text, replacetext)
        Text = mText
        Commit(False)
        setDirtyFlag()
    End Sub

    Public Overrides Function highlightAll() As Boolean
        initializeRtf()
        If mText = "" Then Return False
        Dim sb As New System.Text.StringBuilder
        Dim lLaenge As Integer = highlightVkrc(mText, sb, 0)
        sb = New System.Text.StringBuilder(lLaenge + 2)
        highlightVkrc(mText, sb, lLaenge)
        mRtf &= sb.ToString
        Rtf = mRtf
        ClearUndo()
        Return True
    End Function
#End Region

End Class
