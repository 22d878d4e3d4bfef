''' <summary>
''' Holds one robot target entirely as strings and renders it as one declaration line. The frame
''' supplies position and quaternion values, the four cf fields form the third group and the six eax
''' fields form the last group. The constructor sets every string field to empty and creates the
''' frame, so createAbbPosLine can dereference frame and concatenate without null fields.
''' </summary>
Public Class AbbPos
    Public index As Integer
    Public pos As String
    Public frame As AbbFrame
    Public cf1 As String
    Public cf4 As String
    Public cf6 As String
    Public cfx As String

    Public eax_a As String
    Public eax_b As String
    Public eax_c As String
    Public eax_d As String
    Public eax_e As String
    Public eax_f As String

    Public Sub New()
        pos = ""
        cf1 = ""
        cf4 = ""
        cf6 = ""
        cfx = ""
        eax_a = ""
        eax_b = ""
        eax_c = ""
        eax_d = ""
        eax_e = ""
        eax_f = ""

        frame = New AbbFrame
    End Sub
    Public Function createAbbPosLine() As String
        ' Values are joined exactly as stored, with no number formatting, in the shape
        ' name:=[[x,y,z],[q1w,q2,q3,q4],[cf1,cf4,cf6,cfx],[eax_a,eax_b,eax_c,eax_d,eax_e,eax_f]];
        ' ending in a semicolon.
        Return Me.pos & ":=[" _
                                    & "[" & Me.frame.x & "," & Me.frame.y & "," & Me.frame.z & "]," _
                                    & "[" & Me.frame.q1w & "," & Me.frame.q2 & "," & Me.frame.q3 & "," & Me.frame.q4 & "]," _
                                    & "[" & Me.cf1 & "," & Me.cf4 & "," & Me.cf6 & "," & Me.cfx & "]," _
                                    & "[" & Me.eax_a & "," & Me.eax_b & "," & Me.eax_c & "," & Me.eax_d & "," _
                                    & Me.eax_e & "," & Me.eax_f & "]];"

    End Function

End Class
