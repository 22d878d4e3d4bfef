Imports System.IO
Imports System.Text.RegularExpressions
Imports Word = Microsoft.Office.Interop.Word

Partial Public Class ExportFanuc

    ''' <summary>
    ''' Parallel to mLangtextTitel: index i pairs an IoTypes value with its heading, so both arrays
    ''' need the same length and order, since printLangtexte indexes the titles by the position in
    ''' this array.
    ''' </summary>
    Private Shared ReadOnly mLangtextTypen As IoTypes() = {IoTypes.digitIn, IoTypes.digitOut, IoTypes.anat, IoTypes.binout,
        IoTypes.anain, IoTypes.anaout, IoTypes.digitM, IoTypes.digitF, IoTypes.numreg, IoTypes.posreg, IoTypes.makro, IoTypes.up}
    Private Shared ReadOnly mLangtextTitel As String() = {"DI", "DO", "GI", "GO", "AI", "AO", "M", "F", "R", "PR", "Makros", "Ups"}

    ''' <summary>
    ''' The .ls programs of the archive (its english folder where there is one) whose name fits
    ''' aMuster, each with its comment and its rows between /MN and /POS.
    ''' </summary>
    Private Function printFanucProgs(ByVal oDoc As Word.Document, ByVal aTitel As String, ByVal aMuster As String) As Boolean
        ExportAuswahl.printHeading(oDoc, aTitel, 1)
        Dim aFolder As String = Path.Combine(mMainForm.mUnzippedPath, "english")
        ' Prefers the english subfolder of the unpacked archive and falls back to its root.
        If Not Directory.Exists(aFolder) Then aFolder = mMainForm.mUnzippedPath
        ' aMuster goes into the pattern as it is and is matched against the lowercased file name,
        ' so it needs to be lowercase; digits must follow it directly, so "up" matches "up12.ls"
        ' and "up3_a.ls" but not "upx.ls".
        Dim rx As New Regex("^" & aMuster & "\d+.*\.ls$")
        Dim aFiles As String() = Directory.GetFiles(aFolder).Where(Function(f) rx.IsMatch(Path.GetFileName(f).ToLower)).ToArray
        ' Natural ordering puts up2 before up10, where a plain string sort would not.
        Array.Sort(aFiles, New NaturalComparer(NaturalComparerOptions.None))
        For Each aFile As String In aFiles
            Dim aLines As String() = File.ReadAllLines(aFile, System.Text.Encoding.Default)
            Dim aTitelZeile As String = Path.GetFileNameWithoutExtension(aFile)
            Dim aComment As String = aLines.FirstOrDefault(Function(z) z.Trim.StartsWith("COMMENT"))
            ' A line such as COMMENT = "Greifer auf"; ends with a quote once spaces, tabs and ";"
            ' are trimmed; taking the text from the first quote and trimming again gives Greifer
            ' auf, so the heading becomes up12 <Greifer auf>, while "" adds nothing.
            If aComment IsNot Nothing AndAlso aComment.Trim(" "c, vbTab(0), ";"c).EndsWith("""") Then
                aComment = aComment.Substring(aComment.IndexOf("""")).Trim(" "c, vbTab(0), ";"c, """"c)
                If aComment <> "" Then aTitelZeile &= " <" & aComment & ">"
            End If
            ExportAuswahl.printHeading(oDoc, aTitelZeile, 2)
            Dim aRows As New List(Of String())
            Dim imProgramm As Boolean = False
            For Each aLine As String In aLines
                Dim t As String = aLine.Trim
                If t.StartsWith("/") Then
                    ' Every line starting with "/" switches the state, so rows are collected from
                    ' /MN until the next section such as /POS or /END.
                    imProgramm = (t = "/MN")
                ElseIf imProgramm AndAlso t.Contains(":") Then
                    ' Splits at the first colon only: "3:  J P[1] 100% FINE ;" gives Nr "3" and
                    ' Zeile "J P[1] 100% FINE"; later colons stay in the Zeile text, and lines
                    ' without a colon are skipped.
                    aRows.Add(New String() {t.Substring(0, t.IndexOf(":")).Trim, t.Substring(t.IndexOf(":") + 1).Trim.TrimEnd(";"c).Trim})
                End If
            Next
            ExportAuswahl.printTable(oDoc, New String() {"Nr", "Zeile"}, aRows)
        Next
        ' Errors from reading the files are not caught here and reach the caller; otherwise the
        ' result is always True.
        Return True
    End Function

    Public Function printFolgen(ByVal oDoc As Word.Document) As Boolean
        Return printFanucProgs(oDoc, "Folgen", "folge")
    End Function

    Public Function printUps(ByVal oDoc As Word.Document) As Boolean
        Return printFanucProgs(oDoc, "Ups", "up")
    End Function

    Public Function printMakros(ByVal oDoc As Word.Document) As Boolean
        Return printFanucProgs(oDoc, "Makros", "makro")
    End Function

    Public Function printLangtexte(ByVal oDoc As Word.Document) As Boolean
        ExportAuswahl.printHeading(oDoc, "Langtexte", 1)
        For i As Integer = 0 To mLangtextTypen.Length - 1
            ' Each I/O type gets a level 2 heading under the level 1 heading "Langtexte".
            ExportAuswahl.printIoTexte(oDoc, mMainForm.mLangTexteTree, mLangtextTitel(i), mLangtextTypen(i), 2)
        Next
        Return True
    End Function

    ''' <summary>
    ''' Mastering state, master counts, axis limits and arm load from SYSMAST.VA and SYMOTN.VA.
    ''' </summary>
    Public Function printMasterCount(ByVal oDoc As Word.Document) As Boolean
        Dim aMaster As New MasterCountLimits(mMainForm.mUnzippedPath)
        ExportAuswahl.printHeading(oDoc, "Mastering", 1)
        Dim aRows As New List(Of String())
        ' The two summary rows are padded to four cells to fit the four-column table.
        aRows.Add(New String() {"Status", aMaster.mIsMastered, "", ""})
        aRows.Add(New String() {"ARMLOAD", aMaster.mMaxArmload, "", ""})
        Dim aListen As List(Of String)() = {aMaster.mMasterValues, aMaster.mULimits, aMaster.mOLimits}
        ' Row count is the longest of the three lists; a shorter list or a Nothing entry yields an
        ' empty cell, so with 6 master values and 9 limits, rows 7 to 9 have an empty Masterwert.
        For i As Integer = 0 To aListen.Max(Function(l) l.Count) - 1
            ' k is a separate copy per pass for the lambda in the next line.
            Dim k As Integer = i
            aRows.Add((New String() {CStr(i + 1)}).Concat(aListen.Select(Function(l) If(k < l.Count AndAlso l(k) IsNot Nothing, l(k).Trim, ""))).ToArray)
        Next
        ExportAuswahl.printTable(oDoc, New String() {"Nr", "Masterwert", "Untere Grenze", "Obere Grenze"}, aRows)
        Return True
    End Function

    ''' <summary>
    ''' The axis groups of the guns (groups above 1).
    ''' </summary>
    Public Function printZangen(ByVal oDoc As Word.Document) As Boolean
        ExportAuswahl.printHeading(oDoc, "Zangen", 1)
        Dim aRows As New List(Of String())
        For Each aGruppe As String In mFanucMada.getFanucAnzAchsen()
            ' Only group entries containing "Zange" are kept, each as a one-cell row.
            If aGruppe.Contains("Zange") Then aRows.Add(New String() {aGruppe})
        Next
        ExportAuswahl.printTable(oDoc, New String() {"Achsgruppe"}, aRows)
        Return True
    End Function

End Class
