' Parses base frames and FRZG_NULL frames from an archive's $config.dat into lists of
' string-valued records. The constructor builds the file path and calls loadData, which reads the
' whole file into memory and then makes four passes over the lines. The MAX_BASE pass comes first
' because it creates the numbered BaseData records that the BASE_NAME/BASE_TYPE and BASE_DATA
' passes index into. Each FRAME line mentioning FRZG_NULL then becomes a new FzgNullData.
' Afterwards, skipEmptyBase filters out bases still in their default state.
Imports System.Text.RegularExpressions

Public Class MadaBasePropertyClass

    ''' <summary>
    ''' Value parsed from the MAX_BASE line, which also fixes how many BaseData records exist.
    ''' </summary>
    Public mBaseCount As Integer
    ''' <summary>
    ''' Position i holds base number i+1, and skipEmptyBase relies on that order.
    ''' </summary>
    Public mBaseDatas As New List(Of BaseData)
    Public mFzgNullDatas As New List(Of FzgNullData)

    Dim mBaseFileName As String

    ''' <summary>
    ''' BASE - Eigenschaften
    ''' </summary>
    Public Class BaseData
        ''' <summary>
        ''' Every value is kept as the exact text from the file. Fields start as Nothing and are
        ''' built by appending characters, so a repeated line for the same base concatenates onto
        ''' the existing text.
        ''' </summary>
        Public mBaseName As String
        Public mBaseDataX As String
        Public mBaseDataY As String
        Public mBaseDataZ As String
        Public mBaseDataA As String
        Public mBaseDataB As String
        Public mBaseDataC As String

        ''' <summary>
        ''' Set to the 1-based number when the record is created, before any line for that base is
        ''' read.
        ''' </summary>
        Public mBaseNo As Integer

        Public mBaseType As String

    End Class
    ''' <summary>
    ''' One record per matching FRAME line. Its mBaseType is always "#BASE", set by loadData.
    ''' </summary>
    Public Class FzgNullData

        Public mFrzgNullName As String
        Public mFrzgNullX As String
        Public mFrzgNullY As String
        Public mFrzgNullZ As String
        Public mFrzgNullA As String
        Public mFrzgNullB As String
        Public mFrzgNullC As String

        Public mBaseType As String

    End Class

    Public mBaseData As BaseData
    Public mFzgNullData As FzgNullData

    ''' <summary>
    ''' Errors do not throw from here, because loadData catches them and shows a message box
    ''' instead.
    ''' </summary>
    Public Sub New(ByVal unzippedFolder As String)

        mBaseFileName = unzippedFolder & "\KRC\R1\System\$config.dat"
        loadData()

    End Sub

    ''' <summary>
    ''' A base counts as used if anything differs from its default. For i=2, a record with name
    ''' "B3", type "#NONE" and all six values "0.0" returns False. The comparison is textual, so "0"
    ''' or a value never set (Nothing compares as "") counts as used.
    ''' </summary>
    Private Function isUsedBase(ByVal i As Integer, ByVal aBaseData As BaseData) As Boolean

        If Trim(aBaseData.mBaseName) <> "B" & (i + 1) Then Return True
        If Trim(aBaseData.mBaseType) <> "#NONE" Then Return True

        If aBaseData.mBaseDataX <> "0.0" Then Return True
        If aBaseData.mBaseDataY <> "0.0" Then Return True
        If aBaseData.mBaseDataZ <> "0.0" Then Return True
        If aBaseData.mBaseDataA <> "0.0" Then Return True
        If aBaseData.mBaseDataB <> "0.0" Then Return True
        If aBaseData.mBaseDataC <> "0.0" Then Return True

        Return False

    End Function

    ''' <summary>
    ''' i follows list position, so base i+1 is compared against the default name "B" &amp; (i+1).
    ''' Returns a new list and leaves mBaseDatas unchanged.
    ''' </summary>
    Public Function skipEmptyBase() As List(Of BaseData)

        Dim usedBaseData As New List(Of BaseData)
        Dim i As Integer = 0

        For Each baseTmp As BaseData In mBaseDatas
            If isUsedBase(i, baseTmp) Then usedBaseData.Add(baseTmp)
            i += 1
        Next
        Return usedBaseData

    End Function
    Private Function loadData() As Boolean

        ' A number is any run of these characters, so letters such as X or Y, commas and brackets
        ' between values act as separators.
        Dim msekvNumerisch As String = "-.0123456789"

        mBaseDatas.Clear()
        mFzgNullDatas.Clear()

        ' Lines are read once so that the four later passes can reuse them.
        Dim StringArray As New List(Of String)
        Try
            Dim fs As New System.IO.FileStream(mBaseFileName, System.IO.FileMode.Open, System.IO.FileAccess.Read)
            Dim rd As New System.IO.StreamReader(fs)
            Do While rd.Peek <> -1
                StringArray.Add(rd.ReadLine)
            Loop
            rd.Close()
            fs.Close()

            Dim pos As Integer = 1
            Const BASE_NAME As String = "BASE_NAME"
            Const BASE_DATA As String = "BASE_DATA"
            Const BASE_TYPE As String = "BASE_TYPE"

            Dim regexFzgNull As New Regex("FRAME .*FRZG_NULL")
            For Each zeile As String In StringArray
                If zeile.StartsWith("INT MAX_BASE") Then
                    ' A line with no "=", or "=" at index 0, is skipped, and the search continues
                    ' with later MAX_BASE lines.
                    pos = zeile.IndexOf("=")
                    If pos > 0 Then
                        For pos = pos To zeile.Length - 1
                            If msekvNumerisch.Contains(zeile(pos)) Then Exit For
                        Next
                        Dim strTmp As String = ""
                        For pos = pos To zeile.Length - 1
                            If Not msekvNumerisch.Contains(zeile(pos)) Then Exit For
                            strTmp &= zeile(pos)
                        Next
                        ' Integer.Parse rejects an empty run or one with a decimal point, which
                        ' sends control to the catch with the lists empty.
                        mBaseCount = Integer.Parse(strTmp)
                        For pos = 0 To mBaseCount - 1
                            Dim bdTmp As New BaseData
                            bdTmp.mBaseNo = pos + 1
                            mBaseDatas.Add(bdTmp)
                        Next
                        Exit For
                    End If
                End If
            Next

            For Each zeile As String In StringArray

                ' The base number is the first numeric run on the line: "BASE_NAME[3]=..." gives
                ' "3", which selects list index 2. A number above MAX_BASE, or a missing MAX_BASE,
                ' raises an exception that ends the load through the catch.
                If zeile.StartsWith(BASE_NAME) Then
                    Dim baseNoTmp As String = ""
                    For pos = 0 To zeile.Length - 1
                        If msekvNumerisch.Contains(zeile(pos)) Then Exit For
                    Next
                    For pos = pos To zeile.Length - 1
                        If Not msekvNumerisch.Contains(zeile(pos)) Then Exit For
                        baseNoTmp &= zeile(pos)
                    Next
                    Dim baseDataTmp = mBaseDatas(CInt(CDbl(baseNoTmp) - 1))
                    pos = zeile.IndexOf("=")
                    If pos > 0 Then
                        ' Skips to the first quote after "=", and the next loop copies up to the
                        ' closing quote: ="TABLE" gives TABLE.
                        For pos = pos To zeile.Length - 1
                            If zeile(pos) = """" Then Exit For
                        Next
                        For pos = pos + 1 To zeile.Length - 1
                            If zeile(pos) = """" Then Exit For
                            baseDataTmp.mBaseName &= zeile(pos)
                        Next
                    End If
                End If

                If zeile.StartsWith(BASE_TYPE) Then
                    Dim baseNoTmp As String = ""
                    For pos = 0 To zeile.Length - 1
                        If msekvNumerisch.Contains(zeile(pos)) Then Exit For
                    Next
                    For pos = pos To zeile.Length - 1
                        If Not msekvNumerisch.Contains(zeile(pos)) Then Exit For
                        baseNoTmp &= zeile(pos)
                    Next
                    Dim baseDataTmp = mBaseDatas(CInt(CDbl(baseNoTmp) - 1))
                    pos = zeile.IndexOf("=")
                    If pos > 0 Then
                        ' Copies the rest of the line verbatim, including any trailing spaces;
                        ' isUsedBase trims before comparing with "#NONE".
                        For pos = pos + 1 To zeile.Length - 1
                            baseDataTmp.mBaseType &= zeile(pos)
                        Next
                    End If
                End If
            Next


            For Each zeile As String In StringArray
                If zeile.StartsWith(BASE_DATA) Then
                    Dim baseNoTmp As String = ""
                    For pos = 0 To zeile.Length - 1
                        If msekvNumerisch.Contains(zeile(pos)) Then Exit For
                    Next
                    For pos = pos To zeile.Length - 1
                        If Not msekvNumerisch.Contains(zeile(pos)) Then Exit For
                        baseNoTmp &= zeile(pos)
                    Next
                    Dim baseDataTmp = mBaseDatas(CInt(CDbl(baseNoTmp) - 1))
                    ' Steps past the character that ended the index run, then pairs of loops take
                    ' six runs in the order X, Y, Z, A, B, C. For "BASE_DATA[1]={X 100.5,Y
                    ' -20.0,...}" this gives X "100.5" and Y "-20.0". If a line has fewer runs,
                    ' the remaining fields stay Nothing.
                    pos = pos + 1
                    For pos = pos To zeile.Length - 1
                        If msekvNumerisch.Contains(zeile(pos)) Then Exit For
                    Next
                    For pos = pos To zeile.Length - 1
                        If Not msekvNumerisch.Contains(zeile(pos)) Then Exit For
                        baseDataTmp.mBaseDataX &= zeile(pos)
                    Next
                    For pos = pos To zeile.Length - 1
                        If msekvNumerisch.Contains(zeile(pos)) Then Exit For
                    Next
                    For pos = pos To zeile.Length - 1
                        If Not msekvNumerisch.Contains(zeile(pos)) Then Exit For
                        baseDataTmp.mBaseDataY &= zeile(pos)
                    Next
                    For pos = pos To zeile.Length - 1
                        If msekvNumerisch.Contains(zeile(pos)) Then Exit For
                    Next
                    For pos = pos To zeile.Length - 1
                        If Not msekvNumerisch.Contains(zeile(pos)) Then Exit For
                        baseDataTmp.mBaseDataZ &= zeile(pos)
                    Next
                    For pos = pos To zeile.Length - 1
                        If msekvNumerisch.Contains(zeile(pos)) Then Exit For
                    Next
                    For pos = pos To zeile.Length - 1
                        If Not msekvNumerisch.Contains(zeile(pos)) Then Exit For
                        baseDataTmp.mBaseDataA &= zeile(pos)
                    Next
                    For pos = pos To zeile.Length - 1
                        If msekvNumerisch.Contains(zeile(pos)) Then Exit For
                    Next
                    For pos = pos To zeile.Length - 1
                        If Not msekvNumerisch.Contains(zeile(pos)) Then Exit For
                        baseDataTmp.mBaseDataB &= zeile(pos)
                    Next
                    For pos = pos To zeile.Length - 1
                        If msekvNumerisch.Contains(zeile(pos)) Then Exit For
                    Next
                    For pos = pos To zeile.Length - 1
                        If Not msekvNumerisch.Contains(zeile(pos)) Then Exit For
                        baseDataTmp.mBaseDataC &= zeile(pos)
                    Next
                End If

            Next

            'Eigenschaften von FrzgNull
            Dim oneFzgNullData As FzgNullData

            For Each zeile As String In StringArray
                If regexFzgNull.IsMatch(zeile) Then
                    oneFzgNullData = New FzgNullData
                    ' Index 5 skips the five letters of "FRAME". The name is then taken after the
                    ' spaces, up to the next space or "=".
                    For pos = 5 To zeile.Length - 1
                        If Not zeile(pos) = " " Then Exit For
                    Next
                    For pos = pos To zeile.Length - 1
                        If " =".Contains(zeile(pos)) Then Exit For
                        oneFzgNullData.mFrzgNullName &= zeile(pos)
                    Next
                    oneFzgNullData.mBaseType = "#BASE"
                    ' The record is added before its values are parsed, so it stays in the list
                    ' even if the parsing below fails.
                    mFzgNullDatas.Add(oneFzgNullData)
                    ' Without a "{", IndexOf returns -1 and indexing the line throws into the
                    ' catch, which leaves this record with no coordinates.
                    pos = zeile.IndexOf("{")
                    For pos = pos To zeile.Length - 1
                        If msekvNumerisch.Contains(zeile(pos)) Then Exit For
                    Next
                    For pos = pos To zeile.Length - 1
                        If Not msekvNumerisch.Contains(zeile(pos)) Then Exit For
                        oneFzgNullData.mFrzgNullX &= zeile(pos)
                    Next
                    For pos = pos To zeile.Length - 1
                        If msekvNumerisch.Contains(zeile(pos)) Then Exit For
                    Next
                    For pos = pos To zeile.Length - 1
                        If Not msekvNumerisch.Contains(zeile(pos)) Then Exit For
                        oneFzgNullData.mFrzgNullY &= zeile(pos)
                    Next
                    For pos = pos To zeile.Length - 1
                        If msekvNumerisch.Contains(zeile(pos)) Then Exit For
                    Next
                    For pos = pos To zeile.Length - 1
                        If Not msekvNumerisch.Contains(zeile(pos)) Then Exit For
                        oneFzgNullData.mFrzgNullZ &= zeile(pos)
                    Next
                    For pos = pos To zeile.Length - 1
                        If msekvNumerisch.Contains(zeile(pos)) Then Exit For
                    Next
                    For pos = pos To zeile.Length - 1
                        If Not msekvNumerisch.Contains(zeile(pos)) Then Exit For
                        oneFzgNullData.mFrzgNullA &= zeile(pos)
                    Next
                    For pos = pos To zeile.Length - 1
                        If msekvNumerisch.Contains(zeile(pos)) Then Exit For
                    Next
                    For pos = pos To zeile.Length - 1
                        If Not msekvNumerisch.Contains(zeile(pos)) Then Exit For
                        oneFzgNullData.mFrzgNullB &= zeile(pos)
                    Next
                    For pos = pos To zeile.Length - 1
                        If msekvNumerisch.Contains(zeile(pos)) Then Exit For
                    Next
                    For pos = pos To zeile.Length - 1
                        If Not msekvNumerisch.Contains(zeile(pos)) Then Exit For
                        oneFzgNullData.mFrzgNullC &= zeile(pos)
                    Next
                End If
            Next
        Catch ex As Exception
            ' Shows the message and returns False. Records filled before the error remain in both
            ' lists.
            MsgBox(ex.Message)
            Return False
        End Try

        Return True
    End Function
End Class
