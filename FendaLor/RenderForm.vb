' Shows a set of poses read from a text file as small coordinate crosses in a Direct3D view,
' joined by a path line, over a ground grid with three axis cones. Loading fills mPointData;
' InitializeGraphics then creates the device, and setupContent sizes one vertex buffer from the
' point count and fills it through createVertices, after which Render draws fixed slices of that
' buffer. The buffer layout is shared state that CreateVertexBuffer, createVertices and Render
' must all agree on: grid lines first, then three 54-vertex cones, then six vertices per point,
' then one path vertex per point. Mouse drags and keys change the world and view matrices or the
' selected point, and a selection change through setSelpoint or F1/F2 rebuilds the vertices to
' recolour the highlighted cross. A device Reset, from a resize or a lost device, is followed by
' setupContent so the buffer and render states are rebuilt.
Imports Microsoft.DirectX
Imports Microsoft.DirectX.Direct3D


''' <summary>
''' Holds the device, the loaded points and all view state; startView must run before any rendering
''' because it creates the lists, sets the sizes and creates the device.
''' </summary>
Public Class RenderForm

    ''' <summary>
    ''' Stays Nothing if every creation attempt in InitializeGraphics fails; the mouse handlers test
    ''' it before rendering.
    ''' </summary>
    Private m_Device As Device
#Region "Properties"
    ''' <summary>
    ''' Counts the device resets made by OnSize, only for the console log.
    ''' </summary>
    Private mresetcounter As Integer
    Private mTriangles As Integer
    ''' <summary>
    ''' Vertex count of the grid-and-Z-axis block at the start of the buffer: four per grid line
    ''' pair plus two for the Z axis, 86 with the default sizes.
    ''' </summary>
    Private mLineVertices As Integer
    ''' <summary>
    ''' Six cross vertices per loaded point, computed in CreateVertexBuffer.
    ''' </summary>
    Friend mDataVertices As Integer
    ''' <summary>
    ''' First buffer index of the path vertices, placed after the grid, the three cones and all
    ''' point crosses.
    ''' </summary>
    Private mPathVerticesIndex As Integer
    Private mMaterialRed As Material
    Private mMaterialGreen As Material
    Private mMaterialBlue As Material
    Private mMaterialDefault As Material

    ''' <summary>
    ''' Created in the default pool and recreated by setupContent after every Reset.
    ''' </summary>
    Private m_VertexBuffer As VertexBuffer


    ''' <summary>
    ''' Pose of one point: n is the point number from the file, x/y/z the position, and a/b/c angles
    ''' in radians that createVertices applies as rotations about X, then Y, then Z, before
    ''' translating.
    ''' </summary>
    Public Structure PointData
        Public n As Int32
        Public x As Single
        Public y As Single
        Public z As Single
        Public a As Single
        Public b As Single
        Public c As Single
    End Structure

    ''' <summary>
    ''' Points in file order; the list index, not n, is what miSelected and the buffer layout use.
    ''' </summary>
    Friend mPointData As List(Of PointData)

    ''' <summary>
    ''' The three fixed cone poses, rebuilt by createBasePoints.
    ''' </summary>
    Private mBasePoints As List(Of PointData)


    ''' <summary>
    ''' Half length of the grid lines; the grid spans -mLineLength to +mLineLength on X and Y.
    ''' </summary>
    Private mLineLength As Single
    ''' <summary>
    ''' Spacing of the grid lines and also the distance of the axis cones from the origin.
    ''' </summary>
    Private mGridWidth As Single

    ''' <summary>
    ''' Index into mPointData of the highlighted point; MakeLocation colours that cross in pure red,
    ''' green and blue.
    ''' </summary>
    Private miSelected As Int32
    Private mXColor As Color
    Private mYColor As Color
    Private mZColor As Color
    Private mPathColor As Color

    ''' <summary>
    ''' Scale unit for crosses and cones (10 by default): cross arms are about 10*aF long, cones
    ''' have radius aF and height 4*aF.
    ''' </summary>
    Private aF As Single
    ''' <summary>
    ''' Vertices per point cross (6); each cone uses nBasePointVertices (54).
    ''' </summary>
    Private nLocVertices As Int32
    Private nBasePointVertices As Int32

    ' Mouse manouvering parameters
    Private mMouseDown As Boolean
    ''' <summary>
    ''' Base of the application-defined Windows message range; WndProc reacts to WM_USER + 1.
    ''' </summary>
    Public Const WM_USER As Integer = &H400&

    ' View parameters
    Private mMatrixWorld As Matrix
    Private mMatrixView As Matrix

    ''' <summary>
    ''' Eye distance along Z; zoom changes it, and MousePan and zoom rebuild the view from it and
    ''' the pan offsets.
    ''' </summary>
    Private mEyeZ As Single
    Private mPanX As Single
    Private mPanY As Single

    Private mEyePt As Vector3
    Private mLookatPt As Vector3
    Private mUpVec As Vector3

    ''' <summary>
    ''' Snapshot of the world matrix at mouse-down; MouseRotate composes onto this rather than the
    ''' current matrix, so a drag is measured from where it began.
    ''' </summary>
    Private mTempMatrixWorld As Matrix

    ' Various 3d transformation state numbers
    Private mMousePoint As Point
    Private mDelta As Integer

    ''' <summary>
    ''' Kept so OnSize and PreRender can Reset the device with updated back-buffer sizes.
    ''' </summary>
    Private mPresentParameters As PresentParameters

#End Region

#Region "Management"
#Region "Windows"

    ''' <summary>
    ''' Linear search for the first point whose file number equals aPNo; returns its list index, or
    ''' -1 when nothing matches or no list exists yet. Example: points numbered 10, 20, 30 and aPNo
    ''' 20 give 1.
    ''' </summary>
    Private Function getPNoIndex(ByVal aPNo As Int32) As Int32
        Dim i As Int32 = 0
        If Me.mPointData Is Nothing Then Return -1
        For i = 0 To Me.mPointData.Count - 1
            If Me.mPointData(i).n = aPNo Then
                Return i
            End If
        Next
        Return -1
    End Function

    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        Dim sel As Int32
        Select Case m.Msg
            ' WParam carries a point number from the file, not a list index. Numbers that are
            ' not found are ignored, and the message still goes on to the base handler. Mono posts
            ' its own mouse-enter as the same number with WParam 0, which selects nothing.
            Case WM_USER + 1
                sel = getPNoIndex(m.WParam)
                ' And evaluates both sides; a WParam of zero is refused even when a point numbered
                ' 0 exists.
                If sel <> -1 And m.WParam <> IntPtr.Zero Then
                    setSelpoint(sel)
                End If
        End Select
        MyBase.WndProc(m)
    End Sub
    ''' <summary>
    ''' Requires a valid list index. The cross colours are baked into the vertices, so the whole
    ''' buffer is rebuilt to move the highlight; Invalidate then triggers a repaint.
    ''' </summary>
    Private Sub setSelpoint(ByVal i As Int32)
        Me.miSelected = i

        Me.LabelPunktNr.Text = "Aktueller Punkt/Current: " + Me.mPointData(i).n.ToString()
        Me.createVertices()
        Me.Invalidate()
    End Sub
