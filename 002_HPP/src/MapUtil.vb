' Shared helpers for an ArcMap add-in: they find layers in the focus map by name, type or
' data-source path, load feature classes and rasters from paths, fill combo boxes with layer
' names, run geoprocessing tools, edit table fields, convert measurement units and write dataset
' metadata. Several path helpers share one convention: a dataset path is its workspace path, a
' backslash and the dataset name, with ".shp" added for shapefiles, which is what getLayerFileName
' builds and GetFeatureLayerInMapByFileName compares against. Tool runs other than
' invokeGeoProcess go through execGeoProcess, which trims trailing empty arguments and raises one
' exception carrying the tool's messages. Many methods catch errors, usually reporting them
' through AppUtil.reportException, and then return Nothing, False or 0, so callers must check
' results; execGeoProcess and the CopyFeatures overloads throw instead.
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geoprocessing
Imports System.Windows.Forms
Imports System.IO

''' <summary>
''' Every member is Shared, so the class is used as a namespace of helpers and holds no instance
''' state; the only cached state is the conversion table inside UnitsUtil.
''' </summary>
Public Class MapUtil
    ''' <summary>
    ''' Each value selects the layer UID that GetLayerByName passes to IMap.Layers, so the value
    ''' decides which kinds of layer the name search can see.
    ''' </summary>
    Public Enum enumLayerType
        Vector = 1
        Raster = 2
        All = 3
    End Enum
    Public Enum enumFieldType
        Numeric = 1
        Text = 2
        DateType = 3
        Geometry = 4
        All = 5
    End Enum
#Region "Get valid filename from user input"
    ''' <summary>
    ''' Replaces each character found in the invalid set with an underscore, one position at a time,
    ''' and leaves all other characters alone; for example "my file(1).shp" becomes
    ''' "my_file_1_.shp", since the dot and digits are not in the set.
    ''' </summary>
    Public Shared Function StripSpecialCharacters(ByVal strIn As String) As String
        '-- This subroutine loops through the input string and
        '-- replaces special characters with an underscore.
        '-- Special characters include a space.
        Dim invalidCharacterSet As String
        'Sets whatever characters you want changed below
        '!!*** ALSO NOTE A SPACE IS AT THE END OF THE SET
        invalidCharacterSet = "/<>?\|*:'@#$%^&()+= "
        ' Positions are 1-based because the loop uses Mid, so the counters run from 1 to Length.
        Dim intCount As Integer
        Dim intCount2 As Integer
        Dim strTestChar As String
        Dim strTestIt As String

        '-- Loop through the string replacing a special character
        '-- with an underscore "_"
        For intCount = 1 To strIn.Length
            ' The inner loop compares the current character against each invalid character in turn
            ' and stops at the first match.
            For intCount2 = 1 To invalidCharacterSet.Length
                'The character in the string to test
                strTestChar = Mid(strIn, intCount, 1)
                'Which special character do we test
                strTestIt = Mid(invalidCharacterSet, intCount2, 1)
                ' Comparison is an exact single-character match; letters are never altered, so
                ' case plays no part.
                If strTestChar = strTestIt Then
                    ' The Mid statement overwrites one character of the local strIn, leaving the
                    ' length unchanged; the caller's string is not affected because the parameter
                    ' is ByVal.
                    Mid(strIn, intCount, 1) = "_"
                    Exit For
                End If
            Next
        Next

        ' An empty input skips both loops and comes back as an empty string.
        Return strIn
    End Function
    ''' <summary>
    ''' Shows a save dialog and keeps re-prompting until the user gives a name that passes the
    ''' checks or cancels; the result is the chosen location's full name, a backslash and the typed
    ''' name, or Nothing on cancel or error.
    ''' </summary>
    Public Shared Function BrowseForOutputName(ByVal datasetType As esriDatasetType, ByVal hParentHwnd As Integer) As String
        Dim objectFilterColl As IGxObjectFilterCollection
        Dim gxDlg As GxDialog
        Dim fgFilter As GxFilterFGDBFeatureClasses
        Dim filter As RasterFilter
        Try

            ' RememberLocation makes the dialog reopen in the last folder the user browsed to.
            gxDlg = New GxDialogClass
            gxDlg.RememberLocation = True
            ' The same dialog object is viewed through IGxObjectFilterCollection so several
            ' filters can be registered, the one added with True being the default.
            objectFilterColl = gxDlg
            ' For any dataset type other than feature class or raster dataset, no filter is added
            ' and the dialog keeps its default title.
            Select Case datasetType
                Case esriDatasetType.esriDTFeatureClass
                    gxDlg.Title = "Save Features As"
                    fgFilter = New GxFilterFGDBFeatureClassesClass
                    objectFilterColl.AddFilter(fgFilter, True)
                Case esriDatasetType.esriDTRasterDataset
                    gxDlg.Title = "Save Raster As"
                    filter = New RasterFilter
                    filter.format = "TIFF"
                    objectFilterColl.AddFilter(filter, True)
                    filter = New RasterFilter
                    filter.format = "IMAGINE Image"
                    objectFilterColl.AddFilter(filter, False)
                    filter = New RasterFilter
                    filter.format = "GRID"
                    objectFilterColl.AddFilter(filter, False)
            End Select
            ' DoModalSave returns False when the user cancels, which ends the loop and falls
            ' through to the Nothing return.
            While gxDlg.DoModalSave(hParentHwnd)
                ' Built before the checks so the same path is used both for the existence test and
                ' as the return value.
                Dim fileName As String = gxDlg.FinalLocation.FullName & "\" & gxDlg.Name
                ' Does the chosen file already exist.
                If gxDlg.ReplacingObject = True OrElse IO.File.Exists(fileName) Then
                    ' Yes, ask the user for a new name or exit.
                    MsgBox("The speicifed dataset already exists.  " & vbNewLine & "Please pick another name or location.")
                ElseIf gxDlg.ObjectFilter.Name = "File geodatabase feature classes" AndAlso Not System.Text.RegularExpressions.Regex.IsMatch(gxDlg.Name, "^[a-zA-Z][a-zA-Z0-9_]*$") Then
                    ' Shown only while the file geodatabase filter is active; "roads_2" passes the
                    ' pattern, while "2roads" or "my-roads" are rejected and the dialog reopens.
                    MsgBox("Feature class (layer) name can only: " & vbNewLine & "    - start with a letter, and " & vbNewLine & "    - consist of letters, digits, and underscores. " & vbNewLine & "Please pick another name or location.")
                Else
                    ' Only a name that is not an existing object and, under the geodatabase
                    ' filter, matches the pattern leaves the loop here.
                    Return fileName
                End If
            End While
        Catch ex As Exception
            AppUtil.reportException(ex, "An error occurred while browsing for output name.", Nothing, Nothing, Nothing)
        End Try
        ' Reached on cancel and after a reported exception alike, so callers cannot tell the two
        ' apart from the result.
        Return Nothing
    End Function
