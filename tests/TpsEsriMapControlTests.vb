Imports System.Reflection

Public Class TpsEsriMapControlTests
    Private ReadOnly control As New TpsEsriMapControl
    Private ReadOnly map As ItpsMapControl = control

    ' roads: two points and a box; the group's layers hold one feature each.
    Private Shared ReadOnly document As String() = {"# streets", "layer roads", "extent 0 0 150 150",
        "10 10 10 10 NAME=High", "20 20 40 30 NAME=Low", "50 50 50 50 NAME=High",
        "group town", "layer parks", "60 60 70 70", "layer rivers", "-10 5 15 200", "end"}

    Private Sub Mouse(ByVal name As String, ByVal button As MouseButtons, ByVal x As Integer, ByVal y As Integer)
        ' Calls Control's protected OnMouseDown, OnMouseMove or OnMouseUp on the control that
        ' getEsriMapControl returns. That raises the WinForms mouse event, which the control then
        ' handles as it would a real press, move or release.
        GetType(Control).GetMethod(name, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(control.getEsriMapControl(), New Object() {New MouseEventArgs(button, 1, x, y, 0)})
    End Sub

    <Fact>
    Public Sub DocumentsReplaceTheLayersAndOtherFilesAddToThem()
        map.addLayerFromFile(WriteMap(".lyr", "layer old", "0 0 1 1"))
        ' A document replaces what is already loaded, so old disappears, and group town stays a
        ' single layer.
        map.addLayerFromFile(WriteMap(".MXD", document))
        map.addLayerFromFile(WriteMap(".lyr", "layer wells", "1 1 1 1"))
        Assert.Equal(New String() {"roads", "town", "wells"}, LayerNames(map))

        map.deleteLayer(1)
        Assert.Equal(New String() {"roads", "wells"}, LayerNames(map))
    End Sub

    <Fact>
    Public Sub ItemHidesAndShowsALayer()
        map.addLayerFromFile(WriteMap(".mxd", document))
        map(1) = False
        Assert.False(map(1))
        Assert.True(map(0))
        map(1) = True
        Assert.True(map(1))
    End Sub

    <Fact>
    Public Sub ALoadShowsTheFullExtentOfAllLayers()
        map.addLayerFromFile(WriteMap(".mxd", document))
        ' The extents combine as follows: roads 0,0-150,150, parks 60,60-70,70 and rivers
        ' -10,5-15,200, giving -10,0-150,200.
        AssertExtents(New Double() {-10, 0, 150, 200}, map.getFullExtents())
        AssertExtents(New Double() {-10, 0, 150, 200}, map.getCurrentExtents())
    End Sub

    <Fact>
    Public Sub GetNumEntitiesCountsFeaturesTouchingTheWindowInTheListedLayersAndGroups()
        map.addLayerFromFile(WriteMap(".mxd", document))
        ' The window's edge touches the point at 50,50 and the box 20-40; the group's parks lie outside.
        Dim window As New ItpsMapControl.Extents(15, 15, 50, 50)
        Assert.Equal(2, map.getNumEntities(window, New String() {"roads", "", Nothing, "lakes"}))
        ' Rivers touches the window along x = 15, so town adds 1 to the 2 from roads.
        Assert.Equal(3, map.getNumEntities(window, New String() {"town", "roads"}))
    End Sub

    <Fact>
    Public Sub AnOpenFileDialogAcceptsTheLayerFilter()
        Using dialog As New OpenFileDialog
            ' This passes if setting Filter throws nothing, since OpenFileDialog rejects a filter
            ' string whose description and pattern parts do not pair up.
            dialog.Filter = map.getLayerFilterList()
        End Using
    End Sub

    <Fact>
    Public Sub SearchGivesTheIdsOfMatchesAndPansToTheFirst()
        map.addLayerFromFile(WriteMap(".mxd", document))
        ' Ids are feature numbers counted from 1 in file order, and without a pan the view stays
        ' at the full extent.
        Assert.Equal(New String() {"1", "3"}, map.search("roads", "NAME", "High", False))
        AssertExtents(New Double() {-10, 0, 150, 200}, map.getCurrentExtents())

        ' The pan centres the 160 by 200 view on feature 2's box centre, 30,25, giving x from -50
        ' to 110 and y from -75 to 125.
        Assert.Equal(New String() {"2"}, map.search("roads", "NAME", "Low", True))
        AssertExtents(New Double() {-50, -75, 110, 125}, map.getCurrentExtents())

        Assert.Empty(map.search("roads", "NAME", "None", False))
        Assert.Empty(map.search("roads", "KIND", "High", False))
        Assert.Empty(map.search("lakes", "NAME", "High", False))
    End Sub

    <Fact>
    Public Sub ShowHelpInfoOpensTheLicenceWindows()
        Dim before As Integer = Application.OpenForms.Count
        map.showHelpInfo()
        ' Two windows are expected. All open forms are closed through a copied list, because
        ' closing a form removes it from OpenForms while that collection is being enumerated.
        Assert.Equal(before + 2, Application.OpenForms.Count)
        For Each form As Form In Application.OpenForms.Cast(Of Form)().ToList()
            form.Close()
        Next
    End Sub

    <Fact>
    Public Sub TheMouseZoomsToADraggedBoxPansAndZoomsOut()
        ' At 150 pixels square the map control shows 0,0-150,150: a pixel is a map unit, y upwards.
        control.Size = New Drawing.Size(150, 150)
        map.addLayerFromFile(WriteMap(".mxd", "layer roads", "0 0 150 150"))
        Mouse("OnMouseDown", MouseButtons.Left, 30, 30)
        Mouse("OnMouseMove", MouseButtons.Left, 90, 60)
        Mouse("OnMouseUp", MouseButtons.Left, 90, 60)
        ' A left drag from pixel 30,30 to 90,60 spans map points 30,120 and 90,90, so the view
        ' zooms to 30,90-90,120.
        AssertExtents(New Double() {30, 90, 90, 120}, map.getCurrentExtents())

        ' Reloading a document resets the view to the full extent 0,0-150,150 before the
        ' right-button checks.
        map.addLayerFromFile(WriteMap(".mxd", "layer roads", "0 0 150 150"))
        Mouse("OnMouseDown", MouseButtons.Right, 50, 50)
        Mouse("OnMouseMove", MouseButtons.Right, 80, 70)
        ' A right drag shifts the view by the press point minus the pointer point in map units,
        ' 50,100 minus 80,80, which is -30,20.
        AssertExtents(New Double() {-30, 20, 120, 170}, map.getCurrentExtents())
        Mouse("OnMouseUp", MouseButtons.Right, 80, 70)
        ' Releasing the right button doubles width and height about the centre 45,95, taking each
        ' from 150 to 300.
        AssertExtents(New Double() {-105, -55, 195, 245}, map.getCurrentExtents())
    End Sub
End Class
