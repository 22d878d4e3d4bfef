' Converts six-value poses (x, y and z position; A, B and C angles in degrees) to 4×4 homogeneous
' matrices and back, and uses them to re-express lists of coordinates in another frame. The
' constructor builds mPoint by combining the first pose with the inverse of the second, which it
' gets through PointtoM, MatInv and MtoPoint. RecalcList then parses each unit's X..C text values
' and composes them with mPoint via recalcPos, in the order chosen by mCalcTool. It writes the
' results back as text. Rotations are built as Rz(A)·Ry(B)·Rx(C), and MtoA, MtoB and MtoC recover
' the three angles.
Option Strict On
Option Explicit On

Public Class matrix

  ''' <summary>
  ''' A pose: x, y and z are the position, and a, b and c are rotations in degrees about z, y and x,
  ''' as AtoM, BtoM and CtoM use them.
  ''' </summary>
  Structure Vect3
    Dim x, y, z, a, b, c As Single
  End Structure
  Private recalcTool As Boolean = True
  Dim oldBase As Vect3
  Dim newBase As Vect3
  Dim oldTool As Vect3
  Dim newTool As Vect3
  Dim mPoint As Vect3
  Dim mCalcTool As Boolean
  ''' <summary>
  ''' mPoint becomes aCoordUnit composed with the inverse of bCoordUnit, and bCoordUnit is only
  ''' read. calcTool is kept so RecalcList can choose the order of composition.
  ''' </summary>
  Public Sub New( _
    ByVal aCoordUnit As Vect3, ByRef bCoordUnit As Vect3, ByVal calcTool As Boolean)
    Dim tmpvect As Vect3 = GetInvPos(bCoordUnit)
    mPoint = recalcPos(aCoordUnit, tmpvect)
    mCalcTool = calcTool

  End Sub
  Private Function Rad(ByVal winkel As Double) As Double
    Rad = (winkel * Math.PI / 180)
  End Function

  Private Function Deg(ByVal rad As Double) As Double
    Deg = (180 * rad / Math.PI)
  End Function

  ''' <summary>
  ''' Rotation about z by A degrees, as a 4×4 matrix; the untouched diagonal entries stay 1 from
  ''' Identitym.
  ''' </summary>
  Private Function AtoM(ByVal A As Double) As Double(,)
    Dim m As Double(,) = Identitym()
    A = Rad(A)
    m(0, 0) = Math.Cos(A)
    m(0, 1) = -Math.Sin(A)
    m(1, 0) = Math.Sin(A)
    m(1, 1) = Math.Cos(A)
    m(2, 2) = 1
    AtoM = m
  End Function

  ''' <summary>
  ''' Rotation about y: the positive sine sits in row 0 and the negative one in row 2.
  ''' </summary>
  Private Function BtoM(ByVal B As Double) As Double(,)
    Dim m As Double(,) = Identitym()
    B = Rad(B)
    m(0, 0) = Math.Cos(B)
    m(0, 2) = Math.Sin(B)
    m(2, 0) = -Math.Sin(B)
    m(2, 2) = Math.Cos(B)
    m(1, 1) = 1
    BtoM = m
  End Function

  ''' <summary>
  ''' Rotation about x, acting on rows and columns 1 and 2.
  ''' </summary>
  Private Function CtoM(ByVal C As Double) As Double(,)
    Dim m As Double(,) = Identitym()
    C = Rad(C)
    m(1, 1) = Math.Cos(C)
    m(1, 2) = -Math.Sin(C)
    m(2, 1) = Math.Sin(C)
    m(2, 2) = Math.Cos(C)
    m(0, 0) = 1
    CtoM = m
  End Function





  ''' <summary>
  ''' For a matrix Rz(A)·Ry(B)·Rx(C), m(1,0)/m(0,0) is tan A. The code adds 180° when m(0,0) is
  ''' negative, to reach the other half-circle, then folds the result into -180..180. Example: A =
  ''' -135° with B = 0 gives the ratio 1 and Atan 45°; adding 180 gives 225, which folds to -135°. A
  ''' zero m(0,0) makes the Double ratio infinite, so Atan yields ±90°.
  ''' </summary>
  Private Function MtoA(ByVal m As Double(,)) As Double
    Dim tmp As Double = 0
    MtoA = Math.Atan(m(1, 0) / m(0, 0))
    If m(0, 0) < 0 Then
      tmp = 180
    End If
    MtoA = Deg(MtoA) + tmp
    If MtoA > 180 Then
      MtoA = MtoA - 360
    End If
    If MtoA < -180 Then
      MtoA = MtoA + 360
    End If
  End Function

  ''' <summary>
  ''' m(2,0) equals -sin B, so Asin recovers B, and Asin's range keeps the result within -90..90°.
  ''' </summary>
  Private Function MtoB(ByVal m As Double(,)) As Double
    MtoB = Math.Asin(-m(2, 0))
    MtoB = Deg(MtoB)
    If MtoB > 180 Then
      MtoB = MtoB - 360
    End If
    If MtoB < -180 Then
      MtoB = MtoB + 360
    End If
  End Function

  ''' <summary>
  ''' Same method as MtoA, applied to m(2,1)/m(2,2), which is tan C.
  ''' </summary>
  Private Function MtoC(ByVal m As Double(,)) As Double
    Dim tmp As Double = 0
    MtoC = Math.Atan(m(2, 1) / m(2, 2))
    If m(2, 2) < 0 Then
      tmp = 180
    End If
    MtoC = Deg(MtoC) + tmp
    If MtoC > 180 Then
      MtoC = MtoC - 360
    End If
    If MtoC < -180 Then
      MtoC = MtoC + 360
    End If
  End Function

  ''' <summary>
  ''' Upper-left 3×3 is Rz(A)·Ry(B)·Rx(C), and the last column holds x, y and z. The bottom row is
  ''' 0, 0, 0, 1 because a new Double array starts at zero and only (3, 3) is set.
  ''' </summary>
  Private Function PointtoM(ByVal point As Vect3) As Double(,)
    Dim tmp1(3, 3), tmp2(3, 3), tmp3(3, 3), tmp4(3, 3), tmp5(3, 3) As Double
    tmp1 = AtoM(point.a)
    tmp2 = BtoM(point.b)
    tmp3 = CtoM(point.c)
    tmp4 = Multiply(Multiply(tmp1, tmp2), tmp3)
    For i As Integer = 0 To 2
      For j As Integer = 0 To 2
        tmp5(i, j) = tmp4(i, j)
      Next
    Next
    tmp5(3, 3) = 1

    tmp5(0, 3) = point.x
    tmp5(1, 3) = point.y
    tmp5(2, 3) = point.z
    PointtoM = tmp5

  End Function

  ''' <summary>
  ''' Inverse of PointtoM: angles come from the rotation part and the position from the last column,
  ''' all narrowed to Single.
  ''' </summary>
  Private Function MtoPoint(ByVal m As Double(,)) As Vect3
    With MtoPoint
      .a = CSng(MtoA(m))
      .b = CSng(MtoB(m))
      .c = CSng(MtoC(m))
      .x = CSng(m(0, 3))
      .y = CSng(m(1, 3))
      .z = CSng(m(2, 3))
    End With
  End Function

  ''' <summary>
  ''' Gives upper bounds, not counts: a 4×4 array yields 3 and 3.
  ''' </summary>
  Private Sub Find_rc(ByVal mat As Double(,), ByRef n1 As Integer, ByRef n2 As Integer)
    n1 = mat.GetUpperBound(0)
    n2 = mat.GetUpperBound(1)

  End Sub

  Private Function Identitym() As Double(,)
    Dim i, im As Integer
    Dim arrDouble(3, 3) As Double
    ' Einheitsmatrix loeschen
    For i = 0 To 3
      For im = 0 To 3
        arrDouble(i, im) = 0
      Next
      arrDouble(i, i) = 1
    Next
    Return arrDouble

  End Function

  ''' <summary>
  ''' Product of arrays of any shape, sized from their upper bounds. When the first array's column
  ''' bound differs from the second's row bound, it returns a 4×4 zero matrix instead. recalcPos
  ''' calls it with arrays declared (1, 3) and (3, 1) and reads only element (0, 0).
  ''' </summary>
  Public Function MultiplyFlex(ByVal m1 As Double(,), ByVal m2 As Double(,)) As Double(,)
    Dim tmp As Double(,) = ZeroMatrix()
    Dim summe As Double
    summe = 0
    Dim firstMatrix1Row As Integer
    Dim firstMatrix1Column As Integer
    Find_rc(m1, firstMatrix1Row, firstMatrix1Column)
    Dim firstMatrix2Row As Integer
    Dim firstMatrix2Column As Integer
    Find_rc(m2, firstMatrix2Row, firstMatrix2Column)
    If firstMatrix1Column = firstMatrix2Row Then
      Dim tmp2(firstMatrix1Row, firstMatrix2Column) As Double
      For i As Integer = 0 To firstMatrix1Row - 1
        For n As Integer = 0 To firstMatrix2Column
          For j As Integer = 0 To firstMatrix1Column
            summe += m1(i, j) * m2(j, n)

          Next
          'Systemumrechnung berechnen
          tmp2(i, n) = summe
          summe = 0
        Next
      Next
      tmp = tmp2
    End If
    Return tmp
  End Function

  ''' <summary>
  ''' The matrix product a·b.
  ''' </summary>
  Private Function Multiply(ByVal a As Double(,), ByVal b As Double(,)) As Double(,)
    Dim tmp(,) As Double = ZeroMatrix()
    ' Fixed 4×4 loops: only indices 0..3 of each input are used.
    For i As Integer = 0 To 3
      For j As Integer = 0 To 3
        For n As Integer = 0 To 3
          tmp(i, j) = tmp(i, j) + a(i, n) * b(n, j)
        Next
      Next
    Next
    Return tmp
  End Function

  Private Function ZeroMatrix() As Double(,)
    Dim i, im As Integer
    Dim arrDouble(3, 3) As Double
    ' Einheitsmatrix loeschen
    For i = 0 To 3
      For im = 0 To 3
        arrDouble(i, im) = 0
      Next
    Next
    Return arrDouble

  End Function

  ''' <summary>
  ''' Determinant by Gaussian elimination, computed as the product of the pivots. A zero pivot is
  ''' replaced by swapping in the first later column with a nonzero entry in that row, which flips
  ''' the sign; if there is no such column, the result is 0. A non-square array returns 0, the
  ''' function's default value. The input is cloned, so the caller's array is not changed.
  ''' </summary>
  Private Function det(ByVal m As Double(,)) As Double
    Dim i As Integer
    Dim iRows, iColumns As Integer
    Find_rc(m, iRows, iColumns)
    If iRows = iColumns Then
      Dim n As Integer = iRows
      det = 1
      Dim mMat2(,) As Double = CType(m.Clone, Double(,))
      For k = 0 To n
        If mMat2(k, k) = 0.0 Then
          i = k
          While (i < n) And (mMat2(k, i) = 0)
            i += 1
          End While
          If mMat2(k, i) = 0 Then
            det = 0
            Exit For
          End If
          For j = k To n
            Dim tmp As Double = mMat2(j, i)
            mMat2(j, i) = mMat2(j, k)
            mMat2(j, k) = tmp
          Next
          det *= -1
        End If
        Dim mkk As Double = mMat2(k, k)
        det *= mkk
        If k < n Then
          For i = k + 1 To n
            For j = k + 1 To n
              ' Only the trailing submatrix is updated. Column k is not cleared because no later
              ' step reads it.
              mMat2(i, j) -= mMat2(i, k) * (mMat2(k, j) / mkk)
            Next
          Next
        End If
      Next
    End If

  End Function

  ''' <summary>
  ''' Gauss–Jordan inversion using column operations. Every step applied to mat2 is repeated on
  ''' mat3, which starts as the identity, so when mat2 reaches the identity, mat3 holds the inverse.
  ''' A non-square input or a zero determinant throws.
  ''' </summary>
  Private Function MatInv(ByVal mat As Double(,)) As Double(,)
    Dim tmpanz, tmpspa As Integer
    Dim i, k, j As Integer
    Dim factor As Double
    Dim mat2(,), mat3(,) As Double
    ' Einheitsmatrix loeschen
    MatInv = Identitym()
    Find_rc(mat, tmpanz, tmpspa)
    If tmpanz = tmpspa Then
      If det(mat) = 0 Then
        Throw New Exception("Matrize mit Singularität")
      Else
        Dim n As Integer = tmpanz
        mat2 = CType(mat.Clone, Double(,))
        ReDim mat3(n, n)
        ' Ausgangsmatrizen festlegen
        For i = 0 To n
          For j = 0 To n
            mat3(j, i) = 0.0
          Next j
          mat3(i, i) = 1.0
        Next i
        For k = 0 To n
          ' A pivot below 1e-10 is repaired by adding the first later column that has an entry
          ' above 1e-10 in row k.
          If System.Math.Abs(mat2(k, k)) < 1.0E-10 Then
            For i = k + 1 To n
              If i <> k And System.Math.Abs(mat2(k, i)) > 1.0E-10 Then
                For j = 0 To n
                  mat2(j, k) = mat2(j, k) + mat2(j, i)
                  mat3(j, k) = mat3(j, k) + mat3(j, i)
                Next
                Exit For
              End If
            Next i
          End If
          ' Scales column k so the pivot becomes 1.
          factor = 1.0 / mat2(k, k)
          For j = 0 To n
            mat2(j, k) = factor * mat2(j, k)
            mat3(j, k) = factor * mat3(j, k)
          Next
          Dim tmp As Double
          ' Subtracts multiples of column k from every other column, so row k is zero except at
          ' the pivot.
          For i = 0 To n
            If i <> k Then
              tmp = mat2(k, i)
              For j = 0 To n
                mat2(j, i) = mat2(j, i) - tmp * mat2(j, k)
                mat3(j, i) = mat3(j, i) - tmp * mat3(j, k)
              Next j
            End If
          Next i
        Next k
        MatInv = mat3
      End If
    Else
      Throw New Exception("Nur für Keine Inverse gefunden")
    End If

  End Function
  ''' <summary>
  ''' Returns the pose of the inverse matrix. For a pure rotation A = 30° at the origin, it gives A
  ''' = -30°, and in general the position becomes -Rᵀ·(x, y, z).
  ''' </summary>
  Public Function GetInvPos(ByVal pos1 As Vect3) As Vect3
    Dim tmp As Double(,)
    tmp = PointtoM(pos1)
    tmp = MatInv(tmp)
    Return MtoPoint(tmp)
  End Function

  ''' <summary>
  ''' pos2 taken in the frame pos1: the rotation D·J, the translation D·pos2 + pos1.
  ''' </summary>
  Public Function recalcPos(ByVal pos1 As Vect3, ByVal pos2 As Vect3) As Vect3

    Dim oCoordSystemA(3, 3) As Double
    Dim oCoordSystemB(3, 3) As Double
    Dim oCoordSystemC(3, 3) As Double
    Dim oCoordSystemD(3, 3) As Double

    Dim oCoordSystemF(3, 3) As Double
    Dim oCoordSystemG(3, 3) As Double
    Dim oCoordSystemH(3, 3) As Double
    Dim oCoordSystemJ(3, 3) As Double

    Dim oCoordSystemM(3, 3) As Double
    Dim oCoordSystemN(3, 3) As Double
    Dim oCoordSystemP(3, 3) As Double
    Dim oCoordSystemQ(3, 3) As Double


    Dim oCoordSystemX(1, 3) As Double
    Dim oCoordSystemY(1, 3) As Double
    Dim oCoordSystemZ(1, 3) As Double

    Dim oCoordSystemX1(3, 1) As Double


    Dim oCoordSystemSumX(3, 3) As Double
    Dim oCoordSystemSumY(3, 3) As Double
    Dim oCoordSystemSumZ(3, 3) As Double

    oCoordSystemA = AtoM(pos1.a)
    oCoordSystemB = BtoM(pos1.b)
    oCoordSystemC = CtoM(pos1.c)
    oCoordSystemD = Multiply(Multiply(oCoordSystemA, oCoordSystemB), oCoordSystemC)

    oCoordSystemF = AtoM(pos2.a)
    oCoordSystemG = BtoM(pos2.b)
    oCoordSystemH = CtoM(pos2.c)
    oCoordSystemJ = Multiply(Multiply(oCoordSystemF, oCoordSystemG), oCoordSystemH)
    ' M = D·J composes pos1's rotation with pos2's, and its angles are read back with the same
    ' conventions used to build them.
    oCoordSystemM = Multiply(oCoordSystemD, oCoordSystemJ)
    recalcPos.a = CSng(MtoA(oCoordSystemM))
    recalcPos.b = CSng(MtoB(oCoordSystemM))
    recalcPos.c = CSng(MtoC(oCoordSystemM))

    ' Q is D padded to 4×4. N is a pure translation by pos1, built on a zeroed array, so P = N·Q
    ' holds D in the top left and pos1 in the last column.
    For i As Integer = 0 To 2
      For j As Integer = 0 To 2
        oCoordSystemQ(i, j) = oCoordSystemD(i, j)
      Next
    Next
    oCoordSystemQ(3, 3) = 1


    oCoordSystemN(0, 0) = 1
    oCoordSystemN(1, 1) = 1
    oCoordSystemN(2, 2) = 1
    oCoordSystemN(3, 3) = 1

    oCoordSystemN(0, 3) = pos1.x
    oCoordSystemN(1, 3) = pos1.y
    oCoordSystemN(2, 3) = pos1.z
    oCoordSystemP = Multiply(oCoordSystemN, oCoordSystemQ)

    ' Each of P's first three rows is copied into a (1, 3) array so MultiplyFlex can multiply it
    ' with the column (pos2.x, pos2.y, pos2.z, 1). The trailing 1 adds pos1. Example: D is the
    ' identity, pos1.x = 10 and pos2.x = 5 give x = 15.
    For i As Integer = 0 To 3
      oCoordSystemX(0, i) = oCoordSystemP(0, i)
      oCoordSystemY(0, i) = oCoordSystemP(1, i)
      oCoordSystemZ(0, i) = oCoordSystemP(2, i)
    Next


    oCoordSystemX1(0, 0) = pos2.x
    oCoordSystemX1(1, 0) = pos2.y
    oCoordSystemX1(2, 0) = pos2.z
    oCoordSystemX1(3, 0) = 1


    oCoordSystemSumX = MultiplyFlex(oCoordSystemX, oCoordSystemX1)
    oCoordSystemSumY = MultiplyFlex(oCoordSystemY, oCoordSystemX1)
    oCoordSystemSumZ = MultiplyFlex(oCoordSystemZ, oCoordSystemX1)

    recalcPos.x = CSng(oCoordSystemSumX(0, 0))
    recalcPos.y = CSng(oCoordSystemSumY(0, 0))
    recalcPos.z = CSng(oCoordSystemSumZ(0, 0))
  End Function

  ''' <summary>
  ''' Accepts either '.' or ',' as the decimal mark by rewriting the text to the current culture's
  ''' separator before Double.Parse; for example, "1.5" becomes "1,5" under a comma culture. Text
  ''' that cannot be parsed makes Double.Parse throw.
  ''' </summary>
  Private Function parseDouble(ByVal aText As String) As Double
    Dim point As Char = System.Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator(0)
    Select Case point
      Case CChar(",")
        aText = aText.Replace(".", ",")
      Case CChar(".")
        aText = aText.Replace(",", ".")
    End Select
    Return Double.Parse(aText)
  End Function

  ''' <summary>
  ''' Formats with the current culture, then turns ',' into '.', so 1.5 is written as "1.5" under a
  ''' comma culture as well.
  ''' </summary>
  Private Function DoubleToString(ByVal d As Double) As String
    Return d.ToString.Replace(",", ".")
  End Function

  ''' <summary>
  ''' Updates every unit in place. Pairs named X, Y, Z, A, B or C, matched without regard to case,
  ''' are parsed into a pose, composed with mPoint and written back; pairs with other names are left
  ''' unchanged.
  ''' </summary>
  Public Sub RecalcList(ByRef coordSrcUnits As ArrayList)
    Dim newCoord As New ArrayList
    For Each sru As SrcUnit In coordSrcUnits
      Dim cu As New CoordUnit(sru)

      Dim cvps As ArrayList = cu.getDatValuePairsOfSrcUnit
      ' Declared without an initializer inside the loop, so VB does not reset it. A unit lacking
      ' one of X..C reuses the previous unit's value, or 0 for the first unit.
      Dim tmpVect As Vect3
      For Each cvp As CoordValuePair In cvps
        Select Case cvp.mName.ToUpper
          Case "X"
            tmpVect.x = CSng(parseDouble(cvp.mValue))
          Case "Y"
            tmpVect.y = CSng(parseDouble(cvp.mValue))
          Case "Z"
            tmpVect.z = CSng(parseDouble(cvp.mValue))
          Case "A"
            tmpVect.a = CSng(parseDouble(cvp.mValue))
          Case "B"
            tmpVect.b = CSng(parseDouble(cvp.mValue))
          Case "C"
            tmpVect.c = CSng(parseDouble(cvp.mValue))
        End Select
      Next

      Dim recalcVect As Vect3
      ' With mCalcTool set, the unit's pose is taken within mPoint's frame; otherwise mPoint is
      ' taken within the unit's frame.
      If mCalcTool Then
        recalcVect = recalcPos(mPoint, tmpVect)
      Else
        recalcVect = recalcPos(tmpVect, mPoint)
      End If
      For Each cvp As CoordValuePair In cvps
        Select Case cvp.mName.ToUpper
          Case "X"
            cvp.mValue = DoubleToString(recalcVect.x)
          Case "Y"
            cvp.mValue = DoubleToString(recalcVect.y)
          Case "Z"
            cvp.mValue = DoubleToString(recalcVect.z)
          Case "A"
            cvp.mValue = DoubleToString(recalcVect.a)
          Case "B"
            cvp.mValue = DoubleToString(recalcVect.b)
          Case "C"
            cvp.mValue = DoubleToString(recalcVect.c)
        End Select
      Next
      ' Hands the rewritten pairs back to the CoordUnit so the source unit receives them.
      cu.setDatValuePairsOfSrcUnit(cvps)

    Next
  End Sub


End Class
