' Mono's Windows Forms measures fonts through cairo, which crashes when two threads do so at once.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>Small map files written by the tests, and the extents they read back.</summary>
Module MapFiles
    Function WriteMap(ByVal extension As String, ByVal ParamArray lines() As String) As String
        Dim path As String = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString() & extension)
        IO.File.WriteAllLines(path, lines)
        Return path
    End Function

    Sub AssertExtents(ByVal expected() As Double, ByVal actual As ItpsMapControl.Extents)
        Assert.Equal(expected, New Double() {actual.xMin, actual.yMin, actual.xMax, actual.yMax})
    End Sub

    Function LayerNames(ByVal map As ItpsMapControl) As String()
        Return Enumerable.Range(0, map.layerCount()).Select(Function(i) map.getLayerName(i)).ToArray()
    End Function
End Module
