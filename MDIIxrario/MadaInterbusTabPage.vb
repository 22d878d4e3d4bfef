''' <summary>
''' Tab page titled Interbus that builds the Interbus property object from the unpacked folder and
''' shows it in a 300 by 300 PropertyGrid at (10, 10). The grid edits that object's properties in
''' place, and the public field exposes the same instance to other code.
''' </summary>
Public Class MadaInterbusTabPage
    Inherits System.Windows.Forms.TabPage

    Public mInterbusPropertyClass As MadaInterbusPropertyClass
    Private mPropertyGrid As System.Windows.Forms.PropertyGrid
    Private mIBusNamesList As System.Windows.Forms.ListBox

    Public Sub New(ByVal unzippedFolder As String)
        Me.Text = "Interbus"

        ' property grid
        mPropertyGrid = New System.Windows.Forms.PropertyGrid
        mPropertyGrid.Size = New System.Drawing.Size(300, 300)
        mPropertyGrid.Location = New Point(10, 10)
        Me.Controls.Add(mPropertyGrid)

        ' property class for interbus
        mInterbusPropertyClass = New MadaInterbusPropertyClass(unzippedFolder)
        mPropertyGrid.SelectedObject = mInterbusPropertyClass
        mPropertyGrid.CollapseAllGridItems()

    End Sub
End Class
