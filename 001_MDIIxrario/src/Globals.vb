Option Strict Off
Option Explicit On
Imports System.Windows.Controls
Imports System.Runtime.InteropServices
Imports System.Threading

Module Globals


#Region "General Variables"
    Public mMDIParent As MDIParent1
    Public mClipText As String
    Public mClipMove As New ArrayList
    Public pTimer As System.Timers.Timer
    Public pVolume As New Volume
    Public strDoBefore As String
    Public strDoAfter As String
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
        ' The Static value persists across calls and is shared by every caller, so only an
        ' immediate repeat of the previous message is skipped.
        Static lastmessage As String
        If Message <> lastmessage Then
            mMDIParent.logOnlyText.AppendText("[" & Date.Now.ToLongTimeString & "] " & Message & vbCrLf)
        End If
        lastmessage = Message
    End Sub

#End Region


#Region "Maths Functions"
    ''' <summary>
    ''' The range is inclusive on both ends. For example, with B=5 and tolerance=2, A=3 and A=7 pass
    ''' but A=8 fails.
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
    Function mymod(ByVal a As Integer, mdn As Integer) As Integer
        ' VB Mod keeps the dividend's sign (-3 Mod 5 = -3), so a negative remainder is shifted to
        ' 2. A zero mdn throws.
        a = a Mod mdn
        If a < 0 Then a = a + mdn
        mymod = a
    End Function

#End Region


#Region "Functions to maniplulate all sub-windows"

    Public Sub ForAllWindows(ByVal subToRun As Action(Of Window))
        For Each frm As Window In mMDIParent.MdiChildren
            subToRun(frm)
        Next
    End Sub
    Public Sub ForAllWindows(Of T1)(ByVal subToRun As Action(Of Window, T1), param1 As T1)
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
        Dim thread As Thread = New Thread(New ThreadStart(Function() wnd.ShowDialog()))
        ' WPF windows need an STA thread. Join blocks the caller until the dialog closes.
        thread.SetApartmentState(ApartmentState.STA)
        thread.Start()
        thread.Join()
    End Function


#End Region


End Module

Namespace My
    Partial Friend Class MyApplication

        ''' <summary>
        ''' This runs in the already-running instance. Each argument from the later launch is opened
        ''' in its main window.
        ''' </summary>
        Private Sub MyApplication_StartupNextInstance(ByVal sender As Object, ByVal e As Microsoft.VisualBasic.ApplicationServices.StartupNextInstanceEventArgs) Handles Me.StartupNextInstance
            For Each s As String In e.CommandLine
                MDIIxrario.mMDIParent.openFile(s)
            Next
        End Sub
    End Class
End Namespace
