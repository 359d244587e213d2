' Stand-in for the ArcGIS Engine geodatabase types that the project calls: a layer's features as rows.
Namespace Global.ESRI.ArcGIS.Geodatabase
    Public Enum esriSpatialRelEnum
        esriSpatialRelUndefined
        esriSpatialRelIntersects
    End Enum

    Public Interface IQueryFilter
    End Interface

    Public Class SpatialFilterClass
        Implements IQueryFilter
        Public Property Geometry As IGeometry
        Public Property SpatialRel As esriSpatialRelEnum
    End Class

    Public Interface IRow
        ReadOnly Property OID As Integer
        ReadOnly Property Value(ByVal Index As Integer) As Object
    End Interface

    Public Interface IFeature
        Inherits IRow
        ReadOnly Property Shape As IGeometry
    End Interface

    Public Interface ICursor
        Function NextRow() As IRow
    End Interface

    Public Interface ITable
        Function RowCount(ByVal QueryFilter As IQueryFilter) As Integer
        Function Search(ByVal QueryFilter As IQueryFilter, ByVal Recycling As Boolean) As ICursor
        Function FindField(ByVal Name As String) As Integer
    End Interface

    ''' <summary>One feature of a map file: its place in its layer from 1, box and attributes.</summary>
    Friend Class Feature
        Implements IFeature
        Private ReadOnly item As MapFile.Item
        Private ReadOnly fields As List(Of String)

        Friend Sub New(ByVal oid As Integer, ByVal item As MapFile.Item, ByVal fields As List(Of String))
            ' OIDs here are places from 1 in file order, whereas ArcGIS takes them from the data
            ' source's ObjectID field, where they need not be consecutive.
            Me.OID = oid
            Me.item = item
            Me.fields = fields
        End Sub

        Public ReadOnly Property OID As Integer Implements IRow.OID

        ''' <summary>The attribute in field Index, DBNull where the feature has none.</summary>
        Public ReadOnly Property Value(ByVal Index As Integer) As Object Implements IRow.Value
            Get
                Dim text As String = Nothing
                If item.Fields.TryGetValue(fields(Index), text) Then Return text
                Return DBNull.Value
            End Get
        End Property

        ''' <summary>
        ''' This is always the item's box here, whereas ArcGIS gives the feature's stored point,
        ''' polyline or polygon.
        ''' </summary>
        Public ReadOnly Property Shape As IGeometry Implements IFeature.Shape
            Get
                Return EnvelopeClass.FromBox(item.Box)
            End Get
        End Property
    End Class

    Friend Class FeatureCursor
        Implements ICursor
        Private ReadOnly rows As IEnumerator(Of IFeature)

        Friend Sub New(ByVal rows As IEnumerable(Of IFeature))
            Me.rows = rows.GetEnumerator()
        End Sub

        Public Function NextRow() As IRow Implements ICursor.NextRow
            If rows.MoveNext() Then Return rows.Current
            Return Nothing
        End Function
    End Class
End Namespace
