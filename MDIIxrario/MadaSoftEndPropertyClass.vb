' Reads axis limit and torque-monitoring values from two text data files inside an unpacked folder
' and exposes them as editable string properties. The constructor builds both file paths and calls
' loadData at once, so the properties hold parsed values as soon as the object exists. loadData
' scans the torque file into mTorqDatas, a list of two-element pairs, and then the limit file into
' the 12-by-2 array mSoftEndData. Each property getter and setter reads or writes one cell of
' those shared stores. Values stay as the raw text of leading numeric characters and are never
' converted to numbers.
Imports System.ComponentModel

Public Class MadaSoftEndPropertyClass
    ''' <summary>
    ''' Full paths of the two source files, set in the constructor before loadData uses them.
    ''' </summary>
    Dim mTorqFileName As String
    Dim mSoftEndFileName As String
    ''' <summary>
    ''' Row index is the axis number minus one (rows 0 to 11). Column 0 holds the negative limit and
    ''' column 1 the positive limit. Cells whose line is never found stay Nothing.
    ''' </summary>
    Public mSoftEndData(11, 1) As String
    ''' <summary>
    ''' Each entry is a two-element String array. Index 0 comes from a $TORQMON_DEF line and index 1
    ''' from the matching $TORQMON_COM_DEF line. List position is the file index minus one.
    ''' </summary>
    Public mTorqDatas As New ArrayList
    ''' <summary>
    ''' The Boolean from loadData is discarded, so a read failure shows only as the message box and
    ''' as unset properties.
    ''' </summary>
    Public Sub New(ByVal unzippedFolder As String)
        mTorqFileName = unzippedFolder & "\KRC\Steu\MADA\$custom.dat"
        mSoftEndFileName = unzippedFolder & "\KRC\R1\MADA\$machine.dat"
        Call loadData()
    End Sub

    ''' <summary>
    ''' Parses the two files in order and returns True only if both were read without an exception.
    ''' If the torque file fails, the limit file is not attempted. Pairs or cells filled before the
    ''' failure keep their values.
    ''' </summary>
    Private Function loadData() As Boolean
        ' A value is the run of these characters directly after the '=' sign, and the first other
        ' character ends it. For '1.5E3' only '1.5' is kept, and a space right after '=' leaves
        ' the value unset.
        Dim vZahlCharacters As String = "-.0123456789"
        Try
            ' The file is opened for reading only. A missing or locked file throws and lands in
            ' the Catch below.
            Dim tmpFST As New IO.FileStream(mTorqFileName, IO.FileMode.Open, IO.FileAccess.Read)
            Dim mReader As New IO.StreamReader(tmpFST)


            ' tmpCounter is the next $TORQMON_DEF index expected and tmpCounterCom the next
            ' $TORQMON_COM_DEF index. Both start at 1 and advance only on a match, so indices must
            ' appear in ascending order without gaps. Once one is missing, no later entry of that
            ' kind is recognised.
            Dim tmpCounter As Integer = 1
            Dim tmpCounterCom As Integer = 1
            Dim tmpString As String = "$TORQMON_DEF[{0}]="
            Dim tmpStringCom As String = "$TORQMON_COM_DEF[{0}]="
            While mReader.Peek <> -1
                Dim tmpLine As String = mReader.ReadLine
                ' Only the exact next index is tried; with tmpCounter = 3 the prefix is
                ' '$TORQMON_DEF[3]='.
                Dim tmpBeginn As String = String.Format(tmpString, tmpCounter)
                If tmpLine.StartsWith(tmpBeginn) Then
                    Dim tmpTorQ(1) As String
                    Dim tmpZahl As String = ""
                    ' For '$TORQMON_DEF[1]=200 ;x' the prefix has 16 characters, so the scan
                    ' starts at index 16. It collects '2', '0' and '0', stops at the space, and
                    ' leaves tmpTorQ(0) = '200'.
                    For i As Integer = tmpBeginn.Length To tmpLine.Length - 1 Step 1

                        If Not vZahlCharacters.Contains(tmpLine(i)) Then Exit For
                        tmpZahl += tmpLine(i)
                        tmpTorQ(0) = tmpZahl
                    Next
                    ' A pair is added even if no numeric characters followed, which keeps list
                    ' positions aligned with file indices.
                    mTorqDatas.Add(tmpTorQ)
                    tmpCounter += 1
                ElseIf (tmpCounterCom < tmpCounter) Then
                    tmpBeginn = String.Format(tmpStringCom, tmpCounterCom)
                    If tmpLine.StartsWith(tmpBeginn) Then
                        Dim tmpZahl As String = ""
                        For i As Integer = tmpBeginn.Length To tmpLine.Length - 1 Step 1

                            If Not vZahlCharacters.Contains(tmpLine(i)) Then Exit For
                            tmpZahl += tmpLine(i)
                            ' The ArrayList element is typed Object, so this indexing is resolved
                            ' at run time. It is assigned on each collected character, so the cell
                            ' ends with the whole run.
                            mTorqDatas(tmpCounterCom - 1)(1) = tmpZahl
                        Next

                        ' Advances even when the value was empty, keeping the next expected index
                        ' in step with the file.
                        tmpCounterCom += 1
                    End If
                End If
            End While
            ' Closing the reader closes tmpFST as well.
            mReader.Close()
            tmpFST.Close()
        Catch ex As Exception
            ' Any exception, including a missing folder or file, is shown to the user and ends
            ' loading.
            MsgBox(ex.Message)
            Return False
        End Try

        ' Reads the limit file with the same prefix-and-scan method: $SOFTN_END values go into
        ' column 0 and $SOFTP_END values into column 1 of mSoftEndData.
        Try
            Dim tmpFST As New IO.FileStream(mSoftEndFileName, IO.FileMode.Open, IO.FileAccess.Read)
            Dim mReader As New IO.StreamReader(tmpFST)


            Dim tmpCounter As Integer = 1
            Dim tmpCounterCom As Integer = 1
            Dim tmpString As String = "$SOFTN_END[{0}]="
            Dim tmpStringCom As String = "$SOFTP_END[{0}]="
            ' Reading stops at end of file or once all 12 positive limits are matched. Negative
            ' limits listed after the twelfth positive one are therefore not read.
            While (mReader.Peek <> -1 And tmpCounterCom <= 12)
                Dim tmpLine As String = mReader.ReadLine
                ' A line that is not the next expected $SOFTN_END is checked for the next
                ' expected $SOFTP_END.
                If tmpCounter < 13 AndAlso tmpLine.StartsWith(String.Format(tmpString, tmpCounter)) Then
                    Dim tmpBeginn As String = String.Format(tmpString, tmpCounter)
                    If tmpLine.StartsWith(tmpBeginn) Then
                        Dim tmpZahl As String = ""

                        For i As Integer = tmpBeginn.Length To tmpLine.Length - 1 Step 1
                            If Not vZahlCharacters.Contains(tmpLine(i)) Then Exit For
                            tmpZahl += tmpLine(i)
                            ' For '$SOFTN_END[2]=-170.0' the prefix has 14 characters, so the scan
                            ' starts at index 14 and stores '-170.0' in row 1, column 0.
                            mSoftEndData(tmpCounter - 1, 0) = tmpZahl
                        Next

                        ' Once this passes 12 the $SOFTN_END test is skipped, and every later line
                        ' goes to the positive branch.
                        tmpCounter += 1
                    End If
                ElseIf (tmpCounterCom < 13) Then
                    Dim tmpBeginn As String = String.Format(tmpStringCom, tmpCounterCom)
                    If tmpLine.StartsWith(tmpBeginn) Then
                        Dim tmpZahl As String = ""
                        For i As Integer = tmpBeginn.Length To tmpLine.Length - 1 Step 1

                            If Not vZahlCharacters.Contains(tmpLine(i)) Then Exit For
                            tmpZahl += tmpLine(i)
                            mSoftEndData(tmpCounterCom - 1, 1) = tmpZahl
                        Next

                        tmpCounterCom += 1
                    End If

                End If
            End While
            mReader.Close()
            tmpFST.Close()
        Catch ex As Exception
            MsgBox(ex.Message)
            Return False
        End Try
        ' Reached only when both files were read without an exception.
        Return True
    End Function
    ''' <summary>
    ''' The twelve SOFTN_END properties map axis n to mSoftEndData(n - 1, 0). The Description and
    ''' CategoryAttribute strings label and group them in a property grid. Setters change only the
    ''' in-memory array, since nothing in this class writes back to a file.
    ''' </summary>
    <Description("Achse 1"), _
    CategoryAttribute("Software Endschalter Negativ"), _
    ReadOnlyAttribute(False)> _
    Public Property SOFTN_END01() As String
        Get
            Return mSoftEndData(0, 0)
        End Get
        Set(ByVal value As String)
            mSoftEndData(0, 0) = value
        End Set
    End Property
    <Description("Achse 2"), _
    CategoryAttribute("Software Endschalter Negativ"), _
    ReadOnlyAttribute(False)> _
    Public Property SOFTN_END02() As String
        Get
            Return mSoftEndData(1, 0)
        End Get
        Set(ByVal value As String)
            mSoftEndData(1, 0) = value
        End Set
    End Property
    <Description("Achse 3"), _
    CategoryAttribute("Software Endschalter Negativ"), _
    ReadOnlyAttribute(False)> _
    Public Property SOFTN_END03() As String
        Get
            Return mSoftEndData(2, 0)
        End Get
        Set(ByVal value As String)
            mSoftEndData(2, 0) = value
        End Set
    End Property
    <Description("Achse 4"), _
    CategoryAttribute("Software Endschalter Negativ"), _
    ReadOnlyAttribute(False)> _
    Public Property SOFTN_END04() As String
        Get
            Return mSoftEndData(3, 0)
        End Get
        Set(ByVal value As String)
            mSoftEndData(3, 0) = value
        End Set
    End Property
    <Description("Achse 5"), _
    CategoryAttribute("Software Endschalter Negativ"), _
    ReadOnlyAttribute(False)> _
    Public Property SOFTN_END05() As String
        Get
            Return mSoftEndData(4, 0)
        End Get
        Set(ByVal value As String)
            mSoftEndData(4, 0) = value
        End Set
    End Property
    <Description("Achse 6"), _
    CategoryAttribute("Software Endschalter Negativ"), _
    ReadOnlyAttribute(False)> _
    Public Property SOFTN_END06() As String
        Get
            Return mSoftEndData(5, 0)
        End Get
        Set(ByVal value As String)
            mSoftEndData(5, 0) = value
        End Set
    End Property
    <Description("Achse 7"), _
    CategoryAttribute("Software Endschalter Negativ"), _
    ReadOnlyAttribute(False)> _
    Public Property SOFTN_END07() As String
        Get
            Return mSoftEndData(6, 0)
        End Get
        Set(ByVal value As String)
            mSoftEndData(6, 0) = value
        End Set
    End Property
    <Description("Achse 8"), _
    CategoryAttribute("Software Endschalter Negativ"), _
    ReadOnlyAttribute(False)> _
    Public Property SOFTN_END08() As String
        Get
            Return mSoftEndData(7, 0)
        End Get
        Set(ByVal value As String)
            mSoftEndData(7, 0) = value
        End Set
    End Property
    <Description("Achse 9"), _
    CategoryAttribute("Software Endschalter Negativ"), _
    ReadOnlyAttribute(False)> _
    Public Property SOFTN_END09() As String
        Get
            Return mSoftEndData(8, 0)
        End Get
        Set(ByVal value As String)
            mSoftEndData(8, 0) = value
        End Set
    End Property
    <Description("Achse 10"), _
    CategoryAttribute("Software Endschalter Negativ"), _
    ReadOnlyAttribute(False)> _
    Public Property SOFTN_END10() As String
        Get
            Return mSoftEndData(9, 0)
        End Get
        Set(ByVal value As String)
            mSoftEndData(9, 0) = value
        End Set
    End Property
    <Description("Achse 11"), _
    CategoryAttribute("Software Endschalter Negativ"), _
    ReadOnlyAttribute(False)> _
    Public Property SOFTN_END11() As String
        Get
            Return mSoftEndData(10, 0)
        End Get
        Set(ByVal value As String)
            mSoftEndData(10, 0) = value
        End Set
    End Property
    <Description("Achse 12"), _
    CategoryAttribute("Software Endschalter Negativ"), _
    ReadOnlyAttribute(False)> _
    Public Property SOFTN_END12() As String
        Get
            Return mSoftEndData(11, 0)
        End Get
        Set(ByVal value As String)
            mSoftEndData(11, 0) = value
        End Set
    End Property
    ''' <summary>
    ''' SOFTP_END properties use the same rows as SOFTN_END but column 1, so SOFTN_ENDn and
    ''' SOFTP_ENDn share row n - 1.
    ''' </summary>
    <Description("Achse 1"), _
    CategoryAttribute("Software Endschalter Positiv"), _
    ReadOnlyAttribute(False)> _
    Public Property SOFTP_END01() As String
        Get
            Return mSoftEndData(0, 1)
        End Get
        Set(ByVal value As String)
            mSoftEndData(0, 1) = value
        End Set
    End Property
    <Description("Achse 2"), _
    CategoryAttribute("Software Endschalter Positiv"), _
    ReadOnlyAttribute(False)> _
    Public Property SOFTP_END02() As String
        Get
            Return mSoftEndData(1, 1)
        End Get
        Set(ByVal value As String)
            mSoftEndData(1, 1) = value
        End Set
    End Property
    <Description("Achse 3"), _
    CategoryAttribute("Software Endschalter Positiv"), _
    ReadOnlyAttribute(False)> _
    Public Property SOFTP_END03() As String
        Get
            Return mSoftEndData(2, 1)
        End Get
        Set(ByVal value As String)
            mSoftEndData(2, 1) = value
        End Set
    End Property
    <Description("Achse 4"), _
    CategoryAttribute("Software Endschalter Positiv"), _
    ReadOnlyAttribute(False)> _
    Public Property SOFTP_END04() As String
        Get
            Return mSoftEndData(3, 1)
        End Get
        Set(ByVal value As String)
            mSoftEndData(3, 1) = value
        End Set
    End Property
    <Description("Achse 5"), _
    CategoryAttribute("Software Endschalter Positiv"), _
    ReadOnlyAttribute(False)> _
    Public Property SOFTP_END05() As String
        Get
            Return mSoftEndData(4, 1)
        End Get
        Set(ByVal value As String)
            mSoftEndData(4, 1) = value
        End Set
    End Property
    <Description("Achse 6"), _
    CategoryAttribute("Software Endschalter Positiv"), _
    ReadOnlyAttribute(False)> _
    Public Property SOFTP_END06() As String
        Get
            Return mSoftEndData(5, 1)
        End Get
        Set(ByVal value As String)
            mSoftEndData(5, 1) = value
        End Set
    End Property
    <Description("Achse 7"), _
    CategoryAttribute("Software Endschalter Positiv"), _
    ReadOnlyAttribute(False)> _
    Public Property SOFTP_END07() As String
        Get
            Return mSoftEndData(6, 1)
        End Get
        Set(ByVal value As String)
            mSoftEndData(6, 1) = value
        End Set
    End Property
    <Description("Achse 8"), _
    CategoryAttribute("Software Endschalter Positiv"), _
    ReadOnlyAttribute(False)> _
    Public Property SOFTP_END08() As String
        Get
            Return mSoftEndData(7, 1)
        End Get
        Set(ByVal value As String)
            mSoftEndData(7, 1) = value
        End Set
    End Property
    <Description("Achse 9"), _
    CategoryAttribute("Software Endschalter Positiv"), _
    ReadOnlyAttribute(False)> _
    Public Property SOFTP_END09() As String
        Get
            Return mSoftEndData(8, 1)
        End Get
        Set(ByVal value As String)
            mSoftEndData(8, 1) = value
        End Set
    End Property
    <Description("Achse 10"), _
    CategoryAttribute("Software Endschalter Positiv"), _
    ReadOnlyAttribute(False)> _
    Public Property SOFTP_END10() As String
        Get
            Return mSoftEndData(9, 1)
        End Get
        Set(ByVal value As String)
            mSoftEndData(9, 1) = value
        End Set
    End Property
    <Description("Achse 11"), _
    CategoryAttribute("Software Endschalter Positiv"), _
    ReadOnlyAttribute(False)> _
    Public Property SOFTP_END11() As String
        Get
            Return mSoftEndData(10, 1)
        End Get
        Set(ByVal value As String)
            mSoftEndData(10, 1) = value
        End Set
    End Property
    <Description("Achse 12"), _
    CategoryAttribute("Software Endschalter Positiv"), _
    ReadOnlyAttribute(False)> _
    Public Property SOFTP_END12() As String
        Get
            Return mSoftEndData(11, 1)
        End Get
        Set(ByVal value As String)
            mSoftEndData(11, 1) = value
        End Set
    End Property

    ''' <summary>
    ''' Program-mode torque properties read index 0 of the pair at list position n - 1. They need at
    ''' least n entries in mTorqDatas; otherwise the ArrayList indexer throws
    ''' ArgumentOutOfRangeException.
    ''' </summary>
    <Description("Defaultwerte für den Momentenüberwachungsschlauch im Programmbetrieb Achse 1"), _
    CategoryAttribute("Drehmomente Programmbetrieb"), _
    ReadOnlyAttribute(False)> _
    Public Property TORQMON_DEF1() As String
        Get
            Return mTorqDatas(0)(0)
        End Get
        Set(ByVal value As String)
            mTorqDatas(0)(0) = value
        End Set
    End Property
    <Description("Defaultwerte für den Momentenüberwachungsschlauch im Programmbetrieb Achse 2"), _
    CategoryAttribute("Drehmomente Programmbetrieb"), _
    ReadOnlyAttribute(False)> _
    Public Property TORQMON_DEF2() As String
        Get
            Return mTorqDatas(1)(0)
        End Get
        Set(ByVal value As String)
            mTorqDatas(1)(0) = value
        End Set
    End Property
    <Description("Defaultwerte für den Momentenüberwachungsschlauch im Programmbetrieb Achse 3"), _
    CategoryAttribute("Drehmomente Programmbetrieb"), _
    ReadOnlyAttribute(False)> _
    Public Property TORQMON_DEF3() As String
        Get
            Return mTorqDatas(2)(0)
        End Get
        Set(ByVal value As String)
            mTorqDatas(2)(0) = value
        End Set
    End Property
    <Description("Defaultwerte für den Momentenüberwachungsschlauch im Programmbetrieb Achse 4"), _
    CategoryAttribute("Drehmomente Programmbetrieb"), _
    ReadOnlyAttribute(False)> _
    Public Property TORQMON_DEF4() As String
        Get
            Return mTorqDatas(3)(0)
        End Get
        Set(ByVal value As String)
            mTorqDatas(3)(0) = value
        End Set
    End Property
    <Description("Defaultwerte für den Momentenüberwachungsschlauch im Programmbetrieb Achse 5"), _
    CategoryAttribute("Drehmomente Programmbetrieb"), _
    ReadOnlyAttribute(False)> _
    Public Property TORQMON_DEF5() As String
        Get
            Return mTorqDatas(4)(0)
        End Get
        Set(ByVal value As String)
            mTorqDatas(4)(0) = value
        End Set
    End Property
    <Description("Defaultwerte für den Momentenüberwachungsschlauch im Programmbetrieb Achse 6"), _
    CategoryAttribute("Drehmomente Programmbetrieb"), _
    ReadOnlyAttribute(False)> _
    Public Property TORQMON_DEF6() As String
        Get
            Return mTorqDatas(5)(0)
        End Get
        Set(ByVal value As String)
            mTorqDatas(5)(0) = value
        End Set
    End Property

    ''' <summary>
    ''' Command-mode torque properties read index 1 of the same pairs, so TORQMON_COM_DEFn and
    ''' TORQMON_DEFn share one list entry. Index 1 stays Nothing when no matching $TORQMON_COM_DEF
    ''' line was found.
    ''' </summary>
    <Description("Defaultwerte für den Momentenüberwachungsschlauch im Kommandobetrieb Achse 1"), _
    CategoryAttribute("Drehmomente Kommandobetrieb"), _
    ReadOnlyAttribute(False)> _
    Public Property TORQMON_COM_DEF1() As String
        Get
            Return mTorqDatas(0)(1)
        End Get
        Set(ByVal value As String)
            mTorqDatas(0)(1) = value
        End Set
    End Property
    <Description("Defaultwerte für den Momentenüberwachungsschlauch im Kommandobetrieb Achse 2"), _
    CategoryAttribute("Drehmomente Kommandobetrieb"), _
    ReadOnlyAttribute(False)> _
    Public Property TORQMON_COM_DEF2() As String
        Get
            Return mTorqDatas(1)(1)
        End Get
        Set(ByVal value As String)
            mTorqDatas(1)(1) = value
        End Set
    End Property
    <Description("Defaultwerte für den Momentenüberwachungsschlauch im Kommandobetrieb Achse 3"), _
    CategoryAttribute("Drehmomente Kommandobetrieb"), _
    ReadOnlyAttribute(False)> _
    Public Property TORQMON_COM_DEF3() As String
        Get
            Return mTorqDatas(2)(1)
        End Get
        Set(ByVal value As String)
            mTorqDatas(2)(1) = value
        End Set
    End Property
    <Description("Defaultwerte für den Momentenüberwachungsschlauch im Kommandobetrieb Achse 4"), _
    CategoryAttribute("Drehmomente Kommandobetrieb"), _
    ReadOnlyAttribute(False)> _
    Public Property TORQMON_COM_DEF4() As String
        Get
            Return mTorqDatas(3)(1)
        End Get
        Set(ByVal value As String)
            mTorqDatas(3)(1) = value
        End Set
    End Property
    <Description("Defaultwerte für den Momentenüberwachungsschlauch im Kommandobetrieb Achse 5"), _
    CategoryAttribute("Drehmomente Kommandobetrieb"), _
    ReadOnlyAttribute(False)> _
    Public Property TORQMON_COM_DEF5() As String
        Get
            Return mTorqDatas(4)(1)
        End Get
        Set(ByVal value As String)
            mTorqDatas(4)(1) = value
        End Set
    End Property
    ''' <summary>
    ''' Only six torque axes are exposed here, while loadData keeps any further pairs it finds in
    ''' mTorqDatas.
    ''' </summary>
    <Description("Defaultwerte für den Momentenüberwachungsschlauch im Kommandobetrieb Achse 6"), _
    CategoryAttribute("Drehmomente Kommandobetrieb"), _
    ReadOnlyAttribute(False)> _
    Public Property TORQMON_COM_DEF6() As String
        Get
            Return mTorqDatas(5)(1)
        End Get
        Set(ByVal value As String)
            mTorqDatas(5)(1) = value
        End Set
    End Property
End Class
