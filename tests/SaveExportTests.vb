Imports System.IO
Imports System.Reflection
Imports MDIIxrario
Imports Xunit

''' <summary>
''' Save as, closing a tab, the English texts and the trial start through the main window as the
''' program builds it.
''' </summary>
Public Class SaveExportTests

    Private Shared ReadOnly mDir As String = Path.Combine(Path.GetTempPath(), "h3save_tests")

    ''' <summary>
    ''' The runner's own arguments are hidden (the main window opens its arguments as files) and
    ''' the block lists get a place, so that no message box waits.
    ''' </summary>
    Private Shared Function neuesHauptfenster() As MDIParent1
        Directory.CreateDirectory(mDir)
        For Each lName As String In {"SpsBausteine", "SpsBausteineF"}
            If GetSetting("RalviNia", "Files", lName, "") = "" Then SaveSetting("RalviNia", "Files", lName, Path.Combine(mDir, lName & ".txt"))
        Next
        Dim lApp As Object = GetType(MDIParent1).Assembly.GetType("MDIIxrario.My.MyProject").GetProperty("Application", BindingFlags.Static Or BindingFlags.NonPublic).GetValue(Nothing)
        lApp.GetType.GetProperty("InternalCommandLine", BindingFlags.Instance Or BindingFlags.NonPublic).SetValue(lApp, New ObjectModel.ReadOnlyCollection(Of String)(New String() {}))
        Return New MDIParent1
    End Function

    Private Shared Function oeffne(ByVal aMdi As MDIParent1, ByVal aName As String, ByVal aText As String) As MainFormExt
        Dim lFile As String = Path.Combine(mDir, aName)
        File.WriteAllText(lFile, aText)
        aMdi.openFile(lFile)
        Return aMdi.MdiChildren(0)
    End Function

    <Fact>
    Public Sub SpeichernUnterSchreibtUndMeldetErfolg()
        Dim lMdi As MDIParent1 = neuesHauptfenster()
        For Each lName As String In {"notiz.txt", "werte.dat"}
            Dim lBox As BaseTextBox = oeffne(lMdi, lName, "Zeile 1" & vbLf & "Zeile 2").getActiveBaseTabPage().mTextBox
            Dim lZiel As String = Path.Combine(mDir, "kopie_" & lName)
            Assert.True(lBox.SaveAs(lZiel), lBox.GetType.Name)
            Assert.Equal(lBox.Text, File.ReadAllText(lZiel).TrimEnd(vbLf))
        Next
    End Sub

    <Fact>
    Public Sub SchliessenEntferntDenUngeaendertenReiter()
        Dim lMdi As MDIParent1 = neuesHauptfenster()
        Dim lMain As MainFormExt = oeffne(lMdi, "zu.txt", "x")
        lMain.Activate()
        Assert.Equal(1, lMain.mActiveMainTabControl.TabPages.Count)
        lMain.mActiveMainTabControl.closeTab()
        Assert.Equal(0, lMain.mActiveMainTabControl.TabPages.Count)
    End Sub

    <Fact>
    Public Sub EnglischGiltFuerMenueUndMeldungen()
        SaveSetting("RalviNia", "Editor", "English", "True")
        Try
            Dim lMdi As MDIParent1 = neuesHauptfenster()
            Assert.Equal("File", lMdi.MainMenuStrip.Items(0).Text)
            Assert.Equal("Invalid File: ", MDInvalidFile)
        Finally
            SaveSetting("RalviNia", "Editor", "English", "False")
            SetResourcesGe()
        End Try
        Assert.Equal("Datei", neuesHauptfenster().MainMenuStrip.Items(0).Text)
    End Sub

    <Fact>
    Public Sub ErsterStartSetztDenProbebeginn()
        Dim lMdi As MDIParent1 = neuesHauptfenster()
        lMdi.mSettings.Einstieg = Date.MinValue
        Assert.True(lMdi.readBlock())
        Assert.True(Math.Abs((Date.Now - lMdi.mSettings.Einstieg).TotalMinutes) < 1)
        Assert.True(lMdi.readBlock())
    End Sub

End Class
