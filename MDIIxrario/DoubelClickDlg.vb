''' <summary>
''' Hint with a "don't show again" box whose state the callers store in the settings. Text 1 is the
''' introduction of the automatic test; any other number gives the hint for a double click on a
''' line without a dialog.
''' </summary>
Public Class DoubelClickDlg

    Public Sub New(ByVal aTextNr As Integer)
        InitializeComponent()
        Dim lEnglish As Boolean = mMDIParent.mSettings.English
        If aTextNr = 1 Then
            If lEnglish Then
                Label1.Text = "Automatic test: choose an unpacked reference archive. Its program files are translated in a copy under My Documents\AutoTestIst and compared with the originals; translation errors and differences are written to My Documents\Protokol\protokol.txt."
            Else
                Label1.Text = "Automatischer Test: Wählen Sie ein entpacktes Referenzarchiv. Seine Programmdateien werden in einer Kopie unter Eigene Dateien\AutoTestIst übersetzt und mit den Originalen verglichen; Übersetzungsfehler und Unterschiede stehen in Eigene Dateien\Protokol\protokol.txt."
            End If
        ElseIf lEnglish Then
            Label1.Text = "A double click opens the dialog of a movement, an expert fold or a USER line, or the file of an UP or macro call. There is no dialog for this line."
        Else
            Label1.Text = "Ein Doppelklick öffnet den Dialog einer Bewegung, eines Expertenfolds oder einer USER-Zeile oder die Datei eines UP- oder Makroaufrufs. Für diese Zeile gibt es keinen Dialog."
        End If
        If lEnglish Then
            CheckBox1.Text = "Don't show this hint again"
            Me.Text = "Hint"
        End If
    End Sub

End Class
