' Stand-in for the ArcGIS Engine layer types that the project calls: layers read from a map file.
Namespace Global.ESRI.ArcGIS.Carto
    Public Interface ILayer
        Property Name As String
        Property Visible As Boolean
    End Interface

    Public Interface ICompositeLayer
        ReadOnly Property Count As Integer
        ReadOnly Property Layer(ByVal Index As Integer) As ILayer
    End Interface

    ''' <summary>One `layer` of a map file, its features also readable as a table.</summary>
    Public Class FeatureLayer
        Implements ILayer, ITable
        Friend ReadOnly Extent As Double()
        Private ReadOnly features As New List(Of IFeature)
        Private ReadOnly fields As New List(Of String)

        Friend Sub New(ByVal source As MapFile.Layer)
            Name = source.Name
            Extent = source.Extent
            For Each item As MapFile.Item In source.Items
                fields.AddRange(item.Fields.Keys.Except(fields).ToList())
                features.Add(New Feature(features.Count + 1, item, fields))
            Next
        End Sub

        Public Property Name As String Implements ILayer.Name
        Public Property Visible As Boolean = True Implements ILayer.Visible

        ''' <summary>All features, or with a spatial filter that intersects those whose box meets its geometry.</summary>
        Private Function Rows(ByVal QueryFilter As IQueryFilter) As IEnumerable(Of IFeature)
            Dim filter As SpatialFilterClass = TryCast(QueryFilter, SpatialFilterClass)
            If filter Is Nothing OrElse filter.SpatialRel <> esriSpatialRelEnum.esriSpatialRelIntersects Then Return features
            Dim window As Double() = CType(filter.Geometry.Envelope, EnvelopeClass).Box
            Return features.Where(Function(feature) MapFile.Meets(CType(feature.Shape, EnvelopeClass).Box, window))
        End Function

        Public Function RowCount(ByVal QueryFilter As IQueryFilter) As Integer Implements ITable.RowCount
            Return Rows(QueryFilter).Count()
        End Function

        Public Function Search(ByVal QueryFilter As IQueryFilter, ByVal Recycling As Boolean) As ICursor Implements ITable.Search
            Return New FeatureCursor(Rows(QueryFilter))
        End Function

        ''' <summary>The field's index, -1 where no feature has it.</summary>
        Public Function FindField(ByVal Name As String) As Integer Implements ITable.FindField
            Return fields.IndexOf(Name)
        End Function
    End Class

    ''' <summary>The layers between `group` and `end` in a map file.</summary>
    Public Class GroupLayer
        Implements ILayer, ICompositeLayer
        Friend ReadOnly Layers As New List(Of ILayer)

        Public Property Name As String Implements ILayer.Name
        Public Property Visible As Boolean = True Implements ILayer.Visible

        Public ReadOnly Property Count As Integer Implements ICompositeLayer.Count
            Get
                Return Layers.Count
            End Get
        End Property

        Public ReadOnly Property Layer(ByVal Index As Integer) As ILayer Implements ICompositeLayer.Layer
            Get
                Return Layers(Index)
            End Get
        End Property
    End Class
End Namespace
