' Stand-in for Managed DirectX's math types (namespace Microsoft.DirectX), only the members the viewer
' (FendaLor) calls. They compute real values in Direct3D's row-vector convention: a point is a row
' vector multiplied from the left (v · M), translations sit in M41..M43, and Multiply(a, b) applies a
' first, then b.
Namespace Microsoft.DirectX

    Public Structure Vector3
        Public X, Y, Z As Single

        Public Sub New(ByVal x As Single, ByVal y As Single, ByVal z As Single)
            Me.X = x : Me.Y = y : Me.Z = z
        End Sub

        Public Shared Operator +(ByVal a As Vector3, ByVal b As Vector3) As Vector3
            Return New Vector3(a.X + b.X, a.Y + b.Y, a.Z + b.Z)
        End Operator
        Public Shared Operator -(ByVal a As Vector3, ByVal b As Vector3) As Vector3
            Return New Vector3(a.X - b.X, a.Y - b.Y, a.Z - b.Z)
        End Operator
        Public Shared Operator *(ByVal a As Vector3, ByVal f As Single) As Vector3
            Return New Vector3(a.X * f, a.Y * f, a.Z * f)
        End Operator

        Public Shared Function Transform(ByVal v As Vector3, ByVal m As Matrix) As Vector4
            Return New Vector4(v.X * m.M11 + v.Y * m.M21 + v.Z * m.M31 + m.M41, v.X * m.M12 + v.Y * m.M22 + v.Z * m.M32 + m.M42,
                               v.X * m.M13 + v.Y * m.M23 + v.Z * m.M33 + m.M43, v.X * m.M14 + v.Y * m.M24 + v.Z * m.M34 + m.M44)
        End Function

        ''' <summary>
        ''' Dot, Cross and Normalize are Friend in this stub, so only code in this assembly can call
        ''' them, unlike Managed DirectX, where they are public.
        ''' </summary>
        Friend Shared Function Dot(ByVal a As Vector3, ByVal b As Vector3) As Single
            Return a.X * b.X + a.Y * b.Y + a.Z * b.Z
        End Function
        Friend Shared Function Cross(ByVal a As Vector3, ByVal b As Vector3) As Vector3
            Return New Vector3(a.Y * b.Z - a.Z * b.Y, a.Z * b.X - a.X * b.Z, a.X * b.Y - a.Y * b.X)
        End Function
        Friend Shared Function Normalize(ByVal a As Vector3) As Vector3
            Return a * CSng(1 / Math.Sqrt(Dot(a, a)))
        End Function
    End Structure

    Public Structure Vector4
        Public X, Y, Z, W As Single

        Public Sub New(ByVal x As Single, ByVal y As Single, ByVal z As Single, ByVal w As Single)
            Me.X = x : Me.Y = y : Me.Z = z : Me.W = w
        End Sub
    End Structure

    Public Structure Matrix
        Public M11, M12, M13, M14, M21, M22, M23, M24, M31, M32, M33, M34, M41, M42, M43, M44 As Single

        Private Shared Function Make(ParamArray v() As Single) As Matrix
            Return New Matrix With {.M11 = v(0), .M12 = v(1), .M13 = v(2), .M14 = v(3), .M21 = v(4), .M22 = v(5), .M23 = v(6), .M24 = v(7),
                                    .M31 = v(8), .M32 = v(9), .M33 = v(10), .M34 = v(11), .M41 = v(12), .M42 = v(13), .M43 = v(14), .M44 = v(15)}
        End Function

        Private Function Values() As Single()
            Return {M11, M12, M13, M14, M21, M22, M23, M24, M31, M32, M33, M34, M41, M42, M43, M44}
        End Function

        Public Shared ReadOnly Property Identity As Matrix
            Get
                Return Make(1, 0, 0, 0, 0, 1, 0, 0, 0, 0, 1, 0, 0, 0, 0, 1)
            End Get
        End Property

        Public Shared Function Multiply(ByVal a As Matrix, ByVal b As Matrix) As Matrix
            Dim x() As Single = a.Values(), y() As Single = b.Values(), r(15) As Single
            For i As Integer = 0 To 3
                For j As Integer = 0 To 3
                    For k As Integer = 0 To 3
                        r(i * 4 + j) += x(i * 4 + k) * y(k * 4 + j)
                    Next
                Next
            Next
            Return Make(r)
        End Function

        Public Shared Function Translation(ByVal x As Single, ByVal y As Single, ByVal z As Single) As Matrix
            Return Make(1, 0, 0, 0, 0, 1, 0, 0, 0, 0, 1, 0, x, y, z, 1)
        End Function
        Public Shared Function Translation(ByVal v As Vector3) As Matrix
            Return Translation(v.X, v.Y, v.Z)
        End Function

        Public Shared Function RotationX(ByVal angle As Single) As Matrix
            Dim c As Single = CSng(Math.Cos(angle)), s As Single = CSng(Math.Sin(angle))
            Return Make(1, 0, 0, 0, 0, c, s, 0, 0, -s, c, 0, 0, 0, 0, 1)
        End Function
        Public Shared Function RotationY(ByVal angle As Single) As Matrix
            Dim c As Single = CSng(Math.Cos(angle)), s As Single = CSng(Math.Sin(angle))
            Return Make(c, 0, -s, 0, 0, 1, 0, 0, s, 0, c, 0, 0, 0, 0, 1)
        End Function
        Public Shared Function RotationZ(ByVal angle As Single) As Matrix
            Dim c As Single = CSng(Math.Cos(angle)), s As Single = CSng(Math.Sin(angle))
            Return Make(c, s, 0, 0, -s, c, 0, 0, 0, 0, 1, 0, 0, 0, 0, 1)
        End Function

        Public Shared Function RotationQuaternion(ByVal q As Quaternion) As Matrix
            Return Make(1 - 2 * (q.Y * q.Y + q.Z * q.Z), 2 * (q.X * q.Y + q.Z * q.W), 2 * (q.X * q.Z - q.Y * q.W), 0,
                        2 * (q.X * q.Y - q.Z * q.W), 1 - 2 * (q.X * q.X + q.Z * q.Z), 2 * (q.Y * q.Z + q.X * q.W), 0,
                        2 * (q.X * q.Z + q.Y * q.W), 2 * (q.Y * q.Z - q.X * q.W), 1 - 2 * (q.X * q.X + q.Y * q.Y), 0,
                        0, 0, 0, 1)
        End Function

        ' zAxis points from the eye into the view (left-handed) or out of it (right-handed).
        Private Shared Function LookAt(ByVal eye As Vector3, ByVal zAxis As Vector3, ByVal up As Vector3) As Matrix
            Dim z As Vector3 = Vector3.Normalize(zAxis)
            Dim x As Vector3 = Vector3.Normalize(Vector3.Cross(up, z))
            Dim y As Vector3 = Vector3.Cross(z, x)
            Return Make(x.X, y.X, z.X, 0, x.Y, y.Y, z.Y, 0, x.Z, y.Z, z.Z, 0,
                        -Vector3.Dot(x, eye), -Vector3.Dot(y, eye), -Vector3.Dot(z, eye), 1)
        End Function
        Public Shared Function LookAtLH(ByVal eye As Vector3, ByVal target As Vector3, ByVal up As Vector3) As Matrix
            Return LookAt(eye, target - eye, up)
        End Function
        Public Shared Function LookAtRH(ByVal eye As Vector3, ByVal target As Vector3, ByVal up As Vector3) As Matrix
            Return LookAt(eye, eye - target, up)
        End Function

        Public Shared Function PerspectiveFovRH(ByVal fovY As Single, ByVal aspect As Single, ByVal zNear As Single, ByVal zFar As Single) As Matrix
            Dim yScale As Single = CSng(1 / Math.Tan(fovY / 2))
            Return Make(yScale / aspect, 0, 0, 0, 0, yScale, 0, 0, 0, 0, zFar / (zNear - zFar), -1, 0, 0, zNear * zFar / (zNear - zFar), 0)
        End Function
    End Structure

    Public Structure Quaternion
        Public X, Y, Z, W As Single

        Public Sub New(ByVal x As Single, ByVal y As Single, ByVal z As Single, ByVal w As Single)
            Me.X = x : Me.Y = y : Me.Z = z : Me.W = w
        End Sub

        Public Shared ReadOnly Property Identity As Quaternion
            Get
                Return New Quaternion(0, 0, 0, 1)
            End Get
        End Property

        ' a * b turns by a first, then by b, so RotationQuaternion(a * b) = RotationQuaternion(a) · RotationQuaternion(b).
        Public Shared Operator *(ByVal a As Quaternion, ByVal b As Quaternion) As Quaternion
            Return New Quaternion(b.W * a.X + a.W * b.X + b.Y * a.Z - b.Z * a.Y, b.W * a.Y + a.W * b.Y + b.Z * a.X - b.X * a.Z,
                                  b.W * a.Z + a.W * b.Z + b.X * a.Y - b.Y * a.X, b.W * a.W - b.X * a.X - b.Y * a.Y - b.Z * a.Z)
        End Operator

        Public Shared Function Normalize(ByVal q As Quaternion) As Quaternion
            Dim f As Single = CSng(1 / Math.Sqrt(q.X * q.X + q.Y * q.Y + q.Z * q.Z + q.W * q.W))
            Return New Quaternion(q.X * f, q.Y * f, q.Z * f, q.W * f)
        End Function

        Public Shared Function RotationAxis(ByVal axis As Vector3, ByVal angle As Single) As Quaternion
            Dim v As Vector3 = Vector3.Normalize(axis) * CSng(Math.Sin(angle / 2))
            Return New Quaternion(v.X, v.Y, v.Z, CSng(Math.Cos(angle / 2)))
        End Function

        ' The inverse of Matrix.RotationQuaternion for the rotation part of m.
        Public Shared Function RotationMatrix(ByVal m As Matrix) As Quaternion
            Dim t As Single = m.M11 + m.M22 + m.M33, s As Single
            If t > 0 Then
                s = CSng(Math.Sqrt(t + 1) * 2)
                Return New Quaternion((m.M23 - m.M32) / s, (m.M31 - m.M13) / s, (m.M12 - m.M21) / s, s / 4)
            ElseIf m.M11 >= m.M22 And m.M11 >= m.M33 Then
                s = CSng(Math.Sqrt(1 + m.M11 - m.M22 - m.M33) * 2)
                Return New Quaternion(s / 4, (m.M12 + m.M21) / s, (m.M13 + m.M31) / s, (m.M23 - m.M32) / s)
            ElseIf m.M22 >= m.M33 Then
                s = CSng(Math.Sqrt(1 + m.M22 - m.M11 - m.M33) * 2)
                Return New Quaternion((m.M12 + m.M21) / s, s / 4, (m.M23 + m.M32) / s, (m.M31 - m.M13) / s)
            End If
            s = CSng(Math.Sqrt(1 + m.M33 - m.M11 - m.M22) * 2)
            Return New Quaternion((m.M13 + m.M31) / s, (m.M23 + m.M32) / s, s / 4, (m.M12 - m.M21) / s)
        End Function
    End Structure
End Namespace
