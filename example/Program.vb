''' <summary>
''' A host's part: shows the map file named on the command line in a form, with the Cadcorp control
''' for a .swd file and the ArcGIS control for any other, and writes what it reads to the console.
''' </summary>
Module Program
    <STAThread()>
    Sub Main(ByVal args() As String)
        Dim map As ItpsMapControl
        If IO.Path.GetExtension(args(0)).ToLower() = ".swd" Then map = New TpsCadcorpMapControl Else map = New TpsEsriMapControl
        Dim form As New Form With {.Text = args(0)}
        Dim control As Control = CType(map, Control)
        control.Dock = DockStyle.Fill
        form.Controls.Add(control)

        map.addLayerFromFile(args(0))
        Dim names As New List(Of String)
        For i As Integer = 0 To map.layerCount() - 1
            names.Add(map.getLayerName(i))
        Next
        Console.WriteLine("Layers: " & map.layerCount() & " (" & String.Join(", ", names) & ")")
        Dim full As ItpsMapControl.Extents = map.getFullExtents()
        Console.WriteLine("Full extents: " & Format(full))
        Console.WriteLine("Current extents: " & Format(map.getCurrentExtents()))
        Console.WriteLine("Entities in the full extents: " & map.getNumEntities(full, names.ToArray()))
        Application.Run(form)
    End Sub

    Private Function Format(ByVal extents As ItpsMapControl.Extents) As String
        Return extents.xMin & "," & extents.yMin & " -> " & extents.xMax & "," & extents.yMax
    End Function
End Module