#End Region
#Region "Grafics Init"
    ''' <summary>
    ''' The back buffer matches pic3d's current size; a 16-bit depth buffer is requested because
    ''' setupContent turns on Z testing.
    ''' </summary>
    Protected Sub InitPresentParams()
        'Defining PresentationParameters for the device
        With mPresentParameters
            .Windowed = True
            .SwapEffect = SwapEffect.Discard
            .EnableAutoDepthStencil = True
            .AutoDepthStencilFormat = DepthFormat.D16
            .BackBufferWidth = pic3d.Width
            .BackBufferHeight = pic3d.Height
        End With

    End Sub


    ''' <summary>
    ''' Tries hardware vertex processing, then software vertex processing, then the reference
    ''' rasterizer, swallowing the first two failures. Returns False only when all three fail, after
    ''' telling the user. Must run after the points are loaded, because setupContent sizes the
    ''' vertex buffer from their count.
    ''' </summary>
    Public Function InitializeGraphics() As Boolean
        ' First off let's set the presenting parameters for the device
        InitPresentParams()

        Try
            ' Now let's see if we can create a device
            ' We can pass in 0 for the adapter ordinal to get the default adapter
            Me.m_Device = New Device(0, DeviceType.Hardware, pic3d, CreateFlags.HardwareVertexProcessing, New PresentParameters(0) {mPresentParameters})
        Catch
        End Try

        If (Me.m_Device Is Nothing) Then
            Try
                Me.m_Device = New Device(0, DeviceType.Hardware, pic3d, CreateFlags.SoftwareVertexProcessing, New PresentParameters(0) {mPresentParameters})
            Catch
            End Try
        End If

        If (Me.m_Device Is Nothing) Then

            Try
                ' If that failed lets try to use the REF driver
                ' If we have a hardware device we can't (legally) ship the reference rasterizer
                ' for end users but it's nice to use for testing. This function does not work 
                ' on computers that don't have the DirectX SDK installed.
                Me.m_Device = New Device(0, DeviceType.Reference, pic3d, CreateFlags.SoftwareVertexProcessing, New PresentParameters(0) {mPresentParameters})
            Catch e As Exception
                ' Display an error dialog
                MessageBox.Show("Error initializing Direct3D" + ControlChars.NewLine + ControlChars.NewLine + e.Message, "Direct3D Error", MessageBoxButtons.OK)
                MsgBox("Visualization needs Direct3D:" + ControlChars.NewLine + "http://www.microsoft.com/download/en/details.aspx?id=8109")

                Return False
            End Try

        End If


        ' Hook up this events so we can properly handle resizes
        AddHandler m_Device.DeviceResizing, New System.ComponentModel.CancelEventHandler(AddressOf CancelResize)

        ' Every failure path has returned by here, so a device exists; the content is built only
        ' now because the vertex buffer needs it.
        Me.setupContent()

        Return True

    End Function

    ''' <summary>
    ''' Focus the view on the selected point.
    ''' </summary>
    ''' <param name="ptNr">Point number.</param>
    Protected Sub focusPoint(ByVal ptNr As Int32)
        Dim vect As Vector3

        ' ptNr is a list index. Resets zoom and pan to the start view, drops any rotation, and
        ' translates the world so the chosen point sits at the origin the camera looks at.
        ' Example: a point at (300, -50, 20) gives a world translation of (-300, 50, -20).
        If Me.mPointData.Count > 0 And ptNr < Me.mPointData.Count Then
            Me.mEyeZ = 1000
            Me.mPanX = 0
            Me.mPanY = 0

            ' mEyePt still holds the start eye (0, 0, 1000), which matches the mEyeZ and pan
            ' values reset above, so later pans and zooms continue from this view.
            Me.mMatrixView = Matrix.LookAtRH(Me.mEyePt, Me.mLookatPt, Me.mUpVec)

            '// Set world matrix
            vect.X = -Me.mPointData(ptNr).x
            vect.Y = -Me.mPointData(ptNr).y
            vect.Z = -Me.mPointData(ptNr).z

            Me.mMatrixWorld = Matrix.Translation(vect)
        End If


    End Sub

#End Region
#End Region

#Region "Moving"


