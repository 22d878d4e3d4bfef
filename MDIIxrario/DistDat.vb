''' <summary>
''' Carries two labelled points' coordinates as text, which DistanceDlg displays and parses to
''' compute their distance.
''' </summary>
Public Class DistDat
    Public p1 As String
    Public x1 As String
    Public y1 As String
    Public z1 As String
    Public p2 As String
    Public x2 As String
    Public y2 As String
    Public z2 As String

End Class
