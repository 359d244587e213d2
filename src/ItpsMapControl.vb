Public Interface ItpsMapControl

    ''' <summary>
    ''' Plain holder for a map rectangle. The parameterless constructor leaves all four coordinates
    ''' at zero.
    ''' </summary>
    Class Extents
        Public xMin As Double
        Public yMin As Double
        Public xMax As Double
        Public yMax As Double

        Public Sub New()
        End Sub

        Public Sub New(ByVal xMin As Double, ByVal yMin As Double, ByVal xMax As Double, ByVal yMax As Double)
            Me.xMin = xMin
            Me.yMin = yMin
            Me.xMax = xMax
            Me.yMax = yMax
        End Sub
    End Class
    Function layerCount() As Integer
    Function getLayerName(ByVal index As Integer) As String
    Sub addLayerFromFile(ByVal sFile As String)
    Sub deleteLayer(ByVal index As Integer)
    'Whether the layer at index is shown
    Default Property Item(ByVal index As Integer) As Boolean

    Sub showHelpInfo()
    Function getCurrentExtents() As Extents
    Function getFullExtents() As Extents
    ''' <summary>
    ''' Counts entities in the named layers that touch window. Results are added layer by layer, not
    ''' merged.
    ''' </summary>
    Function getNumEntities(ByVal window As Extents, ByVal sLayerList() As String) As Integer


    'Abstract interface method for fetching string that filters by file type
    Function getLayerFilterList() As String

    'Find objectIDs of entities in some layer where field = search and optionally pan to the first instance
    Function search(ByVal sLayer As String, ByVal sField As String, ByVal sSearch As String, ByVal bPanToFirstResult As Boolean) As String()

End Interface
