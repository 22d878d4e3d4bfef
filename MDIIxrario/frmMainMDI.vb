' Editors for VKRC 8.3 and 8.5 programs, built as a chain of tab pages and text boxes. Each tab
' page constructor sets the title, tooltip and file name, creates its own text box type for the
' file, then calls initControls. FolgeTextBox85 builds the program's units and dat file. It lists
' the movements as numbered rows, optionally with their SPS rows, and then hands the tools it
' found to checkTools. FolgeTextBox8 sends USER rows to the 10-parameter ini file and dialog when
' mUserParas is 10, and to the base class otherwise.
Imports System.Management
Imports ICSharpCode.SharpZipLib.Zip
Imports ICSharpCode.SharpZipLib.Core
Imports System.Windows.Forms
Imports System.Data
Imports Microsoft.VisualBasic
Imports System.IO
Imports System.Collections

Public Class FolgeTabPage83
    Inherits FolgeTabPage8

    Public Sub New()
        MyBase.New()
    End Sub
    ''' <summary>
    ''' There is no MyBase.New call with arguments, so the parameterless base constructor runs first
    ''' and the fields set here follow it.
    ''' </summary>
    Public Sub New(ByVal aMainForm As MainFormExt, ByRef aFilename As String)
        Me.mMainForm = aMainForm
        Me.Text = IO.Path.GetFileName(aFilename)
        Me.mFileName = aFilename
        Me.ToolTipText = aFilename
        Me.mTextBox = New FolgeTextBox83(aMainForm, aFilename)
        initControls()
    End Sub
End Class

Public Class FolgeTabPage85
    Inherits FolgeTabPage83

    ''' <summary>
    ''' Implicitly runs FolgeTabPage83's parameterless New first, then does the same setup as
    ''' FolgeTabPage83 but with a FolgeTextBox85.
    ''' </summary>
    Public Sub New(ByVal aMainForm As MainFormExt, ByRef aFilename As String)
        Me.mMainForm = aMainForm
        Me.Text = IO.Path.GetFileName(aFilename)
        Me.mFileName = aFilename
        Me.ToolTipText = aFilename
        Me.mTextBox = New FolgeTextBox85(aMainForm, aFilename)
        initControls()
    End Sub
End Class

Public Class FolgeTextBox83
    Inherits FolgeTextBox8

    Public Sub New(ByVal aMainForm As MainFormExt, ByVal aPath As String)
        MyBase.New(aMainForm, aPath)
    End Sub
End Class

Public Class FolgeTextBox85
    Inherits FolgeTextBox83

    Public Sub New(ByVal aMainForm As MainFormExt, ByVal aPath As String)
        MyBase.New(aMainForm, aPath)
    End Sub
    Public Overrides Function buildSrcUnits() As Boolean
        Try
            Me.mSrcUnit = New SrcUnit(Me.mFilename, Me.mFilename)
            ' A unit without its own archive type takes the main form's, which is then also passed
            ' to FolgeUnit.
            If Me.mSrcUnit.mArchivType = Globals.ArchivTypes.None Then
                Me.mSrcUnit.mArchivType = Me.mMainForm.mArchivType
            End If
            Me.mFolgeUnit = New FolgeUnit(DirectCast(Me.mSrcUnit, SrcUnit), Me.mMainForm, Me.mSrcUnit.mArchivType)
            Me.mDatFile = New DatFile(Me.mDatFilenameLong)
            ' The dat file's SPS count is checked against the last case found in the program.
            ' Example: if the dat file says 12 and the last case is 14, mMaxSps becomes 14, is
            ' written to the dat file, and the page is marked dirty. Equal values change nothing.
            Me.mMaxSps = Me.mDatFile.getMaxSps()
            Dim lSps As Integer = 0
            Me.mFolgeUnit.getLastCase(lSps, Nothing)
            If Me.mMaxSps <> lSps Then
                Me.mMaxSps = lSps
                Me.mDatFile.setMaxSps(Me.mMaxSps)
                Me.setDirtyFlag()
            End If
            ' The success path returns here, so UpdateStatus below runs only after an exception;
            ' both paths return True.
            Return True
        Catch ex As Exception
            ' The error is kept in mErrClass and shown, and Exit Try leaves the Catch to continue
            ' below.
            Me.mErrClass = New ErrClass(-1, ex.Message)
            MsgBox(Me.mFilename & vbCrLf & ex.Message)
            Exit Try
        End Try
        Me.UpdateStatus()
        Return True
    End Function

    ''' <summary>
    ''' Appends to mText, which is not cleared here, one row per fold unit that starts with a
    ''' movement. Rows whose type matches the mBewegungen mask get a running number and count toward
    ''' the tools; other rows appear without a number. Example: three movements where only the
    ''' second is outside the mask give "1 …", "…", "2 …".
    ''' </summary>
    Public Overrides Sub getAllText()
        Dim lZZeile As Integer = 1 ' Zähler für den aktuellen Index über alle Bewegungen
        Dim lSpsZaehler As Integer = 0
        Dim lWzgList As New UniqueElementList
        Dim lWzgText As String = ""

        Dim lSpsFoldSrcUnitList As ArrayList = Me.mFolgeUnit.getFoldSrcUnits
        For Each lCase As SrcUnit In lSpsFoldSrcUnitList
            If Me.mFolgeUnit.isMov(lCase.mStartLine) Then
                Dim lmov As MovUnit85 = DirectCast(Globals.createMovUnit(lCase, Me.mMainForm, Me.mSrcUnit.mArchivType), MovUnit85)
                If (lmov.mMovType And lmov.mBewegungen) <> 0 Then
                    Console.WriteLine(lmov.getShortMovRow)

                    mText &= lZZeile & " " & lmov.getShortMovRow() & vbCrLf
                    lZZeile += 1

                    Dim lWzg As String = lmov.getWzg
                    lWzgText &= lWzg 'alle Werkzeuge in einem Langstring
                    lSpsZaehler += 1
                    lWzgList.AddUnique(lWzg) ' alle Werkzeuge in einer UniqueElementList
                Else
                    mText &= lmov.getShortMovRow() & vbCrLf
                End If

                ' With SPS display on, each numbered movement is followed by the short rows of all
                ' its nested units except the last. mSpsUnit is reused, with its mSrcUnit swapped
                ' for each row.
                If Globals.mMDIParent.SPSAnzeigenToolStripMenuItem.Checked Then
                    If (lmov.mMovType And lmov.mBewegungen) <> 0 Then
                        For i As Integer = 0 To lmov.mSrcUnit.mSrcUnits.Count - 2
                            Me.mSpsUnit.mSrcUnit = DirectCast(lmov.mSrcUnit.mSrcUnits(i), SrcUnit)
                            Dim lSpszeile As String = Me.mSpsUnit.getShortSpsRow
                            mText &= lSpszeile & vbCrLf
                        Next
                    End If
                End If
            End If
        Next


        ' lSpsZaehler counts the numbered movements, so it always ends equal to lZZeile - 1.
        Me.checkTools(lWzgList, lWzgText, lSpsZaehler)
    End Sub

