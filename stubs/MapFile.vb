' Stand-in helper: the one reader of the plain-text map file that both stand-ins load (see README.md).
''' <summary>
''' Layers, their features' boxes (XMIN YMIN XMAX YMAX) and attributes, and the saved view of one
''' map file.
''' </summary>
Friend Class MapFile
    Public Class Layer
        Public Name As String
        ''' <summary>Name of the group the layer stands in, Nothing outside a group.</summary>
        Public Group As String
        Public Extent As Double()
        Public Items As New List(Of Item)
    End Class

    Public Class Item
        Public Box As Double()
        Public Fields As New Dictionary(Of String, String)
    End Class

    Public Layers As New List(Of Layer)
    Public View As Double()

    Public Sub New(ByVal path As String)
        Dim group As String = Nothing
        For Each line As String In IO.File.ReadAllLines(path)
            Dim words() As String = line.Split(New Char() {" "c, ControlChars.Tab}, StringSplitOptions.RemoveEmptyEntries)
            If words.Length = 0 OrElse words(0).StartsWith("#") Then Continue For
            Select Case words(0)
                Case "layer"
                    Layers.Add(New Layer With {.Name = String.Join(" ", words, 1, words.Length - 1), .Group = group})
                Case "extent"
                    Layers(Layers.Count - 1).Extent = Numbers(words, 1)
                Case "view"
                    View = Numbers(words, 1)
                Case "group"
                    group = String.Join(" ", words, 1, words.Length - 1)
                Case "end"
                    group = Nothing
                Case Else
                    Dim feature As New Item With {.Box = Numbers(words, 0)}
                    For Each pair As String In words.Skip(4)
                        Dim equals As Integer = pair.IndexOf("="c)
                        feature.Fields(pair.Substring(0, equals)) = pair.Substring(equals + 1)
                    Next
                    Layers(Layers.Count - 1).Items.Add(feature)
            End Select
        Next
        For Each layer As Layer In Layers
            If layer.Extent Is Nothing Then layer.Extent = Around(layer.Items.Select(Function(feature) feature.Box))
        Next
    End Sub

    Private Shared Function Numbers(ByVal words() As String, ByVal first As Integer) As Double()
        Return words.Skip(first).Take(4).Select(Function(word) Double.Parse(word, CultureInfo.InvariantCulture)).ToArray()
    End Function

    ''' <summary>The box around all the boxes, all zero when there are none.</summary>
    Public Shared Function Around(ByVal boxes As IEnumerable(Of Double())) As Double()
        Dim result As Double() = Nothing
        For Each box As Double() In boxes
            If result Is Nothing Then result = box
            result = New Double() {Math.Min(result(0), box(0)), Math.Min(result(1), box(1)), Math.Max(result(2), box(2)), Math.Max(result(3), box(3))}
        Next
        Return If(result, New Double(3) {})
    End Function

    ''' <summary>Whether two boxes meet, edges included.</summary>
    Public Shared Function Meets(ByVal a As Double(), ByVal b As Double()) As Boolean
        Return a(0) <= b(2) AndAlso b(0) <= a(2) AndAlso a(1) <= b(3) AndAlso b(1) <= a(3)
    End Function
End Class
