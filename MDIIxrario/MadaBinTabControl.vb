Imports System.IO
Imports System.ComponentModel
Imports ICSharpCode.SharpZipLib.Zip
Imports ICSharpCode.SharpZipLib.Core
Imports System.Text.RegularExpressions
Public Class MadaBinPropertyClass

    Private _InFbit As String
    Private _InLen As String
    Private _InParity As String
    Private _OutFbit As String
    Private _OutLen As String
    Private _OutParity As String
    ''' <summary>
    ''' Zero-based index of the selected group; the BinNo property shows it one-based.
    ''' </summary>
    Private _BinNo As Integer

    ''' <summary>
    ''' Entry k holds the group numbered k+1 in the file, because both parsers subtract 1 from the
    ''' parsed group number.
    ''' </summary>
    Public mBinInDatas As New List(Of BinData)
    Public mBinOutDatas As New List(Of BinData)

    ''' <summary>
    ''' loadBinData sets these to the number of entries whose LEN is not "0"; loadBinData3 sets the
    ''' input count to the list size and leaves the output count at 0.
    ''' </summary>
    Public mBinInDatasUsed As Integer
    ' The number of only the used Datas
    Public mBinOutDatasUsed As Integer
    ' The number of only the used Datas

    Private ziffern As String = "0123456789"

    ''' <summary>
    ''' When the path has no "\KRC\" after its first character, neither parser runs and both lists
    ''' stay empty, so the tab offers no groups.
    ''' </summary>
    Public Sub New(ByVal acustomdat As String)
        ' gibt es schon neue $config Dateien, die machen diese hier überflüssig:
        Dim foundPosition As Integer = acustomdat.ToUpper.IndexOf("\KRC\")
        If foundPosition > 0 Then
            ' Keeps the path through the first "\KRC\" and appends the system path, e.g.
            ' "C:\a\KRC\Steu\MADA\$custom.dat" becomes "C:\a\KRC\R1\System\$config.dat".
            Dim neuePosition As String = acustomdat.Substring(0, foundPosition + 5) & "R1\System\$config.dat"
            ' The getArchivType result alone decides the source: below 65 the $config.dat file is
            ' parsed, otherwise the given $custom.dat path is.
            If Globals.getArchivType(neuePosition) < 65 Then
                ' es gibt die Ersatzdatei. benutze sie:
                loadBinData3(neuePosition)
            Else
                loadBinData(acustomdat)
            End If
        End If
        ' Passes "1" to the setter, which selects index 1, the second group, and fills the fields
        ' only if that group exists.
        BinNo = 1
    End Sub

    ''' <summary>
    ''' Returns the first run of decimal digits in the line, e.g. "DECL INT B_FBIT[32]   = 0" gives
    ''' 32 and "B_LEN[ 7]=4" gives 7. A line with no digit leaves digit empty, so Integer.Parse
    ''' throws FormatException, which the callers' Try blocks catch.
    ''' </summary>
    Private Function getIndex(ByVal aLine As String) As Integer
        Dim i As Integer = 0
        Dim digit As String = ""
        For i = 0 To aLine.Length - 1
            If ziffern.Contains(aLine(i)) Then
                Exit For
            End If
        Next
        ' Continues from the first digit found; if none was found, i equals the length and the
        ' body never runs.
        For i = i To aLine.Length - 1
            If Not ziffern.Contains(aLine(i)) Then
                Exit For
            End If
            digit += aLine(i)
        Next
        Return Integer.Parse(digit)
    End Function

    ''' <summary>
    ''' Parses the $config.dat form: the DECL INT B_FBIT[n] line sets the number of groups, and each
    ''' B_FBIT[k]=, B_LEN[k]= or B_PAR[k]= line fills one field of group k. Only mBinOutDatas is
    ''' filled here. Returns True whether or not an exception occurred.
    ''' </summary>
    Private Function loadBinData3(ByVal apath As String) As Boolean
        ' DECL INT B_FBIT[ 1]   = 0
        ' DECL INT B_FBIT[32]   = 0
        ' DECL INT B_LEN[ 7]    = 0
        ' DECL INT B_PAR[ 7]    = 0
        mBinInDatas.Clear()
        mBinOutDatas.Clear()

        mBinInDatasUsed = 0
        mBinOutDatasUsed = 0

        Try
            Using subFileStream As New FileStream(apath, FileMode.Open, FileAccess.Read), subStreamReader As New StreamReader(subFileStream)
            Dim  f As Integer = 0
            Dim i As Integer = 0
            Dim aLine As String

            ' The patterns need the index and '=' with no spaces, e.g. "B_LEN[3]=8", so the spaced
            ' DECL lines in the header comment do not match them.
            Dim reFbit As New Regex("B_FBIT\[\d+\]=")
            Dim reLEN As New Regex("B_LEN\[\d+\]=")
            Dim rePAR As New Regex("B_PAR\[\d+\]=")

            Dim bd As New BinData
            While subStreamReader.Peek <> -1
                aLine = subStreamReader.ReadLine
                ' Rebuilds the output list with one empty entry per declared group, and a later
                ' DECL line replaces it again. B_LEN and B_PAR lines read before this line find
                ' Count 0 and are skipped.
                If aLine.StartsWith("DECL INT B_FBIT") Then
                    mBinOutDatas.Clear()
                    i = getIndex(aLine)
                    For f = 0 To i - 1
                        mBinOutDatas.Add(New BinData)
                    Next
                End If
                ' For "B_FBIT[3]=17", f is 2 and "17" is appended to entry 2's fbit. Values are
                ' appended, so a repeated index concatenates digits. Index 0 gives f = -1; Item
                ' then throws and the catch ends the whole read.
                If reFbit.IsMatch(aLine) Then
                    f = getIndex(aLine) - 1
                    If f < mBinOutDatas.Count Then
                        bd = mBinOutDatas.Item(f)
                        i = aLine.IndexOf("=")
                        If i > 0 Then
                            i = i + 1
                            ' Copies only the digit run after '=', stopping at the first non-digit
                            ' such as a space.
                            For f = i To aLine.Length - 1
                                If Not ziffern.Contains(aLine(f)) Then
                                    Exit For
                                End If
                                bd.fbit &= aLine(f)
                            Next
                        End If
                    End If
                ElseIf reLEN.IsMatch(aLine) Then
                    f = getIndex(aLine) - 1
                    If f < mBinOutDatas.Count Then
                        bd = mBinOutDatas.Item(f)
                        i = aLine.IndexOf("=")
                        If i > 0 Then
                            i = i + 1
                            For f = i To aLine.Length - 1
                                If Not ziffern.Contains(aLine(f)) Then
                                    Exit For
                                End If
                                bd.len &= aLine(f)
                            Next
                        End If
                    End If


                ElseIf rePAR.IsMatch(aLine) Then
                    f = getIndex(aLine) - 1
                    If f < mBinOutDatas.Count Then
                        bd = mBinOutDatas.Item(f)
                        i = aLine.IndexOf("=")
                        If i > 0 Then
                            i = i + 1
                            ' Unlike F_BIT and LEN, parity takes every character after '=' up to
                            ' the end of the line.
                            For f = i To aLine.Length - 1
                                bd.parity &= aLine(f)
                            Next
                        End If
                    End If
                End If
            End While
            ' mBinInDatas was cleared above and is not filled here, so this stores 0.
            mBinInDatasUsed = mBinInDatas.Count

            subStreamReader.Close()
            subFileStream.Close()
            End Using
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Sizes the lists for loadBinData. Each line containing a $BIN_IN or $BIN_OUT type declaration
    ''' adds as many empty entries as the first number after the marker, e.g. "DECL BIN_TYPE
    ''' $BIN_OUT[16]" adds 16. Counts from several matching lines add up. A matching line with no
    ''' digit makes Integer.Parse throw; the catch shows the message and the remaining lines are not
    ''' read.
    ''' </summary>
    Private Sub setBinCount(ByVal acustomdat As String)
        mBinInDatas.Clear()
        mBinOutDatas.Clear()
        Dim fc As String = "DECL BIN_TYPE $BIN_OUT"
        Dim fo2 As String = "DECL BIN_TYPE $BIN_IN"
        Dim anz As String = ""
        Try
            Using subFileStream As New FileStream(acustomdat, FileMode.Open, FileAccess.Read), subStreamReader As New StreamReader(subFileStream)
            Dim alineString As String
            Dim i As Integer = 0


            While subStreamReader.Peek <> -1
                alineString = subStreamReader.ReadLine
                anz = ""
                If alineString.Contains(fo2) Then

                    ' Starting at the marker's length skips the marker when it opens the line. The
                    ' marker holds no digits, so the first digit found begins the count.
                    i = fo2.Length
                    For i = i To alineString.Length - 1
                        If ziffern.Contains(alineString(i)) Then
                            Exit For
                        End If
                    Next
                    For i = i To alineString.Length - 1
                        If Not ziffern.Contains(alineString(i)) Then
                            Exit For
                        End If
                        anz = anz & alineString(i)
                    Next
                    For i = 0 To Integer.Parse(anz) - 1
                        Dim bd As New BinData
                        mBinInDatas.Add(bd)
                    Next
                End If
                anz = ""
                If alineString.Contains(fc) Then

                    i = fc.Length
                    For i = i To alineString.Length - 1
                        If ziffern.Contains(alineString(i)) Then
                            Exit For
                        End If
                    Next
                    For i = i To alineString.Length - 1
                        If Not ziffern.Contains(alineString(i)) Then
                            Exit For
                        End If
                        anz = anz & alineString(i)
                    Next
                    For i = 0 To Integer.Parse(anz) - 1
                        Dim bd As New BinData
                        mBinOutDatas.Add(bd)
                    Next

                End If
            End While

            subStreamReader.Close()
            subFileStream.Close()
            End Using
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Parses $custom.dat lines starting with $BIN_OUT or $BIN_IN after setBinCount has sized the
    ''' lists, so the file is read twice. Each line's group number k selects entry k-1, which then
    ''' receives the values after F_BIT, LEN and PARITY. An index beyond the declared count makes
    ''' Item throw; the catch shows the message and later lines are skipped. Returns True in every
    ''' case.
    ''' </summary>
    Private Function loadBinData(ByVal acustomdat As String) As Boolean

        ' This local set shadows the field, so every number scan here also accepts '-', '.' and
        ' '#'.
        Const ziffern As String = "-.0123456789#" ' Ja, das Raute Zeichen ist auch dabei, $bin_io.dat hat sowas, wo überhaupt nie etwas eingelesen wird. Gar nicht getestet, ob das funktioniert.

        mBinInDatasUsed = 0
        mBinOutDatasUsed = 0

        setBinCount(acustomdat)
        Try
            Using subFileStream As New FileStream(acustomdat, FileMode.Open, FileAccess.Read), subStreamReader As New StreamReader(subFileStream)
            Dim i As Integer = 0


            Dim f As Integer = 0
            Dim s As String = ""
            Dim alineString As String
            Dim bd As BinData
            While subStreamReader.Peek <> -1
                alineString = subStreamReader.ReadLine
                ' Resetting f for each line is what makes the $BIN_IN scan below start at column
                ' 0, because that block reuses f without resetting it.
                f = 0
                s = ""
                If alineString.StartsWith("$BIN_OUT") Then
                    s = ""
                    For f = f To alineString.Length - 1
                        If ziffern.Contains(alineString(f)) Then
                            Exit For
                        End If
                    Next
                    For f = f To alineString.Length - 1
                        If Not ziffern.Contains(alineString(f)) Then
                            Exit For
                        End If
                        s = s & alineString(f)
                    Next
                    ' Example: "$BIN_OUT[3]={F_BIT 17,LEN 8,PARITY ODD}" gives s = "3" and selects
                    ' entry 2.
                    i = Integer.Parse(s) - 1
                    bd = mBinOutDatas.Item(i)
                    ' IndexOf returns -1 when F_BIT is absent, so the scan then starts at column 4
                    ' and may pick up a later number.
                    f = alineString.IndexOf("F_BIT") + 5
                    For f = f To alineString.Length - 1
                        If ziffern.Contains(alineString(f)) Then
                            Exit For
                        End If
                    Next
                    s = ""
                    ' fbit is assigned only when a non-set character follows the value; a value
                    ' that runs to the end of the line leaves fbit unchanged.
                    For f = f To alineString.Length - 1
                        If ziffern.Contains(alineString(f)) Then
                            s = s & alineString(f)
                        Else
                            bd.fbit = s
                            Exit For
                        End If
                    Next
                    s = ""
                    f = alineString.IndexOf("LEN") + 3
                    For f = f To alineString.Length - 1
                        If ziffern.Contains(alineString(f)) Then
                            Exit For
                        End If
                    Next
                    ' In the example, LEN "8" is stored and counted as used; a LEN of "0" is
                    ' stored but not counted.
                    For f = f To alineString.Length - 1
                        If ziffern.Contains(alineString(f)) Then
                            s = s & alineString(f)
                        Else
                            bd.len = s
                            If s = "0" Then
                                Exit For
                            End If
                            mBinOutDatasUsed += 1
                            Exit For
                        End If
                    Next
                    ' Skips "PARITY" plus one separator (7 characters) and keeps everything up to
                    ' '}', so "PARITY ODD}" stores "ODD". Without a '}', the rest of the line is
                    ' kept. The f > 0 test also ignores PARITY at column 0.
                    f = alineString.IndexOf("PARITY")
                    If f > 0 Then
                        f = f + 7
                        s = ""
                        For f = f To alineString.Length - 1
                            If alineString(f) = "}" Then
                                Exit For
                            End If
                            s = s & alineString(f)
                        Next
                        bd.parity = s
                    End If
                    i += 1
                End If
                ' $BIN_IN lines are parsed the same way into mBinInDatas and counted in
                ' mBinInDatasUsed.
                If alineString.StartsWith("$BIN_IN") Then
                    s = ""
                    For f = f To alineString.Length - 1
                        If ziffern.Contains(alineString(f)) Then
                            Exit For
                        End If
                    Next
                    For f = f To alineString.Length - 1
                        If Not ziffern.Contains(alineString(f)) Then
                            Exit For
                        End If
                        s = s & alineString(f)
                    Next
                    i = Integer.Parse(s) - 1
                    bd = mBinInDatas.Item(i)
                    f = alineString.IndexOf("F_BIT") + 5
                    For f = f To alineString.Length - 1
                        If ziffern.Contains(alineString(f)) Then
                            Exit For
                        End If
                    Next
                    s = ""
                    For f = f To alineString.Length - 1
                        If ziffern.Contains(alineString(f)) Then
                            s = s & alineString(f)
                        Else
                            bd.fbit = s
                            Exit For
                        End If
                    Next
                    s = ""
                    f = alineString.IndexOf("LEN") + 3
                    For f = f To alineString.Length - 1
                        If ziffern.Contains(alineString(f)) Then
                            Exit For
                        End If
                    Next
                    For f = f To alineString.Length - 1
                        If ziffern.Contains(alineString(f)) Then
                            s = s & alineString(f)

                        Else
                            bd.len = s
                            If s = "0" Then
                                Exit For
                            End If
                            mBinInDatasUsed += 1
                            Exit For
                        End If
                    Next
                    f = alineString.IndexOf("PARITY")
                    If f > 0 Then
                        f = f + 7
                        s = ""
                        For f = f To alineString.Length - 1
                            If alineString(f) = "}" Then
                                Exit For
                            End If
                            s = s & alineString(f)
                        Next
                        bd.parity = s
                    End If
                    i += 1
                End If
            End While

            subStreamReader.Close()
            subFileStream.Close()
            End Using
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Takes a zero-based index as a string but returns it one-based, so writing "0" and then
    ''' reading gives 1. Non-numeric text makes Integer.Parse throw to the caller, and a negative
    ''' value passes the Count test but makes Item throw. _BinNo changes only when the index exists
    ''' in at least one list.
    ''' </summary>
    <Category("Eingangsnummer"), [ReadOnly](False)> _
    Public Property BinNo() As String
        Get
            Return _BinNo + 1
        End Get
        Set(ByVal value As String)

            ' Inputs and outputs are updated independently; if the index is beyond the input list,
            ' the input fields are emptied; beyond the output list, that side keeps the values of
            ' the previously selected group.
            If mBinInDatas.Count > Integer.Parse(value) Then

                _BinNo = CInt(value)
                _InFbit = mBinInDatas.Item(_BinNo).fbit
                _InLen = mBinInDatas.Item(_BinNo).len
                _InParity = mBinInDatas.Item(_BinNo).parity
            Else
                _InFbit = ""
                _InLen = ""
                _InParity = ""
            End If
            ' Example: with 8 outputs and 4 inputs, value "5" clears the In fields but loads
            ' output entry 5, shown as group 6.
            If mBinOutDatas.Count > Integer.Parse(value) Then

                _BinNo = CInt(value)
                _OutFbit = mBinOutDatas.Item(_BinNo).fbit
                _OutLen = mBinOutDatas.Item(_BinNo).len
                _OutParity = mBinOutDatas.Item(_BinNo).parity
            End If
        End Set
    End Property

    ''' <summary>
    ''' Setting this changes only the cached copy; mBinInDatas keeps its value, and the next BinNo
    ''' change overwrites the copy.
    ''' </summary>
    <Category("Eingänge"), [ReadOnly](False)> _
    Public Property InFbit() As String
        Get
            Return _InFbit
        End Get
        Set(ByVal value As String)
            _InFbit = value
        End Set
    End Property

    <Category("Eingänge"), [ReadOnly](False)> _
    Public Property InLen() As String
        Get
            Return _InLen
        End Get
        Set(ByVal value As String)
            _InLen = value
        End Set
    End Property

    <Category("Eingänge"), [ReadOnly](False)> _
    Public Property InParity() As String
        Get
            Return _InParity
        End Get
        Set(ByVal value As String)
            _InParity = value
        End Set
    End Property

    ''' <summary>
    ''' Like the In properties, the Out properties change only the cached copy, not mBinOutDatas.
    ''' </summary>
    <Category("Ausgänge"), [ReadOnly](False)> _
    Public Property OutFbit() As String
        Get
            Return _OutFbit
        End Get
        Set(ByVal value As String)
            _OutFbit = value
        End Set
    End Property

    <Category("Ausgänge"), [ReadOnly](False)> _
    Public Property OutLen() As String
        Get
            Return _OutLen
        End Get
        Set(ByVal value As String)
            _OutLen = value
        End Set
    End Property

    <Category("Ausgänge"), [ReadOnly](False)> _
    Public Property OutParity() As String
        Get
            Return _OutParity
        End Get
        Set(ByVal value As String)
            _OutParity = value
        End Set
    End Property

    ''' <summary>
    ''' The fields start as "" so loadBinData3 can append characters with &amp;= from an empty
    ''' value. All three stay strings and are never checked as numbers.
    ''' </summary>
    Public Class BinData
        Public fbit As String = ""
        Public len As String = ""
        Public parity As String = ""
    End Class
