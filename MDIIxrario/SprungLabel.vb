' Pairs a number with a row number, both public fields set once.
Option Strict On
Public Class SprungLabel
    Public number As Integer
    Public rownum As Integer

    Public Sub New(ByVal aNumber As Integer, ByVal aRownum As Integer)
        MyBase.New()
        number = aNumber
        rownum = aRownum
    End Sub

End Class
