''' <summary>
''' Two plain data holders: PDat keeps one record's values in public fields, with text starting
''' empty and its two flags starting False and True, while UfUt pairs two strings set by its
''' constructor.
''' </summary>
Public Class PDat
    'Pos
    Public index As Integer
    Public no As String = ""
    Public handOn As Boolean = False
    Public isXyz As Boolean = True
    Public UF As String = ""
    Public UT As String = ""
    Public Config As String = ""
    Public XJ1 As String = ""
    Public YJ2 As String = ""
    Public ZJ3 As String = ""
    Public WJ4 As String = ""
    Public PJ5 As String = ""
    Public RJ6 As String = ""
    'doxyz
    Public Gp1E1 As String = ""
    Public Gp1E2 As String = ""
    Public Gp1E3 As String = ""
    Public UF2 As String = ""
    Public UT2 As String = ""
    ''' <summary>
    ''' Groups 2 to 5 each repeat the same three-field pattern, one pair of UF/UT strings plus one
    ''' Gp J string.
    ''' </summary>
    Public Gp2J As String = ""
    Public UF3 As String = ""
    Public UT3 As String = ""
    Public Gp3J As String = ""
    Public UF4 As String = ""
    Public UT4 As String = ""
    Public Gp4J As String = ""
    Public UF5 As String = ""
    Public UT5 As String = ""
    Public Gp5J As String = ""
End Class

Public Class UfUt
    ''' <summary>
    ''' Both fields are public, so callers can still change them after construction.
    ''' </summary>
    Public Sub New(ByVal aUf As String, ByVal aUt As String)
        Uf = aUf
        Ut = aUt
    End Sub
    Public Uf As String
    Public Ut As String
End Class
