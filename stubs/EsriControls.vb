' Stand-in for the ArcGIS Engine controls that the project calls: a map control that keeps layers read
' from a map file and a view, and draws nothing, and a licence control that checks out no licence.
Namespace Global.ESRI.ArcGIS.Controls
    ''' <summary>What the designer code sets on the engine's ActiveX hosts; here a plain Control.</summary>
    Public Class AxControlStandIn
        Inherits Control
        Implements ISupportInitialize

        Public Property OcxState As AxHost.State

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    ''' <summary>button: 1 left, 2 right, 4 middle.</summary>
    Public Class IMapControlEvents2_OnMouseDownEvent
        Public button As Integer
    End Class

    Public Class IMapControlEvents2_OnMouseMoveEvent
        Public button As Integer
    End Class

    Public Class IMapControlEvents2_OnMouseUpEvent
        Public button As Integer
    End Class

    Public Class AxMapControl
        Inherits AxControlStandIn

        Public Shadows Event OnMouseDown(ByVal sender As Object, ByVal e As IMapControlEvents2_OnMouseDownEvent)
        Public Shadows Event OnMouseMove(ByVal sender As Object, ByVal e As IMapControlEvents2_OnMouseMoveEvent)
        Public Shadows Event OnMouseUp(ByVal sender As Object, ByVal e As IMapControlEvents2_OnMouseUpEvent)

        Private ReadOnly layers As New List(Of ILayer)
        ''' <summary>The current extent, XMIN YMIN XMAX YMAX.</summary>
        Private view As Double() = New Double(3) {}
        Private pressedAt As Double()
        Private latest As Point

        Public ReadOnly Property SpatialReference As ISpatialReference = New UnknownCoordinateSystemClass

        ''' <summary>Replaces the map's layers with the file's.</summary>
        Public Sub LoadMxFile(ByVal path As String)
            layers.Clear()
            AddLayerFromFile(path)
        End Sub

        ''' <summary>Adds the file's layers after those already there, a group as one GroupLayer.</summary>
        Public Sub AddLayerFromFile(ByVal path As String)
            Dim added As New List(Of ILayer)
            For Each source As MapFile.Layer In New MapFile(path).Layers
                Dim layer As New FeatureLayer(source)
                If source.Group Is Nothing Then
                    added.Add(layer)
                Else
                    Dim group As GroupLayer = TryCast(added.LastOrDefault(), GroupLayer)
                    If group Is Nothing OrElse group.Name <> source.Group Then
                        group = New GroupLayer With {.Name = source.Group}
                        added.Add(group)
                    End If
                    group.Layers.Add(layer)
                End If
            Next
            layers.AddRange(added)
        End Sub

        Public ReadOnly Property LayerCount As Integer
            Get
                Return layers.Count
            End Get
        End Property

        Public ReadOnly Property Layer(ByVal index As Integer) As ILayer
            Get
                Return layers(index)
            End Get
        End Property

        Public Sub DeleteLayer(ByVal index As Integer)
            layers.RemoveAt(index)
        End Sub

        Private Shared Function ExtentOf(ByVal layer As ILayer) As Double()
            If TypeOf layer Is GroupLayer Then Return MapFile.Around(CType(layer, GroupLayer).Layers.Select(AddressOf ExtentOf))
            Return CType(layer, FeatureLayer).Extent
        End Function

        ''' <summary>The box around all layers' extents.</summary>
        Public ReadOnly Property FullExtent As IEnvelope
            Get
                Return EnvelopeClass.FromBox(MapFile.Around(layers.Select(AddressOf ExtentOf)))
            End Get
        End Property

        ''' <summary>The current view; get and set each take a copy.</summary>
        Public Property Extent As IEnvelope
            Get
                Return EnvelopeClass.FromBox(view)
            End Get
            Set(ByVal value As IEnvelope)
                view = CType(value.Envelope, EnvelopeClass).Box
            End Set
        End Property

        Private Sub Shift(ByVal dx As Double, ByVal dy As Double)
            view = New Double() {view(0) + dx, view(1) + dy, view(2) + dx, view(3) + dy}
        End Sub

        Public Sub CenterAt(ByVal center As IPoint)
            Shift(center.X - (view(0) + view(2)) / 2, center.Y - (view(1) + view(3)) / 2)
        End Sub

        ''' <summary>A pixel of the client area in map units through the current view, y upwards.</summary>
        Private Function ToMap(ByVal pixel As Point) As Double()
            Return New Double() {view(0) + pixel.X * (view(2) - view(0)) / ClientSize.Width, view(3) - pixel.Y * (view(3) - view(1)) / ClientSize.Height}
        End Function

        ''' <summary>The box dragged so far: from the map point of the last press to the latest mouse position.</summary>
        Public Function TrackRectangle() As IEnvelope
            Dim corner As Double() = ToMap(latest)
            Dim box As New EnvelopeClass
            box.PutCoords(Math.Min(pressedAt(0), corner(0)), Math.Min(pressedAt(1), corner(1)), Math.Max(pressedAt(0), corner(0)), Math.Max(pressedAt(1), corner(1)))
            Return box
        End Function

        ''' <summary>Moves the view by the drag so far, so that the map follows the pointer.</summary>
        Public Sub Pan()
            Dim corner As Double() = ToMap(latest)
            Shift(pressedAt(0) - corner(0), pressedAt(1) - corner(1))
        End Sub

        ''' <summary>The engine's button mask, 1 left, 2 right, 4 middle, from the WinForms buttons.</summary>
        Private Shared Function ButtonOf(ByVal e As MouseEventArgs) As Integer
            Return (CInt(e.Button) >> 20) And 7
        End Function

        Private Sub Pressed(ByVal sender As Object, ByVal e As MouseEventArgs) Handles MyBase.MouseDown
            latest = e.Location
            pressedAt = ToMap(latest)
            RaiseEvent OnMouseDown(Me, New IMapControlEvents2_OnMouseDownEvent With {.button = ButtonOf(e)})
        End Sub

        Private Sub Moved(ByVal sender As Object, ByVal e As MouseEventArgs) Handles MyBase.MouseMove
            latest = e.Location
            RaiseEvent OnMouseMove(Me, New IMapControlEvents2_OnMouseMoveEvent With {.button = ButtonOf(e)})
        End Sub

        Private Sub Released(ByVal sender As Object, ByVal e As MouseEventArgs) Handles MyBase.MouseUp
            latest = e.Location
            RaiseEvent OnMouseUp(Me, New IMapControlEvents2_OnMouseUpEvent With {.button = ButtonOf(e)})
        End Sub
    End Class

    ''' <summary>Stands in for the engine's licence manager and so refuses every licence.</summary>
    Public Class AxLicenseControl
        Inherits AxControlStandIn

        Public Sub ShowPropertyPages()
            ShowWindow("License Control Properties")
        End Sub

        Public Sub ShowStatusDialog()
            ShowWindow("License Status")
        End Sub

        ''' <summary>Opens a small window without blocking the host.</summary>
        Private Sub ShowWindow(ByVal title As String)
            Dim window As New Form With {.Text = title, .Size = New Size(320, 100)}
            window.Controls.Add(New Label With {.Text = "No licence is checked out.", .Dock = DockStyle.Fill})
            window.Show()
        End Sub
    End Class
End Namespace
