' Checks through the Win32 GetKeyState call whether any arrow key is held down. If one is, it
' moves focus to the given control and returns True; otherwise it leaves focus alone and returns
' False.
Imports System.Windows.Forms

Module KeyStates

    Declare Function GetKeyState Lib "user32" (ByVal nVirtKey As Integer) As Integer

    Public Const VK_DOWN = &H28
    Public Const VK_LEFT = &H25
    Public Const VK_RIGHT = &H27
    Public Const VK_UP = &H26

    Function GetCursorKeys(ByVal ctl As Control) As Boolean

        ' A negative GetKeyState result means the key's high-order bit is set, that is, the key is
        ' currently pressed.
        If GetKeyState(VK_DOWN) < 0 Then
            ctl.Select()
            Return True
        ElseIf GetKeyState(VK_RIGHT) < 0 Then
            ctl.Select()
            Return True
        ElseIf GetKeyState(VK_UP) < 0 Then
            ctl.Select()
            Return True
        ElseIf GetKeyState(VK_LEFT) < 0 Then
            ctl.Select()
            Return True
        End If

        Return False

    End Function

End Module
