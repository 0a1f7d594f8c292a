' Stand-in for Managed DirectX's Direct3D, which needs Windows: a plain renderer with only the
' members that form1 calls. It fills triangles of transformed, coloured vertices into a back
' buffer with GDI+, and Present copies that buffer into the device's window.
Namespace Microsoft.DirectX.Direct3D

    Public Enum DeviceType
        Hardware
    End Enum

    Public Enum CreateFlags
        SoftwareVertexProcessing
    End Enum

    Public Enum SwapEffect
        Discard
    End Enum

    Public Enum Cull
        None
    End Enum

    Public Enum ClearFlags
        Target
    End Enum

    Public Enum Pool
        Managed
    End Enum

    Public Enum LockFlags
        None
    End Enum

    Public Enum Usage
        None
    End Enum

    Public Enum PrimitiveType
        TriangleList
    End Enum

    Public Enum Format
        X8R8G8B8
    End Enum

    Public Enum VertexFormats
        Transformed
    End Enum

    Public Structure DisplayMode
        Public RefreshRate As Integer
        Public Format As Format
    End Structure

    Public Class AdapterInformation
        ''' <summary>The stand-in adapter reports a 60 Hz X8R8G8B8 mode.</summary>
        Public ReadOnly Property CurrentDisplayMode As DisplayMode
            Get
                Return New DisplayMode With {.RefreshRate = 60, .Format = Format.X8R8G8B8}
            End Get
        End Property
    End Class

    Public Class AdapterListCollection
        Private ReadOnly adapter As New AdapterInformation

        Public ReadOnly Property [Default] As AdapterInformation
            Get
                Return adapter
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As Integer) As AdapterInformation
            Get
                ' In this stub, every index gives the one adapter, whereas Managed DirectX gives
                ' the adapter with that ordinal.
                Return adapter
            End Get
        End Property
    End Class

    Public NotInheritable Class Manager
        Public Shared ReadOnly Property Adapters As New AdapterListCollection
    End Class

    Public Class PresentParameters
        Public BackBufferCount As Integer
        Public BackBufferFormat As Format
        Public BackBufferHeight As Integer
        Public BackBufferWidth As Integer
        Public Windowed As Boolean
        Public SwapEffect As SwapEffect
    End Class

    Public Class CustomVertex
        Public Structure TransformedColored
            Public Shared ReadOnly Format As VertexFormats = VertexFormats.Transformed
            Public X As Single
            Public Y As Single
            Public Color As Integer

            ''' <summary>
            ''' In this stub, Z and rhw are dropped, whereas Managed DirectX keeps them in the
            ''' vertex's Z and Rhw fields.
            ''' </summary>
            Public Sub New(ByVal xvalue As Single, ByVal yvalue As Single, ByVal zvalue As Single, ByVal rhwvalue As Single, ByVal c As Integer)
                X = xvalue
                Y = yvalue
                Color = c
            End Sub
        End Structure
    End Class

    Public Class VertexBuffer
        Friend Vertices As CustomVertex.TransformedColored() = {}
        Private ReadOnly size As Integer

        Public Sub New(ByVal typeVertexType As Type, ByVal numVerts As Integer, ByVal device As Device, ByVal usage As Usage, ByVal vertexFormat As VertexFormats, ByVal pool As Pool)
            size = numVerts
        End Sub

        ''' <summary>Takes the vertices, at most as many as the buffer was created for.</summary>
        Public Sub SetData(ByVal data As Object, ByVal lockAtOffset As Integer, ByVal flags As LockFlags)
            Dim given As CustomVertex.TransformedColored() = CType(data, CustomVertex.TransformedColored())
            If given.Length > size Then Throw New ArgumentException("The data holds more vertices than the buffer.")
            ' This stub ignores lockAtOffset and keeps the whole array, whereas Managed DirectX
            ' writes the data starting at that offset.
            Vertices = given
        End Sub
    End Class

    Public Class RenderStates
        Public Property CullMode As Cull
    End Class

    Public Class Device
        Public ReadOnly Property RenderState As New RenderStates
        Public Property VertexFormat As VertexFormats
        Private ReadOnly window As IntPtr
        Private ReadOnly backBuffer As Bitmap
        Private ReadOnly framePeriod As Integer
        Private stream As VertexBuffer

        Public Sub New(ByVal adapter As Integer, ByVal deviceType As DeviceType, ByVal renderWindowHandle As IntPtr, ByVal behaviorFlags As CreateFlags, ByVal presentationParameters As PresentParameters)
            window = renderWindowHandle
            backBuffer = New Bitmap(presentationParameters.BackBufferWidth, presentationParameters.BackBufferHeight)
            framePeriod = CInt(1000 / Manager.Adapters(adapter).CurrentDisplayMode.RefreshRate)
        End Sub

        Public Sub Clear(ByVal flags As ClearFlags, ByVal fill As System.Drawing.Color, ByVal zdepth As Single, ByVal stencil As Integer)
            Using g As Graphics = Graphics.FromImage(backBuffer)
                g.Clear(fill)
            End Using
        End Sub

        ''' <summary>
        ''' This does nothing in this stub, whereas in Managed DirectX a second BeginScene before
        ''' EndScene throws.
        ''' </summary>
        Public Sub BeginScene()
        End Sub

        Public Sub EndScene()
        End Sub

        Public Sub SetStreamSource(ByVal streamNumber As Integer, ByVal streamData As VertexBuffer, ByVal offsetInBytes As Integer)
            stream = streamData
        End Sub

        ''' <summary>Fills each triangle of the stream's vertices with its first vertex's colour.</summary>
        Public Sub DrawPrimitives(ByVal primitiveType As PrimitiveType, ByVal startVertex As Integer, ByVal primitiveCount As Integer)
            Using g As Graphics = Graphics.FromImage(backBuffer)
                For i As Integer = 0 To primitiveCount - 1
                    Dim first As Integer = startVertex + 3 * i
                    Dim corners(2) As PointF
                    For j As Integer = 0 To 2
                        corners(j) = New PointF(stream.Vertices(first + j).X, stream.Vertices(first + j).Y)
                    Next
                    ' Here each triangle gets one flat colour, whereas Direct3D's default Gouraud
                    ' shading blends the colours of its three vertices.
                    Using brush As New SolidBrush(System.Drawing.Color.FromArgb(stream.Vertices(first).Color))
                        g.FillPolygon(brush, corners)
                    End Using
                Next
            End Using
        End Sub

        ''' <summary>
        ''' Copies the back buffer into the window, then waits one frame period, as a windowed
        ''' Present waits for the vertical blank.
        ''' </summary>
        Public Sub Present()
            Using g As Graphics = Graphics.FromHwnd(window)
                g.DrawImageUnscaled(backBuffer, 0, 0)
            End Using
            Threading.Thread.Sleep(framePeriod)
        End Sub
    End Class

End Namespace
