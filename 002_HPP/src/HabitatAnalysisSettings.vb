''' <summary>
''' Holds the options for a habitat patch analysis run as public fields. These cover the input patch
''' layer, which metrics to compute with their units and buffer distances, any custom analyses
''' against other layers, and the output, report and KML destinations.
''' </summary>
Public Class HabitatAnalysisSettings
    Public version As String = "2.0" '1.0 = ArcGIS version 9.3
    Public patchLayerName As String
    Public patchLayerFile As String
    Public useSelectedPatches As Boolean = False
    Public appendAnalyses As Boolean = False
    Public overwriteExistingAnalyses As Boolean = False


    Public distanceUnits As String 'Proximity
    Public areaUnits As String 'Underlying base unit
    Public calculatePerimeterAreaRatio As Boolean = False
    Public calculateCoreArea As Boolean = False
    Public coreAreaBuffer As Double
    Public calculateNearestNeighbor As Boolean = False
    ''' <summary>
    ''' Nearest neighbor distance is measured from centers by default, and the edge option starts
    ''' off.
    ''' </summary>
    Public nearestNeighborFromCenter As Boolean = True
    Public nearestNeighborFromEdge As Boolean = False
    Public calculateProximity As Boolean = False
    Public proximityBuffer As Double
    ''' <summary>
    ''' One entry per custom analysis; the array stays unallocated until it is assigned.
    ''' </summary>
    Public customAnalyses() As CustomAnalysis
    Public settingsFile As String
    Public outputPatchName As String
    Public outputPatchFile As String
    Public generateReport As Boolean = False
    Public reportFile As String
    Public addToMap As Boolean = False
    Public generateKml As Boolean = False
    Public kmlFile As String
    Public dateCreated As String
    Public processingTime As String

    ''' <summary>
    ''' Describes one analysis against another layer, optionally limited to its selected features,
    ''' along with the field name and alias it uses.
    ''' </summary>
    Public Class CustomAnalysis
        Public analysisName As String
        Public analysisType As String
        Public layerName As String
        Public layerFile As String
        Public useSelectedFeatures As Boolean = False
        Public fieldName As String
        Public fieldAlias As String
    End Class
End Class
