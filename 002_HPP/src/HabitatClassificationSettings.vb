Imports System.Configuration
Imports System.Xml.Serialization
Imports System.IO

''' <summary>
''' Every setting is a public field and the class keeps its implicit parameterless constructor, so
''' XmlSerializer can write and read it with no extra code.
''' </summary>
Public Class HabitatClassificationSettings
    Public version As String = "2.0"

    ' The settings for the land cover map layer.
    Public landCoverDataset As String ' the name of the land cover dataset, both raster and feature class can be acceptable.
    Public landCoverFile As String   'the path of the input landcover dataset
    Public landCoverValueField As String    ' the value field name (in attribute table) of the raster dataset
    Public landCoverNameField As String ' the name field name (in attribute table) of the raster dataset

    ' The classification extent
    Public analysisExtent As AnalysisExtentType 'how to set the analysis extent
    Public extentMapLayerName As String 'the name of the map layer defining the extent
    Public extentMapLayerFile As String 'the path of the map layer defining the extent, if it is a feature layer
    Public extentMapLayerUseSelected As Boolean = False 'whether only the selected features are used to define the extent

    ' Land cover classes to classify 
    Public limitPatchSize As Boolean    ' whether the minimal patch is set
    ''' <summary>
    ''' Defaults to 0. limitPatchSize, which is False by default, says whether this size applies.
    ''' </summary>
    Public minimalPatchSize As Double ' the size of the minimal patch
    Public patchSizeUnits As String ' the units for the minimal patchsize
    Public classificationType As String     ' single or multiple land cover classes to classify
    ''' <summary>
    ''' This array and landUseScenarios stay Nothing, not empty, until assigned, so callers must
    ''' check before looping.
    ''' </summary>
    Public landCoverClasses() As LandCoverClass ' all landcover Classes

    ' land use scenario(s)
    Public landUseScenarios() As LandUseScenario

    ' Output patch dataset
    Public outputPatchName As String   ' the name of the output patch dataset
    Public outputPatchFile As String   ' the path of the output patch dataset

    ' report 
    Public generateReport As Boolean = False ' to generate the pdf file of the LandCover Habitat Patch report
    Public reportFile As String   ' the path of the report
    Public generateKml As Boolean = False ' to generate the KML file of the habitat patches
    Public kmlFile As String   ' the path of the KML file

    ' other properties
    Public addPatchToMap As Boolean = False    'add the generated patch as a layer to the active map
    ''' <summary>
    ''' Held as text, so its format is whatever the writer chose.
    ''' </summary>
    Public dateCreated As String   ' the date these settings are created
    Public settingsFile As String   ' the path of the settings file, not set here
    Public processingTime As String ' time elapsed during the calculation

    ' types of analysis extent
    Enum AnalysisExtentType
        ''' <summary>
        ''' A new instance has analysisExtent set to extentMapView, because it is the first member,
        ''' with value 0.
        ''' </summary>
        extentMapView
        extentLandCoverLayer
        extentMapLayer
    End Enum
    'setting for each land class
    Public Class LandCoverClass
        Public className As String ' the name of the class
        Public classValue As Integer   'the value in attribute field
        Public reclassification As Boolean = False ' to indicate the class is reclassified to other value.
        Public newName As String '    the new name of the class if reclassified
        ''' <summary>
        ''' Defaults to 0, and stays 0 if reclassification is True but no new value is given.
        ''' </summary>
        Public newValue As Integer '      the new value of the class if reclassified
    End Class
    'setting for land use scenarios
    Public Class LandUseScenario
        Public layerName As String ' the name of the map layer defining the scenario
        Public layerFile As String ' the path of the map layer defining the scenario, if it is a feature layer
        Public useSelected As Boolean = False  ' the scenario only cover selected features(polygons) from a feature layer, set to false for default
        Public className As String ' the name of the class
        Public classValue As Integer   'the value in attribute field
    End Class
End Class
