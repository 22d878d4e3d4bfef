' Holds the program's shared state and helpers: global fields, file and archive classification,
' template copying, an ini store, number parsing and formatting, logging and window helpers.
' getArchivType reads the TPVW_VERSION parameter from a file or from its archive's vw.src, and
' createMovUnit uses that version to choose which MovUnit class to build. Logging, clearCopyMovs,
' ForAllWindows and the next-instance handler all go through mMDIParent, so it must be assigned
' before any of them runs. Window wraps a Form so that forms can be passed to ShowDialogue and
' ForAllWindows.
Option Strict Off
Option Explicit On
Imports System.Windows.Controls
Imports System.Runtime.InteropServices

Public Module Globals


#Region "General Variables"
    Public mMDIParent As MDIParent1
    Public mClipText As String
    Public mClipMove As New ArrayList
    Public pTimer As System.Timers.Timer
    Public pVolume As New Volume
    Public strDoBefore As String
    Public strDoAfter As String
#End Region

#Region "Types and shared state"
    ''' <summary>
    ''' Several names share one value: VKRC2 and HerstellerVw are both 8, and VKRC4, VKRC8, KR_C4
    ''' and zwanzigsechzigzwei are all 128. Such names cannot be told apart at run time, so a Case
    ''' on VKRC8 also matches VKRC4. VKRC32 (20), VKRC33 (24) and VKRC81 (192) are sums of other
    ''' members' bits rather than single bits.
    ''' </summary>
    Public Enum ArchivTypes
        None = 0
        Krc = 1
        Fanuc = 2
        Abb = 4
        VKRC2 = 8
        HerstellerVw = 8
        VKRC3 = 16
        VKRC32 = 20
        VKRC33 = 24
        VKRC34 = 32
        krc1Arc = 32
        zwanzigzwei = 32
        VKRC5 = 64
        krc2Arc = 64
        v6_0 = 64
        Rc6_40Z = 64
        VKRC4 = 128
        VKRC8 = 128
        KR_C4 = 128
        zwanzigsechzigzwei = 128
        VKRC81 = 192
        VKRC83 = 256
        srcView = 256
        VKRC85 = 512
        KRC2005 = 512
    End Enum

    Public Enum SpsTypen
        UPauto_Goto_Comfort
    End Enum

    Public Structure MovPoints
        Dim p1 As String
        Dim p2 As String
        Dim p1soll As String
        Dim p2soll As String
    End Structure

    Public mCalValues As CalDlgRec
    Public mCalValuesF As CalDlgRecF
    ' Fanuc IO names and their VKRC names, parallel by index.
    Public mEngIo() As String = {"DO", "DI", "M", "F", "AI", "AO", "GO", "GI"}
    Public mGerIo() As String = {"A", "E", "M", "F", "anain", "ana", "bin", "binin"}
    ''' <summary>
    ''' Characters that have a special meaning in a regular expression.
    ''' </summary>
    Public mSatzzeichen As String = "()[]{}.$^+*?|\"
    Public mSearchTexts As New LimitedStack(20)
    Public mTick As Integer
    Public mLastFilename As String = ""
    Public mScrollPosAlt As UInt32
    Public mEditPosAlt As Integer
    Public mLoopCounter As Integer
#End Region

#Region "Files and archives"
    ''' <summary>
    ''' The value after "=" of the file's "&amp;PARAM TPVW_VERSION" line; "" without one.
    ''' </summary>
    Public Function getTPVWVersion(ByVal aFilename As String) As String
        ' A missing file counts as having no version rather than raising an error.
        If Not IO.File.Exists(aFilename) Then Return ""
        For Each lLine As String In IO.File.ReadAllLines(aFilename, System.Text.Encoding.Default)
            ' The first line that carries the parameter wins. The "=" must come after the first
            ' character; a line without one is skipped.
            Dim i As Integer = lLine.IndexOf("=")
            If lLine.Contains("&PARAM TPVW_VERSION") AndAlso i > 0 Then Return lLine.Substring(i + 1).Trim
        Next
        Return ""
    End Function

    ''' <summary>
    ''' The VKRC version of a file: its own TPVW_VERSION, else that of KRC\R1\System\vw.src in its
    ''' archive. None when neither names one.
    ''' </summary>
    Public Function getArchivType(ByVal aFilename As String) As ArchivTypes
        Dim lVersion As String = getTPVWVersion(aFilename)
        ' The archive root is the text before "\KRC\", so "D:\Arch\KRC\R1\Program\folge1.src"
        ' falls back to "D:\Arch\KRC\R1\System\vw.src". A path that starts with "\KRC\" gives i =
        ' 0 and gets no fallback.
        Dim i As Integer = aFilename.ToUpper.IndexOf("\KRC\")
        If lVersion = "" AndAlso i > 0 Then lVersion = getTPVWVersion(aFilename.Substring(0, i) & "\KRC\R1\System\vw.src")
        ' The order of the tests matters because the checks are prefixes: "8.3.1" must reach the
        ' 8.3 test before the bare "8", which takes any other 8.x such as "8.6" as VKRC85.
        ' Likewise "3.4" is tested before "3", so "3.2" gives VKRC3.
        If lVersion.StartsWith("5") Then Return ArchivTypes.VKRC5
        If lVersion.StartsWith("8.1") OrElse lVersion.StartsWith("8.2") Then Return ArchivTypes.VKRC8
        If lVersion.StartsWith("8.3") Then Return ArchivTypes.VKRC83
        If lVersion.StartsWith("8") Then Return ArchivTypes.VKRC85
        If lVersion.StartsWith("3.4") Then Return ArchivTypes.VKRC34
        If lVersion.StartsWith("3") Then Return ArchivTypes.VKRC3
        Return ArchivTypes.None
    End Function

    ''' <summary>
    ''' True when two paths name the same file, without regard to case and to the kind of separator
    ''' ("\" from the project tree, "/" from folder listings).
    ''' </summary>
    Public Function sameFileName(ByVal aFilename1 As String, ByVal aFilename2 As String) As Boolean
        Return aFilename1.ToLower.Replace("\", "/") = aFilename2.ToLower.Replace("\", "/")
    End Function

    ''' <summary>
    ''' The file in aFilename's folder whose name matches it without regard to case, as a call
    ''' names a program ("UP3", "Greifen") in its own spelling; aFilename itself when it exists as
    ''' given or there is none. The folder is listed only when the file is not found as given.
    ''' </summary>
    Public Function findFileName(ByVal aFilename As String) As String
        ' Any error from listing the folder is swallowed, including a missing folder or a bare
        ' name with no folder part, and the name is returned unchanged.
        If IO.File.Exists(aFilename) Then Return aFilename
        Try
            For Each lFile As String In IO.Directory.GetFiles(IO.Path.GetDirectoryName(aFilename))
                If sameFileName(lFile, aFilename) Then Return lFile
            Next
        Catch ex As Exception
        End Try
        Return aFilename
    End Function

    ''' <summary>
    ''' The editor kind of a file path, or of a program's "DEF name(" line.
    ''' </summary>
    Public Function getFileType(ByVal aFilename As String) As FileTypes
        Dim lName As String = aFilename.ToLower.Trim
        ' "DEF Folge12(INT x)" becomes "folge12.src" and then classifies as fileTypeFolge.
        If lName.StartsWith("def ") Then lName = lName.Substring(4).Split("("c)(0).Trim & ".src"
        ' The name is cut after whichever separator comes last. With no separator, -1 + 1 = 0
        ' keeps the whole name.
        lName = lName.Substring(Math.Max(lName.LastIndexOf("\"), lName.LastIndexOf("/")) + 1)
        Select Case IO.Path.GetExtension(lName)
            Case ".ls", ".tp"
                Return FileTypes.fileTypeFProg
            Case ".mod", ".sys", ".prg"
                Return FileTypes.fileTypeAbb
            Case ".kfd"
                Return FileTypes.fileTypekfd
            Case ".src"
                ' The prefixes are tested from longest to shortest, so that "makrostep1.src" is
                ' not caught by the general "makro" case. Any other .src file is fileTypeFolgeKrc.
                If lName.StartsWith("folge") Then Return FileTypes.fileTypeFolge
                If lName.StartsWith("up") Then Return FileTypes.fileTypeUp
                If lName.StartsWith("makrostep") Then Return FileTypes.fileTypeSchritt
                If lName.StartsWith("makrotrigger") Then Return FileTypes.fileTypeTrigger
                If lName.StartsWith("makrosps") Then Return FileTypes.fileTypeMakroSps
                If lName.StartsWith("makro") Then Return FileTypes.fileTypeVkrcMakro
                Return FileTypes.fileTypeFolgeKrc
            Case ".dat", ".sub"
                Return FileTypes.fileTypeKrc
            ' The listed binary and document types return none. Any extension not listed at all,
            ' including a name with no extension, falls through to fileTypeCommon.
            Case ".zip", ".exe", ".dll", ".mdb", ".pdf", ".doc", ".docx", ".xls", ".bmp", ".jpg", ".png", ".gif", ".ico"
                Return FileTypes.none
        End Select
        Return FileTypes.fileTypeCommon
    End Function

    ''' <summary>
    ''' The Fanuc project tree groups programs under Folgen, Ups and Makros, which are not folders
    ''' on disk; the file lies in the folder above.
    ''' </summary>
    Public Function getFanucPath(ByVal aPath As String) As String
        ' Only the first group found is replaced, though every occurrence of it is. For example,
        ' "C:\Proj\Folgen\x.ls" becomes "C:\Proj\x.ls".
        For Each lGroup As String In New String() {"\Folgen\", "\Ups\", "\Makros\"}
            If aPath.Contains(lGroup) Then Return aPath.Replace(lGroup, "\")
        Next
        Return aPath
    End Function

    ''' <summary>
    ''' The Case values match by number, so VKRC8 also covers VKRC4 and KR_C4 (128), VKRC83 covers
    ''' srcView (256) and VKRC85 covers KRC2005 (512). Every other type, None included, gets the
    ''' base MovUnit.
    ''' </summary>
    Public Function createMovUnit(ByVal aSrcUnit As SrcUnit, ByVal aMainForm As MainFormExt, ByVal aArchivType As ArchivTypes) As MovUnit
        Select Case aArchivType
            Case ArchivTypes.VKRC8, ArchivTypes.VKRC81
                Return New MovUnit8(aSrcUnit, aMainForm, aArchivType)
            Case ArchivTypes.VKRC83
                Return New MovUnit83(aSrcUnit, aMainForm, aArchivType)
            Case ArchivTypes.VKRC85
                Return New MovUnit85(aSrcUnit, aMainForm, aArchivType)
        End Select
        Return New MovUnit(aSrcUnit, aMainForm, aArchivType)
    End Function

    Public Sub clearCopyMovs()
        ' Fresh lists replace the old ones instead of clearing them, so any code still holding a
        ' reference to the old lists keeps their contents.
        mMDIParent.mCopyMovs = New ArrayList
        mMDIParent.mCopyPoints = New ArrayList
    End Sub

    ''' <summary>
    ''' Copies a template's .src and .dat (paths without extension) to aDest, naming the program
    ''' after aDest and setting version and comment.
    ''' </summary>
    Public Function copyRenameVkrc(ByVal aVorlage As String, ByVal aDest As String, ByVal aZiffern As String, ByVal aVersion As String, ByVal aComment As String) As Boolean
        Return copyRename(aVorlage, aDest, New String() {".src", ".dat"}, aVersion, aComment)
    End Function

    Public Function copyRenameF(ByVal aVorlage As String, ByVal aDest As String, ByVal aZiffern As String, ByVal aComment As String) As Boolean
        Return copyRename(aVorlage, aDest, New String() {".ls"}, Nothing, aComment)
    End Function

    Private Function copyRename(ByVal aVorlage As String, ByVal aDest As String, ByVal aExtensions() As String, ByVal aVersion As String, ByVal aComment As String) As Boolean
        Try
            ' The old and new names are taken from the last path part of each path. The old name
            ' is then used as a case-insensitive regular expression pattern on every line.
            Dim lOld As String = IO.Path.GetFileName(aVorlage)
            Dim lNew As String = IO.Path.GetFileName(aDest)
            For Each lExt As String In aExtensions
                Dim lLines As New List(Of String)
                For Each lLine As String In IO.File.ReadAllLines(aVorlage & lExt, System.Text.Encoding.Default)
                    ' A Nothing version, as copyRenameF passes, leaves the TPVW_VERSION line as it
                    ' is.
                    If aVersion IsNot Nothing AndAlso lLine.StartsWith("&PARAM TPVW_VERSION") Then lLine = "&PARAM TPVW_VERSION = " & aVersion
                    ' "&COMMENT" and "COMMENT" lines are matched separately: a line starting with
                    ' "&" cannot also start with "COMMENT", so at most one of the two rewrites
                    ' applies.
                    If lLine.StartsWith("&COMMENT") Then lLine = "&COMMENT " & aComment
                    If lLine.StartsWith("COMMENT") Then lLine = "COMMENT		= """ & aComment & """;"
                    ' In .ls files the new name is written in upper case.
                    lLines.Add(System.Text.RegularExpressions.Regex.Replace(lLine, lOld, If(lExt = ".ls", lNew.ToUpper, lNew), System.Text.RegularExpressions.RegexOptions.IgnoreCase))
                Next
                ' Each extension is written before the next is read. If a later extension fails,
                ' the files already written stay in place and False is returned after the message
                ' box.
                IO.File.WriteAllLines(aDest & lExt, lLines.ToArray, System.Text.Encoding.Default)
            Next
            Return True
        Catch ex As Exception
            MsgBox(ex.Message)
            Return False
        End Try
    End Function

    Private Function iniFile() As String
        ' The ini file lies next to the executable.
        Return IO.Path.Combine(System.Windows.Forms.Application.StartupPath, MDIParent1.mIniFileName)
    End Function

    Public Function readIniSetting(ByVal aKey As String) As String
        If IO.File.Exists(iniFile()) Then
            For Each lLine As String In IO.File.ReadAllLines(iniFile())
                ' The key match is case-sensitive and the first matching line is used; a missing
                ' file or key gives "".
                If lLine.StartsWith(aKey & "=") Then Return lLine.Substring(aKey.Length + 1)
            Next
        End If
        Return ""
    End Function

    Public Sub writeIniSetting(ByVal aKey As String, ByVal aValue As String)
        Dim lLines As New List(Of String)
        If IO.File.Exists(iniFile()) Then lLines.AddRange(IO.File.ReadAllLines(iniFile()))
        ' Every earlier line for the key is removed, and the new one is appended at the end. The
        ' file is created if it does not exist yet.
        lLines.RemoveAll(Function(l) l.StartsWith(aKey & "="))
        lLines.Add(aKey & "=" & aValue)
        IO.File.WriteAllLines(iniFile(), lLines.ToArray)
    End Sub
#End Region

#Region "Numbers"
    Public Sub checkInteger(ByVal aText As String, ByVal aMin As Integer, ByVal aMax As Integer)
        Dim lValue As Integer
        ' Both bounds are inclusive and surrounding blanks are ignored. For example, " 12 " with
        ' limits 1 to 10 throws, and non-numeric text throws the same message.
        If Not Integer.TryParse(aText.Trim, lValue) OrElse lValue < aMin OrElse lValue > aMax Then
            Throw New Exception(String.Format(PULimit, aMin, aMax))
        End If
    End Sub

    ''' <summary>
    ''' Reads "1.5" and "1,5" alike.
    ''' </summary>
    Public Function parseDouble(ByVal aText As String) As Double
        ' The invariant culture makes the dot the decimal mark whatever the system locale is. Text
        ' that still does not parse throws a FormatException.
        Return Double.Parse(aText.Trim.Replace(",", "."), Globalization.CultureInfo.InvariantCulture)
    End Function

    Public Function FtoString(ByVal aValue As Double) As String
        ' The result always has three decimals and a dot, so 1.5 gives "1.500".
        Return aValue.ToString("0.000", Globalization.CultureInfo.InvariantCulture)
    End Function

    Public Function fill3(ByVal aZiffern As String) As String
        ' "7" gives "007"; text of three or more characters is returned trimmed but not cut.
        Return aZiffern.Trim.PadLeft(3, "0"c)
    End Function
#End Region

#Region "Printing Variables"
    Public breakPrint As Boolean
    Public pageno As Integer
    Public curpos As Integer
#End Region

#Region "Message / Logging Functions"
    Public Sub logMessage(ByVal Message As String)
        mMDIParent.LogText.AppendText("[" & Date.Now.ToLongTimeString & "] " & Message & vbCrLf)
    End Sub

    Public Sub logOnly(ByVal Message As String)
        mMDIParent.logOnlyText.AppendText("[" & Date.Now.ToLongTimeString & "] " & Message & vbCrLf)
    End Sub

    Public Sub logIfReqd(ByVal Message As String)
        ' Static keeps the last text between calls, so only an immediate repeat of the same
        ' message is dropped. A message that comes back after a different one is logged again.
        Static lastmessage As String
        If Message <> lastmessage Then
            mMDIParent.logOnlyText.AppendText("[" & Date.Now.ToLongTimeString & "] " & Message & vbCrLf)
        End If
        lastmessage = Message
    End Sub

#End Region


#Region "Maths Functions"
    ''' <summary>
    ''' Both ends of the range are included: A = 10, B = 8 and tolerance 2 gives True, while A = 11
    ''' gives False.
    ''' </summary>
    Function isWithinTolerance(ByVal A As Integer, ByVal B As Integer, ByVal tolerance As Integer) As Boolean
        If A <= (B + tolerance) Then
            If A >= B - tolerance Then
                isWithinTolerance = True
                Exit Function
            End If
        End If
        isWithinTolerance = False
    End Function
    ''' <summary>
    ''' Mod keeps the sign of the dividend, so -3 Mod 5 is -3. Adding mdn gives 2, which keeps the
    ''' result in 0 to mdn-1 for a positive mdn.
    ''' </summary>
    Function mymod(ByVal a As Integer, mdn As Integer) As Integer
        a = a Mod mdn
        If a < 0 Then a = a + mdn
        mymod = a
    End Function

#End Region


#Region "Functions to maniplulate all sub-windows"

    Public Sub ForAllWindows(ByVal subToRun As Action(Of Window))
        ' Each MDI child form is turned into a new Window wrapper by the widening operator before
        ' the action runs.
        For Each frm As Window In mMDIParent.MdiChildren
            subToRun(frm)
        Next
    End Sub
    Public Sub ForAllWindows(Of T1)(ByVal subToRun As Action(Of Window, T1), param1 As T1)
        ' The loop variable is a Form; it widens to Window when it is passed to the action.
        For Each frm As Form In mMDIParent.MdiChildren
            subToRun(frm, param1)
        Next
    End Sub
    Public Sub ForAllWindows(Of T1, T2)(ByVal subToRun As Action(Of Window, T1, T2), param1 As T1, param2 As T2)
        For Each frm As Window In mMDIParent.MdiChildren
            subToRun(frm, param1, param2)
        Next
    End Sub

#End Region


#Region "Dialogue box handling"

    Public Function ShowDialogue(wnd As Window) As Object
        ' The window is shown on the thread that owns it. ShowDialog blocks the caller until the
        ' dialog closes.
        ShowDialogue = wnd.ShowDialog()
    End Function


#End Region


End Module

''' <summary>
''' A dialogue window of the program: a Form shown through ShowDialogue.
''' </summary>
Public Class Window
    ''' <summary>
    ''' The form is fixed at construction; ShowDialog is passed straight through to it.
    ''' </summary>
    Private ReadOnly mForm As Form

    Public Sub New(ByVal aForm As Form)
        mForm = aForm
    End Sub

    ''' <summary>
    ''' Because the conversion is widening, a Form can be passed wherever a Window is expected
    ''' without a cast.
    ''' </summary>
    Public Shared Widening Operator CType(ByVal aForm As Form) As Window
        Return New Window(aForm)
    End Operator

    Public Function ShowDialog() As DialogResult
        Return mForm.ShowDialog()
    End Function
End Class

''' <summary>
''' The sound volume setting (pVolume); nothing reads it yet.
''' </summary>
Public Class Volume
End Class

Namespace My
    Partial Friend Class MyApplication

        ''' <summary>
        ''' When a second copy of the program starts, its command-line arguments are handed to this
        ''' running copy. Each argument is opened as a file in the existing MDI parent.
        ''' </summary>
        Private Sub MyApplication_StartupNextInstance(ByVal sender As Object, ByVal e As Microsoft.VisualBasic.ApplicationServices.StartupNextInstanceEventArgs) Handles Me.StartupNextInstance
            For Each s As String In e.CommandLine
                MDIIxrario.mMDIParent.openFile(s)
            Next
        End Sub
    End Class
End Namespace