End Class
''' <summary>
''' Tab page whose six text boxes mirror one group of mBinPropertyClass; this class writes nothing
''' typed into them back.
''' </summary>
Public Class MadaBinTabPage
    Inherits TabPage

    Dim mBinFileName As String

    Dim TBBinOutFBit As MyTextBox
    Dim TBBinOutLen As MyTextBox
    Dim TBBinOutParity As MyTextBox
    Dim TBBinInFBit As MyTextBox
    Dim TBBinInLen As MyTextBox
    Dim TBBinInParity As MyTextBox
    Public mBinPropertyClass As MadaBinPropertyClass

    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    Public Sub New(ByVal unzippedFolder As String)
        MyBase.New()
        Me.Text = "Bin"
        ' The path is fixed relative to the unzipped archive, and the property class derives the
        ' $config.dat alternative from it.
        mBinFileName = unzippedFolder & "\KRC\Steu\MADA\$custom.dat"
        mBinPropertyClass = New MadaBinPropertyClass(mBinFileName)
        Dim lbl As New Label
        lbl.Text = MyLocals.MBTPBinio
        lbl.ForeColor = Color.Black
        lbl.AutoSize = True
        lbl.Location = New Point(10, 15)
        Me.Controls.Add(lbl)
        ComboBox1 = New ComboBox
        ComboBox1.Size = New Size(40, 16)
        ComboBox1.Location = New Point(120, 15)
        ' Combo entries are 1-based group numbers taken from the output list only, so input groups
        ' beyond the output count cannot be selected.
        For i As Integer = 1 To mBinPropertyClass.mBinOutDatas.Count
            ComboBox1.Items.Add(i)
        Next
        Me.Controls.Add(ComboBox1)


        ' The output group sits on the left (x 10) and the input group on the right (x 140), each
        ' with F_BIT, LEN and PARITY rows at y 15, 40 and 65.
        Dim gBin As New GroupBox
        gBin.Text = MyLocals.MBTPOut
        gBin.Location = New Point(10, 45)
        gBin.Size = New Size(120, 90)
        Me.Controls.Add(gBin)
        Dim tbSize As New Size(45, 16)

        lbl = New Label
        lbl.Text = "F_BIT"
        lbl.ForeColor = Color.Black
        lbl.Location = New Point(10, 15)
        lbl.AutoSize = True
        gBin.Controls.Add(lbl)

        TBBinOutFBit = New MyTextBox()
        TBBinOutFBit.Location = New Point(60, 15)
        TBBinOutFBit.Size = tbSize
        gBin.Controls.Add(TBBinOutFBit)

        lbl = New Label
        lbl.Text = "LEN"
        lbl.ForeColor = Color.Black
        lbl.Location = New Point(10, 40)
        lbl.AutoSize = True
        gBin.Controls.Add(lbl)
        TBBinOutLen = New MyTextBox()
        TBBinOutLen.Location = New Point(60, 40)
        TBBinOutLen.Size = tbSize
        gBin.Controls.Add(TBBinOutLen)

        lbl = New Label
        lbl.Text = "PARITY"
        lbl.ForeColor = Color.Black
        lbl.Location = New Point(10, 65)
        lbl.AutoSize = True
        gBin.Controls.Add(lbl)
        TBBinOutParity = New MyTextBox()
        TBBinOutParity.Location = New Point(60, 65)
        TBBinOutParity.Size = tbSize
        gBin.Controls.Add(TBBinOutParity)

        gBin = New GroupBox
        gBin.Text = MyLocals.MBTPIn
        gBin.Location = New Point(140, 45)
        gBin.Size = New Size(120, 90)
        Me.Controls.Add(gBin)
        lbl = New Label
        lbl.Text = "F_BIT"
        lbl.ForeColor = Color.Black
        lbl.Location = New Point(10, 15)
        lbl.AutoSize = True
        gBin.Controls.Add(lbl)

        TBBinInFBit = New MyTextBox()
        TBBinInFBit.Location = New Point(60, 15)
        TBBinInFBit.Size = tbSize
        gBin.Controls.Add(TBBinInFBit)

        lbl = New Label
        lbl.Text = "LEN"
        lbl.ForeColor = Color.Black
        lbl.Location = New Point(10, 40)
        lbl.AutoSize = True
        gBin.Controls.Add(lbl)
        TBBinInLen = New MyTextBox()
        TBBinInLen.Location = New Point(60, 40)
        TBBinInLen.Size = tbSize
        gBin.Controls.Add(TBBinInLen)


        lbl = New Label
        lbl.Text = "PARITY"
        lbl.ForeColor = Color.Black
        lbl.Location = New Point(10, 65)
        lbl.AutoSize = True
        gBin.Controls.Add(lbl)
        TBBinInParity = New MyTextBox()
        TBBinInParity.Location = New Point(60, 65)
        TBBinInParity.Size = tbSize
        gBin.Controls.Add(TBBinInParity)

        ' Selecting the first item must come last: it raises SelectedIndexChanged, whose
        ' updateControls writes into all six text boxes, and those would still be Nothing if they
        ' were created later. With no output groups nothing is selected and the boxes stay empty.
        If ComboBox1.Items.Count > 0 Then
            ComboBox1.SelectedItem = ComboBox1.Items.Item(0)
        End If
    End Sub

    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged
        ' SelectedItem is a boxed Integer, and the late-bound subtraction turns the shown group
        ' number into the zero-based index BinNo expects; item 3 becomes "2".
        mBinPropertyClass.BinNo = ComboBox1.SelectedItem - 1
        updateControls()
    End Sub

    ''' <summary>
    ''' Copies the six cached strings into the text boxes; the In boxes may be empty when the
    ''' selected group exists only on the output side.
    ''' </summary>
    Private Sub updateControls()
        With mBinPropertyClass
            TBBinOutFBit.Text = .OutFbit
            TBBinOutLen.Text = .OutLen
            TBBinOutParity.Text = .OutParity
            TBBinInFBit.Text = .InFbit
            TBBinInLen.Text = .InLen
            TBBinInParity.Text = .InParity
        End With
    End Sub
End Class
