Imports System.Windows.Media.Media3D

''' <summary>
''' Dialog that turns three points per plane into a coordinate frame for each plane, combines the
''' two frames and writes the offset and angles to TbResult as "{X ..,Y ..,Z ..,A ..,B ..,C ..}".
''' </summary>
Public Class JustageDlg

    ''' <summary>
    ''' Values 0 to 3 match the column order added in New: point number, then X, Y and Z.
    ''' </summary>
    Enum SpaltNo As Integer
        no
        x
        y
        z
    End Enum

    Sub New()
        ' Dieser Aufruf ist für den Windows Form-Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        With Me.ListView1.Columns
            .Add("Punkt", 50, HorizontalAlignment.Right)
            .Add("X", 80, HorizontalAlignment.Right)
            .Add("Y", 80, HorizontalAlignment.Right)
            .Add("Z", 80, HorizontalAlignment.Right)
        End With
        Me.ListView1.FullRowSelect = True
        Me.ListView1.GridLines = True
        Me.ListView1.HideSelection = False
        Me.ListView1.Sorting = SortOrder.None

        With Me.ListView2.Columns
            .Add("Punkt", 50, HorizontalAlignment.Right)
            .Add("X", 80, HorizontalAlignment.Right)
            .Add("Y", 80, HorizontalAlignment.Right)
            .Add("Z", 80, HorizontalAlignment.Right)
        End With
        Me.ListView2.FullRowSelect = True
        Me.ListView2.GridLines = True
        Me.ListView2.HideSelection = False
        Me.ListView2.Sorting = SortOrder.None


        ' calc reads rows 0, 1 and 2 by index and sub-items 1 to 3, so each list needs exactly
        ' these three rows with the columns in this order.
        For i As Integer = 1 To 3
            Dim _row As New ListViewItem
            _row.Text = CStr(i)
            _row.SubItems.Add("0.0")
            _row.SubItems.Add("0.0")
            _row.SubItems.Add("0.0")
            Me.ListView1.Items.Add(_row)

            Dim _row2 As New ListViewItem
            _row2.Text = CStr(i)
            _row2.SubItems.Add("0.0")
            _row2.SubItems.Add("0.0")
            _row2.SubItems.Add("0.0")
            Me.ListView2.Items.Add(_row2)
        Next

    End Sub

    ''' <summary>
    ''' BtClose has DialogResult OK, so in a modal dialog this click also closes the form; calc runs
    ''' first and leaves its text in TbResult.
    ''' </summary>
    Private Sub OK_Button_Click(sender As System.Object, e As System.EventArgs) Handles BtClose.Click
        calc()
    End Sub

    ' Act machine
    Private Sub BtEinfg1_Click(sender As Object, e As System.EventArgs) Handles BtEinfg1.Click
        ' MultiSelect is off, so at most one row takes the coordinate. Only the first copied entry
        ' is used, and an empty copy list leaves the row unchanged.
        Dim _items As New ListViewItem
        For i As Integer = 0 To ListView1.Items.Count - 1 Step 1
            _items = ListView1.Items.Item(i)
            If _items.Selected Then
                Dim _pos As New E6Pos
                If Globals.mMDIParent.mCopyCoords.Count > 0 Then
                    _pos = CType(Globals.mMDIParent.mCopyCoords.Item(0), E6Pos)
                    _items.SubItems(1).Text = _pos._X
                    _items.SubItems(2).Text = _pos._Y
                    _items.SubItems(3).Text = _pos._Z
                End If
            End If
        Next
    End Sub
    Private Sub BtEinfg2_Click(sender As Object, e As System.EventArgs) Handles BtEinfg2.Click
        Dim _items As New ListViewItem
        For i As Integer = 0 To ListView2.Items.Count - 1 Step 1
            _items = ListView2.Items.Item(i)
            If _items.Selected Then
                Dim _pos As New E6Pos
                If Globals.mMDIParent.mCopyCoords.Count > 0 Then
                    _pos = CType(Globals.mMDIParent.mCopyCoords.Item(0), E6Pos)
                    _items.SubItems(1).Text = _pos._X
                    _items.SubItems(2).Text = _pos._Y
                    _items.SubItems(3).Text = _pos._Z
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Any exception, such as an out-of-range row or a failed Invert, ends up in the message box,
    ''' and TbResult keeps its previous text.
    ''' </summary>
    Private Sub calc()
        Try
            ' 1. Punkt = Origin
            Dim _pt1 As Vector3D = New Vector3D( _
                                          parseDouble(ListView1.Items.Item(0).SubItems.Item(1).Text), _
                                          parseDouble(ListView1.Items.Item(0).SubItems.Item(2).Text), _
                                          parseDouble(ListView1.Items.Item(0).SubItems.Item(3).Text))
            ' 2. Punkt falls die Linie (2 Punkte) in X-Richtung geht
            Dim _ptx As Vector3D = New Vector3D( _
                                          parseDouble(ListView1.Items.Item(1).SubItems.Item(1).Text), _
                                          parseDouble(ListView1.Items.Item(1).SubItems.Item(2).Text), _
                                          parseDouble(ListView1.Items.Item(1).SubItems.Item(3).Text))
            ' 3. Punkt falls die EBene in Y-Richtung geht
            Dim _pty As Vector3D = New Vector3D( _
                                          parseDouble(ListView1.Items.Item(2).SubItems.Item(1).Text), _
                                          parseDouble(ListView1.Items.Item(2).SubItems.Item(2).Text), _
                                          parseDouble(ListView1.Items.Item(2).SubItems.Item(3).Text))

            ' _pt1 -> _ptx -> X
            ' _pt1 -> _pty -> Y
            '             |
            '               ->Z
            Dim _v1 As Vector3D = _ptx - _pt1
            Dim _v2 As Vector3D = _pty - _pt1
            ' Z is normal to the plane, and Y = Z x X lies in the plane at right angles to X,
            ' giving a right-handed set. For coincident or collinear points, such as the default
            ' "0.0" rows, the cross product is zero and Normalize gives NaN components instead of
            ' throwing.
            Dim _vz As Vector3D = Vector3D.CrossProduct(_v1, _v2)
            Dim _vy As Vector3D = Vector3D.CrossProduct(_vz, _v1)
            ' Vector3D is a structure, so this copy is taken before normalizing and is reassigned
            ' from the normalized _v1 below.
            Dim _vx As Vector3D = _v1
            _v1.Normalize()
            _vy.Normalize()
            _vz.Normalize()
            _vx = _v1
            _vy = _vy
            _vz = _vz

            ' Each row holds one axis and the last row holds the origin. Under the row-vector
            ' convention, local (1,0,0) maps to origin + X.
            Dim _mat1 As New Matrix3D(_vx.X, _vx.Y, _vx.Z, 0.0, _
                                      _vy.X, _vy.Y, _vy.Z, 0.0, _
                                      _vz.X, _vz.Y, _vz.Z, 0.0, _
                                      _pt1.X, _pt1.Y, _pt1.Z, 1.0)


            ' 2. Ebene muss wieder justiert werden
            ' 1. Punkt = Origin
            Dim _pt12 As Vector3D = New Vector3D( _
                                          parseDouble(ListView2.Items.Item(0).SubItems.Item(1).Text), _
                                          parseDouble(ListView2.Items.Item(0).SubItems.Item(2).Text), _
                                          parseDouble(ListView2.Items.Item(0).SubItems.Item(3).Text))
            ' 2. Punkt falls die Linie (2 Punkte) in X-Richtung geht
            Dim _ptx2 As Vector3D = New Vector3D( _
                                          parseDouble(ListView2.Items.Item(1).SubItems.Item(1).Text), _
                                          parseDouble(ListView2.Items.Item(1).SubItems.Item(2).Text), _
                                          parseDouble(ListView2.Items.Item(1).SubItems.Item(3).Text))
            ' 3. Punkt falls die EBene in Y-Richtung geht
            Dim _pty2 As Vector3D = New Vector3D( _
                                          parseDouble(ListView2.Items.Item(2).SubItems.Item(1).Text), _
                                          parseDouble(ListView2.Items.Item(2).SubItems.Item(2).Text), _
                                          parseDouble(ListView2.Items.Item(2).SubItems.Item(3).Text))

            ' _pt1 -> _ptx -> X
            ' _pt1 -> _pty -> Y
            '             |
            '               ->Z
            Dim _v12 As Vector3D = _ptx2 - _pt12
            Dim _v22 As Vector3D = _pty2 - _pt12
            Dim _vz2 As Vector3D = Vector3D.CrossProduct(_v12, _v22)
            Dim _vy2 As Vector3D = Vector3D.CrossProduct(_vz2, _v12)
            Dim _vx2 As Vector3D = _v12
            _v12.Normalize()
            _vy2.Normalize()
            _vz2.Normalize()
            _vx2 = _v12
            _vy2 = _vy2
            _vz2 = _vz2

            Dim _mat2 As New Matrix3D(_vx2.X, _vx2.Y, _vx2.Z, 0.0, _
                                      _vy2.X, _vy2.Y, _vy2.Z, 0.0, _
                                      _vz2.X, _vz2.Y, _vz2.Z, 0.0, _
                                      _pt12.X, _pt12.Y, _pt12.Z, 1.0)
            ' Matrix3D.Invert throws when the matrix has no inverse; that exception is caught
            ' below.
            _mat2.Invert()

            Dim _resmat As Matrix3D = Matrix3D.Multiply(_mat1, _mat2)
            ' hier Rotationen rausziehen
            ' Mat.A + " " + Mat.B + " " + Mat.C
            ' YAW PITCH ROLL

            Dim Yaw As Double = 0.0
            Dim Pitch As Double = 0.0
            Dim Roll As Double = 0.0

            ' current Euler angle z-axis rotation (Yaw degrees)
            Yaw = Math.Atan2(_resmat.M12, _resmat.M11) * 180.0 / Math.PI

            ' Wenn der Pitch nahe +90 / -90 ist siehe: http://www.geometrictools.com/Documentation/EulerAngles.pdf
            ' current Euler angle y-axis rotation (Pitch degrees)
            Pitch = Math.Atan2(-_resmat.M13, _
                               Math.Sqrt(Math.Pow(_resmat.M11, 2) + Math.Pow(_resmat.M12, 2))) * 180.0 / Math.PI
            ' current Euler angle x-axis rotation (Roll degrees)
            Roll = Math.Atan2(_resmat.M23, _resmat.M33) * 180.0 / Math.PI

            Dim _res As String
            _res = "{"
            ' ToString uses the invariant culture, so the decimal separator is always a point.
            _res = _res & "X " & _resmat.OffsetX.ToString(Globalization.CultureInfo.InvariantCulture)
            _res = _res & ",Y " & _resmat.OffsetY.ToString(Globalization.CultureInfo.InvariantCulture)
            _res = _res & ",Z " & _resmat.OffsetZ.ToString(Globalization.CultureInfo.InvariantCulture)
            _res = _res & ",A " & Yaw.ToString(Globalization.CultureInfo.InvariantCulture)
            _res = _res & ",B " & Pitch.ToString(Globalization.CultureInfo.InvariantCulture)
            _res = _res & ",C " & Roll.ToString(Globalization.CultureInfo.InvariantCulture) & "}"
            Me.TbResult.Text = _res

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub
End Class
