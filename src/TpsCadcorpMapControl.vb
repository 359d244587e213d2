''' <summary>
''' A Windows Forms user control that serves the ItpsMapControl interface by passing each call to
''' the embedded TPS map control, where each layer is an overlay. Layer calls (count, name, delete,
''' visibility) index TPS.Overlays directly. Extent calls read rectangle strings from the map
''' control and unpack them through SplitExtent into Extents objects. getNumEntities and the
''' LayerVisibility property share overlay Status: counting sets layers to Hittable, which
''' visibility then reads as shown. getCadcorpMapControl hands out the underlying control for work
''' outside the interface.
''' </summary>
Public Class TpsCadcorpMapControl
    Implements ItpsMapControl

    Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        Trace.WriteLine("TPSCadcorp Initialised")

        TPS.Level = Trimble.TPS.Controls.TpsSisControls.TpsSisMapControl.SISLevels.SISLevel2
    End Sub
    Private gDragStatus As eDragStatus
    Private Enum eDragStatus
        NotDragging = 0
        StartDrag = 1
        Dragging = 2
        Panning = 3
    End Enum

    Public Function search(ByVal sLayer As String, ByVal sField As String, ByVal sSearch As String, ByVal bPanToFirstResult As Boolean) As String() Implements ItpsMapControl.search
        search = New String() {"Not Implemented"}

    End Function

    ''' <summary>
    ''' Pairs of description and pattern separated by pipes, the format used by .NET file dialog
    ''' Filter properties; it offers the .swd files that addLayerFromFile accepts.
    ''' </summary>
    Public Function getLayerFilterList() As String Implements ItpsMapControl.getLayerFilterList
        Return "SWD Files|*.swd|All Files|*.*"
    End Function

    ''' <summary>
    ''' Counts entities touching the window rectangle, summed per named layer, so an entity found in
    ''' two listed layers counts twice.
    ''' </summary>
    Public Function getNumEntities(ByVal window As ItpsMapControl.Extents, ByVal sLayerlist() As String) As Integer Implements ItpsMapControl.getNumEntities
        'List layers
        Dim iReturn As Integer
        'create a temporary locus that is the rectangle to test
        Dim theLocus As Trimble.TPS.Controls.TpsSisControls.TpsSisLocus = Me.TPS.createRectangleLocus("tmpRectLocus", window.xMin, window.yMin, window.xMax, window.yMax)
        'set the geometryTest to "INTERSECTS"
        theLocus.geometryTest = Trimble.TPS.Controls.TpsSisControls.TpsSisLocus.eGeometryTest.INTERSECTS

        ' Null or empty names are skipped, so an empty or all-blank list returns 0.
        For Each sLayer As String In sLayerlist
            If Not (sLayer Is Nothing) AndAlso sLayer.Length > 0 Then
                'find the overlay
                Dim theOverlay As Trimble.TPS.Controls.TpsSisControls.TpsSisOverlay = Me.TPS.FindOverlay(sLayer)
                ' The status change stays after the call: a layer hidden through LayerVisibility
                ' becomes Hittable here and then reads as visible again.
                theOverlay.Status = Trimble.TPS.Controls.TpsSisControls.TpsSisOverlay.OverlayStatus.Hittable
                Dim theResults As Trimble.TPS.Controls.TpsSisControls.TpsSisNamedList = theOverlay.applyLocusIntoList(theLocus)
                iReturn += theResults.size
            End If
        Next
        Return iReturn
    End Function
    Public Function getCurrentExtents() As ItpsMapControl.Extents Implements ItpsMapControl.getCurrentExtents
        getCurrentExtents = New ItpsMapControl.Extents
        ' The third and sixth outputs of SplitExtent are passed as Nothing and discarded; only the
        ' two-dimensional corners are kept.
        TPS.theMapControl.SplitExtent(getCurrentExtents.xMin, getCurrentExtents.yMin, Nothing, getCurrentExtents.xMax, getCurrentExtents.yMax, Nothing, TPS.theMapControl.GetViewExtent)
        Trace.WriteLine("CurrentExtents1:" & getCurrentExtents.xMin.ToString() & "," & getCurrentExtents.yMin.ToString() & "->" & getCurrentExtents.xMax.ToString() & "," & getCurrentExtents.yMax.ToString())
    End Function

    ''' <summary>
    ''' Builds the union of all layer extents, e.g. layers (0,0)-(10,10) and (-5,2)-(8,20) give
    ''' (-5,0)-(10,20); with no overlays the result stays all zeros.
    ''' </summary>
    Public Function getFullExtents() As ItpsMapControl.Extents Implements ItpsMapControl.getFullExtents
        'count the number of layers
        Dim numLayers As Integer = TPS.Overlays.Count

        getFullExtents = New ItpsMapControl.Extents
        Dim sRect As String
        For i As Integer = 0 To numLayers - 1
            sRect = TPS.theMapControl.GetDatasetExtent(i)
            ' The first layer seeds the box so the zero defaults of a new Extents never take part
            ' in the min/max comparisons.
            If i = 0 Then
                TPS.theMapControl.SplitExtent(getFullExtents.xMin, getFullExtents.yMin, Nothing, getFullExtents.xMax, getFullExtents.yMax, Nothing, sRect)
            Else
                Dim r As New ItpsMapControl.Extents
                TPS.theMapControl.SplitExtent(r.xMin, r.yMin, Nothing, r.xMax, r.yMax, Nothing, sRect)

                If r.xMin < getFullExtents.xMin Then getFullExtents.xMin = r.xMin
                If r.xMax > getFullExtents.xMax Then getFullExtents.xMax = r.xMax
                If r.yMin < getFullExtents.yMin Then getFullExtents.yMin = r.yMin
                If r.yMax > getFullExtents.yMax Then getFullExtents.yMax = r.yMax
            End If
        Next
        Trace.WriteLine("FullExtents1:" & getFullExtents.xMin.ToString() & "," & getFullExtents.yMin.ToString() & "->" & getFullExtents.xMax.ToString() & "," & getFullExtents.yMax.ToString())

        ' If the dataset-based width exceeds 100000 map units, e.g. a width of 250000, the box is
        ' rebuilt from each overlay's entity list extents instead, fully replacing the first
        ' result.
        If (getFullExtents.xMax - getFullExtents.xMin) > 100000 Then
            Dim bIsFirst As Boolean = True
            For Each overlay As Trimble.TPS.Controls.TpsSisControls.TpsSisOverlay In TPS.Overlays
                Dim theList As Trimble.TPS.Controls.TpsSisControls.TpsSisNamedList = overlay.createList
                Dim rect As String = theList.getExtents
                ' Same seeding rule as above: the first overlay overwrites the earlier box rather
                ' than merging with it.
                If bIsFirst Then
                    bIsFirst = False
                    TPS.theMapControl.SplitExtent(getFullExtents.xMin, getFullExtents.yMin, Nothing, getFullExtents.xMax, getFullExtents.yMax, Nothing, rect)
                Else
                    Dim r As ItpsMapControl.Extents = New ItpsMapControl.Extents
                    TPS.theMapControl.SplitExtent(r.xMin, r.yMin, Nothing, r.xMax, r.yMax, Nothing, rect)
                    If r.xMin < getFullExtents.xMin Then getFullExtents.xMin = r.xMin
                    If r.xMax > getFullExtents.xMax Then getFullExtents.xMax = r.xMax
                    If r.yMin < getFullExtents.yMin Then getFullExtents.yMin = r.yMin
                    If r.yMax > getFullExtents.yMax Then getFullExtents.yMax = r.yMax
                End If
            Next
        End If
        Trace.WriteLine("FullExtents2:" & getFullExtents.xMin.ToString() & "," & getFullExtents.yMin.ToString() & "->" & getFullExtents.xMax.ToString() & "," & getFullExtents.yMax.ToString())
    End Function

    Public Sub addLayerFromFile(ByVal sFile As String) Implements ItpsMapControl.addLayerFromFile
        ' Only files whose extension is .swd in any letter case are loaded; other files, and names
        ' without an extension, are ignored without error.
        If System.IO.Path.GetExtension(sFile).ToLower = ".swd" Then TPS.LoadSWD(sFile)
    End Sub
    Public Sub deleteLayer(ByVal index As Integer) Implements ItpsMapControl.deleteLayer
        Me.TPS.removeOverlay(index)
    End Sub

    Public Function getLayerName(ByVal index As Integer) As String Implements ItpsMapControl.getLayerName
        Return Me.TPS.Overlays(index).Name
    End Function

    Public Function layerCount() As Integer Implements ItpsMapControl.layerCount
        Return Me.TPS.NumberOfOverlays
    End Function

    ''' <summary>
    ''' Shown means any status other than Disabled, so both Enabled and Hittable overlays read as
    ''' True.
    ''' </summary>
    Public Property LayerVisibility(ByVal index As Integer) As Boolean Implements ItpsMapControl.Item
        Get
            Return Not (TPS.Overlays(index).Status = Trimble.TPS.Controls.TpsSisControls.TpsSisOverlay.OverlayStatus.Disabled)
        End Get
        Set(ByVal value As Boolean)
            ' The setter writes only Enabled or Disabled, so setting True on a Hittable overlay
            ' changes it to Enabled.
            If value Then TPS.Overlays(index).Status = Trimble.TPS.Controls.TpsSisControls.TpsSisOverlay.OverlayStatus.Enabled Else TPS.Overlays(index).Status = Trimble.TPS.Controls.TpsSisControls.TpsSisOverlay.OverlayStatus.Disabled
        End Set
    End Property


    Public Sub showHelpInfo() Implements ItpsMapControl.showHelpInfo
    End Sub

    ''' <summary>
    ''' Gives callers the underlying control so they can reach features the ItpsMapControl interface
    ''' does not cover.
    ''' </summary>
    Public Function getCadcorpMapControl() As Trimble.TPS.Controls.TpsSisControls.TpsSisMapControl
        Return TPS
    End Function
    Private Sub TpsCadcorpMapControl_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown
    End Sub

    Private Sub TpsCadcorpMapControl_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
    End Sub

    Private Sub TpsCadcorpMapControl_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseUp
    End Sub
End Class
