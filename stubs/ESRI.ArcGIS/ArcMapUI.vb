' Stand-in for ArcObjects (ESRI.ArcGIS.ArcMapUI) written for this project.
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Framework

Namespace ESRI.ArcGIS.ArcMapUI

    Public Interface IMxApplication
        ReadOnly Property SelectionEnvironment As ISelectionEnvironment
    End Interface

    ''' <summary>
    ''' ArcObjects' IMxDocument has many more members, such as PageLayout and Maps.
    ''' </summary>
    Public Interface IMxDocument
        Inherits IDocument
        ReadOnly Property FocusMap As IMap
        ReadOnly Property ActiveView As IActiveView
        Sub UpdateContents()
    End Interface

End Namespace
