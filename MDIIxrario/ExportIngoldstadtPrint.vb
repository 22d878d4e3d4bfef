Imports Word = Microsoft.Office.Interop.Word

Partial Public Class ExportIngoldstadt

    ''' <summary>
    ''' The count n that getProgStruct leaves becomes the progress bar maximum, and both structure
    ''' counters are set to zero before any entry is printed, so each call starts its walk afresh.
    ''' </summary>
    Public Function printProgrammStrukt(ByVal aDoc As Word.Document) As Boolean
        printHeading(aDoc, "Programmstruktur", 1)
        Dim n As Integer
        Dim aStruct As SortedList = New AllScanner(mMainForm).getProgStruct(n)
        mProgressDlg.ProgressBar1.Maximum = n
        mStructProgress = 0
        mStructLevel = 0
        ' A Nothing structure leaves just the heading; the method still returns True, as every
        ' print method here does.
        If aStruct IsNot Nothing Then
            For Each aItem As DictionaryEntry In aStruct
                printEntryItems(aDoc, aItem)
            Next
        End If
        Return True
    End Function

    ''' <summary>
    ''' Inputs and outputs go in as level-2 sections under one level-1 heading, while the analog,
    ''' Merker, timer and counter lists below are each passed level 1 and get no heading of their
    ''' own from this class.
    ''' </summary>
    Public Function printEAZuweisung(ByVal aDoc As Word.Document) As Boolean
        printHeading(aDoc, "E/A-Zuweisung", 1)
        printIoTexte(aDoc, mMainForm.mLangTexteTree, "Eingänge", IoTypes.digitIn, 2)
        printIoTexte(aDoc, mMainForm.mLangTexteTree, "Ausgänge", IoTypes.digitOut, 2)
        Return True
    End Function

    Public Function printAnalogAusgaenge(ByVal aDoc As Word.Document) As Boolean
        printIoTexte(aDoc, mMainForm.mLangTexteTree, "Analogausgänge", IoTypes.anaout, 1)
        Return True
    End Function

    Public Function printAnalogEingaenge(ByVal aDoc As Word.Document) As Boolean
        printIoTexte(aDoc, mMainForm.mLangTexteTree, "Analogeingänge", IoTypes.anain, 1)
        Return True
    End Function

    Public Function printMerker(ByVal aDoc As Word.Document) As Boolean
        printIoTexte(aDoc, mMainForm.mLangTexteTree, "Merker", IoTypes.digitM, 1)
        Return True
    End Function

    ''' <summary>
    ''' Timers are the anat type and counters (Zähler) the anai type, the same pairing
    ''' LangTexteTree.getArray uses for mLTAnalogTimer and mLTZaehler.
    ''' </summary>
    Public Function printTimer(ByVal aDoc As Word.Document) As Boolean
        printIoTexte(aDoc, mMainForm.mLangTexteTree, "Timer", IoTypes.anat, 1)
        Return True
    End Function

    Public Function printZaehler(ByVal aDoc As Word.Document) As Boolean
        printIoTexte(aDoc, mMainForm.mLangTexteTree, "Zähler", IoTypes.anai, 1)
        Return True
    End Function

    ''' <summary>
    ''' Every flag with a long text or an entry in RefListe.txt, with the list's meaning and use.
    ''' </summary>
    Public Function printFlags(ByVal aDoc As Word.Document) As Boolean
        printHeading(aDoc, "Flags", 1)
        ' flagTextReader runs before the loop below reads mFlagData.
        flagTextReader()
        Dim aRef As New Dictionary(Of Integer, FlagData)
        For Each aFlag As FlagData In mFlagData
            ' The key drops the first character of the number, so "F12" is stored under 12; a
            ' later entry with the same number replaces the earlier one.
            aRef(CInt(aFlag.Number.Substring(1))) = aFlag
        Next
        Dim aRows As New List(Of String())
        ' mLTDigitFlags has 4097 slots, so n runs from 0 to 4096 and list entries above that are
        ' never printed.
        For n As Integer = 0 To mMainForm.mLangTexteTree.mLTDigitFlags.Length - 1
            Dim aText As String = mMainForm.mLangTexteTree.getLangtext(IoTypes.digitF, n, -1)
            ' A flag is listed if it has a long text, a list entry or both; without an entry a new
            ' FlagData supplies the last two columns.
            If aText <> "" Or aRef.ContainsKey(n) Then
                Dim aFlag As FlagData = If(aRef.ContainsKey(n), aRef(n), New FlagData)
                aRows.Add(New String() {"F" & n, aText, aFlag.Bedeutung, aFlag.Verwendung})
            End If
        Next
        printTable(aDoc, New String() {"Flag", "Langtext", "Bedeutung", "Verwendung"}, aRows)
        Return True
    End Function

    Public Function printBaseData(ByVal aDoc As Word.Document) As Boolean
        printHeading(aDoc, "Basen", 2)
        Dim aRows As New List(Of String())
        With mMadaTabPage.mBaseTabPage.mBasePropertyClass
            For i As Integer = 0 To .mBaseDatas.Count - 1
                Dim b As MadaBasePropertyClass.BaseData = .mBaseDatas(i)
                ' Only bases that isUsedBase accepts become rows, and the number column shows
                ' mBaseNo, not the list index i.
                If isUsedBase(i, b) Then aRows.Add(New String() {CStr(b.mBaseNo), b.mBaseName, b.mBaseType, b.mBaseDataX, b.mBaseDataY, b.mBaseDataZ, b.mBaseDataA, b.mBaseDataB, b.mBaseDataC})
            Next
        End With
        printTable(aDoc, New String() {"Nr", "Name", "Typ", "X", "Y", "Z", "A", "B", "C"}, aRows)
        Return True
    End Function

    Public Function printZangen(ByVal aDoc As Word.Document) As Boolean
        printHeading(aDoc, "Zangen", 2)
        ' Unlike the bases, every Zange entry is printed, with no usage filter.
        For i As Integer = 0 To mMadaTabPage.mZangeTabPage.mZangePropertyClass.mZangeDatas.Count - 1
            printZange(aDoc, i)
        Next
        Return True
    End Function

End Class
