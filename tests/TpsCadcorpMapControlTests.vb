''' <summary>
''' Drives TpsCadcorpMapControl only through ItpsMapControl, loading files that WriteMap writes to
''' the temp folder. xUnit builds a new instance for each test, so each test starts from an empty
''' control. The saved view in the shared workspace lies away from its data, so current and full
''' extents can be told apart.
''' </summary>
Public Class TpsCadcorpMapControlTests
    Private ReadOnly map As ItpsMapControl = New TpsCadcorpMapControl

    ' The saved view lies apart from the data: a and b together span 0,-2-20,10.
    Private Shared ReadOnly workspace As String() = {"view 100 100 200 200", "layer a", "extent 0 0 10 10", "1 1 1 1", "5 5 6 6",
        "group g", "layer b", "5 -2 20 8", "end"}

    <Fact>
    Public Sub SwdFilesAddTheirLayersAndOtherFilesAreIgnored()
        ' The upper-case .SWD loads, the .mxd adds nothing, and group g's layer b is listed under
        ' its own name rather than as a group.
        map.addLayerFromFile(WriteMap(".SWD", workspace))
        map.addLayerFromFile(WriteMap(".mxd", workspace))
        map.addLayerFromFile(WriteMap(".swd", "layer c", "0 0 1 1"))
        Assert.Equal(New String() {"a", "b", "c"}, LayerNames(map))

        map.deleteLayer(0)
        Assert.Equal(New String() {"b", "c"}, LayerNames(map))
    End Sub

    <Fact>
    Public Sub ItemHidesAndShowsALayerAndCountingLeavesItVisible()
        map.addLayerFromFile(WriteMap(".swd", workspace))
        map(0) = False
        Assert.False(map(0))
        Assert.True(map(1))
        ' After counting in layer a, the test expects hidden layer 0 to read as visible again.
        map.getNumEntities(New ItpsMapControl.Extents(0, 0, 1, 1), New String() {"a"})
        Assert.True(map(0))
    End Sub

    <Fact>
    Public Sub CurrentExtentsAreTheSavedView()
        map.addLayerFromFile(WriteMap(".swd", workspace))
        AssertExtents(New Double() {100, 100, 200, 200}, map.getCurrentExtents())
    End Sub

    <Fact>
    Public Sub FullExtentsAreTheUnionOfTheLayersRebuiltFromTheItemsWhenVeryWide()
        AssertExtents(New Double() {0, 0, 0, 0}, map.getFullExtents())

        map.addLayerFromFile(WriteMap(".swd", workspace))
        AssertExtents(New Double() {0, -2, 20, 10}, map.getFullExtents())

        map.addLayerFromFile(WriteMap(".swd", "layer wide", "extent -100000 0 100000 1", "30 30 40 40"))
        ' The expected box comes from item boxes, not stated extents: a gives 1,1-6,6, b gives
        ' 5,-2-20,8 and wide gives 30,30-40,40, so the union is 1,-2-40,40.
        AssertExtents(New Double() {1, -2, 40, 40}, map.getFullExtents())
    End Sub

    <Fact>
    Public Sub GetNumEntitiesSumsTheListedLayersItemsTouchingTheWindow()
        map.addLayerFromFile(WriteMap(".swd", workspace))
        Assert.Equal(0, map.getNumEntities(New ItpsMapControl.Extents(0, 0, 5, 5), New String() {}))
        ' Edges count, so both of a's items touch 0,0-5,5. Because a is listed twice it gives 4,
        ' b's item adds 1, and the empty name adds nothing.
        Assert.Equal(5, map.getNumEntities(New ItpsMapControl.Extents(0, 0, 5, 5), New String() {"a", "", "b", "a"}))
    End Sub
End Class
