Imports System.Reflection
Imports MDIIxrario

''' <summary>
''' The program's main window for every test class, made once as My.MyApplication makes it: as the
''' default instance that the code reaches through the class name MDIParent1, and shown. The
''' runner's own command line is emptied first (Load opens each argument as a file), the SPS block
''' libraries are named and the templates and abbdefs.txt are put beside the program (the runner).
''' Message boxes on the way are confirmed with their default button and their texts kept in
''' Meldungen. Other modal dialogs are answered by the action that Antworten holds for their type
''' name, else with their default button; their type names go to Meldungen too.
''' </summary>
Public Module TestMain
    Public ReadOnly Meldungen As New List(Of String)
    Public ReadOnly Antworten As New Dictionary(Of String, Action(Of Form))
    Private mTimer As Timer

    Public Sub MeldungenBestaetigen()
        If mTimer IsNot Nothing Then Return
        mTimer = New Timer With {.Interval = 200}
        AddHandler mTimer.Tick, AddressOf bestaetigen
        mTimer.Start()
    End Sub

    Public Function Hauptfenster() As MDIParent1
        If Globals.mMDIParent Is Nothing Then
            MeldungenBestaetigen()
            Dim lDaten As String = IO.Path.Combine(IO.Path.GetDirectoryName(GetType(MDIParent1).Assembly.Location))
            For Each lDatei As String In IO.Directory.GetFiles(lDaten, "Vorlage*").Concat({IO.Path.Combine(lDaten, "abbdefs.txt")})
                IO.File.Copy(lDatei, IO.Path.Combine(Application.StartupPath, IO.Path.GetFileName(lDatei)), True)
            Next
            For Each lName As String In {"SpsBausteine", "SpsBausteineF"}
                SaveSetting("RalviNia", "Files", lName, IO.Path.Combine(lDaten, If(lName.EndsWith("F"), "SpsBausteine_VFANUC.txt", "SpsBausteine_VKRC.txt")))
            Next
            Dim lProject As Type = GetType(MDIParent1).Assembly.GetType("MDIIxrario.My.MyProject")
            Dim lApp As Object = lProject.GetProperty("Application", BindingFlags.Static Or BindingFlags.NonPublic).GetValue(Nothing)
            lApp.GetType.GetProperty("InternalCommandLine", BindingFlags.Instance Or BindingFlags.NonPublic).SetValue(lApp, New ObjectModel.ReadOnlyCollection(Of String)(New String() {}))
            Dim lForms As Object = lProject.GetProperty("Forms", BindingFlags.Static Or BindingFlags.NonPublic).GetValue(Nothing)
            CType(lForms.GetType.GetProperty("MDIParent1").GetValue(lForms), MDIParent1).Show()
        End If
        Return Globals.mMDIParent
    End Function

    Private Sub bestaetigen(ByVal sender As Object, ByVal e As EventArgs)
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToArray
            Dim lName As String = f.GetType.Name
            If lName = "MessageBoxForm" Then
                Dim lText As FieldInfo = f.GetType.GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                Meldungen.Add(If(lText Is Nothing, f.Text, CStr(lText.GetValue(f))))
            ElseIf f.Modal Then
                Meldungen.Add(lName)
                If Antworten.ContainsKey(lName) Then Antworten(lName)(f) : Continue For
            Else
                Continue For
            End If
            If f.AcceptButton IsNot Nothing Then f.AcceptButton.PerformClick() Else f.Close()
        Next
    End Sub
End Module
