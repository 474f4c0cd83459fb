' Stand-in for ArcObjects (ESRI.ArcGIS.DataSourcesOleDB) written for this project.
Namespace ESRI.ArcGIS.DataSourcesOleDB

    ''' <summary>Placeholder: the code imports this namespace but uses nothing from it.</summary>
    Public Class OLEDBWorkspaceFactory
        Public Sub New()
            Throw New NotImplementedException("OLEDBWorkspaceFactory.New")
        End Sub
    End Class

End Namespace