End Class

''' <summary>
''' The editor of VKRC 8 programs (FolgeTabPage8), base of the 8.3 and 8.5 editors.
''' </summary>
Public Class FolgeTextBox8
    Inherits FolgeTextBox

    Public Sub New(ByVal aMainForm As MainFormExt, ByVal aPath As String)
        MyBase.New(aMainForm, aPath)
    End Sub

    ''' <summary>
    ''' With the 10-parameter vw_user.ini (mUserParas 10, from which the default USER row is made)
    ''' a USER row takes mUserIniFile10 and UserSpsUnit83; with 7 parameters the base's.
    ''' </summary>
    Public Overrides Sub handleUserType(ByVal aSpsSrcUnit As SrcUnit, ByVal aLine As String)
        If mMainForm.mUserParas <> 10 Then
            MyBase.handleUserType(aSpsSrcUnit, aLine)
            Return
        End If
        ' Without the 10-parameter ini file the row cannot be built, so this throws with
        ' FTBNoUserini.
        If mMainForm.mIoSettings.mUserIniFile10 Is Nothing Then Throw New Exception(FTBNoUserini)
        ' mStartLine is set to aLine before the unit is built from aSpsSrcUnit.
        aSpsSrcUnit.mStartLine = aLine
        Dim lUserSps As New UserSpsUnit83(aSpsSrcUnit, mMainForm, mSrcUnit.mArchivType, SpsUnit.SpsTypes.UserPara_10)
        ' The start line is created first, then the trigger lines are built from the parameter
        ' line that createParaLine returns.
        lUserSps.createStartLine()
        lUserSps.createUserTrigLines(lUserSps.createParaLine)
    End Sub

    ''' <summary>
    ''' As handleUserType: with 10 parameters vw_user_spsDialog83 on mUserIniFile10. A row that
    ''' cannot be parsed shows a message and is left unchanged.
    ''' </summary>
    Public Overrides Function userSpsDialog(ByVal movIndex As Integer) As Boolean
        If mMainForm.mUserParas <> 10 Then Return MyBase.userSpsDialog(movIndex)
        ' Without the ini file the user may pick one now, but the call returns False either way,
        ' so the dialog opens only on a later call.
        If mMainForm.mIoSettings.mUserIniFile10 Is Nothing Then
            If MsgBox(FTBNoUserEdit1 & vbNewLine & FTBNoUserEdit2, MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                mMainForm.selectUserIniFile10()
            End If
            Return False
        End If
        Dim lUserSpsUnit As UserSpsUnit83 = Nothing
        Try
            lUserSpsUnit = New UserSpsUnit83(Me.Lines(mCurrentRow), mMainForm, mSrcUnit.mArchivType, SpsUnit.SpsTypes.UserPara_10)
        Catch ex As Exception
            MsgBox(ex.Message)
            Return False
        End Try
        Dim lDlg As New vw_user_spsDialog83(mMainForm.mIoSettings.mUserIniFile10, lUserSpsUnit)
        ' Only OK writes the row back; Cancel still returns True.
        If lDlg.ShowDialog = Windows.Forms.DialogResult.OK Then writeUserRow(lUserSpsUnit)
        Return True
    End Function
End Class
