Public Class SchrittUnit

    Public mSrcUnit As SrcUnit
    Private mSchrittNo As String = "1"
    Private mSchrittComment As String = " "
    Public mKRCType As Globals.ArchivTypes
    Private mSpsUnit As SpsUnit

    Public Sub New(aRow As String, aMainForm As MainFormExt, aKRCType As Globals.ArchivTypes)
        ' mKRCType is set first because handleSchrittRow picks the row format from it.
        mKRCType = aKRCType
        ' The SpsUnit starts without a source unit; getSpsRows assigns one per child.
        mSpsUnit = New SpsUnit(Nothing, aMainForm, mKRCType)
        handleSchrittRow(aRow)

    End Sub
    Public Sub New(aSrcUnit As SrcUnit, aTextBox As SchrittTextBox, aKRCType As Globals.ArchivTypes)
        mKRCType = aKRCType
        mSrcUnit = aSrcUnit
        mSpsUnit = New SpsUnit(Nothing, aTextBox.mMainForm, mKRCType)

    End Sub

    ''' <summary>
    ''' Newer format, e.g. "SCHRITT 12 -- Greifer auf --" gives number "12" and comment "Greifer
    ''' auf". The comment cannot contain '-'.
    ''' </summary>
    Private Sub getParas8(aRow As String)

        Dim nos As String = "0123456789?"
        mSchrittNo = ""
        Dim i = aRow.IndexOf("SCHRITT")
        If i = -1 Then Throw New Exception("'SCHRITT' erwartet")

        i = i + 7

        'i Springen zum ersten Buchstaben der nicht einem Leerzeichen entspricht
        For i = i To aRow.Length - 1
            If Not aRow(i) = " " Then Exit For
        Next
        ' Lesen bis Zahlen enden der Schritt no
        For i = i To aRow.Length - 1
            If Not nos.Contains(aRow(i)) Then Exit For
            mSchrittNo = mSchrittNo & aRow(i)
        Next
        'i Springe zum nächsten Buchstaben der nicht einem Leerzeichen entspricht
        For i = i To aRow.Length - 1
            If Not aRow(i) = " " Then Exit For
        Next

        ' Lesen bis Kommentarbereich '-'
        Dim nomo As String = ""
        ' The two characters after the number must be exactly "--". Any other text grows nomo past
        ' two characters and ends in an exception.
        For i = i To aRow.Length - 1
            If nomo = "--" Then Exit For
            nomo = nomo & aRow(i)
        Next

        If Not nomo = "--" Then Throw New Exception("'--' erwartet")

        'i Springen zum ersten Buchstaben der nicht einem Leerzeichen entspricht
        For i = i To aRow.Length - 1
            If Not aRow(i) = " " Then Exit For
        Next
        ' Lesen Kommentar bis wieder  '-'
        mSchrittComment = ""
        For i = i To aRow.Length - 1
            If aRow(i) = "-" Then Exit For
            mSchrittComment = mSchrittComment & aRow(i)
        Next
        mSchrittComment = mSchrittComment.Trim

        'Kommentarbereich '-'
        nomo = ""
        ' Exactly two dashes must close the comment, so "---" fails.
        For i = i To aRow.Length - 1
            If Not aRow(i) = "-" Then Exit For
            nomo = nomo & aRow(i)
        Next
        If Not nomo = "--" Then Throw New Exception("'--' erwartet")


        ' Lesen bis Text ENDE erwartet alle anderen Zeichen fehler
        nomo = ""
        ' Every remaining character is collected, and anything but whitespace raises an exception.
        For i = i To aRow.Length - 1
            If Not aRow(i) = "" Then
                nomo = nomo & aRow(i)
            End If
        Next
        If Not nomo.Trim = "" Then Throw New Exception("Unerwartete Zeichen")

    End Sub
    Private Sub getParas(aRow As String)

        ' '?' counts as part of the number, so a placeholder step parses. An empty number is also
        ' accepted.
        Dim nos As String = "0123456789?"
        mSchrittNo = ""
        Dim i = aRow.IndexOf("SCHRITT")
        If i = -1 Then Throw New Exception("'SCHRITT' erwartet")

        i = i + 7

        'i Springen zum ersten Buchstaben der nicht einem Leerzeichen entspricht
        For i = i To aRow.Length - 1
            If Not aRow(i) = " " Then Exit For
        Next
        ' Lesen bis Zahlen enden der Schritt no
        For i = i To aRow.Length - 1
            If Not nos.Contains(aRow(i)) Then Exit For
            mSchrittNo = mSchrittNo & aRow(i)
        Next

        ' Lesen bis Text ENDE erwartet alle anderen Zeichen fehler
        Dim nomo As String = ""
        For i = i To aRow.Length - 1
            If Not aRow(i) = "" Then
                nomo = nomo & aRow(i)
            End If
        Next
        If Not nomo.Trim = "" Then Throw New Exception("Unerwartete Zeichen")

    End Sub
    Public Function getSchrittNo() As Integer
        Dim nos As String = "0123456789"
        ' The leading "0" makes a line without digits return 0 instead of throwing. "SCHRITT 12"
        ' gives "012" and then 12, and '?' is not read here. The digits are collected in a local, so
        ' mSchrittNo stays as it was. Values beyond Integer range throw.
        Dim schrittNo As String = "0"
        Dim i = mSrcUnit.mStartLine.IndexOf("SCHRITT")
        If i = -1 Then Throw New Exception("'SCHRITT' erwartet")

        i = i + 7

        'i Springen zum ersten Buchstaben der nicht einem Leerzeichen entspricht
        For i = i To mSrcUnit.mStartLine.Length - 1
            If Not mSrcUnit.mStartLine(i) = " " Then Exit For
        Next
        ' Lesen bis Zahlen enden der Schritt no
        For i = i To mSrcUnit.mStartLine.Length - 1
            If Not nos.Contains(mSrcUnit.mStartLine(i)) Then Exit For
            schrittNo = schrittNo & mSrcUnit.mStartLine(i)
        Next
        Return Integer.Parse(schrittNo)

    End Function
    Public Function getSpsRows() As List(Of String)
        Dim result As New List(Of String)
        For i = 0 To mSrcUnit.mSrcUnits.Count - 1
            ' One SpsUnit is reused, so after the loop it points at the last child.
            mSpsUnit.mSrcUnit = mSrcUnit.mSrcUnits(i)
            Dim text As String = mSpsUnit.getShortSpsRow.Trim
            If text = "" Then Continue For
            result.Add(text)
        Next

        Return result
    End Function
    Public Function getDefaultSchritt() As SrcUnit
        Dim result As SrcUnit
        ' Relies on the enum order: KR_C4 and later generations get the comment in the fold text
        ' and as parameter 3.
        If mKRCType >= Globals.ArchivTypes.KR_C4 Then
            result = New SrcUnit("   ;FOLD SCHRITT " & mSchrittNo & " -- " & mSchrittComment & " -- ;%{P}%MKUKATPVW,%CSTEP,%VST_NR,%P 1:SCHRITT, 2:" & mSchrittNo & ", 3: " & mSchrittComment)

        Else
            result = New SrcUnit("   ;FOLD SCHRITT" & mSchrittNo & " ;%{P}%MKUKATPVW,%CSTEP,%VST_NR,%P 1:SCHRITT, 2:" & mSchrittNo)

        End If

        result.mEndLine = "   ;ENDFOLD"
        ' Hidden inner fold holding the Case line for this step number.
        Dim subSrcUnit As New SrcUnit("      ;FOLD ;%{H}")

        subSrcUnit.mEndLine = "      ;ENDFOLD"
        subSrcUnit.mSrcUnits.Add(New SrcUnit("         Case " & mSchrittNo))

        result.mSrcUnits.Add(subSrcUnit)
        Return result
    End Function
    Private Function handleSchrittRow(aRow As String) As Boolean
        If mKRCType >= Globals.ArchivTypes.KR_C4 Then
            getParas8(aRow)
        Else
            getParas(aRow)
        End If

        ' The unit is rebuilt from the parsed values, so the layout of the input row is not kept.
        mSrcUnit = getDefaultSchritt()
    End Function
End Class