#Region "Mouse"
    ''' <summary>
    ''' Records the press point and snapshots the world matrix, so MouseRotate rotates relative to
    ''' the state at the press.
    ''' </summary>
    Private Sub pic3d_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pic3d.MouseDown
        Me.mMouseDown = True
        Me.mMousePoint = e.Location
        Me.mTempMatrixWorld = Me.mMatrixWorld
    End Sub

    ''' <summary>
    ''' Moves the camera sideways by 0.7 units per pixel moved since the previous event, and the
    ''' view keeps looking straight along -Z from (panX, panY, eyeZ). Example: dragging 10 px right
    ''' and 5 px down lowers panX by 7 and raises panY by 3.5, so the scene follows the cursor.
    ''' </summary>
    Private Sub MousePan(ByVal e As System.Windows.Forms.MouseEventArgs)
        Dim speed As Single = 0.7
        Dim x As Int32
        Dim y As Int32

        If Me.mMouseDown Then
            x = e.Location.X - Me.mMousePoint.X
            y = e.Location.Y - Me.mMousePoint.Y

            Me.mPanX -= (x * speed)
            Me.mPanY += (y * speed)

            ' Advancing the reference point makes each event add only its own step.
            Me.mMousePoint = e.Location

            Me.mMatrixView = Matrix.LookAtRH(New Vector3(Me.mPanX, Me.mPanY, Me.mEyeZ), New Vector3(Me.mPanX, Me.mPanY, Me.mEyeZ - 1000.0), Me.mUpVec)
            If TypeOf Me.m_Device Is Device Then
                Me.Render()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Uses the total drag since the press, because mMousePoint is not advanced here. A horizontal
    ''' drag turns about Z by -0.01 rad per pixel and a vertical drag about X by 0.01 rad per pixel,
    ''' both applied after the snapshot matrix. Example: a 157 px drag to the right turns about
    ''' -1.57 rad, a quarter turn.
    ''' </summary>
    Private Sub MouseRotate(ByVal e As System.Windows.Forms.MouseEventArgs)
        Dim speed As Single = 0.01
        Dim x As Int32
        Dim y As Int32

        If Me.mMouseDown Then
            Dim mVertTrans1 As Matrix
            Dim mVertTrans2 As Matrix
            Dim mTempMatrix As Matrix

            x = e.Location.X - Me.mMousePoint.X
            y = e.Location.Y - Me.mMousePoint.Y

            mVertTrans1 = Matrix.RotationZ((-x) * speed)
            mVertTrans2 = Matrix.RotationX(y * speed)
            mTempMatrix = Matrix.Multiply(Me.mTempMatrixWorld, mVertTrans1)
            Me.mMatrixWorld = Matrix.Multiply(mTempMatrix, mVertTrans2)

            If TypeOf Me.m_Device Is Device Then
                Me.Render()
            End If

        End If
    End Sub

    ''' <summary>
    ''' Left button rotates and right button pans; both also need mMouseDown, which only a press on
    ''' pic3d sets.
    ''' </summary>
    Private Sub pic3d_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pic3d.MouseMove
        If e.Button = Windows.Forms.MouseButtons.Left Then
            MouseRotate(e)
        ElseIf e.Button = Windows.Forms.MouseButtons.Right Then
            MousePan(e)
        End If

    End Sub

    ''' <summary>
    ''' Wheel events come from the form. A standard notch of 120 gives zoom(24), moving the eye 24
    ''' units farther away; turning the other way brings it closer.
    ''' </summary>
    Private Sub pic3d_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseWheel
        zoom(e.Delta * 0.2)
    End Sub

    Private Sub pic3d_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pic3d.MouseUp
        Me.mMouseDown = False
    End Sub

#End Region

    ''' <summary>
    ''' Moves the eye along Z, keeps the pan offsets, and renders at once if a device exists.
    ''' Negative values move closer, as the W and + keys do.
    ''' </summary>
    Private Sub zoom(ByVal value As Single)
        Me.mEyeZ += value
        Me.mMatrixView = Matrix.LookAtRH(New Vector3(Me.mPanX, Me.mPanY, Me.mEyeZ), New Vector3(Me.mPanX, Me.mPanY, Me.mEyeZ - 1000.0), Me.mUpVec)
        If TypeOf Me.m_Device Is Device Then
            Me.Render()
        End If
    End Sub

#End Region

#Region "Rendering"

    ''' <summary>
    ''' Pushes the current world and view matrices. The projection is rebuilt each time with a 45
    ''' degree field of view, aspect ratio 1.0 and a depth range of 10 to 10000, so anything nearer
    ''' than 10 or farther than 10000 units from the eye is clipped.
    ''' </summary>
    Private Sub SetupMatrices()

        ' Set up world matrix
        Me.m_Device.Transform.World = Me.mMatrixWorld

        ' Set up view matrix
        Me.m_Device.Transform.View = Me.mMatrixView

        ' Set up matrix for perspective projection  
        Me.m_Device.Transform.Projection = Matrix.PerspectiveFovRH(CType(System.Math.PI / 4, Single), 1.0F, 10.0F, 10000.0F)

    End Sub

    ''' <summary>
    ''' Called after device creation and after every Reset. The buffer must exist before
    ''' createVertices locks and fills it.
    ''' </summary>
    Private Sub setupContent()
        ' Turn on the ZBuffer
        Me.m_Device.RenderState.ZBufferWriteEnable = True
        Me.m_Device.RenderState.ZBufferEnable = True
        Me.m_Device.RenderState.ZBufferFunction = Compare.LessEqual

        ' Turn off culling
        Me.m_Device.RenderState.CullMode = Cull.None


        ' White ambient light on the white default material; Render takes the ambient colour from
        ' the vertex colour (Color1).
        Me.m_Device.RenderState.Ambient = Color.White
        Me.m_Device.RenderState.SpecularEnable = True

        ' Initialize vertex buffer
        Me.CreateVertexBuffer()
        Me.createVertices()

        Me.SetupMatrices()
        Me.SetupMaterial()
        Me.SetupLights()

    End Sub

    ''' <summary>
    ''' CheckCooperativeLevel reports through deviceState, and a frame is drawn only when it returns
    ''' True. A lost device makes this call sleep half a second without drawing; a device ready for
    ''' reset is reset with the stored parameters and its content rebuilt, and drawing waits for the
    ''' next paint.
    ''' </summary>
    Protected Sub PreRender()
        'look if the device was lost
        Dim deviceState As Integer
        If Me.m_Device.CheckCooperativeLevel(deviceState) Then
            Try
                Me.Render()
            Catch ex1 As DeviceLostException
                'the device is lost. let's just wait 
                Me.m_Device.CheckCooperativeLevel(deviceState)

            Catch ex2 As DeviceNotResetException
                Me.m_Device.CheckCooperativeLevel(deviceState)
            End Try
        End If


        If deviceState = Microsoft.DirectX.Direct3D.ResultCode.DeviceLost Then
            'the device was probably switched so wait a little before checking again
            System.Threading.Thread.Sleep(500)

        ElseIf deviceState = Microsoft.DirectX.Direct3D.ResultCode.DeviceNotReset Then
            'the device is ready now

            Me.m_Device.Reset(New PresentParameters(0) {mPresentParameters})
            Me.setupContent()

        End If

    End Sub

    ''' <summary>
    ''' Draws the buffer in its fixed layout: the grid and Z axis as lines, three cones as triangle
    ''' strips, one three-line cross per point, then a line strip through the path vertices. The
    ''' offsets here must match CreateVertexBuffer and createVertices.
    ''' </summary>
    Public Sub Render()

        m_Device.Clear(ClearFlags.Target Or ClearFlags.ZBuffer, Color.FromArgb(255, 0, 0, 0), 1.0F, 0)
        Me.m_Device.BeginScene()
        ' Setup the world, view, and projection Matrixrices
        Me.SetupMatrices()

        ' Turn off the specific material states so the vertex colors will be used
        Me.m_Device.RenderState.AmbientMaterialSource = ColorSource.Color1
        Me.m_Device.RenderState.FillMode = FillMode.Solid

        ' Set the vertex shader format
        Me.m_Device.VertexFormat = CustomVertex.PositionNormal.Format Or CustomVertex.PositionNormalColored.Format

        ' Orient the device to look at the vertex buffer
        Me.m_Device.SetStreamSource(0, Me.m_VertexBuffer, 0)

        Dim i As Integer
        ' With the default 21 grid lines per direction, mLineVertices is 86 and sb is 43. The
        ' first call draws 21 lines from vertex 0 (the Y-parallel lines, 0 to 41), the second 21
        ' lines from 42 (the X-parallel lines, 42 to 83), and the third one line from 84 (vertices
        ' 84 and 85, the Z axis).
        Dim sb As Integer = CInt(Me.mLineVertices / 2)
        ' this still dows not DRW the LAST LINE IN Z-DIRECTION!!!
        Me.m_Device.DrawPrimitives(PrimitiveType.LineList, 0, CInt((sb - 1) / 2))
        Me.m_Device.DrawPrimitives(PrimitiveType.LineList, sb - 1, CInt((sb - 1) / 2))
        Me.m_Device.DrawPrimitives(PrimitiveType.LineList, (sb - 1) * 2, 1)

        i = 0
        ' The cones start right after the grid block.
        Dim offset As Int32 = Me.mLineVertices


        For i = 0 To Me.mBasePoints.Count - 1
            ' 54 vertices make 52 strip triangles per cone, covering the side and the base in one
            ' strip.
            Me.m_Device.DrawPrimitives(PrimitiveType.TriangleStrip, offset, 52)

            offset += 54
        Next


        For i = 0 To Me.mPointData.Count - 1
            ' Three lines from each cross's six vertices; offset steps by nLocVertices.
            Me.m_Device.DrawPrimitives(PrimitiveType.LineList, offset, 3)
            offset += Me.nLocVertices
        Next

        ' After the crosses, offset equals mPathVerticesIndex; n points give n-1 joined segments,
        ' and a single point draws no path.
        If Me.mPointData.Count > 1 Then
            Me.m_Device.DrawPrimitives(PrimitiveType.LineStrip, offset, Me.mPointData.Count - 1)
        End If

        Me.m_Device.EndScene()
        Me.m_Device.Present()

    End Sub

    ''' <summary>
    ''' Light 0 is configured but left disabled; light 3 shines along -X with a near-white diffuse
    ''' colour.
    ''' </summary>
    Private Sub SetupLights()
        ' Set up the lights in the scene
        Me.m_Device.Lights(0).Type = LightType.Directional
        Me.m_Device.Lights(0).Ambient = Color.FromArgb(255, 0, 0, 0)
        Me.m_Device.Lights(0).Diffuse = Color.FromArgb(255, 255, 255, 255)
        Me.m_Device.Lights(0).Direction = New Vector3(1, 0, 0)
        Me.m_Device.Lights(0).Enabled = False

        Me.m_Device.Lights(3).Type = LightType.Directional
        Me.m_Device.Lights(3).Ambient = Color.FromArgb(255, 0, 0, 0)
        Me.m_Device.Lights(3).Diffuse = Color.FromArgb(255, 250, 250, 250)

        Me.m_Device.Lights(3).Direction = New Vector3(-1, 0, 0)

        Me.m_Device.Lights(3).Enabled = True


    End Sub

    Private Sub SetupMaterial()
        Me.mMaterialDefault.Diffuse = Color.White
        Me.mMaterialDefault.Ambient = Color.White
        Me.m_Device.Material = Me.mMaterialDefault
    End Sub

    ''' <summary>
    ''' Writes the grid starting at index i and leaves i just past it. lines is
    ''' 2*mLineLength/mGridWidth + 1, 21 by default, for each direction: first lines parallel to Y
    ''' at X = -1000, -900, ... 1000 in the Y colour, then lines parallel to X in the X colour, all
    ''' at Z = 0, then one Z-axis line from -1000 to 1000. That is 4*lines+2 vertices, the same as
    ''' mLineVertices.
    ''' </summary>
    Public Sub createLines(ByRef i As Int32, ByVal vertices() As CustomVertex.PositionNormalColored)
        ' setup a triangles with vertex colors


        Dim lines As Int32 = CInt((mLineLength * 2 / mGridWidth) + 1)
        ' y holds the X coordinate of each Y-parallel line and x the Y coordinate of each
        ' X-parallel line.
        Dim y As Single = (-mLineLength)
        Dim x As Single = (-mLineLength)
        Dim j As Int32

        For j = 0 To lines - 1

            vertices(i).Color = Me.mYColor.ToArgb
            vertices(i).Position = New Vector3(y, -mLineLength, 0)
            vertices(i).Normal = New Vector3(0, 0, 1)
            i += 1

            vertices(i).Color = Me.mYColor.ToArgb
            vertices(i).Position = New Vector3(y, mLineLength, 0)
            vertices(i).Normal = New Vector3(0, 0, 1)
            i += 1


            y += Me.mGridWidth


        Next
        For j = 0 To lines - 1

            vertices(i).Color = Me.mXColor.ToArgb
            vertices(i).Position = New Vector3(-mLineLength, x, 0)
            vertices(i).Normal = New Vector3(0, 0, 1)
            i += 1
            vertices(i).Color = Me.mXColor.ToArgb
            vertices(i).Position = New Vector3(mLineLength, x, 0)
            vertices(i).Normal = New Vector3(0, 0, 1)
            i += 1

            x += Me.mGridWidth
        Next

        vertices(i).Color = Me.mZColor.ToArgb
        vertices(i).Position = New Vector3(0, 0, -mLineLength)
        i += 1
        vertices(i).Color = Me.mZColor.ToArgb
        vertices(i).Position = New Vector3(0, 0, mLineLength)
        i += 1


    End Sub

    ''' <summary>
    ''' Sizes the single buffer from the current point count, so it is recreated through
    ''' setupContent. Example with 5 points and the defaults: 86 grid, 162 cone, 30 cross and 5 path
    ''' vertices give 283, and the path block starts at 278.
    ''' </summary>
    Public Sub CreateVertexBuffer()

        Dim lines As Int32


        mTriangles = 0


        lines = CInt((Me.mLineLength * 2 / Me.mGridWidth) + 1)

        Me.mLineVertices = (lines * 2 * 2) + 2
        Me.mDataVertices = Me.mPointData.Count * Me.nLocVertices
        Me.mPathVerticesIndex = Me.mLineVertices + (Me.nBasePointVertices * 3) + Me.mDataVertices

        Dim bufsize As Int32 = Me.mLineVertices + (Me.nBasePointVertices * 3) + Me.mDataVertices + Me.mPointData.Count
        ' Create the vertex buffer.
        Me.m_VertexBuffer = New VertexBuffer(GetType(CustomVertex.PositionNormalColored), bufsize, Me.m_Device, 0, CustomVertex.PositionNormal.Format Or CustomVertex.PositionNormalColored.Format, Pool.Default)

    End Sub

    ''' <summary>
    ''' Locks the whole buffer (Lock(0, 0)) and fills it in layout order: the grid, then cones and
    ''' crosses written at the origin, then a second pass transforms each cone and cross into place.
    ''' The transform pass walks v3 in exactly the order the writes used. Needs an existing buffer.
    ''' </summary>
    Private Sub createVertices()

        Dim j As Int32
        Dim t As Matrix
        Dim p As PointData
        Dim vect As Vector4
        Dim v2 As Int32
        Dim v3 As Int32

        ' Obtain a reference to our vertex buffer
        Dim vertices() As CustomVertex.PositionNormalColored = CType(Me.m_VertexBuffer.Lock(0, 0), CustomVertex.PositionNormalColored())

        v2 = 0
        Me.createLines(v2, vertices)

        ' create standard punkte
        Me.createBasePoints()

        ' MakeKegel writes three cones at the origin, 162 vertices, matching nBasePointVertices *
        ' 3.
        Me.MakeKegel(vertices, v2)

        For j = 0 To Me.mPointData.Count - 1
            Me.MakeLocation(j, vertices, v2)
        Next

        t = New Matrix
        v3 = Me.mLineVertices
        For j = 0 To Me.mBasePoints.Count - 1
            p = Me.mBasePoints.Item(j)
            ' Rotate about X, then Y, then Z, then translate, in DirectX row-vector order; only
            ' positions are transformed, and normals stay as built.
            t = Matrix.Multiply(Matrix.RotationX(p.a), Matrix.RotationY(p.b))
            t = Matrix.Multiply(t, Matrix.RotationZ(p.c))
            t = Matrix.Multiply(t, Matrix.Translation(New Vector3(p.x, p.y, p.z)))
            v2 = 0
            ' 54 is the per-cone vertex count from MakeKegel.
            Do While (v2 < 54)
                vect = Vector3.Transform(vertices(v3).Position, t)

                vertices(v3).X = vect.X
                vertices(v3).Y = vect.Y
                vertices(v3).Z = vect.Z
                v3 += 1
                v2 += 1
            Loop

        Next

        ' Path vertices go into their own block while v3 keeps walking the crosses.
        v2 = Me.mPathVerticesIndex
        For j = 0 To Me.mPointData.Count - 1
            p = Me.mPointData.Item(j)
            t = Matrix.Multiply(Matrix.RotationX(p.a), Matrix.RotationY(p.b))
            t = Matrix.Multiply(t, Matrix.RotationZ(p.c))
            t = Matrix.Multiply(t, Matrix.Translation(New Vector3(p.x, p.y, p.z)))
            Dim i2 As Int32
            For i2 = 0 To Me.nLocVertices - 1
                vect = Vector3.Transform(vertices(v3).Position, t)

                vertices(v3).X = vect.X
                vertices(v3).Y = vect.Y
                vertices(v3).Z = vect.Z
                v3 += 1

                ' The first cross vertex is the model origin, so after transforming it is the
                ' point's position; copying it gives the path a corner at each point.
                If i2 = 0 Then
                    vertices(v2).X = vect.X
                    vertices(v2).Y = vect.Y
                    vertices(v2).Z = vect.Z
                    vertices(v2).Normal = New Vector3(0, 0, 1)
                    vertices(v2).Color = Me.mPathColor.ToArgb
                    v2 += 1
                End If


            Next
        Next


        Me.m_VertexBuffer.Unlock()

    End Sub

    ''' <summary>
    ''' Writes one cross at the model origin: the X arm from 0 to 10*aF, the Y arm from CInt(-2*aF)
    ''' to CInt(8*aF), and the Z arm from 0 to 10*aF; with aF = 10 these are 0 to 100, -20 to 80 and
    ''' 0 to 100. The cross for list index j = miSelected uses full-intensity red, green and blue
    ''' instead of the dimmer 180-level axis colours.
    ''' </summary>
    Private Sub MakeLocation(ByVal j As Int32, ByRef vertices() As CustomVertex.PositionNormalColored, ByRef i As Int32)
        Dim xColor As Color
        Dim yColor As Color
        Dim zColor As Color

        xColor = Me.mXColor
        yColor = Me.mYColor
        zColor = Me.mZColor

        If j = Me.miSelected Then
            xColor = Color.FromArgb(255, 255, 0, 0)
            yColor = Color.FromArgb(255, 0, 255, 0)
            zColor = Color.FromArgb(255, 0, 0, 255)
        End If


        vertices(i).Color = xColor.ToArgb
        vertices(i).Position = New Vector3(0, 0, 0)
        vertices(i).Normal = New Vector3(0, 0, 1)
        i += 1


        vertices(i).Color = xColor.ToArgb
        vertices(i).Position = New Vector3(Me.aF * 10, 0, 0)
        vertices(i).Normal = New Vector3(0, 0, 1)
        i += 1

        vertices(i).Color = yColor.ToArgb
        vertices(i).Position = New Vector3(0, CInt(Me.aF * -2), 0)
        vertices(i).Normal = New Vector3(0, 0, 1)
        i += 1
        vertices(i).Color = yColor.ToArgb
        vertices(i).Position = New Vector3(0, CInt(Me.aF * 8), 0)
        vertices(i).Normal = New Vector3(0, 0, 1)
        i += 1

        vertices(i).Color = zColor.ToArgb
        vertices(i).Position = New Vector3(0, 0, 0)
        vertices(i).Normal = New Vector3(0, 0, 1)
        i += 1
        vertices(i).Color = zColor.ToArgb
        vertices(i).Position = New Vector3(0, 0, Me.aF * 10)
        vertices(i).Normal = New Vector3(0, 0, 1)
        i += 1


    End Sub

    ''' <summary>
    ''' Three cone poses at one grid width from the origin on +X, +Y and +Z. Each cone is built
    ''' pointing along +Y, so the +X cone turns by -pi/2 about Z and the +Z cone by pi/2 about X,
    ''' while the +Y cone needs no turn. Clear keeps the count at three on every rebuild.
    ''' </summary>
    Private Sub createBasePoints()
        Me.mBasePoints.Clear()

        Dim p As PointData

        p.x = Me.mGridWidth
        p.y = 0
        p.z = 0

        p.a = 0
        p.b = 0
        p.c = -1.5707964

        Me.mBasePoints.Add(p)


        p.x = 0
        p.y = Me.mGridWidth
        p.z = 0

        p.a = 0
        p.b = 0
        p.c = 0

        Me.mBasePoints.Add(p)

        p.x = 0
        p.y = 0
        p.z = Me.mGridWidth

        p.a = 1.5707964
        p.b = 0
        p.c = 0

        Me.mBasePoints.Add(p)

    End Sub
    ''' <summary>
    ''' Writes three 54-vertex triangle-strip cones in the X, Y and Z colours, with the apex at the
    ''' origin and a base ring of radius aF at y = -4*aF through 13 ring positions (k = 0 to 12, the
    ''' last repeating the first). The side strip alternates ring point and apex, one ring vertex at
    ''' angle 0 follows, the base strip alternates ring point and base centre, and a final ring
    ''' vertex ends it: 26+1+26+1 = 54.
    ''' </summary>
    Private Sub MakeKegel(ByVal vertices() As CustomVertex.PositionNormalColored, ByRef i As Int32)

        Dim j As Int32
        Dim k As Int32
        Dim c As Color
        Dim v As CustomVertex.PositionNormalColored

        c = Color.FromArgb(255, 200, 50, 250)

        For j = 0 To 2

            Select Case j
                Case 0
                    c = Me.mXColor
                Case 1
                    c = Me.mYColor
                Case 2
                    c = Me.mZColor

            End Select


            v.Position = New Vector3(0, 0, 0)
            v.Normal = New Vector3(0, 1, 0)
            v.Color = c.ToArgb

            For k = 0 To 12

                ' CInt rounds the side positions and normals to whole units; with aF = 10 the ring
                ' point at k = 1 becomes (9, -40, 5) instead of about (8.66, -40, 5).
                vertices(i).Position = New Vector3(CInt(Math.Cos((2 * Math.PI * k) / 12) * Me.aF), -4 * Me.aF, CInt(Math.Sin((2 * Math.PI * k) / 12) * Me.aF))
                vertices(i).Normal = New Vector3(CInt(Math.Cos((2 * Math.PI * k) / 12)), 0, CInt(Math.Sin((2 * Math.PI * k) / 12)))
                vertices(i).Color = c.ToArgb
                i += 1

                vertices(i) = v
                vertices(i).Color = c.ToArgb

                i += 1
            Next


            vertices(i).Position = New Vector3((1 * Me.aF), (-4 * Me.aF), (0 * Me.aF))
            vertices(i).Normal = New Vector3(0, 1, 0)
            vertices(i).Color = c.ToArgb
            i += 1

            ' From here v is the base-centre vertex: y = -4*aF, normal -Y, and colour still c.
            v.Y = (-4 * Me.aF)
            v.Ny = -1

            For k = 0 To 12

                vertices(i).Position = New Vector3(Math.Cos((2 * Math.PI * k) / 12) * Me.aF, -4 * Me.aF, Math.Sin((2 * Math.PI * k) / 12) * Me.aF)
                vertices(i).Normal = New Vector3(Math.Cos((2 * Math.PI * k) / 12), 0, Math.Sin((2 * Math.PI * k) / 12))
                vertices(i).Color = c.ToArgb
                i += 1

                vertices(i) = v
                i += 1
            Next


            vertices(i).Position = New Vector3((1 * Me.aF), (-4 * Me.aF), (0))
            vertices(i).Normal = New Vector3(0, 1, 0)
            vertices(i).Color = c.ToArgb
            i += 1

        Next

    End Sub

#End Region

#Region "Events"

    Private Sub RenderForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The first command-line argument, if any, names the point file.
        Dim args = My.Application.CommandLineArgs
        Me.startView(If(args.Count > 0, args(0), Nothing))
    End Sub

    ''' <summary>
    ''' Sizes, colours and the view, then the point file (when one is named), the base points and the
    ''' device.
    ''' </summary>
    Friend Sub startView(ByVal aFilename As String)
        Me.mPointData = New List(Of PointData)
        Me.mBasePoints = New List(Of PointData)
        Me.mPresentParameters = New PresentParameters
        Me.nLocVertices = 6
        Me.nBasePointVertices = 54
        Me.aF = 10
        Me.mLineLength = 1000
        Me.mGridWidth = 100
        Me.mXColor = Color.FromArgb(255, 180, 0, 0)
        Me.mYColor = Color.FromArgb(255, 0, 180, 0)
        Me.mZColor = Color.FromArgb(255, 0, 0, 180)
        Me.mPathColor = Color.FromArgb(255, 255, 255, 0)
        Me.mEyeZ = 1000
        Me.mEyePt = New Vector3(0, 0, Me.mEyeZ)
        Me.mLookatPt = New Vector3(0, 0, 0)
        Me.mUpVec = New Vector3(0, 1, 0)
        Me.mMatrixWorld = Matrix.Identity
        Me.mMatrixView = Matrix.LookAtRH(Me.mEyePt, Me.mLookatPt, Me.mUpVec)
        ' KeyPreview routes keys to the form's KeyDown even while pic3d has focus.
        Me.KeyPreview = True
        ' Points load before InitializeGraphics because the vertex buffer is sized from their
        ' count; the selection is set last because setSelpoint writes into that buffer.
        If aFilename IsNot Nothing Then Me.loadFile(aFilename)
        Me.createBasePoints()
        Me.InitializeGraphics()
        If Me.mPointData.Count > 0 Then Me.setSelpoint(0)
    End Sub

    Private Sub setAppTitle(ByVal aLine As String)
        Dim i As Int32
        ' Example: "PFAD x/y/part.dat" gives the title suffix "part.dat".
        i = aLine.LastIndexOfAny("\/".ToCharArray)
        ' Without a path separator after the first character, the title stays unchanged.
        If i > 0 Then
            Me.Text = "Ixrario Visual [" + aLine.Substring(i + 1) + "]"
        End If

    End Sub

    ''' <summary>
    ''' Replaces the point list with each line that parseDatLine recognises; lines starting with
    ''' PFAD also set the title. An exception from opening the file or from a malformed line shows
    ''' its message and stops reading, keeping the points parsed so far. The vertex buffer is not
    ''' touched here.
    ''' </summary>
    Public Sub loadFile(ByVal aFilename As String)
        Dim fstr As IO.FileStream = Nothing
        Dim Reader As IO.StreamReader = Nothing
        Dim sLine As String

        Me.mPointData.Clear()

        Try
            fstr = New IO.FileStream(aFilename, IO.FileMode.Open, IO.FileAccess.Read)
            Reader = New IO.StreamReader(fstr)

            While (Reader.Peek <> -1)
                sLine = Reader.ReadLine
                If sLine.StartsWith("PFAD") Then
                    Me.setAppTitle(sLine)
                End If
                Me.parseDatLine(sLine)

            End While

            Reader.Close()
            fstr.Close()
        Catch e As Exception
            MsgBox(e.Message)
        Finally
            If Reader IsNot Nothing Then Reader.Close()
            If fstr IsNot Nothing Then fstr.Close()
        End Try

    End Sub


    ''' <summary>
    ''' Detects the current culture's decimal separator by formatting 0.1, and if it is a comma
    ''' turns dots into commas before the culture-aware conversion. Example under a comma culture:
    ''' "12.5" becomes "12,5" and then 12.5. An empty string throws.
    ''' </summary>
    Private Function getValue(ByVal aText As String) As Single
        Dim t As String

        t = (1 / 10).ToString
        If t.Contains(",") Then
            aText = aText.Replace(".", ",")
        End If

        Return CType(aText, Single)
    End Function

    ''' <summary>
    ''' Same separator handling, then converts degrees to radians: "90" gives pi/2, about 1.5708,
    ''' and "-45" about -0.7854.
    ''' </summary>
    Private Function getrad(ByVal aText As String) As Single
        Dim t As String
        Dim res As Single

        t = (1 / 10).ToString
        If t.Contains(",") Then
            aText = aText.Replace(".", ",")
        End If

        res = (Math.PI * Single.Parse(aText)) / 180

        Return res
    End Function

    ''' <summary>
    ''' Only lines containing "E6POS P" produce a point, and seven numbers are read in turn: the
    ''' point number, then x, y and z, then three angles converted to radians. Each number is found
    ''' by skipping to the next digit, "-" or ".", then collecting while such characters continue; j
    ''' is left at the stop so the next field starts there. Example: "E6POS P12={X 100.5,Y -20,Z
    ''' 300,A 90,B 0,C -45}" gives n = 12, (100.5, -20, 300) and angles pi/2, 0, -pi/4.
    ''' </summary>
    Private Sub parseDatLine(ByVal aLine As String)

        Dim s As String = ".-0123456789"
        Dim b As String = ""
        Dim j As Int32
        Dim p As PointData

        j = aLine.IndexOf("E6POS P")

        If j >= 0 Then
            ' Jumping past "E6POS" keeps its digit 6 out of the point number.
            j += 5
            For j = j To aLine.Length - 1
                If s.Contains(aLine(j)) Then
                    Exit For
                End If
            Next
            For j = j To aLine.Length - 1


                If s.Contains(aLine(j)) Then
                    b = b + aLine(j)
                Else
                    Exit For
                End If
            Next

            ' If the line ends before a field, b stays empty and the parse throws, which loadFile
            ' catches.
            p.n = Int32.Parse(b)
            b = ""


            For j = j To aLine.Length - 1
                If s.Contains(aLine(j)) Then
                    Exit For
                End If
            Next
            For j = j To aLine.Length - 1

                If s.Contains(aLine(j)) Then
                    b = b + aLine(j)
                Else
                    Exit For
                End If
            Next

            p.x = Me.getValue(b)
            b = ""

            For j = j To aLine.Length - 1
                If s.Contains(aLine(j)) Then
                    Exit For
                End If
            Next
            For j = j To aLine.Length - 1

                If s.Contains(aLine(j)) Then
                    b = b + aLine(j)
                Else
                    Exit For
                End If
            Next

            p.y = Me.getValue(b)
            b = ""

            For j = j To aLine.Length - 1
                If s.Contains(aLine(j)) Then
                    Exit For
                End If
            Next
            For j = j To aLine.Length - 1

                If s.Contains(aLine(j)) Then
                    b = b + aLine(j)
                Else
                    Exit For
                End If
            Next

            p.z = Me.getValue(b)
            b = ""

            For j = j To aLine.Length - 1
                If s.Contains(aLine(j)) Then
                    Exit For
                End If
            Next
            For j = j To aLine.Length - 1

                If s.Contains(aLine(j)) Then
                    b = b + aLine(j)
                Else
                    Exit For
                End If
            Next

            p.a = Me.getrad(b)
            b = ""

            For j = j To aLine.Length - 1
                If s.Contains(aLine(j)) Then
                    Exit For
                End If
            Next
            For j = j To aLine.Length - 1

                If s.Contains(aLine(j)) Then
                    b = b + aLine(j)
                Else
                    Exit For
                End If
            Next

            p.b = Me.getrad(b)
            b = ""


            For j = j To aLine.Length - 1
                If s.Contains(aLine(j)) Then
                    Exit For
                End If
            Next
            For j = j To aLine.Length - 1

                If s.Contains(aLine(j)) Then
                    b = b + aLine(j)
                Else
                    Exit For
                End If
            Next

            p.c = Me.getrad(b)


            Me.mPointData.Add(p)

        End If

    End Sub

    ' Called when the user tries to move or resize the window
    Protected Sub CancelResize(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)

        ' Cancel all user resizes
        e.Cancel = True

    End Sub

    Protected Overridable Sub OnDeviceLost(ByVal sender As Object, ByVal e As EventArgs)
        'Release video memory and stuff here
    End Sub

    Protected Overridable Sub OnDeviceReset(ByVal sender As Object, ByVal e As EventArgs)
        'prepare stuff again and restore anything on the vram
    End Sub


#Region "KeyHandler"

    ''' <summary>
    ''' W and + zoom in by 10, S and - zoom out by 10, F1 and F2 step the selection backward and
    ''' forward with wrap-around, and Space focuses the selected point; the other listed keys do
    ''' nothing.
    ''' </summary>
    Private Sub moveView(ByVal e As System.Windows.Forms.KeyEventArgs)
        Static Time As Single = 5
        Static speed As Single = 60
        Static zoom As Single = 0.1

        Select Case e.KeyCode

            Case Keys.W

                Me.zoom(-10)

            Case Keys.Oemplus

                Me.zoom(-10)

            Case Keys.S

                Me.zoom(10)

            Case Keys.OemMinus

                Me.zoom(10)

            Case Keys.A

            Case Keys.D

            Case Keys.R

            Case Keys.F

            Case Keys.B

            Case Keys.V

            Case Keys.J

            Case Keys.K

            Case Keys.Up

            Case Keys.Down

            Case Keys.Left

            Case Keys.Right

            Case Keys.N

            Case Keys.M

            Case Keys.F1
                ' With an empty list, F1 leaves -1 and F2 leaves 0, and the label check below
                ' skips both.
                Me.miSelected -= 1
                If Me.miSelected < 0 Then
                    Me.miSelected = Me.mPointData.Count - 1
                End If
                ' F1 and F2 bypass setSelpoint, so the label is updated after the Select instead.
                Me.createVertices()

            Case Keys.F2
                Me.miSelected += 1
                If Me.miSelected > Me.mPointData.Count - 1 Then
                    Me.miSelected = 0
                End If
                Me.createVertices()

            Case Keys.Space
                Me.focusPoint(Me.miSelected)



        End Select

        ' Every key reaches this line; the label is only updated while the selection is a
        ' valid index.
        If Me.miSelected >= 0 And Me.miSelected < Me.mPointData.Count Then
            Me.LabelPunktNr.Text = "Aktueller Punkt/Current: " + Me.mPointData(Me.miSelected).n.ToString()
        End If

        Me.Invalidate()
    End Sub

#End Region

    Private Sub RenderForm_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)

    End Sub

    ''' <summary>
    ''' A form repaint draws straight away, while pic3d's own paint goes through PreRender and its
    ''' lost-device checks.
    ''' </summary>
    Private Sub RenderForm_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        Me.Render()
    End Sub

    Private Sub RenderForm_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        MsgBox("click")
    End Sub


    Private Sub pic3d_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pic3d.Paint
        Me.PreRender()
    End Sub


    Private Sub RenderForm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Me.moveView(e)

    End Sub

    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        ' The periodic Invalidate repaints the form at the timer's interval.
        Me.Invalidate()

    End Sub

#End Region

#Region "Rato"
    Private Sub BtFocus_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Same action as the Space key: focus the selected point.
        Me.focusPoint(Me.miSelected)
    End Sub

#End Region

    ''' <summary>
    ''' Lays pic3d out beside a fixed right-hand panel (217 px of width and 39 px of height
    ''' reserved) and moves the labels to 211 px from the right edge. DeviceResizing is cancelled,
    ''' so the device is reset here with the new back-buffer size and all content is rebuilt before
    ''' repainting; before the device exists only the layout changes.
    ''' </summary>
    Private Sub OnSize(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Resize

        Me.pic3d.Width = Me.Width - 217
        Me.pic3d.Height = Me.Height - 39


        Dim pos = Me.LabelPunktNr.Location
        pos.X = Me.Width - 211
        Me.LabelPunktNr.Location = pos

        pos = Me.Label1.Location
        pos.X = Me.Width - 211
        Me.Label1.Location = pos

        pos = Me.Label2.Location
        pos.X = Me.Width - 211
        Me.Label2.Location = pos

        pos = Me.Label3.Location
        pos.X = Me.Width - 211
        Me.Label3.Location = pos

        pos = Me.Label4.Location
        pos.X = Me.Width - 211
        Me.Label4.Location = pos

        pos = Me.Label5.Location
        pos.X = Me.Width - 211
        Me.Label5.Location = pos

        pos = Me.Label6.Location
        pos.X = Me.Width - 211
        Me.Label6.Location = pos

        pos = Me.Label7.Location
        pos.X = Me.Width - 211
        Me.Label7.Location = pos

        pos = Me.Label8.Location
        pos.X = Me.Width - 211
        Me.Label8.Location = pos

        If Not Me.m_Device Is Nothing Then
            'when u MINIMIZE the window the new width and height are both zero. If you were to use these values
            'to reset the backbuffer resolution you would get an exception because of the fact that height and
            'width must be greater than 0. In other words: if u intend to use this function to dinamically
            'change the size of your backbufer, u must check that the values are greater than 0.

            Me.mPresentParameters.BackBufferHeight = Me.pic3d.Height
            Me.mPresentParameters.BackBufferWidth = pic3d.Width

            Me.m_Device.Reset(New PresentParameters(0) {mPresentParameters})
            Me.setupContent()

            'this part is important when u change the control's size while paused. Remember PAUSED means that
            'the Invalidate event won't be fired so the screen won't change untill u either change something
            'in 3D or u plainly repaint by using a function. However keep in mind that sometimes u must call
            'initalization functions BEFORE doing this stuff. for example i DID need to create the geometry
            'buffers BEFORE i repainted the renderframe so the screen didn't appear white after the resize.

            'so repaint the control again (probably using the Render method or the Paint method
            Me.PreRender()

            ' Counts resets for the console log only.
            Me.mresetcounter += 1
            Console.WriteLine("Reset: " & Me.mresetcounter)

        End If

    End Sub


End Class
