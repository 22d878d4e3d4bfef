''' <summary>
''' CalDlg for Fanuc points: the answer goes to Globals.mCalValuesF for ProgUnit.recalPdat, whose
''' modes 1, 2 and 3 set, add and switch the sign.
''' </summary>
Public Class CalDlgF
    Inherits CalDlg

    Protected Overrides Function getNamen() As String()
        Return {"X", "Y", "Z", "W", "P", "R", "E1", "E2", "E3", "G2/J1", "G3/J1", "G4/J1", "G5/J1"}
    End Function

    Protected Overrides Sub setCalValues(ByVal m() As Integer, ByVal v() As Double)
        Dim cr = Function(i As Integer) New CalrecF With {.mode = m(i), .value = v(i)}
        Dim r As CalDlgRecF
        With r
            .xdat = cr(0) : .ydat = cr(1) : .zdat = cr(2) : .wdat = cr(3) : .pdat = cr(4) : .rdat = cr(5) : .g1E1 = cr(6)
            .g1E2 = cr(7) : .g1E3 = cr(8) : .g2dat = cr(9) : .g3dat = cr(10) : .g4dat = cr(11) : .g5dat = cr(12)
        End With
        mCalValuesF = r
    End Sub

End Class
