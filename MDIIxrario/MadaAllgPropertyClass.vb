' Reads axis counts and a list of sequence entries from an unpacked controller archive, and
' exposes the two axis counts as editable string properties. The constructor passes the main
' form's unzipped path to loadAllgData, which first scans $machine.dat for the internal and
' external axis counts. It then collects entries into mFreigegebeneFolgen from one of two cell.src
' files, chosen by the main form's archive type. Results live in public fields that callers read
' after construction, and nothing reloads them later.
Imports System.Text.RegularExpressions

Public Class MadaAllgPropertyClass

    ''' <summary>
    ''' Filled only by loadAllgData: in the Krc branch it holds program names, otherwise the digit
    ''' strings that follow "FOLGE".
    ''' </summary>
    Public mFreigegebeneFolgen As New List(Of String)
    Dim mMainForm As MainformExt

    Public _1ausN As String

    Public _AchsenIntern As String
    Public _AchsenExtern As String

    ''' <summary>
    ''' All file reading happens here, so a missing $machine.dat or Folgen\cell.src makes New throw.
    ''' </summary>
    Public Sub New(ByVal aMainForm As MainformExt)

        mMainForm = aMainForm
        loadAllgData(aMainForm.mUnzippedPath)

    End Sub

    ''' <summary>
    ''' Always returns True when it returns at all: errors in the non-Krc branch throw, while errors
    ''' in the Krc branch are swallowed.
    ''' </summary>
    Private Function loadAllgData(ByVal unzippedFolder As String) As Boolean


        Dim mInZahlen As String = "0123456789"
        Dim pos As Integer = 0
        Dim zeile As String

        '$machine.dat
        Dim fs As IO.FileStream = New IO.FileStream(unzippedFolder & "\KRC\R1\MADA\$machine.dat", IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.ReadWrite)
        Dim rd As IO.StreamReader = New IO.StreamReader(fs)
        Dim ergebnis As Integer = 0

        ' Stops at end of file or after two hits. Hits are counted, not distinct keys, and a key
        ' that never appears leaves its field Nothing.
        While Not (rd.Peek = -1 Or ergebnis = 2)

            zeile = rd.ReadLine
            If zeile.StartsWith("INT $NUM_AX=") Then
                ergebnis += 1
                ' Start index 12 is the length of "INT $NUM_AX=", so only the digit run right
                ' after it is appended: "INT $NUM_AX=6 ;x" gives "6".
                For pos = 12 To zeile.Length - 1
                    If Not mInZahlen.Contains(zeile(pos)) Then
                        Exit For
                    Else
                        _AchsenIntern &= zeile(pos)
                    End If
                Next
            End If

            If zeile.StartsWith("INT $EX_AX_NUM=") Then
                ergebnis += 1
                ' 15 is the length of "INT $EX_AX_NUM=", and the same digit-run rule applies.
                For pos = 15 To zeile.Length - 1
                    If Not mInZahlen.Contains(zeile(pos)) Then
                        Exit For
                    Else
                        _AchsenExtern &= zeile(pos)
                    End If
                Next
            End If
        End While

        rd.Close()
        fs.Close()

        If Not mMainForm Is Nothing Then
            If mMainForm.mArchivType = Globals.ArchivTypes.Krc Then

                ' Any exception here, such as a missing cell.src, is dropped silently, and names
                ' added before it stay in the list.
                Try


                    ' Once a line containing "LOOP" is seen, that line and every later one are
                    ' considered, so calls before the loop are ignored.
                    Dim sOnlyProgOfLoop As Boolean = False
                    fs = New IO.FileStream(unzippedFolder & "\KRC\R1\cell.src", IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.ReadWrite)
                    rd = New IO.StreamReader(fs)
                    ' Matches a line that begins with an identifier followed by empty parentheses.
                    Dim regexObj As New Regex("^\s*\w+\s*\(\s*\)")
                    While (Not rd.Peek = -1)
                        zeile = rd.ReadLine
                        If zeile.Contains("LOOP") Then sOnlyProgOfLoop = True
                        If sOnlyProgOfLoop AndAlso regexObj.IsMatch(zeile) Then

                            Dim fgNameTmp As String = ""
                            For pos = 0 To zeile.Length - 1
                                If Not zeile(pos) = " " Then Exit For
                            Next
                            ' Collection starts after the leading spaces and stops at a space, ';'
                            ' or '(': "  PROG_A() ;x" yields "PROG_A". Unlike the other branch,
                            ' duplicates are not filtered.
                            For pos = pos To zeile.Length - 1
                                If " ;(".Contains(zeile(pos)) Then Exit For
                                fgNameTmp &= zeile(pos)
                            Next
                            fgNameTmp = fgNameTmp.Trim
                            If Not fgNameTmp = "" Then
                                mFreigegebeneFolgen.Add(fgNameTmp.Trim)
                            End If
                        End If
                    End While

                    rd.Close()
                    fs.Close()

                Catch ex As Exception

                End Try

            Else

                fs = New IO.FileStream(unzippedFolder & "\KRC\R1\Folgen\cell.src", IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.ReadWrite)
                rd = New IO.StreamReader(fs)
                ' The pattern is not anchored, so a FOLGE call anywhere on an uncommented line
                ' counts.
                Dim regexObj As New Regex("FOLGE\d+\s*\(\s*\)")
                While (Not rd.Peek = -1)
                    zeile = rd.ReadLine

                    ' Upper-casing makes "Folge" match. Trimming lets the ';' test work on
                    ' indented lines.
                    zeile = zeile.ToUpper.Trim

                    If Not zeile.StartsWith(";") Then
                        Dim tmpFolgeNo As String = ""
                        If regexObj.IsMatch(zeile) Then

                            ' Adding 5 skips the letters "FOLGE", so only the number is kept:
                            ' "FOLGE12 ( )" yields "12".
                            For pos = regexObj.Match(zeile).Index + 5 To zeile.Length - 1
                                If Not mInZahlen.Contains(zeile(pos)) Then
                                    Exit For
                                Else
                                    tmpFolgeNo &= zeile(pos)
                                End If
                            Next

                            ' A linear search keeps each number once, even when it is called
                            ' several times.
                            Dim bExists As Boolean = False
                            For Each x As String In mFreigegebeneFolgen
                                If tmpFolgeNo = x Then bExists = True
                            Next

                            If Not bExists Then
                                mFreigegebeneFolgen.Add(tmpFolgeNo)
                            End If
                        End If
                    End If
                End While

                rd.Close()
                fs.Close()

            End If
        End If

        Return True
    End Function

    ''' <summary>
    ''' Category groups both properties under "Achsen" in a property grid, and ReadOnly(False) keeps
    ''' them editable. A setter changes only the field, never the file.
    ''' </summary>
    <System.ComponentModel.Category("Achsen"), System.ComponentModel.ReadOnly(False)>
    Public Property Intern() As String
        Get
            Return _AchsenIntern
        End Get
        Set(ByVal Value As String)
            _AchsenIntern = Value
        End Set
    End Property

    <System.ComponentModel.Category("Achsen"), System.ComponentModel.ReadOnly(False)>
    Public Property Extern() As String
        Get
            Return _AchsenExtern
        End Get
        Set(ByVal Value As String)
            _AchsenExtern = Value
        End Set
    End Property

End Class
