''' <summary>
''' Shows an expert fold: its name, the text after "VEXPERT" in the view row, and its code lines.
''' The caller rebuilds the fold from TbExpertName and TbExpertCode after OK.
''' </summary>
Public Class ExpertFoldDlg

    Public Sub New(ByVal aMovUnit As MovUnit, ByVal aRow As String)
        InitializeComponent()
        TbExpertName.Text = aMovUnit.parseExpertRow(aRow)(0)
        Dim lLines As New List(Of String)
        For Each lSru As SrcUnit In aMovUnit.mSrcUnit.mSrcUnits
            For Each lLine As String In lSru.GetLines()
                lLines.Add(lLine.Trim)
            Next
        Next
        TbExpertCode.Lines = lLines.ToArray
    End Sub

End Class
