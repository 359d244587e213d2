' Stand-in for the ArcGIS Engine geometry types that the project calls: plain boxes and points.
Namespace Global.ESRI.ArcGIS.Geometry
    Public Interface ISpatialReference
        ReadOnly Property Name As String
        ReadOnly Property Abbreviation As String
        ReadOnly Property [Alias] As String
    End Interface

    ''' <summary>What the engine reports for a map file that names no coordinate system.</summary>
    Public Class UnknownCoordinateSystemClass
        Implements ISpatialReference
        Public ReadOnly Property Name As String = "Unknown" Implements ISpatialReference.Name
        Public ReadOnly Property Abbreviation As String = "Unknown" Implements ISpatialReference.Abbreviation
        Public ReadOnly Property [Alias] As String = "" Implements ISpatialReference.Alias
    End Class

    Public Interface IGeometry
        Property SpatialReference As ISpatialReference
        ReadOnly Property Envelope As IEnvelope
    End Interface

    Public Interface IPoint
        Property X As Double
        Property Y As Double
    End Interface

    Public Class PointClass
        Implements IPoint
        Public Property X As Double Implements IPoint.X
        Public Property Y As Double Implements IPoint.Y
    End Class

    Public Interface IArea
        ReadOnly Property Centroid As IPoint
    End Interface

    Public Interface IEnvelope
        Inherits IGeometry
        ReadOnly Property LowerLeft As IPoint
        ReadOnly Property UpperRight As IPoint
        Sub PutCoords(ByVal XMin As Double, ByVal YMin As Double, ByVal XMax As Double, ByVal YMax As Double)
        Sub Expand(ByVal dx As Double, ByVal dy As Double, ByVal asRatio As Boolean)
    End Interface

    ''' <summary>
    ''' A new envelope here holds four zeros, whereas a new ArcGIS envelope is empty, with NaN
    ''' coordinates, until they are set.
    ''' </summary>
    Public Class EnvelopeClass
        Implements IEnvelope, IArea
        ''' <summary>XMIN YMIN XMAX YMAX.</summary>
        Friend Box As Double() = New Double(3) {}

        Friend Shared Function FromBox(ByVal box As Double()) As EnvelopeClass
            Return New EnvelopeClass With {.Box = CType(box.Clone(), Double())}
        End Function

        Public Property SpatialReference As ISpatialReference Implements IGeometry.SpatialReference

        Public ReadOnly Property Envelope As IEnvelope Implements IGeometry.Envelope
            Get
                Return FromBox(Box)
            End Get
        End Property

        Public ReadOnly Property LowerLeft As IPoint Implements IEnvelope.LowerLeft
            Get
                Return New PointClass With {.X = Box(0), .Y = Box(1)}
            End Get
        End Property

        Public ReadOnly Property UpperRight As IPoint Implements IEnvelope.UpperRight
            Get
                Return New PointClass With {.X = Box(2), .Y = Box(3)}
            End Get
        End Property

        Public ReadOnly Property Centroid As IPoint Implements IArea.Centroid
            Get
                Return New PointClass With {.X = (Box(0) + Box(2)) / 2, .Y = (Box(1) + Box(3)) / 2}
            End Get
        End Property

        Public Sub PutCoords(ByVal XMin As Double, ByVal YMin As Double, ByVal XMax As Double, ByVal YMax As Double) Implements IEnvelope.PutCoords
            Box = New Double() {XMin, YMin, XMax, YMax}
        End Sub

        ''' <summary>Grows each side by dx or dy, or with asRatio scales width and height by them about the centre.</summary>
        Public Sub Expand(ByVal dx As Double, ByVal dy As Double, ByVal asRatio As Boolean) Implements IEnvelope.Expand
            If asRatio Then
                dx = (Box(2) - Box(0)) * (dx - 1) / 2
                dy = (Box(3) - Box(1)) * (dy - 1) / 2
            End If
            Box = New Double() {Box(0) - dx, Box(1) - dy, Box(2) + dx, Box(3) + dy}
        End Sub
    End Class
End Namespace
