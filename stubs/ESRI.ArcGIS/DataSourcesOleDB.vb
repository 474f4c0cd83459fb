' Stand-in for ArcObjects (ESRI.ArcGIS.DataSourcesOleDB) written for this project.
Namespace ESRI.ArcGIS.DataSourcesOleDB
End Namespace
