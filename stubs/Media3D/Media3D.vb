' Stands in for the WPF types System.Windows.Media.Media3D.Quaternion, Vector3D and Matrix3D
' (assembly PresentationCore), which Mono does not have. A plain stand-in written for this
' program, not the maker's code: only the members that Kuka.vb (EulerQuaternion) and
' JustageDlg.vb call. Matrix3D follows WPF's row-vector layout: M11..M34 with the translation in
' OffsetX, OffsetY, OffsetZ and M44 in the last row.
Namespace System.Windows.Media.Media3D

    ''' <summary>
    ''' A Quaternion declared without values has W = 0 in this stub, unlike WPF, where the default
    ''' Quaternion is the identity with W = 1.
    ''' </summary>
    Public Structure Quaternion
        Public X, Y, Z, W As Double
    End Structure

    Public Structure Vector3D
        Public X, Y, Z As Double

        Public Sub New(x As Double, y As Double, z As Double)
            Me.X = x
            Me.Y = y
            Me.Z = z
        End Sub

        Public Shared Operator -(a As Vector3D, b As Vector3D) As Vector3D
            Return New Vector3D(a.X - b.X, a.Y - b.Y, a.Z - b.Z)
        End Operator

        Public Shared Function CrossProduct(a As Vector3D, b As Vector3D) As Vector3D
            Return New Vector3D(a.Y * b.Z - a.Z * b.Y, a.Z * b.X - a.X * b.Z, a.X * b.Y - a.Y * b.X)
        End Function

        ' A zero vector gives NaN components.
        Public Sub Normalize()
            Dim l = Math.Sqrt(X * X + Y * Y + Z * Z)
            X /= l
            Y /= l
            Z /= l
        End Sub
    End Structure

    ''' <summary>
    ''' A Matrix3D declared without values is all zeros in this stub, unlike WPF, where the default
    ''' Matrix3D is the identity.
    ''' </summary>
    Public Structure Matrix3D
        Public M11, M12, M13, M14, M21, M22, M23, M24, M31, M32, M33, M34, OffsetX, OffsetY, OffsetZ, M44 As Double

        Public Sub New(m11 As Double, m12 As Double, m13 As Double, m14 As Double,
                       m21 As Double, m22 As Double, m23 As Double, m24 As Double,
                       m31 As Double, m32 As Double, m33 As Double, m34 As Double,
                       offsetX As Double, offsetY As Double, offsetZ As Double, m44 As Double)
            SetCells({m11, m12, m13, m14, m21, m22, m23, m24, m31, m32, m33, m34, offsetX, offsetY, offsetZ, m44})
        End Sub

        Public Shared ReadOnly Property Identity As Matrix3D
            Get
                Return New Matrix3D(1, 0, 0, 0, 0, 1, 0, 0, 0, 0, 1, 0, 0, 0, 0, 1)
            End Get
        End Property

        Private Function Cells() As Double()
            Return {M11, M12, M13, M14, M21, M22, M23, M24, M31, M32, M33, M34, OffsetX, OffsetY, OffsetZ, M44}
        End Function

        Private Sub SetCells(c() As Double)
            M11 = c(0) : M12 = c(1) : M13 = c(2) : M14 = c(3)
            M21 = c(4) : M22 = c(5) : M23 = c(6) : M24 = c(7)
            M31 = c(8) : M32 = c(9) : M33 = c(10) : M34 = c(11)
            OffsetX = c(12) : OffsetY = c(13) : OffsetZ = c(14) : M44 = c(15)
        End Sub

        Public Shared Function Multiply(a As Matrix3D, b As Matrix3D) As Matrix3D
            Dim x = a.Cells(), y = b.Cells(), c(15) As Double
            For i = 0 To 3
                For j = 0 To 3
                    For k = 0 To 3
                        c(i * 4 + j) += x(i * 4 + k) * y(k * 4 + j)
                    Next
                Next
            Next
            Dim res As Matrix3D
            res.SetCells(c)
            Return res
        End Function

        ' Gauss-Jordan elimination with row pivoting; a (near) zero determinant throws.
        Public Sub Invert()
            Dim a = Cells(), r = Identity.Cells(), det = 1.0
            For c = 0 To 3
                Dim p = c
                For i = c + 1 To 3
                    If Math.Abs(a(i * 4 + c)) > Math.Abs(a(p * 4 + c)) Then p = i
                Next
                If a(p * 4 + c) = 0 Then Throw New InvalidOperationException("Matrix3D is not invertible.")
                If p <> c Then
                    det = -det
                    For j = 0 To 3
                        Dim t = a(c * 4 + j) : a(c * 4 + j) = a(p * 4 + j) : a(p * 4 + j) = t
                        t = r(c * 4 + j) : r(c * 4 + j) = r(p * 4 + j) : r(p * 4 + j) = t
                    Next
                End If
                Dim piv = a(c * 4 + c)
                det *= piv
                For j = 0 To 3
                    a(c * 4 + j) /= piv
                    r(c * 4 + j) /= piv
                Next
                For i = 0 To 3
                    Dim f = a(i * 4 + c)
                    If i <> c AndAlso f <> 0 Then
                        For j = 0 To 3
                            a(i * 4 + j) -= f * a(c * 4 + j)
                            r(i * 4 + j) -= f * r(c * 4 + j)
                        Next
                    End If
                Next
            Next
            If Math.Abs(det) < 2.220446049250313E-15 Then Throw New InvalidOperationException("Matrix3D is not invertible.")
            SetCells(r)
        End Sub
    End Structure

End Namespace
