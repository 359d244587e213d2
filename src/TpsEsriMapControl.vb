' Wraps an ArcGIS map control (ESRIMap) behind the ItpsMapControl interface so callers can load
' layer or map files, read the full and current extents, count and search features in named
' layers, and show, hide or delete layers by index. Counting and searching walk the map's
' top-level layers by name and read each matching layer through its ITable view. The three mouse
' handlers share gDragStatus: a press sets the state, a move acts on it once and moves it on, and
' a right-button release zooms out.
Imports ESRI.ArcGIS.Controls

Public Class TpsEsriMapControl
    Implements ItpsMapControl

    'ITpsMapControl Implementation

    Dim gDragStatus As eDragStatus

    ''' <summary>
    ''' States a press can leave the map in; a move handler only acts while the state it expects is
    ''' still set.
    ''' </summary>
    Private Enum eDragStatus
        NotDragging
        StartDrag
        Dragging
        Panning
    End Enum

    ''' <summary>
    ''' Pairs of description and wildcard pattern separated by bars, in the form a file dialog
    ''' filter expects.
    ''' </summary>
    Public Function getLayerFilterList() As String Implements ItpsMapControl.getLayerFilterList
        Return "Layer Files|*.lyr|Document Files|*.mxd|All Files|*.*"

    End Function
    ''' <summary>
    ''' Returned as the lower-left and upper-right corners of the envelope, that is xMin, yMin,
    ''' xMax, yMax.
    ''' </summary>
    Public Function getFullExtents() As ItpsMapControl.Extents Implements ItpsMapControl.getFullExtents
        Dim pEnv As ESRI.ArcGIS.Geometry.IEnvelope = ESRIMap.FullExtent()
        Trace.WriteLine("ESRI Window=" + pEnv.LowerLeft.X.ToString() + "," + pEnv.LowerLeft.Y.ToString() + " ->" + pEnv.UpperRight.X.ToString() + "," + pEnv.UpperRight.Y.ToString())
        Return New ItpsMapControl.Extents(pEnv.LowerLeft.X, pEnv.LowerLeft.Y, pEnv.UpperRight.X, pEnv.UpperRight.Y)

    End Function

    Public Function getCurrentExtents() As ItpsMapControl.Extents Implements ItpsMapControl.getCurrentExtents
        Trace.WriteLine("Checking Full Extents")
        ' Called only for its trace output; the returned extents are discarded.
        getFullExtents()

        Dim pEnv As ESRI.ArcGIS.Geometry.IEnvelope = ESRIMap.Extent()
        Trace.WriteLine("ESRI Current Window=" + pEnv.LowerLeft.X.ToString() + "," + pEnv.LowerLeft.Y.ToString() + " ->" + pEnv.UpperRight.X.ToString() + "," + pEnv.UpperRight.Y.ToString())
        Return New ItpsMapControl.Extents(pEnv.LowerLeft.X, pEnv.LowerLeft.Y, pEnv.UpperRight.X, pEnv.UpperRight.Y)

    End Function

    ''' <summary>
    ''' Sums, over every non-empty name in sLayerlist, the features intersecting window in every
    ''' top-level layer with that name. A name listed twice is counted twice.
    ''' </summary>
    Public Function getNumEntities(ByVal window As ItpsMapControl.Extents, ByVal sLayerlist() As String) As Integer Implements ItpsMapControl.getNumEntities

        Dim numEntities As Integer
        Dim pFilter As New ESRI.ArcGIS.Geodatabase.SpatialFilterClass
        Dim pEnv As New ESRI.ArcGIS.Geometry.EnvelopeClass

        ' PutCoords takes the corners in xMin, yMin, xMax, yMax order, matching the Extents
        ' fields.
        pEnv.PutCoords(window.xMin, window.yMin, window.xMax, window.yMax)

        pFilter.Geometry = pEnv

        ' The window is given the map's spatial reference, so its coordinates are read as map
        ' coordinates.
        pFilter.Geometry.SpatialReference = ESRIMap.SpatialReference


        ' Intersects counts features that only touch or partly overlap the window, not just those
        ' wholly inside it.
        pFilter.SpatialRel = ESRI.ArcGIS.Geodatabase.esriSpatialRelEnum.esriSpatialRelIntersects

        For Each s As String In sLayerlist
            ' In Visual Basic a comparison with Nothing treats Nothing as an empty string, so both
            ' Nothing and "" entries are skipped.
            If s <> Nothing Then
                For eIndex As Integer = 0 To ESRIMap.LayerCount - 1
                    Dim layer As ESRI.ArcGIS.Carto.ILayer = ESRIMap.Layer(eIndex)
                    If layer.Name = s Then
                        ' Once the feature-layer branch succeeds, this flag stops the same layer
                        ' from also being tried as a group layer.
                        Dim checked As Boolean = False

                        If Not checked Then
                            'See if this is a FeatureLayer...
                            Dim feat_lyr As ESRI.ArcGIS.Carto.FeatureLayer
                            feat_lyr = TryCast(layer, ESRI.ArcGIS.Carto.FeatureLayer)
                            If feat_lyr IsNot Nothing Then
                                'Cast IFeatureLayer to ITable
                                Dim table As ESRI.ArcGIS.Geodatabase.ITable
                                ' If the layer cannot be read as a table it adds nothing, but it
                                ' is still marked as handled.
                                table = TryCast(layer, ESRI.ArcGIS.Geodatabase.ITable)
                                If table IsNot Nothing Then
                                    numEntities += table.RowCount(pFilter)
                                End If


                                checked = True
                            End If
                        End If

                        '...or a Group Layer?
                        If Not checked Then
                            Dim grp_layer As ESRI.ArcGIS.Carto.GroupLayer
                            grp_layer = TryCast(layer, ESRI.ArcGIS.Carto.GroupLayer)
                            If grp_layer IsNot Nothing Then
                                'Cast ILayer to ICompositeLayer
                                Dim comp_layer As ESRI.ArcGIS.Carto.ICompositeLayer
                                comp_layer = TryCast(grp_layer, ESRI.ArcGIS.Carto.ICompositeLayer)

                                'Loop through the Layers
                                For sub_index As Integer = 0 To comp_layer.Count - 1
                                    Dim feat_lyr As ESRI.ArcGIS.Carto.FeatureLayer = _
                                        TryCast(comp_layer.Layer(sub_index), ESRI.ArcGIS.Carto.FeatureLayer)

                                    'Do something with the layer
                                    Dim table As ESRI.ArcGIS.Geodatabase.ITable
                                    ' A child that is not a feature layer gives Nothing here and
                                    ' is skipped.
                                    table = TryCast(feat_lyr, ESRI.ArcGIS.Geodatabase.ITable)
                                    If table IsNot Nothing Then
                                        numEntities += table.RowCount(pFilter)
                                    End If
                                Next sub_index
                            End If
                            checked = True
                        End If
                    End If
                Next eIndex
            End If
        Next

        Return numEntities
    End Function

    ''' <summary>
    ''' Object ids, in layer order, of the features in the layers named sLayer whose sField equals
    ''' sSearch; empty when none match or the layer or field is not there. The values are compared
    ''' here, not in a where clause. With bPanToFirstResult the map is centred on the first match at
    ''' the same scale.
    ''' </summary>
    Public Function search(ByVal sLayer As String, ByVal sField As String, ByVal sSearch As String, ByVal bPanToFirstResult As Boolean) As String() Implements ItpsMapControl.search
        Dim results As New List(Of String)
        Dim pFirst As ESRI.ArcGIS.Geodatabase.IFeature = Nothing

        For eIndex As Integer = 0 To ESRIMap.LayerCount - 1
            ' Every layer with the name is searched, so results from same-named layers are
            ' appended in layer order.
            Dim table As ESRI.ArcGIS.Geodatabase.ITable = TryCast(ESRIMap.Layer(eIndex), ESRI.ArcGIS.Geodatabase.ITable)
            If table IsNot Nothing AndAlso ESRIMap.Layer(eIndex).Name = sLayer Then
                Dim iField As Integer = table.FindField(sField)
                If iField >= 0 Then
                    ' A Nothing filter returns every row. Recycling is off, so each row is a
                    ' separate object and pFirst stays valid after later NextRow calls.
                    Dim pCursor As ESRI.ArcGIS.Geodatabase.ICursor = table.Search(Nothing, False)
                    Dim pRow As ESRI.ArcGIS.Geodatabase.IRow = pCursor.NextRow()
                    Do While pRow IsNot Nothing
                        ' Values are matched by their string form, so a field holding 5 matches
                        ' "5" but not "05".
                        If Not IsDBNull(pRow.Value(iField)) AndAlso pRow.Value(iField).ToString() = sSearch Then
                            results.Add(pRow.OID.ToString())
                            ' If the first match is not a feature, pFirst stays Nothing and a
                            ' later match can fill it.
                            If pFirst Is Nothing Then pFirst = TryCast(pRow, ESRI.ArcGIS.Geodatabase.IFeature)
                        End If
                        pRow = pCursor.NextRow()
                    Loop
                End If
            End If
        Next

        If bPanToFirstResult AndAlso pFirst IsNot Nothing Then
            ' The map centres on the middle of the shape's bounding box, which for a line or ring
            ' may not lie on the shape itself.
            ESRIMap.CenterAt(CType(pFirst.Shape.Envelope, ESRI.ArcGIS.Geometry.IArea).Centroid)
        End If
        Return results.ToArray()
    End Function
    ''' <summary>
    ''' Returns the same control as getEsriMapControl.
    ''' </summary>
    Public Function TpsGetMapControl() As ESRI.ArcGIS.Controls.AxMapControl
        Return ESRIMap

    End Function


    Public Function layerCount() As Integer Implements ItpsMapControl.layerCount
        Return ESRIMap.LayerCount

    End Function


    ''' <summary>
    ''' Opens the license control's property pages, then its status dialog.
    ''' </summary>
    Public Sub showHelpInfo() Implements ItpsMapControl.showHelpInfo
        AxLicenseControl1.ShowPropertyPages()
        AxLicenseControl1.ShowStatusDialog()


    End Sub

    Public Sub addLayerFromFile(ByVal sFile As String) Implements ItpsMapControl.addLayerFromFile
        ' The extension is lower-cased, so ".MXD" is also loaded as a map document; any other file
        ' is added as a layer.
        If System.IO.Path.GetExtension(sFile).ToLower() = ".mxd" Then
            ESRIMap.LoadMxFile(sFile)
        Else
            ESRIMap.AddLayerFromFile(sFile)
        End If

        ' Zooms to the full extent so the newly loaded content is visible.
        ESRIMap.Extent = ESRIMap.FullExtent


        Dim spatialRef As ESRI.ArcGIS.Geometry.ISpatialReference
        spatialRef = ESRIMap.SpatialReference

        Trace.WriteLine("Spatial Ref=" + spatialRef.Abbreviation + " " + spatialRef.Name)
        Trace.WriteLine(spatialRef.Alias)

        Trace.WriteLine(spatialRef.ToString())
    End Sub

    ''' <summary>
    ''' Index is zero-based, from 0 to layerCount() - 1.
    ''' </summary>
    Public Function getLayerName(ByVal index As Integer) As String Implements ItpsMapControl.getLayerName
        Return ESRIMap.Layer(index).Name

    End Function

    ''' <summary>
    ''' As the default property, ctl(i) = False hides layer i and ctl(i) reads its visibility.
    ''' </summary>
    Default Public Property Item(ByVal index As Integer) As Boolean Implements ItpsMapControl.Item
        Set(ByVal Value As Boolean)
            ESRIMap.Layer(index).Visible = Value

        End Set
        Get
            Return ESRIMap.Layer(index).Visible

        End Get
    End Property

    Public Sub deleteLayer(ByVal index As Integer) Implements ItpsMapControl.deleteLayer
        ESRIMap.DeleteLayer(index)


    End Sub
    Public Function getEsriMapControl() As ESRI.ArcGIS.Controls.AxMapControl
        Return ESRIMap
    End Function

    ''' <summary>
    ''' Each press clears the previous state. A left press arms a rectangle zoom, a right press arms
    ''' panning, and a middle press starts panning at once.
    ''' </summary>
    Private Sub ESRIMap_OnMouseDown(ByVal sender As Object, ByVal e As ESRI.ArcGIS.Controls.IMapControlEvents2_OnMouseDownEvent) Handles ESRIMap.OnMouseDown
        gDragStatus = eDragStatus.NotDragging
        Select Case e.button
            Case 1
                gDragStatus = eDragStatus.StartDrag
            Case 2
                gDragStatus = eDragStatus.Panning
            Case 4
                ESRIMap.Pan()
        End Select
    End Sub

    Private Sub ESRIMap_OnMouseMove(ByVal sender As Object, ByVal e As ESRI.ArcGIS.Controls.IMapControlEvents2_OnMouseMoveEvent) Handles ESRIMap.OnMouseMove
        Select Case e.button
            Case 1
                If gDragStatus = eDragStatus.StartDrag Then
                    ' TrackRectangle lets the user drag a box that becomes the new extent. The
                    ' state moves to Dragging so later moves in the same press do not start
                    ' another box.
                    ESRIMap.Extent = ESRIMap.TrackRectangle()
                    gDragStatus = eDragStatus.Dragging
                End If
            Case 2
                If gDragStatus = eDragStatus.Panning Then
                    ' The state is cleared before panning, so the following move events do not
                    ' start a second pan.
                    gDragStatus = eDragStatus.NotDragging
                    ESRIMap.Pan()
                End If

        End Select

    End Sub

    Private Sub ESRIMap_OnMouseUp(ByVal sender As Object, ByVal e As ESRI.ArcGIS.Controls.IMapControlEvents2_OnMouseUpEvent) Handles ESRIMap.OnMouseUp
        Dim pEnv As ESRI.ArcGIS.Geometry.IEnvelope
        Select Case e.button
            Case 2
                pEnv = ESRIMap.Extent()
                ' Expanding by a ratio of 2 doubles both sides around the centre, so a 100 by 50
                ' view becomes 200 by 50 by 100, that is 200 by 100, zooming out.
                pEnv.Expand(2, 2, True)
                ESRIMap.Extent = pEnv
        End Select
    End Sub


End Class
