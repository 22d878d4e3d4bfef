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
    ''' A second main window, made as on start: the texts come from the settings.
    ''' </summary>
    Private Shared Function neuesHauptfenster() As MDIParent1
        Dim lHaupt As MDIParent1 = Hauptfenster()
        neuesHauptfenster = New MDIParent1
        Globals.mMDIParent = lHaupt
    End Function

    Private Shared Function oeffne(ByVal aMdi As MDIParent1, ByVal aName As String, ByVal aText As String) As MainFormExt
        Dim lFile As String = Path.Combine(mDir, aName)
        File.WriteAllText(lFile, aText)
        For Each lChild As Form In aMdi.MdiChildren
            lChild.Close()
        Next
        aMdi.openFile(lFile)
        Return aMdi.MdiChildren(0)
    End Function

    <Fact>
    Public Sub SpeichernUnterSchreibtUndMeldetErfolg()
        Dim lMdi As MDIParent1 = Hauptfenster()
        For Each lName As String In {"notiz.txt", "werte.dat"}
            Dim lBox As BaseTextBox = oeffne(lMdi, lName, "Zeile 1" & vbLf & "Zeile 2").getActiveBaseTabPage().mTextBox
            Dim lZiel As String = Path.Combine(mDir, "kopie_" & lName)
            Assert.True(lBox.SaveAs(lZiel), lBox.GetType.Name)
            Assert.Equal(lBox.Text, File.ReadAllText(lZiel).TrimEnd(vbLf))
        Next
    End Sub

    <Fact>
    Public Sub SchliessenEntferntDenUngeaendertenReiter()
        Dim lMdi As MDIParent1 = Hauptfenster()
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
        Dim lMdi As MDIParent1 = Hauptfenster()
        lMdi.mSettings.Einstieg = Date.MinValue
        Assert.True(lMdi.readBlock())
        Assert.True(Math.Abs((Date.Now - lMdi.mSettings.Einstieg).TotalMinutes) < 1)
        Assert.True(lMdi.readBlock())
        Meldungen.Clear()
        lMdi.mSettings.Einstieg = Date.Now.AddDays(-365)
        Assert.False(lMdi.readBlock())
        Assert.Single(Meldungen)
        lMdi.mSettings.Einstieg = Date.Now
    End Sub

End Class
