' Reads robot identification from the controller text files SYSTEM.VA and SYMOTN.VA in the folder
' given to the constructor. Each public getter opens its file fresh, scans it line by line for a
' marker text and extracts a value, so no file stays open between calls. getData is the shared
' helper that takes the value after '=' and before any ';'. getAppAndEnum also stores the
' application version in mAppversion, so that field is filled only after it has run.
Imports System.IO

Public Class MadaClassF

    Private mUnzippedFolder As String
    ''' <summary>
    ''' Set only by getAppAndEnum; it stays Nothing until that method has run.
    ''' </summary>
    Public mAppversion As String
    Public Sub New(unzippedFolder As String)
        mUnzippedFolder = unzippedFolder
    End Sub


    Public Function getRobName() As String
        Dim robname As String = ""
        Dim l As String
        Dim done As Boolean = False
        Dim filepath As String
        filepath = Path.Combine(mUnzippedFolder, "SYSTEM.VA")
        Dim fs As New FileStream(filepath, FileMode.Open, FileAccess.Read)
        Dim sr As New StreamReader(fs)

        While sr.Peek <> -1 And done = False
            l = sr.ReadLine
            If l.Contains("[*SYSTEM*]$ROBOT_NAME") Then
                done = True
                ' Takes the text between the first and second single quote. For example, a line
                ' ending in = 'ROB1' splits into three pieces and yields ROB1. Without a quote the
                ' name stays empty.
                Dim st As String() = l.Split(New [Char]() {"'"c})
                If st.Length > 1 Then
                    robname = st(1).Trim
                End If
            End If
        End While
        sr.Close()
        fs.Close()
        Return robname
    End Function

    Private Function getData(aLine As String) As String

        Dim mydata As String = ""
        If aLine.Contains(";") Then
            ' Example: for X = 12 ; the value starts after '=' at position 3, and ';' is the 5th
            ' character of that remainder, so 4 characters ' 12 ' are taken and trimmed to 12.
            mydata = Trim(Mid(aLine, InStr(aLine, "=") + 1, InStr(Mid(aLine, InStr(aLine, "=") + 1), ";") - 1))
        Else
            mydata = Trim(Mid(aLine, InStr(aLine, "=") + 1))
        End If

        Return mydata
    End Function

    Public Function getRobType() As String

        Dim l As String
        Dim done As Boolean = False
        Dim roboTyp As String = ""
        Dim filepath As String
        filepath = Path.Combine(mUnzippedFolder, "SYMOTN.VA")
        Dim fs As New FileStream(filepath, FileMode.Open, FileAccess.Read)
        Dim sr As New StreamReader(fs)

        While sr.Peek <> -1 And done = False
            l = sr.ReadLine
            If l.Contains("$SCR_GRP[1].$ROBOT_ID") Then
                done = True
                roboTyp = getData(l)
            End If
        End While
        sr.Close()
        fs.Close()
        Return roboTyp
    End Function

    Public Function getAppAndEnum() As String
        Dim applic As String = ""

        Dim l As String
        Dim done As Boolean = False
        Dim filepath As String
        filepath = Path.Combine(mUnzippedFolder, "SYSTEM.VA")
        Dim fs As New FileStream(filepath, FileMode.Open, FileAccess.Read)
        Dim sr As New StreamReader(fs)

        Try
            While sr.Peek <> -1 And done = False
                l = sr.ReadLine
                If l.Contains("$APPLICATION") Then
                    ' The version comes from the second line after the $APPLICATION marker, and
                    ' that same line is then also checked for FNO below.
                    l = sr.ReadLine
                    l = sr.ReadLine
                    mAppversion = getData(l)
                End If
                If l.Contains("FNO") Then
                    done = True
                    ' Drops the first and last characters of the value, so 'E1' becomes E1.
                    Dim en As String = Mid(getData(l), 2)
                    applic = Mid(en, 1, Len(en) - 1)
                End If
            End While
        Finally
            sr.Close()
            fs.Close()
        End Try
        Return applic

    End Function

    Public Function getFanucAnzAchsen() As List(Of String)

        Dim Gruppenliste As New List(Of String)

        Dim acht As Integer

        Dim l As String = ""
        Dim filepath As String
        filepath = Path.Combine(mUnzippedFolder, "SYMOTN.VA")
        Dim fs As New FileStream(filepath, FileMode.Open, FileAccess.Read)
        Dim sr As New StreamReader(fs)
        Dim gruppendatei As String = ""

        ' l starts as an empty string, so the first pass matches nothing. The loop ends when
        ' ReadLine returns Nothing at end of file, so every line is scanned.
        While l IsNot Nothing

            For acht = 1 To 4
                If InStr(UCase(l), "$SCR_GRP[" & acht & "].$NUM_AXES") <> 0 Then

                    ' Groups above 1 get the (Zange(n)) suffix. For example, $SCR_GRP[2].$NUM_AXES
                    ' = 2 gives Achsen Gruppe 2: < 2 > (Zange(n)).
                    If acht > 1 Then
                        gruppendatei = "Achsen Gruppe " & acht & ": < " & getData(l) & " > (Zange(n))"
                    Else
                        gruppendatei = "Achsen Gruppe " & acht & ": < " & getData(l) & " >"
                    End If

                    Gruppenliste.Add(gruppendatei)

                End If
            Next
            l = sr.ReadLine
        End While
        sr.Close()
        fs.Close()
        Return Gruppenliste

    End Function


End Class
