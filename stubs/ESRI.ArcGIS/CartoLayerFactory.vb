' Stand-in for ArcObjects (ESRI.ArcGIS.Carto: opening a layer from a path, as ArcMap's Add Data does) written for this project.
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.Geodatabase

Namespace ESRI.ArcGIS.Carto

    ''' <summary>
    ''' Opens data the way ArcMap's Add Data does: a shapefile "dir\x.shp" (layer "x"), a feature class
    ''' in a file geodatabase "dir\y.gdb\name" (layer "name") or an ESRI ASCII grid "dir\z.asc" (layer
    ''' "z.asc"). Paths may use "\" or "/".
    ''' </summary>
    Public NotInheritable Class LayerFactory
        Private Sub New()
        End Sub

        Public Shared Function OpenLayer(ByVal path As String) As ILayer
            If IsRasterPath(path) Then
                Dim rl As New RasterLayerClass
                rl.CreateFromFilePath(path)
                If Not rl.Valid Then Throw New IO.FileNotFoundException("Raster not found: " & path, path)
                Return rl
            End If
            Dim fc As IFeatureClass = OpenFeatureClass(path)
            Dim layer As New FeatureLayerClass
            layer.FeatureClass = fc
            layer.Name = CType(fc, IDataset).Name
            Return layer
        End Function

        ''' <summary>The feature class at a path: a shapefile (with or without ".shp") or a class in a ".gdb" folder.</summary>
        Public Shared Function OpenFeatureClass(ByVal path As String) As IFeatureClass
            Dim folder As String = ParentPart(path)
            Dim name As String = LastPart(path)
            If folder.Length = 0 Then Throw New ArgumentException("Not a data path: " & path)
            Dim factory As IWorkspaceFactory
            If folder.EndsWith(".gdb", StringComparison.OrdinalIgnoreCase) Then
                factory = New FileGDBWorkspaceFactoryClass
            ElseIf name.EndsWith(".shp", StringComparison.OrdinalIgnoreCase) OrElse IO.File.Exists(path & ".shp") Then
                factory = New ShapefileWorkspaceFactoryClass
            Else
                Throw New ArgumentException("Not a shapefile or file geodatabase feature class: " & path)
            End If
            Return CType(factory.OpenFromFile(folder, 0), IFeatureWorkspace).OpenFeatureClass(name)
        End Function

        Public Shared Function IsRasterPath(ByVal path As String) As Boolean
            Return LastPart(path).EndsWith(".asc", StringComparison.OrdinalIgnoreCase)
        End Function

        ''' <summary>The last part of a path ("\" or "/" separated; trailing separators ignored).</summary>
        Public Shared Function LastPart(ByVal path As String) As String
            Dim p As String = path.TrimEnd("\"c, "/"c)
            Return p.Substring(p.LastIndexOfAny({"\"c, "/"c}) + 1)
        End Function

        ''' <summary>Everything before the last part, without the separator ("" when there is none).</summary>
        Public Shared Function ParentPart(ByVal path As String) As String
            Dim p As String = path.TrimEnd("\"c, "/"c)
            Dim i As Integer = p.LastIndexOfAny({"\"c, "/"c})
            Return If(i < 0, "", If(i = 0, p.Substring(0, 1), p.Substring(0, i)))
        End Function
    End Class

End Namespace
