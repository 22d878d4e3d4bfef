' Collects label strings and throws instead of adding a label already present.
Imports System.Collections

Public Class UniqueLblList
  Inherits ArrayList
  Public Sub AddUnique(ByVal aElement As String)
    For Each lls As String In Me
      If aElement = lls Then
        Throw New Exception("Mehrfach Label gefunden")
      End If
    Next
    Me.Add(aElement)
  End Sub
End Class
