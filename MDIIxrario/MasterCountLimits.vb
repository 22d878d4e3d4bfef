' Reads values from robot system-variable text files in the folder passed to the constructor and
' keeps them in public fields. The constructor runs four readers in a fixed order. Each reader
' opens its own file (SYSMAST.VA for mastering state and counts, SYMOTN.VA for group count, joint
' limits, payload sets and arm load), scans forward to a marker line, then copies the following
' lines or the characters after an "=". Every reader swallows its exceptions, so a missing file or
' an unexpected layout leaves the related fields Nothing, zero, empty or partly filled, and
' construction still succeeds.
Imports System.IO

Public Class MasterCountLimits
    ''' <summary>
    ''' One payloaddata per payload record found by getFanucPayloadData, in the order the records
    ''' appear in the file.
    ''' </summary>
    Public mPayloadDatas As New List(Of payloaddata)
    ''' <summary>
    ''' Holds one of two German status texts. It stays Nothing when the MASTER_DONE line is missing
    ''' or the file cannot be read.
    ''' </summary>
    Public mIsMastered As String
    Private mFilename As String
    ''' <summary>
    ''' Up to nine raw lines that follow the master count header, stored exactly as read.
    ''' </summary>
    Public mMasterValues As New List(Of String)
    ''' <summary>
    ''' Group count parsed from the $SCR.$NUM_GROUP line; getLimits reads one lower and one upper
    ''' block per group. It stays 0 when parsing fails.
    ''' </summary>
    Public mGruppen As Integer
    ''' <summary>
    ''' Nine raw lines per group, appended group after group, so group g sits at indexes 9*(g-1) to
    ''' 9*(g-1)+8. With two groups this gives 18 entries, and group 2 sits at 9..17; mOLimits uses
    ''' the same layout.
    ''' </summary>
    Public mULimits As New List(Of String)
    Public mOLimits As New List(Of String)
    ''' <summary>
    ''' Keeps only the number characters collected after the "=" on the line below the arm-load
    ''' header.
    ''' </summary>
    Public mMaxArmload As String        ' ARMLOAD –Wert aufzeichnen

    ''' <summary>
    ''' mFilename is the only state the readers share, and each reader opens its file again from the
    ''' first line, so no reader depends on another's result.
    ''' </summary>
    Public Sub New(ByVal aFilename As String)
        mFilename = aFilename
        getMasterCountDaten()
        getLimits()
        getFanucPayloadData()   ' --- Übergeben von SysHeader.vb -> getFanucPayloadData()
        getMaxArmload()         ' --- MAXARMLOAD –Wert
    End Sub

    ''' <summary>
    ''' MasterCount Daten
    ''' </summary>
    ''' <remarks>aus der Datei SysMast.va
    ''' 30.06.2011
    ''' 20120227: ausgehend von AA*****.sub
    ''' </remarks>
    Private Sub getMasterCountDaten()
        Try
            Dim lFileStream As FileStream
            Dim lStreamReader As StreamReader
            Dim lStr As String = ""
            ' mFilename is treated as a folder, and the file name is joined to it.
            Dim lFileName As String = Path.Combine(mFilename, "SYSMAST.VA")

            lFileStream = New FileStream(lFileName, FileMode.Open, FileAccess.Read)
            lStreamReader = New StreamReader(lFileStream)

            ' Master_done 

            While lStreamReader.Peek <> -1
                lStr = lStreamReader.ReadLine()
                ' The search is case-insensitive because the line is upper-cased first. It stops
                ' at the first matching line.
                If InStr(UCase(lStr), "$DMR_GRP[1].$MASTER_DONE") <> 0 Then
                    Exit While
                End If
            End While

            ' The check is repeated because the loop also ends at end of file, with lStr holding
            ' the last line. InStr returns a position, and any nonzero position counts as True.
            If InStr(UCase(lStr), "$DMR_GRP[1].$MASTER_DONE") Then
                ' Any "TRUE" anywhere on the line, in any case, counts as mastered.
                If InStr(UCase(lStr), "TRUE") <> 0 Then
                    mIsMastered = "Roboter ist gemastert! (MASTER_DONE is TRUE)"
                Else
                    mIsMastered = "Roboter ist nicht gemastert! (MASTER_DONE is FALSE)"
                End If

            End If

            ' Master_Counts:

            While lStreamReader.Peek <> -1
                ' This search continues from where the MASTER_DONE search stopped, so the count
                ' header must come later in the file. If the first search reached end of file,
                ' nothing is collected.
                lStr = lStreamReader.ReadLine()
                If InStr(UCase(lStr), "$MASTER_COUN") <> 0 Then Exit While
            End While
            ' Takes up to nine lines after the header (i from 0 to 8) and stops early at end of
            ' file.
            For i As Integer = 0 To 8

                If lStreamReader.Peek = -1 Then Exit For
                lStr = lStreamReader.ReadLine()

                mMasterValues.Add(lStr)
            Next
            lStreamReader.Close()
            lFileStream.Close()
        Catch ex As Exception

        End Try

    End Sub

    Private Sub getMaxArmload()
        ' Characters that can form a real number, including sign, decimal point and exponent
        ' letters.
        Const lcEditableValues As String = "-.eE0123456789"
        Dim lFileStream As FileStream = Nothing
        Try
            Dim lStreamReader As StreamReader
            Dim lStr As String = ""
            Dim lPos As Integer
            Dim lNextChar As String
            Dim lFileName As String = Path.Combine(mFilename, "SYMOTN.VA")

            lFileStream = New FileStream(lFileName, FileMode.Open, FileAccess.Read)
            lStreamReader = New StreamReader(lFileStream)

            While lStreamReader.Peek <> -1
                lStr = lStreamReader.ReadLine()
                If InStr(UCase(lStr), "$MRR_GRP[1].$ARMLOAD  ARRAY[3] OF REAL") <> 0 Then Exit While
            End While

            ' The value is expected on the next line. If the header was never found, ReadLine
            ' returns Nothing at end of file, IndexOf then throws, and mMaxArmload keeps its
            ' earlier value.
            lStr = lStreamReader.ReadLine()
            lPos = lStr.IndexOf("=")

            mMaxArmload = ""

            ' An "=" in column 0 gives lPos = 0 and is ignored, leaving mMaxArmload empty.
            If lPos > 0 Then
                ' The first loop moves to the first number character after "=". The second loop
                ' appends every number character from there to the end of the line and skips the
                ' others instead of stopping. For example, "[1] = 175.000" yields "175.000".
                For lPos = lPos To lStr.Length - 1
                    lNextChar = lStr(lPos)
                    If lcEditableValues.Contains(lNextChar) Then Exit For
                Next


                For lPos = lPos To lStr.Length - 1
                    lNextChar = lStr(lPos)
                    If lcEditableValues.Contains(lNextChar) Then mMaxArmload += lStr(lPos)
                Next
            End If
            lStreamReader.Close()
            lFileStream.Close()

        Catch ex As Exception

        Finally
            ' Runs even when an exception skipped the Close above; closing an already closed
            ' FileStream has no effect.
            If lFileStream IsNot Nothing Then lFileStream.Close()
        End Try

    End Sub

    
    
    Private Sub getLimits()
        ' Only digits are accepted, because the group count is an integer.
        Const lcEditableValues As String = "0123456789"
        Dim lFileStream As FileStream = Nothing

        Try

            Dim lStreamReader As StreamReader
            Dim lStr As String = ""
            Dim lIndex As Integer
            Dim lFileName As String = Path.Combine(mFilename, "SYMOTN.VA")

            lFileStream = New FileStream(lFileName, FileMode.Open, FileAccess.Read)
            lStreamReader = New StreamReader(lFileStream)

            ' --- Anzahl der Gruppen feststellen 
            While lStreamReader.Peek <> -1
                lStr = lStreamReader.ReadLine()
                If InStr(UCase(lStr), "$SCR.$NUM_GROUP") <> 0 Then Exit While
            End While
            lIndex = lStr.IndexOf("=")
            Dim lStrGroupNr As String = ""
            ' If the line has no "=", lIndex stays -1, the digit loop below fails on its first
            ' character, and the Catch leaves mGruppen at 0 with no limits read.
            If lIndex > 0 Then
                For lIndex = lIndex To lStr.Length - 1
                    Dim lChar As String = lStr(lIndex)
                    If lcEditableValues.Contains(lChar) Then Exit For
                Next
            End If
            ' Collects the digits that follow one another and stops at the first non-digit. For
            ' example, "$SCR.$NUM_GROUP = 2 " gives "2", so mGruppen becomes 2.
            For lIndex = lIndex To lStr.Length - 1
                Dim lChar As String = lStr(lIndex)
                If lcEditableValues.Contains(lChar) = False Then Exit For
                lStrGroupNr = lStrGroupNr + lChar
            Next
            ' An empty digit string makes Integer.Parse throw, which ends the reader with no
            ' limits loaded.
            mGruppen = Integer.Parse(lStrGroupNr)

            lStreamReader.Close()
            lFileStream.Close()

            ' The file is reopened so that the limit search starts again from the first line,
            ' wherever the count line was.
            lFileStream = New FileStream(lFileName, FileMode.Open, FileAccess.Read)
            lStreamReader = New StreamReader(lFileStream)

            ' -- User und Main Laden

            For i As Integer = 1 To mGruppen

                Dim lStrMainOrUser As String = ""

                lStrMainOrUser = ("$LOWERLIMS")
                ' This lower-limit header is matched with exact case through Contains, while the
                ' upper-limit header below is matched after upper-casing.
                Dim lPrefix As String = "$PARAM_GROUP[" & i & "]." & lStrMainOrUser
                While lStreamReader.Peek <> -1
                    lStr = lStreamReader.ReadLine()
                    If lStr.Contains(lPrefix) Then Exit While
                End While
                ' The nine lines after each header are stored as read.
                For n = 1 To 9
                    lStr = lStreamReader.ReadLine()
                    mULimits.Add(lStr)
                Next

                lStrMainOrUser = "$UPPERLIMS"

                ' The search goes on after the lower block, so in the file each group's UPPERLIMS
                ' must follow its LOWERLIMS, and group i+1 must follow group i.
                While lStreamReader.Peek <> -1
                    lStr = lStreamReader.ReadLine()
                    If InStr(UCase(lStr), "$PARAM_GROUP[" & i & "]." & lStrMainOrUser) > 0 Then Exit While
                End While

                For n = 1 To 9
                    lStr = lStreamReader.ReadLine()
                    mOLimits.Add(lStr)
                Next

            Next
            lStreamReader.Close()
            lFileStream.Close()

        Catch ex As Exception

        Finally
            If lFileStream IsNot Nothing Then lFileStream.Close()
        End Try

    End Sub

    ''' <summary>
    ''' Returns the text between the first and the last single quote. For example, "$COMMENT =
    ''' 'GRIP1'" gives "GRIP1", and two adjacent quotes give an empty string. With fewer than two
    ''' quotes the last index is not greater than the first, so the result is "uninitialized".
    ''' </summary>
    Private Function getValue(ByVal aLine As String) As String
        Dim lStrValue As String = ""

        Dim lFirstIndex As Integer = aLine.IndexOf("'")
        Dim lLastIndex As Integer = aLine.LastIndexOf("'")

        If lLastIndex > lFirstIndex Then
            lStrValue = aLine.Substring(lFirstIndex + 1, lLastIndex - lFirstIndex - 1)
        Else
            lStrValue = "uninitialized"
        End If

        Return lStrValue
    End Function

    
    ''' <summary>
    ''' Anzahl und Inhalt der Fanuc-Payload PLST-Daten ermitteln
    ''' 2012-02-27
    ''' </summary>
    Private Sub getFanucPayloadData()
        Const lcZiffern As String = "0123456789"
        Dim lFileStream As FileStream = Nothing

        Try
            Dim lStreamReader As StreamReader
            Dim lStr As String = ""
            Dim lFileName As String = Path.Combine(mFilename, "SYMOTN.VA")
            lFileStream = New FileStream(lFileName, FileMode.Open, FileAccess.Read)
            lStreamReader = New StreamReader(lFileStream)
            ' The payload header is searched for only after the first arm-load line, so it must
            ' appear later in the file.
            While lStreamReader.Peek <> -1
                lStr = lStreamReader.ReadLine()
                If InStr(UCase(lStr), "$MRR_GRP[1].$ARMLOAD") <> 0 Then Exit While
            End While
            While InStr(UCase(lStr), "$PLST_GRP1") = 0 And lStreamReader.Peek <> -1
                lStr = lStreamReader.ReadLine()
            End While

            ' Anzahl feststellen:

            Dim lStrMaxNr As String = ""
            ' Reads the digits right after "ARRAY[" (six characters) as the record count, so
            ' "$PLST_GRP1 ARRAY[10] OF ..." gives 10. Without a match the string stays empty, Val
            ' gives 0 and the loop below does not run.
            Dim lIndex As Integer = lStr.IndexOf("ARRAY[")
            If lIndex > 0 Then
                For lIndex = lIndex + 6 To lStr.Length - 1
                    Dim lNextChar As String = lStr(lIndex)
                    If lcZiffern.Contains(lNextChar) = False Then Exit For
                    lStrMaxNr = lStrMaxNr + lNextChar
                Next
            End If

            For i As Integer = 1 To Val(lStrMaxNr)
                ' Ends the record loop at end of file, even when fewer records than the declared
                ' count were found.
                If lStreamReader.Peek = -1 Then Exit For

                Dim lPrefix As String = "$PLST_GRP1[" & i & "].$COMMENT"
                lStr = lStreamReader.ReadLine()
                ' Only a line containing exactly "$PLST_GRP1[i].$COMMENT" for the current i starts
                ' a record.
                If lStr.Contains(lPrefix) Then     ' den richtigen Punkt erreicht:

                    ' The seven lines after the comment are read in fixed order into mPGew, mP_X,
                    ' mP_Y, mP_Z, mPIX, mPIY and mPIZ. Each field gets the trimmed text after the
                    ' "=".
                    Dim lPlst As New payloaddata
                    lIndex = lStr.IndexOf("=")
                    ' The "=" only gates the call; getValue itself extracts the quoted text.
                    If lIndex > 0 Then      ' =, falls vorhanden, weg
                        lPlst.mPBez = getValue(lStr)
                    End If

                    lStr = lStreamReader.ReadLine()
                    lIndex = lStr.IndexOf("=")
                    If lIndex > 0 Then
                        lPlst.mPGew = lStr.Substring(lIndex + 1).Trim
                    End If

                    lStr = lStreamReader.ReadLine()
                    lIndex = lStr.IndexOf("=")
                    If lIndex > 0 Then
                        lPlst.mP_X = lStr.Substring(lIndex + 1).Trim
                    End If

                    lStr = lStreamReader.ReadLine()
                    lIndex = lStr.IndexOf("=")
                    If lIndex > 0 Then
                        lPlst.mP_Y = lStr.Substring(lIndex + 1).Trim
                    End If

                    lStr = lStreamReader.ReadLine()
                    lIndex = lStr.IndexOf("=")
                    If lIndex > 0 Then
                        lPlst.mP_Z = lStr.Substring(lIndex + 1).Trim
                    End If

                    lStr = lStreamReader.ReadLine()
                    lIndex = lStr.IndexOf("=")
                    If lIndex > 0 Then
                        lPlst.mPIX = lStr.Substring(lIndex + 1).Trim
                    End If

                    lStr = lStreamReader.ReadLine()
                    lIndex = lStr.IndexOf("=")
                    If lIndex > 0 Then
                        lPlst.mPIY = lStr.Substring(lIndex + 1).Trim

                    End If

                    lStr = lStreamReader.ReadLine()
                    lIndex = lStr.IndexOf("=")
                    If lIndex > 0 Then
                        lPlst.mPIZ = lStr.Substring(lIndex + 1).Trim

                    End If

                    mPayloadDatas.Add(lPlst)
                Else
                    ' Lowering i makes Next return to the same index, so lines between records are
                    ' skipped until the comment line for that index appears. For example, an
                    ' unrelated line while looking for record 2 turns i from 2 to 1, and Next
                    ' brings it back to 2 for the following line.
                    i = i - 1
                End If

            Next

            lStreamReader.Close()
            lFileStream.Close()
        Catch ex As Exception

        Finally
            If lFileStream IsNot Nothing Then lFileStream.Close()
        End Try
    End Sub
End Class