#End Region
#Region "Get layer/file name from TOC"
    ''' <summary>
    ''' Returns everything before the last backslash: "C:\data\a.gdb\roads" gives "C:\data\a.gdb"; a
    ''' path with no backslash gives Nothing. The ByRef argument is read but never changed.
    ''' </summary>
    Public Shared Function SplitWorkspaceName(ByRef filePathName As String) As String
        Try
            Dim iLcOfSlash As Integer
            iLcOfSlash = InStrRev(filePathName, "\")
            If iLcOfSlash > 0 Then
                Return Mid(filePathName, 1, iLcOfSlash - 1)
            Else
                Return Nothing
            End If
        Catch ex As Exception
            AppUtil.reportException(ex, Nothing, Nothing, Nothing, Nothing)
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Returns the part after the last backslash: "C:\data\roads.shp" gives "roads.shp", a name
    ''' with no backslash is returned whole, and a path ending in a backslash gives an empty string.
    ''' </summary>
    Public Shared Function SplitFileName(ByRef pathName As String) As String
        ' Checked first because the general branch would otherwise also yield an empty string but
        ' through Right with a zero length.
        If Right(pathName, 1) = "\" Then Return ""

        ' Get the file name only portion of the DB and Project
        Dim iLcOfSlash As Integer
        iLcOfSlash = InStrRev(pathName, "\")
        If iLcOfSlash > 0 Then
            Return Right(pathName, Len(pathName) - iLcOfSlash)
        End If
        Return pathName
    End Function
#End Region

#Region "Get ArcGIS version"
    ''' <summary>
    ''' Reads the RealVersion value under the ArcGIS key in HKEY_LOCAL_MACHINE and throws when it is
    ''' absent; the KML export methods call it to choose between tool names.
    ''' </summary>
    Public Shared Function getArcGISVersion() As String
        Dim ESRI_REG_PATH As String = "HKEY_LOCAL_MACHINE\SOFTWARE\ESRI\ArcGIS"
        Dim ESRI_REG_KEY As String = "RealVersion"
        ' Registry.GetValue returns Nothing when the key or value does not exist, which is what
        ' the following check relies on.
        Dim key As String = CStr(Microsoft.Win32.Registry.GetValue(ESRI_REG_PATH, ESRI_REG_KEY, Nothing))
        If key Is Nothing Then
            Throw New Exception("Unable to find ArcGIS 9.x registry information.")
        End If
        Return key
    End Function
#End Region

#Region "Find and return the focus map"
    ''' <summary>
    ''' Returns the map that has focus in the document of the given ArcMap application.
    ''' </summary>
    Public Shared Function getFocusMap(ByVal pApplication As IApplication) As IMap
        Dim pMxDoc As IMxDocument = pApplication.Document
        Return pMxDoc.FocusMap
    End Function
#End Region


#Region "Add data to combo boxes"
    ''' <summary>
    ''' Lets the user pick one dataset, adds it to pMap as a feature or raster layer, and optionally
    ''' records the dataset name in the combo box and shows it as the current text.
    ''' </summary>
    Public Shared Sub AddLayerFromGxBrowser(ByRef cboBox As System.Windows.Forms.ComboBox, ByRef strTitle As String, ByRef frm As System.Windows.Forms.Form, ByRef pMap As ESRI.ArcGIS.Carto.IMap, ByRef strType As String)
        Try
            Dim pGxDialog As ESRI.ArcGIS.CatalogUI.GxDialog = New ESRI.ArcGIS.CatalogUI.GxDialog
            ' The test is exact and case-sensitive: only "raster" selects the raster filter, and
            ' every other value, including "Raster", selects the file geodatabase feature class
            ' filter.
            If strType.Equals("raster") Then pGxDialog.ObjectFilter = New ESRI.ArcGIS.Catalog.GxFilterRasterDatasetsClass Else pGxDialog.ObjectFilter = New ESRI.ArcGIS.Catalog.GxFilterFGDBFeatureClassesClass
            pGxDialog.Title = (strTitle)
            Dim pEnumGX As ESRI.ArcGIS.Catalog.IEnumGxObject = Nothing
            Dim pGxObject As ESRI.ArcGIS.Catalog.IGxObject = Nothing
            Dim hParentHwnd As Integer = 0
            ' With no form, the handle stays 0, so the dialog has no owner window.
            If Not frm Is Nothing Then hParentHwnd = frm.Handle.ToInt32
            ' Nothing happens when the user cancels; only the first object of the returned
            ' enumeration is used even if several were selected.
            If pGxDialog.DoModalOpen(hParentHwnd, pEnumGX) Then
                pGxObject = pEnumGX.Next
                ' Assumes the picked object is a catalog dataset; any other object makes the cast
                ' fail and the error is reported by the Catch below.
                Dim pDataset As ESRI.ArcGIS.Geodatabase.IDataset = CType(pGxObject, ESRI.ArcGIS.Catalog.IGxDataset).Dataset
                If pDataset.Type = ESRI.ArcGIS.Geodatabase.esriDatasetType.esriDTFeatureClass Then
                    Dim pfc As ESRI.ArcGIS.Geodatabase.IFeatureClass
                    pfc = pDataset
                    Dim pfeaturelayer As ESRI.ArcGIS.Carto.IFeatureLayer = New ESRI.ArcGIS.Carto.FeatureLayerClass
                    pfeaturelayer.FeatureClass = pfc
                    pfeaturelayer.Name = pDataset.Name.ToString
                    pMap.AddLayer(pfeaturelayer)
                ElseIf pDataset.Type = ESRI.ArcGIS.Geodatabase.esriDatasetType.esriDTRasterDataset Then
                    Dim pRasterLayer As ESRI.ArcGIS.Carto.IRasterLayer = New ESRI.ArcGIS.Carto.RasterLayerClass
                    pRasterLayer.CreateFromDataset(pDataset)
                    pMap.AddLayer(pRasterLayer)
                End If
                ' The combo box gets the name even when the dataset type was neither branch above,
                ' and items are appended, so picking the same dataset twice lists it twice.
                If Not cboBox Is Nothing Then
                    cboBox.Items.Add(pDataset.Name.ToString)
                    cboBox.Text = pDataset.Name.ToString
                End If
            End If
        Catch ex As Exception
            AppUtil.reportException(ex, "An error occurred while browsing for a dataset.", Nothing, Nothing, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Resolves a layer in the focus map to a path on disk: a raster layer returns its FilePath,
    ''' and a feature layer returns workspace path, backslash and dataset name, for example
    ''' "C:\data" and "roads" become "C:\data\roads.shp" for a shapefile.
    ''' </summary>
    Public Shared Function getLayerFileName(ByRef layerName As String, ByRef pApp As IApplication) As String
        ' Blank names return Nothing without a lookup and without any error report.
        If layerName Is Nothing OrElse layerName.Trim.Length = 0 Then Return Nothing
        Try
            ' A missing layer gives Nothing here, which fails both TypeOf tests and leads to the
            ' thrown exception, so an unknown name is reported and yields Nothing.
            Dim pLayer As ILayer = GetLayerByName(layerName, pApp, enumLayerType.All)
            If TypeOf pLayer Is IRasterLayer Then
                Dim pRasterLayer As IRasterLayer = CType(pLayer, IRasterLayer)
                Return pRasterLayer.FilePath
            End If
            ' Checked after the raster test, so a layer that is a raster layer never reaches this
            ' branch.
            If TypeOf pLayer Is IFeatureLayer Then
                Dim fileName As String
                Dim pDataset As IDataset
                Dim pFeatureLayer As IFeatureLayer = CType(pLayer, IFeatureLayer)
                pDataset = pFeatureLayer.FeatureClass
                fileName = pDataset.Workspace.PathName & "\" & pDataset.Name
                ' The suffix is added only for this data source type string, so geodatabase
                ' feature classes come back without an extension.
                If pFeatureLayer.DataSourceType = "Shapefile Feature Class" Then fileName &= ".shp"
                Return fileName
            End If
            ' Any other layer type, such as a group layer matched by the all-layers search, ends
            ' up here and is reported.
            Throw New Exception("Unsupported layer type: " & layerName)
        Catch ex As Exception
            AppUtil.reportException(ex, Nothing, Nothing, Nothing, Nothing)
            Return Nothing
        End Try
    End Function
#End Region


#Region "Create KML document"
    ''' <summary>
    ''' Exports a map layer to a KML file with one of two tool names chosen from the installed
    ''' version string; errors are reported, not thrown.
    ''' </summary>
    Public Shared Sub saveLayerAsKml(ByVal pLayer As ILayer, ByVal kmlFile As String)
        Try
            ' The conversion tool is used only when the version string sorts after "9.3", for
            ' example "9.3.1"; "9.3" itself compares equal and takes the other tool.
            If String.Compare(getArcGISVersion(), "9.3") = 1 Then
                execGeoProcess("LayerToKML_conversion", pLayer, kmlFile, "1")
            Else
                execGeoProcess("LayerToKML_3d", pLayer, kmlFile, "1")
            End If
        Catch ex As Exception
            AppUtil.reportException(ex, "Failed to export layer as KML document.", Nothing, Nothing, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Same export as the layer overload, but the tool receives a layer file path instead of a
    ''' layer object.
    ''' </summary>
    Public Shared Sub saveLayerAsKml(ByVal layerFile As String, ByVal kmlFile As String)
        Try
            If String.Compare(getArcGISVersion(), "9.3") = 1 Then
                execGeoProcess("LayerToKML_conversion", layerFile, kmlFile, "1")
            Else
                execGeoProcess("LayerToKML_3d", layerFile, kmlFile, "1")
            End If
        Catch ex As Exception
            AppUtil.reportException(ex, "Failed to export layer as KML document.", Nothing, Nothing, Nothing)
        End Try
    End Sub
#End Region

#Region "Check for 3D analyst and spatial analyst"
    ''' <summary>
    ''' Registers the extension with a fresh extension manager, looks it up again and switches it to
    ''' enabled, returning True on success and False when it cannot be found, cast or enabled.
    ''' </summary>
    Public Shared Function CheckAndEnableExtension(ByVal extensionUID As String) As Boolean
        Try
            Dim pUID As ESRI.ArcGIS.esriSystem.UID
            pUID = New ESRI.ArcGIS.esriSystem.UIDClass
            pUID.Value = extensionUID
            Dim pEM As ESRI.ArcGIS.esriSystem.IExtensionManager
            Dim pExtMgrAdmin As ESRI.ArcGIS.esriSystem.IExtensionManagerAdmin
            ' The manager is created here, so the extension is added to this new instance rather
            ' than looked up among extensions already loaded by the application.
            pExtMgrAdmin = New ESRI.ArcGIS.esriSystem.ExtensionManager
            pExtMgrAdmin.AddExtension(pUID, 0)
            pEM = pExtMgrAdmin
            Dim pExtension As ESRI.ArcGIS.esriSystem.IExtension = pEM.FindExtension(pUID)
            Dim pExtensionConfig As ESRI.ArcGIS.esriSystem.IExtensionConfig = pExtension
            ' A found object that does not implement IExtensionConfig, or no object at all, makes
            ' the cast yield Nothing and the method answers False without an error report.
            If pExtensionConfig Is Nothing Then Return False
            pExtensionConfig.State = ESRI.ArcGIS.esriSystem.esriExtensionState.esriESEnabled
            Return True
        Catch ex As Exception
            AppUtil.reportException(ex, "Unable to find/activate extension: " & extensionUID, Nothing, Nothing, Nothing)
            Return False
        End Try
    End Function
#End Region

#Region "Basic Map Utilities Functions"
    ''' <summary>
    ''' Appends the names of all valid raster layers in the map, group members included, to the
    ''' combo box and selects the first entry; existing items are not cleared.
    ''' </summary>
    Public Shared Sub AddRasterLayerToComboBox(ByRef cboBox As ComboBox, ByRef pMap As IMap)
        Dim pUID As ESRI.ArcGIS.esriSystem.UID
        Try
            ' Create a UID that represents a raster layer.
            pUID = New ESRI.ArcGIS.esriSystem.UIDClass
            ' The same UID value stands for raster layers in GetLayerByName's Raster case.
            pUID.Value = "{D02371C7-35F7-11D2-B1F2-00C04F8EDEFF}"

            'Get the enumerator for the list of layers specified by the UID.
            Dim pEnumLayer As IEnumLayer
            pEnumLayer = Nothing
            Try
                ' If the map cannot enumerate layers of this type, the method returns quietly and
                ' the combo box keeps whatever it held.
                pEnumLayer = pMap.Layers(pUID, True)
            Catch e As Exception
                Exit Sub
            End Try

            ' Reset the enumerator back to the beginning.
            pEnumLayer.Reset()

            'Get the first layer from the enumerator of raster layers.
            Dim pLayer As ILayer
            pLayer = pEnumLayer.Next()

            'Loop through all the raster layers.
            Dim pRasterLayer As IRasterLayer
            Do While Not pLayer Is Nothing
                ' Layers whose data source is broken report Valid as False and are left out of the
                ' list.
                If TypeOf pLayer Is IRasterLayer And pLayer.Valid Then
                    pRasterLayer = CType(pLayer, IRasterLayer)
                    cboBox.Items.Add(pRasterLayer.Name)
                End If
                pLayer = pEnumLayer.Next()
            Loop
            ' With items already present before the call, index 0 may point at an older entry
            ' rather than a newly added one.
            If cboBox.Items.Count > 0 Then cboBox.SelectedIndex = 0
        Catch ex As Exception
            AppUtil.reportException(ex, Nothing, Nothing, Nothing, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Creates a raster layer from a path, names it and adds it to the map; there is no error
    ''' handling, so a bad path throws to the caller.
    ''' </summary>
    Public Shared Sub AddRasterLayerToMapFromFileName(ByVal rasterFile As String, ByVal pMap As ESRI.ArcGIS.Carto.IMap, ByVal layerName As String)
        Dim pRasterLayer As ESRI.ArcGIS.Carto.IRasterLayer
        pRasterLayer = New ESRI.ArcGIS.Carto.RasterLayerClass
        pRasterLayer.CreateFromFilePath(rasterFile)
        pRasterLayer.Name = layerName
        pMap.AddLayer(pRasterLayer)
    End Sub
    ''' <summary>
    ''' Opens a raster workspace from a path, using it directly when the factory recognises it as a
    ''' workspace and otherwise passing it as the DATABASE property; returns Nothing after reporting
    ''' on failure.
    ''' </summary>
    Public Shared Function SetRasterWorkspace(ByRef sPath As String) As ESRI.ArcGIS.DataSourcesRaster.IRasterWorkspace
        Dim pFactory As IWorkspaceFactory
        Dim pRasterWS As IRasterWorkspace
        Dim pPropset As IPropertySet
        Try
            pFactory = New RasterWorkspaceFactory
            ' Determine whether the supplied string is a parent GDB name
            ' or an actual GBD raster dataset name.
            If pFactory.IsWorkspace(sPath) Then
                ' OpenFromFile is tried first because the path test is cheap and covers plain
                ' workspace folders.
                pRasterWS = CType(pFactory.OpenFromFile(sPath, 0), IRasterWorkspace)
            Else
                ' The property-set route is the fallback for paths the factory does not accept
                ' through IsWorkspace.
                pPropset = New PropertySet
                pPropset.SetProperty("DATABASE", sPath)
                pRasterWS = CType(pFactory.Open(pPropset, 0), IRasterWorkspace)
            End If
            Return pRasterWS
        Catch ex As Exception
            AppUtil.reportException(ex, Nothing, Nothing, Nothing, Nothing)
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Extracts the cells of pRaster that fall inside the polygon into a new raster, using the
    ''' polygon's envelope as the extent, the source raster's cell size, and pEnv's output workspace
    ''' and spatial reference.
    ''' </summary>
    Public Shared Function ClipBySelectedPoly(ByRef pRaster As ESRI.ArcGIS.Geodatabase.IRaster, ByRef pClipPolygon As ESRI.ArcGIS.Geometry.IPolygon, ByRef pEnv As ESRI.ArcGIS.GeoAnalyst.IRasterAnalysisEnvironment) As ESRI.ArcGIS.Geodatabase.IRaster
        Dim pRasterAnalysEnv As ESRI.ArcGIS.GeoAnalyst.IRasterAnalysisEnvironment
        Dim pNewRaster As ESRI.ArcGIS.Geodatabase.IRaster
        Dim pExtractionOp As ESRI.ArcGIS.SpatialAnalyst.IExtractionOp
        Try
            ' Start another spatial analysis extraction operation.
            pExtractionOp = New ESRI.ArcGIS.SpatialAnalyst.RasterExtractionOpClass
            ' Set the appropriate raster environment for the analysis.
            pRasterAnalysEnv = pExtractionOp
            ' The extraction operator also implements the analysis environment, so settings made
            ' here apply to the Polygon call below.
            With pRasterAnalysEnv
                ' Set the initial extent to the envelope of the clip polygon.
                .SetExtent(ESRI.ArcGIS.GeoAnalyst.esriRasterEnvSettingEnum.esriRasterEnvValue, pClipPolygon.Envelope, pRaster)
                ' Set the output properties def. of the new raster to the env. settings in pEnv. 
                .OutWorkspace = pEnv.OutWorkspace
                ' Taking the cell size from the input raster keeps the output grid at the same
                ' resolution as the source.
                .SetCellSize(ESRI.ArcGIS.GeoAnalyst.esriRasterEnvSettingEnum.esriRasterEnvValue, pRaster)
                ' Only the workspace and spatial reference are copied from pEnv; its extent and
                ' cell size are ignored in favour of the values set here.
                .OutSpatialReference = pEnv.OutSpatialReference
            End With
            ' The True flag keeps the cells inside the polygon; a reported failure returns Nothing
            ' instead of a raster.
            pNewRaster = pExtractionOp.Polygon(pRaster, pClipPolygon, True)
            Return pNewRaster
        Catch ex As Exception
            AppUtil.reportException(ex, Nothing, Nothing, Nothing, Nothing)
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Turns an envelope into a four-sided polygon so it can be used where a polygon geometry is
    ''' required, such as a clip or spatial filter.
    ''' </summary>
    Public Shared Function ConvertEnvelopeToPolygon(ByVal envelope As IEnvelope) As IPolygon
        Dim pSegColl As ISegmentCollection = New PolygonClass
        ' SetRectangle writes the four edges of the envelope into the empty polygon's segment
        ' collection.
        pSegColl.SetRectangle(envelope)
        Dim pPolygon As IPolygon
        pPolygon = pSegColl
        ' Simplifying makes the ring a topologically correct polygon before it is returned.
        pPolygon.SimplifyPreserveFromTo()
        Return pPolygon
    End Function
    ''' <summary>
    ''' Reports whether any layer in the map, group members included, has exactly this name; the
    ''' comparison is case-sensitive.
    ''' </summary>
    Public Shared Function IsLayerInMap(ByVal map As IMap, ByVal layerName As String) As Boolean
        Dim bRet As Boolean = False

        Dim pEnumLayer As IEnumLayer
        ' An empty map returns False at once without creating an enumerator.
        If map.LayerCount > 0 Then
            ' Passing Nothing as the UID enumerates layers of every type.
            pEnumLayer = map.Layers(Nothing, True)
        Else
            Return False
        End If

        Try
            pEnumLayer.Reset()
            Dim pTmpLayer As ILayer = pEnumLayer.Next()
            Do While pTmpLayer IsNot Nothing
                ' The first exact match ends the search; later layers with the same name are not
                ' visited.
                If pTmpLayer.Name = layerName Then
                    bRet = True
                    Exit Do
                End If
                bRet = False
                pTmpLayer = pEnumLayer.Next()
            Loop
            Return bRet
        Catch ex As Exception
            AppUtil.reportException(ex, Nothing, Nothing, Nothing, Nothing)
            Return bRet
        End Try

    End Function
    ''' <summary>
    ''' Checks the top-level layers for a feature layer whose workspace path, a backslash and the
    ''' feature class alias name equal strName, ignoring case and surrounding spaces; layers inside
    ''' groups are not searched.
    ''' </summary>
    Public Shared Function LayerInMapByFileName(ByRef strName As String, ByRef pMap As ESRI.ArcGIS.Carto.IMap) As Boolean
        Dim lCount As Integer
        Dim bRet As Boolean = False
        Try
            ' An empty map skips the loop and returns False.
            For lCount = 0 To pMap.LayerCount - 1
                If TypeOf pMap.Layer(lCount) Is IFeatureLayer Then
                    Dim pFeatureLayer As ESRI.ArcGIS.Carto.IFeatureLayer
                    pFeatureLayer = CType(pMap.Layer(lCount), ESRI.ArcGIS.Carto.IFeatureLayer)
                    Dim pDataset As IDataset = pFeatureLayer
                    ' The alias is used here, not the dataset name, and no ".shp" is added, so the
                    ' string differs from what getLayerFileName builds.
                    Dim sName As String = Trim(pDataset.Workspace.PathName & "\" & pFeatureLayer.FeatureClass.AliasName)
                    ' Example: strName " c:\Data\Roads " matches workspace "C:\data" with alias
                    ' "roads" because both sides are trimmed and lowercased.
                    If Not Trim(LCase(sName)) = Trim(LCase(strName)) Then
                        bRet = False
                    Else
                        bRet = True
                        Exit For
                    End If
                End If
            Next
            Return bRet
        Catch ex As Exception
            AppUtil.reportException(ex, Nothing, Nothing, Nothing, Nothing)
            ' Nothing converted to Boolean gives False, so a failure reads the same as "not
            ' found".
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Returns the first top-level feature layer whose path, built the same way as in
    ''' getLayerFileName, matches layerFile ignoring case and outer spaces, or Nothing when none
    ''' match or an error is reported.
    ''' </summary>
    Public Shared Function GetFeatureLayerInMapByFileName(ByRef layerFile As String, ByRef pMap As ESRI.ArcGIS.Carto.IMap) As ESRI.ArcGIS.Carto.ILayer
        Dim lCount As Integer
        Dim pFeatureLayer As ESRI.ArcGIS.Carto.IFeatureLayer
        Try
            ' Only pMap.Layer indexes are walked, so feature layers inside group layers are never
            ' matched.
            For lCount = 0 To pMap.LayerCount - 1
                If TypeOf pMap.Layer(lCount) Is IFeatureLayer Then
                    pFeatureLayer = pMap.Layer(lCount)
                    Dim pDataset As IDataset = pFeatureLayer.FeatureClass
                    ' For a geodatabase feature class this gives for example
                    ' "C:\data\a.gdb\roads"; for a shapefile the next line turns "C:\data\roads"
                    ' into "C:\data\roads.shp".
                    Dim sName As String = pDataset.Workspace.PathName & "\" & pDataset.Name
                    If pFeatureLayer.DataSourceType = "Shapefile Feature Class" Then sName &= ".shp"

                    ' Case is ignored, so "C:\DATA\ROADS.SHP" finds the layer built from
                    ' "c:\data\roads.shp".
                    If Trim(LCase(sName)) = Trim(LCase(layerFile)) Then
                        Return pFeatureLayer
                    End If
                End If
            Next
        Catch ex As Exception
            AppUtil.reportException(ex, Nothing, Nothing, Nothing, Nothing)
        End Try
        Return Nothing
    End Function
#Region "Feature Layer work"
    ''' <summary>
    ''' Appends the names of valid feature layers, group members included, whose shape type equals
    ''' geometryType; the default esriGeometryAny accepts every feature layer. Existing items are
    ''' kept and nothing is selected.
    ''' </summary>
    Public Shared Sub AddFeatureLayerToComboBox(ByVal cbx As ComboBox, ByVal pMap As IMap, Optional ByVal geometryType As ESRI.ArcGIS.Geometry.esriGeometryType = ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryAny)
        Dim pfeaturelayer As IFeatureLayer
        Dim pUID As ESRI.ArcGIS.esriSystem.UID
        Try
            ' Create a UID that represents a feature layer.
            pUID = New ESRI.ArcGIS.esriSystem.UIDClass
            pUID.Value = "{40A9E885-5533-11d0-98BE-00805F7CED21}"

            'Get the enumerator for the list of layers specified by the UID.
            Dim pEnumLayer As IEnumLayer
            Try
                ' If enumeration fails the method exits without touching the combo box.
                pEnumLayer = pMap.Layers(pUID, True)
            Catch
                Exit Sub
            End Try

            'Get the first layer from the enumerator of feature layers.
            Dim pLayer As ILayer
            pLayer = pEnumLayer.Next()

            'Loop through all the feature layers and add those of the requested geometry type.
            Do While Not pLayer Is Nothing
                If TypeOf pLayer Is IFeatureLayer And pLayer.Valid Then
                    Dim pFeatureClass As IFeatureClass
                    pfeaturelayer = CType(pLayer, IFeatureLayer)
                    pFeatureClass = pfeaturelayer.FeatureClass
                    ' Names are added as they appear in enumeration order, so duplicate layer
                    ' names produce duplicate entries.
                    If geometryType = esriGeometryType.esriGeometryAny OrElse geometryType = pFeatureClass.ShapeType Then cbx.Items.Add(pLayer.Name)
                End If
                pLayer = pEnumLayer.Next()
            Loop
        Catch ex As Exception
            AppUtil.reportException(ex, Nothing, Nothing, Nothing, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Same selection rules as AddFeatureLayerToComboBox, but the matching IFeatureLayer objects
    ''' are returned in an ArrayList.
    ''' </summary>
    Public Shared Function ReturnFeatureLayers(ByVal pMap As IMap, Optional ByVal geometryType As ESRI.ArcGIS.Geometry.esriGeometryType = ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryAny) As System.Collections.IList
        Dim pFeatureLayer As IFeatureLayer
        Dim pUID As UID
        ' Create a UID that represents a feature layer.
        pUID = New UIDClass
        pUID.Value = "{40A9E885-5533-11d0-98BE-00805F7CED21}"

        'Get the enumerator for the list of layers specified by the UID.
        Dim pEnumLayer As IEnumLayer
        Dim pLayers As System.Collections.IList = New System.Collections.ArrayList

        Try
            ' A failed enumeration yields an empty list, so callers see "no layers" rather than an
            ' error; errors later in the loop are not caught and propagate.
            pEnumLayer = pMap.Layers(pUID, True)
        Catch ex As Exception
            Return pLayers
        End Try

        'Get the first layer from the enumerator of feature layers.
        Dim pLayer As ILayer
        pLayer = pEnumLayer.Next()

        'Loop through all the feature layers and collect those of the requested geometry type.
        Do While Not pLayer Is Nothing
            If TypeOf pLayer Is IFeatureLayer And pLayer.Valid Then
                pFeatureLayer = CType(pLayer, IFeatureLayer)
                If geometryType = esriGeometryType.esriGeometryAny OrElse geometryType = pFeatureLayer.FeatureClass.ShapeType Then
                    ' Layer objects are stored, not names, so the list can hold two layers that
                    ' share a name.
                    pLayers.Add(pFeatureLayer)
                End If
            End If
            pLayer = pEnumLayer.Next()
        Loop
        Return pLayers
    End Function
    ''' <summary>
    ''' Finds a layer by exact name in the application's focus map; layer type narrows the search
    ''' through the UID chosen below.
    ''' </summary>
    Public Shared Function GetLayerByName(ByVal strLayerName As String, ByVal pApp As ESRI.ArcGIS.Framework.IApplication, ByVal enumDataType As enumLayerType) As ESRI.ArcGIS.Carto.ILayer
        Dim pEnumLayer As IEnumLayer
        Dim pLayer As ILayer
        Dim aUid As ESRI.ArcGIS.esriSystem.IUID
        Dim pMap As ESRI.ArcGIS.Carto.IMap
        Dim pMxDoc As ESRI.ArcGIS.ArcMapUI.IMxDocument
        aUid = New ESRI.ArcGIS.esriSystem.UIDClass
        ' Vector limits the search to feature layers, Raster to raster layers, and All uses the
        ' broadest UID of the three.
        Select Case enumDataType
            Case enumLayerType.Vector
                aUid.Value = "{40A9E885-5533-11d0-98BE-00805F7CED21}"
            Case enumLayerType.Raster
                aUid.Value = "{D02371C7-35F7-11D2-B1F2-00C04F8EDEFF}"
            Case enumLayerType.All
                aUid.Value = "{6CA416B1-E160-11D2-9F4E-00C04F6BC78E}"
        End Select

        Try
            pMxDoc = pApp.Document
            pMap = pMxDoc.FocusMap
            ' Searches every layer of the requested type in the focus map, group members included,
            ' and returns the first exact, case-sensitive name match. If two layers share a name,
            ' the first in enumeration order always wins.
            pEnumLayer = pMap.Layers(aUid, True)

            pEnumLayer.Reset()
            pLayer = pEnumLayer.Next
            Do Until pLayer Is Nothing
                If pLayer.Name = strLayerName Then
                    Return pLayer
                End If
                pLayer = pEnumLayer.Next
            Loop
            Return Nothing
        Catch ex As Exception
            AppUtil.reportException(ex, Nothing, Nothing, Nothing, Nothing)
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Same lookup as the application overload, but searches the given map instead of the focus
    ''' map, so it also works on maps that do not have focus.
    ''' </summary>
    Public Shared Function GetLayerByName(ByVal strLayerName As String, ByVal pMap As ESRI.ArcGIS.Carto.IMap, ByVal enumDataType As enumLayerType) As ESRI.ArcGIS.Carto.ILayer
        Dim pEnumLayer As IEnumLayer
        Dim pLayer As ILayer
        Dim aUid As ESRI.ArcGIS.esriSystem.IUID
        aUid = New ESRI.ArcGIS.esriSystem.UIDClass
        Select Case enumDataType
            Case enumLayerType.Vector
                aUid.Value = "{40A9E885-5533-11d0-98BE-00805F7CED21}"
            Case enumLayerType.Raster
                aUid.Value = "{D02371C7-35F7-11D2-B1F2-00C04F8EDEFF}"
            Case enumLayerType.All
                aUid.Value = "{6CA416B1-E160-11D2-9F4E-00C04F6BC78E}"
        End Select

        Try
            pEnumLayer = pMap.Layers(aUid, True)
            pEnumLayer.Reset()
            pLayer = pEnumLayer.Next
            Do Until pLayer Is Nothing
                If pLayer.Name = strLayerName Then
                    Return pLayer
                End If
                pLayer = pEnumLayer.Next
            Loop
            Return Nothing
        Catch ex As Exception
            AppUtil.reportException(ex, Nothing, Nothing, Nothing, Nothing)
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Splits strName into workspace and dataset name, opens the workspace with a factory chosen
    ''' from its suffix, and adds the feature class to pMap as a new layer; returns False after a
    ''' message or report on failure.
    ''' </summary>
    Public Shared Function AddFeatureLayerToMapFromFile(ByRef strName As String, ByRef pMap As ESRI.ArcGIS.Carto.IMap, Optional ByRef strLyrName As String = Nothing) As Boolean
        Try
            Dim strFeatureWorkspaceName As String
            Dim strFeatureName As String
            ' Example: "C:\data\a.gdb\roads" gives workspace "C:\data\a.gdb" and name "roads";
            ' "C:\data\roads.shp" gives workspace "C:\data" and name "roads.shp".
            strFeatureWorkspaceName = SplitWorkspaceName(strName)
            strFeatureName = SplitFileName(strName)

            ' Check to make sure that the data exists.
            Dim pWorkspaceFact As IWorkspaceFactory
            ' The suffix test is case-sensitive: ".gdb" selects the file geodatabase factory,
            ' ".mdb" the Access factory, and everything else, including ".GDB", the shapefile
            ' factory.
            If Right(strFeatureWorkspaceName, 4) = ".gdb" Then
                pWorkspaceFact = New FileGDBWorkspaceFactoryClass
            ElseIf Right(strFeatureWorkspaceName, 4) = ".mdb" Then
                pWorkspaceFact = New AccessWorkspaceFactoryClass
            Else
                pWorkspaceFact = New ShapefileWorkspaceFactory
            End If

            Dim pFActFeatureWorkspace As IFeatureWorkspace
            ' A path the chosen factory does not recognise ends the method with a critical message
            ' box and False, without going through the error report.
            If pWorkspaceFact.IsWorkspace(strFeatureWorkspaceName) Then
                pFActFeatureWorkspace = CType(pWorkspaceFact.OpenFromFile(strFeatureWorkspaceName, 0), IFeatureWorkspace)
            Else
                MsgBox("Could not located workspace " & strFeatureWorkspaceName & ".  " & vbNewLine & strName & " could not be loaded into the map.", MsgBoxStyle.Critical, "Invalid Workspace")
                Return False
            End If
            Dim pFeatureLayer As IFeatureLayer
            pFeatureLayer = New ESRI.ArcGIS.Carto.FeatureLayerClass
            pFeatureLayer.FeatureClass = pFActFeatureWorkspace.OpenFeatureClass(strFeatureName)
            ' A blank or Nothing layer name falls back to the feature class alias.
            If Not strLyrName Is Nothing AndAlso strLyrName.Trim.Length > 0 Then
                pFeatureLayer.Name = strLyrName
            Else
                pFeatureLayer.Name = pFeatureLayer.FeatureClass.AliasName
            End If
            pMap.AddLayer(pFeatureLayer)
            Return True
        Catch ex As Exception
            AppUtil.reportException(ex, Nothing, Nothing, Nothing, Nothing)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Opens a feature class from a full path and returns it, or Nothing when the workspace is not
    ''' recognised or opening fails.
    ''' </summary>
    Public Shared Function ReturnFeatureClass(ByRef strFeatureFileName As String) As ESRI.ArcGIS.Geodatabase.IFeatureClass
        Try
            ' Check to make sure that the data exists.
            Dim pWorkspaceFact As IWorkspaceFactory
            Dim strFeatureWorkspaceName As String
            Dim strFeatureName As String

            ' Any occurrence of ".gdb" in the path, not only at the end of the workspace part,
            ' selects the file geodatabase factory; there is no Access branch here.
            If InStr(strFeatureFileName, ".gdb") > 0 Then
                pWorkspaceFact = New FileGDBWorkspaceFactoryClass
                strFeatureWorkspaceName = SplitWorkspaceName(strFeatureFileName)
            Else
                pWorkspaceFact = New ShapefileWorkspaceFactory
                ' Shapefile workspaces get a trailing backslash, so "C:\data\roads.shp" opens
                ' workspace "C:\data\" and class "roads.shp".
                strFeatureWorkspaceName = SplitWorkspaceName(strFeatureFileName) & "\"
            End If
            strFeatureName = SplitFileName(strFeatureFileName)

            ' Add based on the file type
            Dim pFActFeatureWorkspace As IFeatureWorkspace
            Dim pFeatureClass As IFeatureClass

            ' When the factory does not accept the workspace, the method skips to the final
            ' Nothing without any message.
            If pWorkspaceFact.IsWorkspace(strFeatureWorkspaceName) Then
                pFActFeatureWorkspace = CType(pWorkspaceFact.OpenFromFile(strFeatureWorkspaceName, 0), IFeatureWorkspace)

                pFeatureClass = pFActFeatureWorkspace.OpenFeatureClass(strFeatureName)
                If Not pFeatureClass Is Nothing Then
                    Return pFeatureClass
                Else
                    MsgBox("Featureclass " & strFeatureFileName & " does not exist.", MsgBoxStyle.Critical, "FeatureClass Not Found")
                    Return Nothing
                End If
            End If
        Catch ex As Exception
            AppUtil.reportException(ex, Nothing, Nothing, Nothing, Nothing)
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Deletes the feature class's dataset when deletion is allowed and releases its COM object;
    ''' the reference must not be used after the call.
    ''' </summary>
    Public Shared Sub removeFeatureClass(ByRef pFeatureClass As IFeatureClass)
        If Not pFeatureClass Is Nothing Then
            Dim pDataset As IDataset = pFeatureClass
            ' The explicit IDataset variable makes this call bind to the dataset overload rather
            ' than calling this method again.
            MapUtil.removeFeatureClass(pDataset)
            If System.Runtime.InteropServices.Marshal.IsComObject(pFeatureClass) Then System.Runtime.InteropServices.Marshal.FinalReleaseComObject(pFeatureClass)
        End If
    End Sub
    ''' <summary>
    ''' Deletes the dataset only if CanDelete is True, otherwise just releases it;
    ''' FinalReleaseComObject drops every runtime reference, so other holders of the same object
    ''' lose it too.
    ''' </summary>
    Public Shared Sub removeFeatureClass(ByRef pDataset As IDataset)
        If Not pDataset Is Nothing Then
            If pDataset.CanDelete Then pDataset.Delete()
            If System.Runtime.InteropServices.Marshal.IsComObject(pDataset) Then System.Runtime.InteropServices.Marshal.FinalReleaseComObject(pDataset)
        End If
    End Sub
    ''' <summary>
    ''' Runs the Copy Features tool between two paths, trimmed of spaces; any failure is rethrown
    ''' with a message about writable destinations and the original as inner exception.
    ''' </summary>
    Public Shared Sub CopyFeatures(ByVal sourceFeatureClass As String, ByVal outputFeatureClass As String)
        Try
            MapUtil.execGeoProcess("CopyFeatures_management", sourceFeatureClass.Trim, outputFeatureClass.Trim)
        Catch ex As Exception
            Throw New Exception("Please make sure the destination is writable.  Failed to copy features to the specified location because: " & ex.Message, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Same as the path overload, but the source is passed as a feature class object to the tool.
    ''' </summary>
    Public Shared Sub CopyFeatures(ByVal sourceFeatureClass As IFeatureClass, ByVal outputFeatureClass As String)
        Try
            MapUtil.execGeoProcess("CopyFeatures_management", sourceFeatureClass, outputFeatureClass.Trim)
        Catch ex As Exception
            Throw New Exception("Please make sure the destination is writable.  Failed to copy features to the specified location because: " & ex.Message, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Copies either the layer or its whole feature class to the output path, with failures
    ''' rethrown as in the other overloads.
    ''' </summary>
    Public Shared Sub CopyFeatures(ByVal pFeatureLayer As IFeatureLayer, ByVal outputFeatureClass As String, ByVal copySelectedOnly As Boolean)
        Try
            ' Passing the layer lets the tool honour the layer's selection, while passing the
            ' feature class copies every feature regardless of selection.
            If copySelectedOnly Then
                MapUtil.execGeoProcess("CopyFeatures_management", pFeatureLayer, outputFeatureClass.Trim)
            Else
                MapUtil.execGeoProcess("CopyFeatures_management", pFeatureLayer.FeatureClass, outputFeatureClass.Trim)
            End If
        Catch ex As Exception
            Throw New Exception("Please make sure the destination is writable.  Failed to copy features to the specified location because: " & ex.Message, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Returns the number of selected features in a feature layer; any other layer type, and any
    ''' error, gives 0 without a report.
    ''' </summary>
    Public Shared Function GetSelectedFeatureCount(ByRef pLayer As ESRI.ArcGIS.Carto.ILayer, ByRef pMap As ESRI.ArcGIS.Carto.IMap) As Integer
        Dim pSelectionSet As ISelectionSet
        Dim pFeatureSelection As IFeatureSelection
        Dim pFeatureLayer As IFeatureLayer

        Try
            If TypeOf pLayer Is ESRI.ArcGIS.Carto.IFeatureLayer Then
                pFeatureLayer = pLayer
                pFeatureSelection = pFeatureLayer
                pSelectionSet = pFeatureSelection.SelectionSet
                ' The search over the selection set runs before Count is read, so the count comes
                ' from the set after that search.
                pSelectionSet.Search(Nothing, False, Nothing)
                Return pSelectionSet.Count
            Else
                Return 0
            End If
        Catch ex As Exception
            ' Failures are not reported, so 0 can mean "nothing selected" or "could not be
            ' counted".
            Return 0
        End Try
    End Function
#End Region
#End Region


#Region "Geoprocessing settings"
    ''' <summary>
    ''' Runs a geoprocessing tool by name with up to ten positional arguments; outputs overwrite
    ''' existing data and are not added to the map, and any failure is rethrown with the tool's
    ''' messages.
    ''' </summary>
    Public Shared Sub execGeoProcess(ByVal toolName As String, Optional ByVal param0 As Object = Nothing, Optional ByVal param1 As Object = Nothing, Optional ByVal param2 As Object = Nothing, Optional ByVal param3 As Object = Nothing, Optional ByVal param4 As Object = Nothing, Optional ByVal param5 As Object = Nothing, Optional ByVal param6 As Object = Nothing, Optional ByVal param7 As Object = Nothing, Optional ByVal param8 As Object = Nothing, Optional ByVal param9 As Object = Nothing)
        GC.Collect()
        ' All ten slots are gathered so the loop below can decide, from the end backwards, which
        ' ones belong in the argument list.
        Dim params As Object() = {param0, param1, param2, param3, param4, param5, param6, param7, param8, param9}
        Dim args As IVariantArray = New VarArray
        ' Walking backwards drops trailing Nothing values but keeps inner ones as placeholders:
        ' (a, Nothing, c) yields [a, Nothing, c] rather than ten entries or [a, c].
        For i As Integer = (params.Length - 1) To 0 Step -1
            ' Once a non-Nothing value has been inserted, every earlier slot is inserted too, so
            ' positions stay aligned with the tool's parameters.
            If params(i) IsNot Nothing OrElse args.Count > 0 Then
                args.Insert(0, params(i))
            End If
        Next

        Dim gp As IGeoProcessor = Nothing
        Try
            gp = New GeoProcessor
            With gp
                ' With overwrite on, an existing dataset at the output path is replaced rather
                ' than making the tool fail.
                .OverwriteOutput = True
                .AddOutputsToMap = False
                .Execute(toolName, args, Nothing)
            End With
        Catch ex As Exception
            ' GetMessages takes its index as an Object, so the 0 is boxed before the call.
            Dim pIndex As System.Object = 0
            Throw New Exception("Geoprocessing """ & toolName & _
                    """ failed because: " & ex.Message & vbNewLine & _
                    "Messages: " & vbNewLine & gp.GetMessages(pIndex), ex)
        Finally
            If gp IsNot Nothing Then If System.Runtime.InteropServices.Marshal.IsComObject(gp) Then System.Runtime.InteropServices.Marshal.FinalReleaseComObject(gp)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the dialog of a toolbox tool by name inside the given ArcMap application, so the user
    ''' fills in the parameters; there is no error handling and failures propagate.
    ''' </summary>
    Public Shared Sub invokeGeoProcess(ByVal toolName As String, ByVal pApplication As IApplication, ByVal hWnd As Integer)
        Dim pUID As New UID
        pUID.Value = "esriGeoprocessingUI.ArcToolboxExtension"
        Dim pArcToolboxGPExt As ESRI.ArcGIS.GeoprocessingUI.IArcToolboxExtension = pApplication.FindExtensionByCLSID(pUID)
        ' The tool is looked up through the toolbox extension found by its programmatic ID.
        Dim gpTool As ESRI.ArcGIS.Geoprocessing.IGPTool = pArcToolboxGPExt.ArcToolbox.GetToolbyNameString(toolName)

        Dim pGpToolHelper As ESRI.ArcGIS.Geoprocessing.IGPToolCommandHelper = New ESRI.ArcGIS.GeoprocessingUI.GPToolCommandHelperClass
        pGpToolHelper.SetTool(gpTool)
        ' Invoke shows the tool's dialog; passing Nothing gives it no initial parameter values.
        pGpToolHelper.Invoke(Nothing)
    End Sub

#End Region

#Region "Calculate Field"
    ''' <summary>
    ''' Writes the value of expression into fieldName for each row delivered by pCursor, optionally
    ''' running code first as a pre-expression, and then releases the calculator.
    ''' </summary>
    Public Shared Sub calculateField(ByVal pCursor As ICursor, ByVal fieldName As String, ByVal expression As String, Optional ByVal code As String = Nothing)
        Dim pFieldCal As ESRI.ArcGIS.GeoDatabaseUI.ICalculator = New ESRI.ArcGIS.GeoDatabaseUI.Calculator
        With pFieldCal
            .Cursor = pCursor
            .Field = fieldName
            ' Blank code is skipped so that only a real pre-expression is set on the calculator.
            If Not code Is Nothing AndAlso code.Trim.Length > 0 Then .PreExpression = code
            .Expression = expression
        End With
        ' Errors from the calculation are not caught and reach the caller, in which case the
        ' release below is skipped.
        pFieldCal.Calculate()
        If System.Runtime.InteropServices.Marshal.IsComObject(pFieldCal) Then System.Runtime.InteropServices.Marshal.FinalReleaseComObject(pFieldCal)
    End Sub
#End Region


#Region "Filter Utilities"
    ''' <summary>
    ''' Wraps a where clause in a new query filter; the clause is passed as given, including
    ''' Nothing.
    ''' </summary>
    Public Shared Function createQueryFilter(ByVal whereClause As String) As IQueryFilter
        Dim pFilter As New QueryFilter
        With pFilter
            .WhereClause = whereClause
        End With
        Return pFilter
    End Function
    ''' <summary>
    ''' Builds a spatial filter for geometryField with the given relation, setting the geometry and
    ''' where clause only when they are supplied.
    ''' </summary>
    Public Shared Function createSpatialFilter(ByVal geometry As ESRI.ArcGIS.Geometry.IGeometry, ByVal geometryField As String, ByVal spatialRel As ESRI.ArcGIS.Geodatabase.esriSpatialRelEnum, Optional ByVal whereClause As String = Nothing) As ISpatialFilter
        Dim pFilter As New SpatialFilter
        With pFilter
            ' With no geometry, only the field name, relation and optional where clause are set on
            ' the filter.
            If Not geometry Is Nothing Then
                .Geometry = geometry
            End If
            .GeometryField = geometryField
            .SpatialRel = spatialRel
            ' A blank where clause is left unset rather than assigned as an empty string.
            If Not whereClause Is Nothing AndAlso whereClause.Trim.Length > 0 Then .WhereClause = whereClause
        End With
        Return pFilter
    End Function

#End Region
#Region "Table Utilities"
    ''' <summary>
    ''' Field helpers that work by name on an open table; names are looked up with FindField, which
    ''' returns -1 when a field is missing.
    ''' </summary>
    Public Class TableUtil
        ''' <summary>
        ''' True only when every listed name exists; an empty array gives True.
        ''' </summary>
        Public Shared Function hasFields(ByVal pTable As ITable, ByVal fieldNames As String()) As Boolean
            For Each fldName As String In fieldNames
                If pTable.FindField(fldName) < 0 Then Return False
            Next
            Return True
        End Function
        ''' <summary>
        ''' Deletes each listed field that exists and silently skips names that are not found;
        ''' errors from DeleteField propagate.
        ''' </summary>
        Public Shared Sub removeFields(ByVal pTable As ITable, ByVal fieldNames As String())
            Dim idx As Integer
            For Each fldName As String In fieldNames
                idx = pTable.FindField(fldName)
                If idx >= 0 Then
                    pTable.DeleteField(pTable.Fields.Field(idx))
                End If
            Next
        End Sub
        ''' <summary>
        ''' Deletes every field except the OID field, geometry fields and the names given, which are
        ''' matched ignoring case.
        ''' </summary>
        Public Shared Sub removeFieldsExcept(ByVal pTable As ITable, ByVal ParamArray fieldNames As String())
            ' The names form one anchored alternation: ("Area", "Name") gives ^(Area|Name)$, so
            ' "AREA" is kept but "Area2" is deleted; with no names the pattern matches only an
            ' empty name, so every other ordinary field goes.
            Dim regex As New System.Text.RegularExpressions.Regex("^(" & Join(fieldNames, "|") & ")$", Text.RegularExpressions.RegexOptions.IgnoreCase)
            ' Going from the last index down keeps the indices of fields not yet visited valid
            ' after each deletion.
            For idx As Integer = pTable.Fields.FieldCount - 1 To 0 Step -1
                Dim pField As IField = pTable.Fields.Field(idx)
                ' OID and geometry fields are protected by type, so they survive even when not
                ' listed.
                If Not pField.Type = esriFieldType.esriFieldTypeOID AndAlso Not pField.Type = esriFieldType.esriFieldTypeGeometry AndAlso Not regex.IsMatch(pField.Name) Then
                    ' A field that cannot be deleted is skipped without notice and the loop
                    ' continues.
                    Try
                        pTable.DeleteField(pField)
                    Catch ex As Exception
                    End Try
                End If
            Next
        End Sub
        ''' <summary>
        ''' Builds a nullable, editable field; strings get fieldLength characters, which defaults to
        ''' 80, and double and single fields get precision 18 with the given scale, which defaults
        ''' to 2.
        ''' </summary>
        Public Shared Function CreateField(ByVal fieldName As String, ByVal fieldType As esriFieldType, Optional ByVal fieldLength As Integer = 80, Optional ByVal scale As Integer = 2, Optional fieldAlias As String = Nothing) As ESRI.ArcGIS.Geodatabase.IField
            Dim pField As IFieldEdit = New Field
            With pField
                .Name = fieldName.Trim()
                .Type = fieldType
                .IsNullable = True
                .Editable = True
                ' Length is only meaningful for text, so other types keep the default length.
                If fieldType = esriFieldType.esriFieldTypeString Then .Length = fieldLength
                If fieldType = esriFieldType.esriFieldTypeDouble OrElse _
                   fieldType = esriFieldType.esriFieldTypeSingle Then

                    ' Precision and scale apply only to the two floating-point types; integer and
                    ' other types are left with their defaults.
                    pField.Precision = 18
                    pField.Scale = scale
                End If
                ' A blank alias falls back to the trimmed field name.
                If fieldAlias Is Nothing OrElse fieldAlias.Trim.Length = 0 Then
                    .AliasName = fieldName.Trim()
                Else
                    .AliasName = fieldAlias.Trim()
                End If
            End With
            Return pField
        End Function
        ''' <summary>
        ''' Adds each field missing from the table; an existing field is dropped and recreated only
        ''' when overwriteExisting is True, which discards its data, and otherwise left untouched.
        ''' </summary>
        Public Shared Sub createFields(ByVal pTable As ITable, ByVal fields As ESRI.ArcGIS.Geodatabase.IField(), Optional ByVal overwriteExisting As Boolean = False)
            Dim pField As IField = Nothing
            Dim pIdx As Integer
            Try
                For Each pField In fields
                    pIdx = pTable.FindField(pField.Name)
                    ' FindField is called per field, so a name repeated inside fields is added
                    ' once and then treated as existing.
                    If pIdx < 0 Then
                        pTable.AddField(pField)
                    ElseIf overwriteExisting Then
                        pTable.DeleteField(pTable.Fields.Field(pIdx))
                        pTable.AddField(pField)
                    End If
                Next
            Catch ex As Exception
                ' pField holds the field being processed when the error occurred, so the message
                ' names it; fields before it have already been applied.
                Throw New Exception("Unable to create field: " & pField.Name, ex)
            End Try
        End Sub

    End Class

#End Region
#Region "Measurement Conversion"
    ''' <summary>
    ''' Converts between linear, area and degree units by way of meters, using a table of units per
    ''' meter.
    ''' </summary>
    Public Class UnitsUtil
        ''' <summary>
        ''' Built on first use and then reused for all later calls; each entry is how many of that
        ''' unit make one meter, or one square meter for acres and hectares.
        ''' </summary>
        Private Shared _unitsConversionFactors As Dictionary(Of String, Double)

        ''' <summary>
        ''' Returns the factor to multiply a value in fromUnits by to get toUnits; for example miles
        ''' to kilometers gives 0.001 / 0.000621371 = 1.609344.
        ''' </summary>
        Public Shared Function getUnitsConversionFactor(ByVal fromUnits As String, ByVal toUnits As String) As Double
            ' The table is filled only once, so the degree factor below is computed a single time.
            If _unitsConversionFactors Is Nothing Then
                _unitsConversionFactors = New Dictionary(Of String, Double)
                With _unitsConversionFactors
                    .Add("meters", 1.0)
                    .Add("kilometers", 0.001)
                    .Add("inch", 39.37007874)
                    .Add("feet", 3.280839895013123)
                    .Add("feetus", 3.2808333333333333)
                    .Add("usfeet", 3.2808333333333333)
                    .Add("yard", 1.0936133)
                    .Add("miles", 0.0006213711922373339)
                    .Add("nauticalmiles", 0.0005399568034557236)
                    .Add("acres", 0.000247105381)
                    .Add("hectares", 0.0001)
                End With
                ' Decimal degrees are converted through meters
                Dim pConverter As IUnitConverter = New UnitConverterClass
                With _unitsConversionFactors
                    ' The degree entry is the inverse of the meters in one decimal degree as
                    ' reported by the unit converter, so it follows the same units-per-meter rule.
                    .Add("degree", 1.0 / pConverter.ConvertUnits(1, esriUnits.esriDecimalDegrees, esriUnits.esriMeters))
                End With
            End If
            ' Index 0 holds the source units and index 1 the target, which the final division
            ' relies on.
            Dim units As String() = New String() {fromUnits.Trim(), toUnits.Trim()}
            Dim convFactors(1) As Double, unit As String, bIsArea As Boolean
            For i As Integer = 0 To units.Length - 1
                unit = units(i).ToLower
                bIsArea = False
                ' "square" is removed and remembered so the linear factor can be squared later;
                ' "Square Feet" becomes "feet" with 3.2808 squared, about 10.764 per square meter.
                If unit.IndexOf("square") >= 0 Then
                    bIsArea = True
                    unit = unit.Replace("square", "")
                End If
                ' Spaces and underscores are dropped, so "Feet_US" and "US Feet" reduce to
                ' "feetus" and "usfeet", both of which are in the table.
                unit = unit.Replace(" ", "").Replace("_", "")
                ' Singular "foot" becomes "feet", so "Square Foot" and "foot_us" find the feet
                ' entries.
                If unit.IndexOf("foot") >= 0 Then unit = unit.Replace("foot", "feet")

                ' The exact key is tried first, then with "s" and then "es" appended, so "Meter"
                ' finds "meters" and "Kilometer" finds "kilometers".
                If _unitsConversionFactors.ContainsKey(unit) Then
                    convFactors(i) = _unitsConversionFactors.Item(unit)
                ElseIf _unitsConversionFactors.ContainsKey(unit & "s") Then
                    convFactors(i) = _unitsConversionFactors.Item(unit & "s")
                ElseIf _unitsConversionFactors.ContainsKey(unit & "es") Then
                    convFactors(i) = _unitsConversionFactors.Item(unit & "es")
                Else
                    Throw New Exception("Unknown units name: " & units(i))
                End If
                ' Acres and hectares are stored as area factors already, so they are named without
                ' "square" and are not squared.
                If bIsArea Then
                    convFactors(i) = convFactors(i) * convFactors(i)
                End If
            Next
            ' Target over source: meters to feet gives 3.2808 / 1, and feet to meters gives 1 /
            ' 3.2808 = 0.3048.
            Return convFactors(1) / convFactors(0)
        End Function
    End Class
#End Region


#Region "Metadata Updates"
    ''' <summary>
    ''' Copies an XML metadata template onto the layer's data source, fills in today's date, layer
    ''' name, project text and the layer extent in NAD 1983 geographic coordinates, then saves and
    ''' synchronizes it; any failure after the date is formatted is ignored.
    ''' </summary>
    Public Shared Sub CreateMetadata(ByRef pFeatureLayer As IFeatureLayer, ByRef strProjectInfo As String, ByRef booPatchPlus As Boolean)
        Dim strToday As String
        ' One date string in yyyyMMdd form is used for every date element, so all of them carry
        ' the same value.
        strToday = Format(Date.Now, "yyyyMMdd")

        Try
            'get layer dataset name
            Dim pDataLayer As IDataLayer : pDataLayer = pFeatureLayer
            Dim pDataName As IName : pDataName = pDataLayer.DataSourceName

            Dim strTemplate As String
            ' The flag picks which of two template files under the application's metadata folder
            ' is used.
            If booPatchPlus Then
                strTemplate = AppUtil.getAppPath() & "\metadata\patchplus_metadata.xml"
            Else
                strTemplate = AppUtil.getAppPath() & "\metadata\patch_metadata.xml"
            End If
            ' A missing template stops the method with a warning and leaves the dataset's metadata
            ' unchanged.
            If Not My.Computer.FileSystem.FileExists(strTemplate) Then
                Dim msg As String = "The HPP metadata template: " & strTemplate & " was not found." & vbCrLf & "Please provide an existing Xml Document"
                MsgBox(msg, MsgBoxStyle.Exclamation)
                Exit Sub
            End If

            Dim pMetaName As IMetadata
            pMetaName = New ESRI.ArcGIS.Catalog.GxMetadata

            'Start communication with Catalog
            Dim pGXFile As IGxFile : pGXFile = pMetaName
            ' Setting the path loads the template file so its metadata can be read as a property
            ' set.
            pGXFile.Path = strTemplate

            'Set variables
            Dim pPropertySet As IPropertySet : pPropertySet = pMetaName.Metadata

            Dim pXMLPropSet2 As IXmlPropertySet2 : pXMLPropSet2 = pPropertySet
            ' The whole template is taken as one XML string so it can replace the dataset's
            ' metadata in a single step.
            Dim strTemplateXml As String : strTemplateXml = pXMLPropSet2.GetXml("")

            Dim pMetadata As IMetadata : pMetadata = pDataName
            Dim pXMLPropertySet As IXmlPropertySet : pXMLPropertySet = CType(pMetadata.Metadata, ESRI.ArcGIS.Geodatabase.IXmlPropertySet)
            Dim pXmlPropertySet2 As ESRI.ArcGIS.Geodatabase.IXmlPropertySet2 : pXmlPropertySet2 = CType(pXMLPropertySet, ESRI.ArcGIS.Geodatabase.IXmlPropertySet2)
            ' The template replaces the dataset's current metadata before the individual elements
            ' below are overwritten.
            pXmlPropertySet2.SetXml(strTemplateXml)

            'Update some metadata pointers
            With pXmlPropertySet2
                ' Add-or-replace creates each element when the template lacks it and overwrites it
                ' when present.
                .SetPropertyX("idinfo/citation/citeinfo/pubdate", strToday, esriXmlPropertyType.esriXPTText, esriXmlSetPropertyAction.esriXSPAAddOrReplace, False)
                .SetPropertyX("idinfo/citation/citeinfo/title", pFeatureLayer.Name, esriXmlPropertyType.esriXPTText, esriXmlSetPropertyAction.esriXSPAAddOrReplace, False)
                ' The online link element is set to an empty string, clearing whatever the
                ' template held.
                .SetPropertyX("idinfo/citation/citeinfo/onlink", "", esriXmlPropertyType.esriXPTText, esriXmlSetPropertyAction.esriXSPAAddOrReplace, False)
                .SetPropertyX("idinfo/descript/supplinf", strProjectInfo, esriXmlPropertyType.esriXPTText, esriXmlSetPropertyAction.esriXSPAAddOrReplace, False)
                .SetPropertyX("dataqual/lineage/procstep/procdate", strToday, esriXmlPropertyType.esriXPTText, esriXmlSetPropertyAction.esriXSPAAddOrReplace, False)
                .SetPropertyX("metainfo/metd", strToday, esriXmlPropertyType.esriXPTText, esriXmlSetPropertyAction.esriXSPAAddOrReplace, False)

                'updates for spatial extents patch+ data fields
                'the layer's extent is projected to a geographic coordinate system for the bounding coordinates
                Dim pSpatialRefEnv As SpatialReferenceEnvironment : pSpatialRefEnv = New SpatialReferenceEnvironment
                Dim pProjGeoCoordSys As IGeographicCoordinateSystem
                ' The bounding coordinates are expressed in this geographic system, so the XMin,
                ' XMax, YMin and YMax written below are longitudes and latitudes.
                pProjGeoCoordSys = pSpatialRefEnv.CreateGeographicCoordinateSystem(esriSRGeoCSType.esriSRGeoCS_NAD1983)
                Dim pTestGeoSys As ISpatialReferenceResolution : pTestGeoSys = pProjGeoCoordSys
                pTestGeoSys.ConstructFromHorizon()

                Dim pGeoDataSet As IGeoDataset : pGeoDataSet = pFeatureLayer
                Dim pGEOEnv As IEnvelope : pGEOEnv = New EnvelopeClass
                ' The extent is copied into a new envelope so projecting it does not modify the
                ' layer's own extent object.
                pGeoDataSet.Extent.QueryEnvelope(pGEOEnv) 'Returns the envelope of the target geodataset.
                ' After projection the envelope's values are in degrees of the NAD 1983 geographic
                ' system.
                pGEOEnv.Project(pProjGeoCoordSys)

                ' West and east come from the X range and north and south from the Y range of the
                ' projected envelope.
                .SetPropertyX("idinfo/spdom/bounding/westbc", pGEOEnv.XMin, esriXmlPropertyType.esriXPTText, esriXmlSetPropertyAction.esriXSPAAddOrReplace, False)
                .SetPropertyX("idinfo/spdom/bounding/eastbc", pGEOEnv.XMax, esriXmlPropertyType.esriXPTText, esriXmlSetPropertyAction.esriXSPAAddOrReplace, False)
                .SetPropertyX("idinfo/spdom/bounding/northbc", pGEOEnv.YMax, esriXmlPropertyType.esriXPTText, esriXmlSetPropertyAction.esriXSPAAddOrReplace, False)
                .SetPropertyX("idinfo/spdom/bounding/southbc", pGEOEnv.YMin, esriXmlPropertyType.esriXPTText, esriXmlSetPropertyAction.esriXSPAAddOrReplace, False)

            End With

            ' Assigning the edited property set back is what stores the changes on the dataset.
            pMetadata.Metadata = pXmlPropertySet2
            ' Synchronize lets ArcGIS refresh the elements it maintains itself, such as those
            ' taken from the data.
            pMetadata.Synchronize(esriMetadataSyncAction.esriMSAAlways, 1)

            ' Pumping messages keeps the user interface responsive after the metadata write.
            System.Windows.Forms.Application.DoEvents()
        Catch ex As Exception
            'Ignore exceptions since this is not critical piece
        End Try

    End Sub

#End Region
#Region "Metadata of data pre analysis"
    ''' <summary>
    ''' Builds a plain-text summary of the classification settings, listing only reclassified land
    ''' cover classes and every land use scenario; any error returns a fixed fallback message
    ''' instead.
    ''' </summary>
    Public Shared Function ReturnPatchMetadata(ByVal xmlPatchSettings As HabitatClassificationSettings) As String
        Dim sb As New Text.StringBuilder()

        Dim strIntro As String = "The Habitat Priority Planner, an ESRI ArcGIS-based tool, was used in the creation of this dataset.  The following list the settings used in the tool when the dataset was created. "
        Try
            With sb
                .AppendLine(strIntro)
                .AppendLine()
                .AppendLine("Date Created: " & Format(Date.Now, "yyyyMMdd"))
                .AppendLine("Landcover Dataset: " & xmlPatchSettings.landCoverFile)
                .AppendLine("Classification Type: " & xmlPatchSettings.classificationType)
                ' The size and units are written only when a limit is in force; otherwise a fixed
                ' "not specified" line appears.
                If xmlPatchSettings.limitPatchSize Then
                    .AppendLine("Minimum Patch Size: " & xmlPatchSettings.minimalPatchSize & " " & xmlPatchSettings.patchSizeUnits)
                Else
                    .AppendLine("Minimimum Patch Size: Not Specified")
                End If
            End With

            sb.Append("Classification Settings:" & vbCrLf)
            Dim l As Integer
            ' Unlike landUseScenarios, this array is not checked for Nothing, so a missing array
            ' ends in the fallback message.
            For l = 0 To xmlPatchSettings.landCoverClasses.Length - 1
                With xmlPatchSettings.landCoverClasses(l)
                    ' Classes that keep their original value are left out, so the section can be
                    ' empty under its heading.
                    If .reclassification Then
                        sb.AppendLine("Original: " & .className & " (" & .classValue & "),  New: " & .newName & " (" & .newValue & ")")
                    End If
                End With
            Next
            sb.AppendLine("Land Use Change Scenarios:")
            ' A Nothing scenario list prints "None selected"; an empty array prints only the
            ' heading.
            If Not xmlPatchSettings.landUseScenarios Is Nothing Then
                For l = 0 To xmlPatchSettings.landUseScenarios.Length - 1
                    With sb
                        .AppendLine("Change layer: " & xmlPatchSettings.landUseScenarios(l).layerFile)
                        .AppendLine("New class name: " & xmlPatchSettings.landUseScenarios(l).className)
                        .AppendLine("New class value: " & xmlPatchSettings.landUseScenarios(l).classValue)
                        .AppendLine()
                    End With
                Next
            Else
                sb.AppendLine("None selected")
            End If
            Return sb.ToString
        Catch
            ' Returned for any error, so the caller always receives text rather than an exception.
            Return "Metadata not available: Error occurred while creating metadata."""
        End Try
    End Function
#End Region

    ''' <summary>
    ''' Builds a plain-text summary of the analysis settings, including each custom analysis and the
    ''' report file when one is generated; any error returns a fixed fallback message.
    ''' </summary>
    Public Shared Function ReturnAnalyzedPatchMetadata(ByVal xmlPatchSettings As HabitatAnalysisSettings) As String
        Dim sb As New Text.StringBuilder()

        Dim strIntro As String = "The Habitat Priority Planner, an ESRI ArcGIS-based tool, was used in the creation of this dataset.  The following list the settings used in the tool when the dataset was created. "
        Try
            With sb
                .AppendLine(strIntro)
                .AppendLine()
                .AppendLine("Date Created: " & Format(Date.Now, "yyyyMMdd"))
                .AppendLine("Project Name: " & xmlPatchSettings.outputPatchName)
                .AppendLine("Project Settings Filename: " & xmlPatchSettings.settingsFile)
                .AppendLine("Original Habitat Patch Dataset: " & xmlPatchSettings.patchLayerFile)
                .AppendLine("Distance Units: " & xmlPatchSettings.distanceUnits)
                .AppendLine("Area Units: " & xmlPatchSettings.areaUnits)
                .AppendLine("Output Habitat Patch Filename: " & xmlPatchSettings.outputPatchFile)
                ' Boolean settings are concatenated as text, so they appear as "True" or "False"
                ' in the summary.
                .AppendLine("Use Selected Features Only: " & xmlPatchSettings.useSelectedPatches)
                .AppendLine("Landscape Analyses:")
                .AppendLine(vbTab & "Perimeter Area: " & xmlPatchSettings.calculatePerimeterAreaRatio)
                .AppendLine(vbTab & "Nearest Neighbor: " & xmlPatchSettings.calculateNearestNeighbor)
                .AppendLine(vbTab & "Core Area: " & xmlPatchSettings.calculateCoreArea)
                .AppendLine(vbTab & "Proximity: " & xmlPatchSettings.calculateProximity & vbCrLf)
                ' A Nothing list prints "Custom Analyses: None"; an empty array prints only the
                ' heading.
                If Not xmlPatchSettings.customAnalyses Is Nothing Then
                    .AppendLine("Custom Analyses: ")
                    For l As Integer = 0 To xmlPatchSettings.customAnalyses.Length - 1
                        .AppendLine("Name: " & xmlPatchSettings.customAnalyses(l).analysisName)
                        .AppendLine(vbTab & "Type: " & xmlPatchSettings.customAnalyses(l).analysisType)
                        .AppendLine(vbTab & "Dataset: " & xmlPatchSettings.customAnalyses(l).layerFile)
                        .AppendLine(vbTab & "Field Name: " & xmlPatchSettings.customAnalyses(l).fieldName & vbCrLf)
                    Next
                Else
                    .AppendLine("Custom Analyses: None")
                End If

                ' The report file name is listed only when a report is generated, otherwise a
                ' fixed "not created" line appears.
                If xmlPatchSettings.generateReport Then
                    .AppendLine("Report Filename: " & xmlPatchSettings.reportFile)
                Else
                    .AppendLine("Report Filename: Report not created.")
                End If

            End With
            Return sb.ToString
        Catch ex As Exception
            ' Returned for any error while building the text, so callers never need to catch
            ' exceptions from this method.
            Return "Metadata not available: Error occurred while creating metadata."
        End Try
    End Function

End Class
