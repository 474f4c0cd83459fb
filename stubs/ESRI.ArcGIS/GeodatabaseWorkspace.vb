' Stand-in for ArcObjects (ESRI.ArcGIS.Geodatabase) written for this project: the folder workspace base.
Imports ESRI.ArcGIS.esriSystem

Namespace ESRI.ArcGIS.Geodatabase

    ''' <summary>A workspace over a folder (PathName without a trailing separator); file names are matched without case.</summary>
    Public MustInherit Class FileWorkspace
        Implements IWorkspace, IFeatureWorkspace

        Protected Sub New(path As String)
            PathName = WorkspaceName.TrimPath(path)
        End Sub

        Public ReadOnly Property PathName As String Implements IWorkspace.PathName

        Public MustOverride Function OpenFeatureClass(name As String) As IFeatureClass Implements IFeatureWorkspace.OpenFeatureClass
        Public MustOverride Function OpenTable(name As String) As ITable Implements IFeatureWorkspace.OpenTable
        Public MustOverride Function CreateFeatureClass(name As String, fields As IFields, clsid As UID, extClsid As UID, featureType As esriFeatureType, shapeFieldName As String, configKeyword As String) As IFeatureClass Implements IFeatureWorkspace.CreateFeatureClass

        ''' <summary>The existing file in the folder whose name equals fileName without case, or the plain combined path.</summary>
        Public Function FindFile(fileName As String) As String
            Dim p As String = IO.Path.Combine(PathName, fileName)
            If IO.File.Exists(p) OrElse Not IO.Directory.Exists(PathName) Then Return p
            For Each f In IO.Directory.GetFiles(PathName)
                If String.Equals(IO.Path.GetFileName(f), fileName, StringComparison.OrdinalIgnoreCase) Then Return f
            Next
            Return p
        End Function

        ''' <summary>The geometry field of a field list (Nothing when there is none).</summary>
        Protected Shared Function GeometryField(fields As IFields) As IField
            If fields Is Nothing Then Return Nothing
            For i As Integer = 0 To fields.FieldCount - 1
                If fields.Field(i).Type = esriFieldType.esriFieldTypeGeometry Then Return fields.Field(i)
            Next
            Return Nothing
        End Function
    End Class

End Namespace
