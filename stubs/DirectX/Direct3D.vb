' Stand-in for Managed DirectX's Direct3D (namespace Microsoft.DirectX.Direct3D), only the types and
' members the viewer (FendaLor) calls. It draws nothing: the device keeps the states, transforms,
' lights and material it is given, and a vertex buffer holds its vertices in one array that every Lock
' returns, so the viewer runs without a graphics card or DirectX.
Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms

Namespace Microsoft.DirectX.Direct3D

    Public Enum DeviceType : Hardware = 1 : Reference = 2 : End Enum
    <Flags> Public Enum CreateFlags : SoftwareVertexProcessing = 32 : HardwareVertexProcessing = 64 : End Enum
    Public Enum SwapEffect : Discard = 1 : End Enum
    Public Enum DepthFormat : D16 = 80 : End Enum
    <Flags> Public Enum ClearFlags : Target = 1 : ZBuffer = 2 : End Enum
    Public Enum ColorSource : Color1 = 1 : End Enum
    Public Enum FillMode : Solid = 3 : End Enum
    Public Enum PrimitiveType : LineList = 2 : LineStrip = 3 : TriangleStrip = 5 : End Enum
    Public Enum LightType : Directional = 3 : End Enum
    Public Enum Compare : LessEqual = 4 : End Enum
    Public Enum Cull : None = 1 : End Enum
    Public Enum Pool : [Default] = 0 : End Enum
    Public Enum Usage : None = 0 : End Enum
    Public Enum LockFlags : None = 0 : End Enum
    <Flags> Public Enum VertexFormats : Position = 2 : Normal = 16 : Diffuse = 64 : End Enum
    Public Enum ResultCode : Success = 0 : DeviceLost = 1 : DeviceNotReset = 2 : End Enum

    Public Class DeviceLostException : Inherits Exception : End Class
    Public Class DeviceNotResetException : Inherits Exception : End Class

    Public Class PresentParameters
        Public Windowed As Boolean
        Public SwapEffect As SwapEffect
        Public EnableAutoDepthStencil As Boolean
        Public AutoDepthStencilFormat As DepthFormat
        Public BackBufferWidth As Integer
        Public BackBufferHeight As Integer
    End Class

    Public Class CustomVertex
        Public Structure PositionNormal
            Public Const Format As VertexFormats = VertexFormats.Position Or VertexFormats.Normal
        End Structure

        Public Structure PositionNormalColored
            Public Const Format As VertexFormats = VertexFormats.Position Or VertexFormats.Normal Or VertexFormats.Diffuse
            Public X, Y, Z, Nx, Ny, Nz As Single
            Public Color As Integer

            Public Property Position As Vector3
                Get
                    Return New Vector3(X, Y, Z)
                End Get
                Set(ByVal v As Vector3)
                    X = v.X : Y = v.Y : Z = v.Z
                End Set
            End Property
            Public Property Normal As Vector3
                Get
                    Return New Vector3(Nx, Ny, Nz)
                End Get
                Set(ByVal v As Vector3)
                    Nx = v.X : Ny = v.Y : Nz = v.Z
                End Set
            End Property
        End Structure
    End Class

    Public Structure Material
        Public Diffuse As Color
        Public Ambient As Color
    End Structure

    Public Class Light
        Public Type As LightType
        Public Ambient As Color
        Public Diffuse As Color
        Public Direction As Vector3
        Public Enabled As Boolean
    End Class

    Public Class Transforms
        Public World As Matrix
        Public View As Matrix
        Public Projection As Matrix
    End Class

    Public Class RenderStates
        Public ZBufferWriteEnable As Boolean
        Public ZBufferEnable As Boolean
        Public ZBufferFunction As Compare
        Public CullMode As Cull
        Public Ambient As Color
        Public SpecularEnable As Boolean
        Public AmbientMaterialSource As ColorSource
        Public FillMode As FillMode
    End Class

    Public Class VertexBuffer
        Private ReadOnly mVertices As Array

        Public Sub New(ByVal vertexType As Type, ByVal numVerts As Integer, ByVal device As Device, ByVal usage As Usage, ByVal vertexFormat As VertexFormats, ByVal pool As Pool)
            mVertices = Array.CreateInstance(vertexType, numVerts)
        End Sub

        ''' <summary>
        ''' offsetToLock and flags are ignored in this stub: each call returns the same whole array
        ''' from vertex 0, unlike Direct3D, which locks from the given byte offset.
        ''' </summary>
        Public Function Lock(ByVal offsetToLock As Integer, ByVal flags As LockFlags) As Array
            Return mVertices
        End Function

        Public Sub Unlock()
        End Sub
    End Class

    Public Class Device
        Public ReadOnly Transform As New Transforms
        Public ReadOnly RenderState As New RenderStates
        Public ReadOnly Lights As Light() = Enumerable.Range(0, 8).Select(Function(i) New Light).ToArray()
        Public Material As Material
        Public VertexFormat As VertexFormats
        Public Event DeviceResizing As CancelEventHandler

        Public Sub New(ByVal adapter As Integer, ByVal deviceType As DeviceType, ByVal renderWindow As Control, ByVal behaviorFlags As CreateFlags, ByVal ParamArray presentationParameters() As PresentParameters)
            ' The Cancel a handler sets is never read here and no reset follows, unlike Managed
            ' DirectX, where an uncancelled DeviceResizing lets the device reset itself.
            AddHandler renderWindow.Resize, Sub() RaiseEvent DeviceResizing(Me, New CancelEventArgs)
        End Sub

        ''' <summary>
        ''' Always reports success in this stub, so DeviceLost and DeviceNotReset never come back,
        ''' unlike Direct3D after a lost device.
        ''' </summary>
        Public Function CheckCooperativeLevel(ByRef result As Integer) As Boolean
            result = ResultCode.Success
            Return True
        End Function

        Public Sub Reset(ByVal ParamArray presentationParameters() As PresentParameters)
        End Sub
        Public Sub Clear(ByVal flags As ClearFlags, ByVal color As Color, ByVal zdepth As Single, ByVal stencil As Integer)
        End Sub
        Public Sub BeginScene()
        End Sub
        Public Sub EndScene()
        End Sub
        Public Sub Present()
        End Sub
        Public Sub SetStreamSource(ByVal streamNumber As Integer, ByVal streamData As VertexBuffer, ByVal offsetInBytes As Integer)
        End Sub
        Public Sub DrawPrimitives(ByVal primitiveType As PrimitiveType, ByVal startVertex As Integer, ByVal primitiveCount As Integer)
        End Sub
    End Class
End Namespace
