' Stand-in for the Trimble.TPS.Controls.TpsSisControls wrapper and the Cadcorp SIS engine behind it:
' overlays read from a map file and a view, and no drawing.
Namespace Global.Trimble.TPS.Controls.TpsSisControls
    Public Class TpsSisMapControl
        Inherits UserControl

        Public Enum SISLevels
            SISLevelNone
            SISLevel2
        End Enum

        Public Property Level As SISLevels
        Public Property OverlayControl As Object
        Public ReadOnly Property theMapControl As New SisEngine

        Public ReadOnly Property Overlays As List(Of TpsSisOverlay)
            Get
                Return theMapControl.Overlays
            End Get
        End Property

        Public ReadOnly Property NumberOfOverlays As Integer
            Get
                Return Overlays.Count
            End Get
        End Property

        ''' <summary>The first overlay of that name, or Nothing.</summary>
        Public Function FindOverlay(ByVal name As String) As TpsSisOverlay
            Return Overlays.Find(Function(overlay) overlay.Name = name)
        End Function

        Public Sub removeOverlay(ByVal index As Integer)
            Overlays.RemoveAt(index)
        End Sub

        Public Function createRectangleLocus(ByVal name As String, ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double) As TpsSisLocus
            Return New TpsSisLocus With {.Box = New Double() {Math.Min(x1, x2), Math.Min(y1, y2), Math.Max(x1, x2), Math.Max(y1, y2)}}
        End Function

        ''' <summary>Adds the file's layers as Enabled overlays and shows its saved view, else all dataset extents.</summary>
        Public Sub LoadSWD(ByVal path As String)
            Dim file As New MapFile(path)
            For Each source As MapFile.Layer In file.Layers
                Overlays.Add(New TpsSisOverlay With {.Name = source.Name, .Extent = source.Extent, .Items = source.Items.ConvertAll(Function(item) item.Box)})
            Next
            theMapControl.View = If(file.View, MapFile.Around(Overlays.Select(Function(overlay) overlay.Extent)))
        End Sub
    End Class

    ''' <summary>The engine's object; it writes an extent as "x1,y1,z1,x2,y2,z2", z 0 here.</summary>
    Public Class SisEngine
        Friend ReadOnly Overlays As New List(Of TpsSisOverlay)
        Friend View As Double() = New Double(3) {}

        Friend Shared Function ToExtent(ByVal box As Double()) As String
            Return String.Format(CultureInfo.InvariantCulture, "{0},{1},0,{2},{3},0", box(0), box(1), box(2), box(3))
        End Function

        Public Function GetViewExtent() As String
            Return ToExtent(View)
        End Function

        Public Function GetDatasetExtent(ByVal overlay As Integer) As String
            Return ToExtent(Overlays(overlay).Extent)
        End Function

        Public Sub SplitExtent(ByRef x1 As Double, ByRef y1 As Double, ByRef z1 As Double, ByRef x2 As Double, ByRef y2 As Double, ByRef z2 As Double, ByVal extent As String)
            Dim parts As Double() = Array.ConvertAll(extent.Split(","c), Function(part) Double.Parse(part, CultureInfo.InvariantCulture))
            x1 = parts(0) : y1 = parts(1) : z1 = parts(2) : x2 = parts(3) : y2 = parts(4) : z2 = parts(5)
        End Sub
    End Class

    Public Class TpsSisOverlay
        Public Enum OverlayStatus
            Disabled
            Enabled
            Hittable
        End Enum

        Public Property Name As String
        Public Property Status As OverlayStatus = OverlayStatus.Enabled
        Friend Extent As Double()
        Friend Items As List(Of Double())

        ''' <summary>The items whose box meets the locus's rectangle, edges included, when its test is INTERSECTS.</summary>
        Public Function applyLocusIntoList(ByVal locus As TpsSisLocus) As TpsSisNamedList
            Return New TpsSisNamedList With {.Items = Items.FindAll(Function(box) locus.geometryTest = TpsSisLocus.eGeometryTest.INTERSECTS AndAlso MapFile.Meets(box, locus.Box))}
        End Function

        Public Function createList() As TpsSisNamedList
            Return New TpsSisNamedList With {.Items = Items}
        End Function
    End Class

    Public Class TpsSisLocus
        Public Enum eGeometryTest
            NONE
            INTERSECTS
        End Enum

        Public Property geometryTest As eGeometryTest
        Friend Box As Double()
    End Class

    Public Class TpsSisNamedList
        Friend Items As List(Of Double())

        Public ReadOnly Property size As Integer
            Get
                Return Items.Count
            End Get
        End Property

        ''' <summary>The box around the list's items as an extent string.</summary>
        Public Function getExtents() As String
            Return SisEngine.ToExtent(MapFile.Around(Items))
        End Function
    End Class
End Namespace
