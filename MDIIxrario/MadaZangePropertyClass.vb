' Reads a text file line by line and collects two kinds of definition lines into string arrays.
' Lines beginning with DEF_ZANGE[ become 13-slot arrays in mZangeDatas, and lines beginning with
' DEF_IBSZANGE[ become 4-slot arrays in mIbusZangeDatas. The constructor stores the file name and
' loads at once, so the public lists are filled as soon as an object exists. loadZangeData finds
' each key anywhere in the line with IndexOf. It hands the position after the key to getNumValue
' for digits or to getTextValue for quoted text.
Imports System.IO
Public Class MadaZangePropertyClass
    Dim mZangeFileName As String
    Public mZangeDatas As New ArrayList
    Public mIbusZangeDatas As New ArrayList
    Dim ziffern As String = "0123456789"
    ''' <summary>
    ''' Entry 0 is the line prefix; entries 1 to 5 are numeric keys and entries 6 to 11 quoted-text
    ''' keys, in the slot order loadZangeData fills.
    ''' </summary>
    Dim mFieldStrings() As String = {"DEF_ZANGE[", "TYP", "A_AUF", "A_ZU", "E_AUF", "E_ZU", "A_NAME_AUF", "A_NAME_KLEM1", "A_NAME_ZU", "A_NAME_KLEM2", "E_NAME_KLEM1", "E_NAME_KLEM2"}
    Dim mIbsStrings() As String = {"DEF_IBSZANGE[", "SEGMENT", "TEILNEHMER", "IBS_MODE", "NAME"}

    Sub New(ByVal aZangeFileName As String)
        mZangeFileName = aZangeFileName
        loadZangeData()
    End Sub
    ''' <summary>
    ''' Skips spaces from i, then gathers consecutive digits, leaving the ByRef i on the first
    ''' non-digit. Starting after TYP in "TYP  12," it returns 12; a sign or letter first yields an
    ''' empty string.
    ''' </summary>
    Private Function getNumValue(ByVal line As String, ByRef i As Integer) As String
        Dim ret As String = ""
        For i = i To line.Length - 1
            If line(i) <> " " Then Exit For
        Next
        For i = i To line.Length - 1
            If Not ziffern.Contains(line(i)) Then Exit For
            ret += line(i)
        Next
        Return ret
    End Function
    ''' <summary>
    ''' Returns the text between the next two double quotes after i, so NAME "Grip" gives Grip. With
    ''' no opening quote the second loop never runs and an empty string comes back; a missing
    ''' closing quote takes the rest of the line.
    ''' </summary>
    Private Function getTextValue(ByVal line As String, ByVal i As Integer) As String
        Dim ret As String = ""
        For i = i To line.Length - 1
            If line(i) = """" Then Exit For
        Next
        i += 1
        For i = i To line.Length - 1
            If line(i) = """" Then Exit For
            ret += line(i)
        Next
        Return ret
    End Function
    Private Function loadZangeData() As Boolean
        Dim ret As Boolean

        mZangeDatas.Clear()

        ' Any read error ends loading silently, and lines parsed before it stay in the lists.
        Try
            ' FileShare.ReadWrite lets the file open even while another process holds it open for
            ' writing.
            Dim fs As New FileStream(mZangeFileName, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
            Dim rd As New StreamReader(fs)

            Do While rd.Peek <> -1
                Dim line As String
                line = rd.ReadLine
                If line.Trim.StartsWith(mFieldStrings(0)) Then
                    ' Thirteen slots, 0 to 12: slots 0 to 4 hold the numeric fields and 5 to 10
                    ' the names. Slots 11 and 12, and the slot of any key not found, stay Nothing.
                    Dim values(12) As String
                    Dim str As String = ""
                    Dim i, idx As Integer
                    For i = mFieldStrings(0).Length To line.Length - 1
                        If Not ziffern.Contains(line(i)) Then Exit For
                        str += line(i)
                    Next
                    For n = 0 To 4
                        str = ""
                        idx = line.IndexOf(mFieldStrings(n + 1))
                        If idx > 0 Then
                            i = idx + mFieldStrings(n + 1).Length
                            str = getNumValue(line, i)
                            values(n) = str
                        End If
                    Next
                    For n = 5 To 10
                        idx = line.IndexOf(mFieldStrings(n + 1))
                        If idx > 0 Then
                            i = idx + mFieldStrings(n + 1).Length
                            values(n) = getTextValue(line, i)
                        End If
                    Next
                    mZangeDatas.Add(values)
                ElseIf line.Trim.StartsWith(mIbsStrings(0)) Then
                    ' Slot 0 is SEGMENT, 1 TEILNEHMER, 2 IBS_MODE and 3 NAME.
                    Dim values(3) As String
                    Dim str As String = ""
                    Dim i, idx As Integer
                    For i = mIbsStrings(0).Length To line.Length - 1
                        If Not ziffern.Contains(line(i)) Then Exit For
                        str += line(i)
                    Next
                    For n = 0 To 1
                        str = ""
                        idx = line.IndexOf(mIbsStrings(n + 1))
                        If idx > 0 Then
                            i = idx + mIbsStrings(n + 1).Length
                            values(n) = getNumValue(line, i)
                        End If
                    Next
                    ' IBS_MODE is read unquoted: after leading spaces, everything up to the next
                    ' comma, or to the line end, is kept as is.
                    idx = line.IndexOf(mIbsStrings(3))
                    If idx > 0 Then
                        Dim s As String = ""
                        i = idx + mIbsStrings(3).Length
                        For i = i To line.Length - 1
                            If line(i) <> " " Then Exit For
                        Next
                        For i = i To line.Length - 1
                            If line(i) = "," Then Exit For
                            s += line(i)
                        Next
                        values(2) = s
                    End If
                    idx = line.IndexOf(mIbsStrings(4))
                    If idx > 0 Then
                        i = idx + mIbsStrings(4).Length
                        values(3) = getTextValue(line, i)
                    End If
                    mIbusZangeDatas.Add(values)
                End If
            Loop
            rd.Close()
            fs.Close()
        Catch ex As Exception
        End Try

        Return ret
    End Function

End Class
