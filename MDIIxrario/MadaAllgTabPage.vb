''' <summary>
''' Tab page titled "Mada" that displays values from a MadaAllgPropertyClass created for the given
''' main form. An "Achsen" group shows the Extern and Intern values in disabled text boxes, and a
''' list below it shows the entries of mFreigegebeneFolgen. All controls are filled once in the
''' constructor, so later changes to the property object do not appear on the page.
''' </summary>
Public Class MadaAllgTabPage
    Inherits TabPage

    Public mMadaAllgPropertyClass As MadaAllgPropertyClass


    Public Sub New(ByVal aMainForm As MainFormExt)

        Me.Text = "Mada"

        ' Kept in a public field so other code can reach the same property object the controls
        ' were filled from.
        mMadaAllgPropertyClass = New MadaAllgPropertyClass(aMainForm)

        Dim hGrAxes As GroupBox = New GroupBox
        hGrAxes.Text = "Achsen"
        hGrAxes.Size = New System.Drawing.Size(200, 80)
        hGrAxes.Location = New System.Drawing.Point(15, 5)
        Me.Controls.Add(hGrAxes)

        Dim hBoxSize As New System.Drawing.Size(100, 16)

        Dim hLabel As Label
        Dim hTextBox As TextBox
        hLabel = New Label()
        hLabel.Text = "Extern"
        hLabel.Size = New System.Drawing.Size(65, 16)
        hLabel.Location = New System.Drawing.Point(5, 15)
        hGrAxes.Controls.Add(hLabel)

        hTextBox = New TextBox()
        hTextBox.Text = mMadaAllgPropertyClass.Extern
        hTextBox.Size = hBoxSize
        hTextBox.Location = New System.Drawing.Point(70, 15)
        ' Disabled so the value is display-only; nothing on this page writes edits back to the
        ' property object.
        hTextBox.Enabled = False
        hGrAxes.Controls.Add(hTextBox)

        hLabel = New Label
        hLabel.Text = "Intern"
        hLabel.Size = New System.Drawing.Size(65, 16)
        hLabel.Location = New System.Drawing.Point(5, 35)
        hGrAxes.Controls.Add(hLabel)

        hTextBox = New TextBox
        hTextBox.Text = mMadaAllgPropertyClass.Intern
        hTextBox.Size = hBoxSize
        hTextBox.Location = New System.Drawing.Point(70, 35)
        hTextBox.Enabled = False
        hGrAxes.Controls.Add(hTextBox)


        Dim hGrp As GroupBox = New GroupBox
        hGrp.Text = "Freigegebene Folgen"
        hGrp.Size = New System.Drawing.Size(200, 200)
        ' Placed at y 130, below the axes group, which ends at y 85 (5 + 80).
        hGrp.Location = New System.Drawing.Point(5, 130)
        Me.Controls.Add(hGrp)

        Dim hListBox As New ListBox
        hListBox.Size = New System.Drawing.Size(190, 180)
        hListBox.Location = New System.Drawing.Point(5, 15)

        ' Items are copied in order once; an empty collection leaves the list blank.
        For Each item As String In mMadaAllgPropertyClass.mFreigegebeneFolgen
            hListBox.Items.Add(item)
        Next

        hGrp.Controls.Add(hListBox)

    End Sub

End Class
