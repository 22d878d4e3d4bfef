' Holds a main group's name, number and subgroups, and finds a subgroup by its number, given
' either plainly or after a colon.
Imports System.Collections.Generic

Public Class UserHauptGrF

  Public mName As String

  Public mNumber As String

  Public mUnterGruppen As List(Of UserUnterGrF)

  Public Sub New()
    Me.mUnterGruppen = New List(Of UserUnterGrF)()
  End Sub

  ''' <summary>
  ''' Text with exactly one colon, such as "Name: 12", is matched on the trimmed part after it; any
  ''' other text must equal a subgroup number exactly. The first match wins, and Nothing is returned
  ''' when none matches.
  ''' </summary>
  Public Function getUnterGr(ByVal coText As String) As UserUnterGrF
    Dim UserNr As String() = coText.Split(New Char() {":"c})
    If UserNr.Length = 2 Then
      For Each uug As UserUnterGrF In Me.mUnterGruppen
        If uug.mNumber = UserNr(1).Trim Then
          Return uug
        End If
      Next
    Else
      For Each uug As UserUnterGrF In Me.mUnterGruppen
        If uug.mNumber = coText Then
          Return uug
        End If
      Next
    End If
    Return Nothing
  End Function

  Public Function getUnterGrByNo(ByVal aNumber As String) As UserUnterGrF
    For Each uug As UserUnterGrF In Me.mUnterGruppen
      If uug.mNumber = aNumber Then
        Return uug
      End If
    Next
    Return Nothing
  End Function


End Class
