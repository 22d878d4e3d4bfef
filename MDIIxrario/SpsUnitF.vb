''' <summary>
''' Declares an empty public class with no members.
''' </summary>
Public Class SpsUnitF
End Class
