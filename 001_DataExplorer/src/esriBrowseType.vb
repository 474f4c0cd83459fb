''' <summary>
''' What MapUtil.BrowseForOutputName offers as its intFeatType: esriBrowseFile lets the user save as a
''' shapefile or as a file geodatabase feature class.
''' </summary>
Public Enum esriBrowseType
    esriBrowseFile = 2
End Enum
