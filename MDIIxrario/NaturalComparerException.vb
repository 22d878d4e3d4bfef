''' <summary>
''' Exception that carries only a caller-supplied message, passed straight to the base class.
''' </summary>
Public Class NaturalComparerException
	Inherits System.Exception

	Public Sub New(ByVal msg As String)
		MyBase.New(msg)
	End Sub

End Class
