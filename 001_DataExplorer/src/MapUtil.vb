' Shared helpers for an ArcMap add-in: they look up layers in the focus map, fill WinForms combo
' boxes with layer and field names, convert between full dataset paths and workspace/name pairs,
' open feature classes, let the user pick a save location, and run geoprocessing tools. Full path
' strings are the common currency. SplitWorkspaceName and SplitFileName break a path apart for
' ReturnFeatureClass and AddFeatureLayerToMapFromFile. getFeatureLayerFileName builds such a path
' from a layer, and BrowseForOutputName returns one. Most methods report errors in a message box
' and return Nothing, "" or False instead of throwing; execGeoProcess is the exception and lets
' tool errors propagate.
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Catalog
Imports System.IO
Imports System.Windows.Forms

''' <summary>
''' Every member is Shared, so callers use the class without creating an instance.
''' </summary>
Public Class MapUtil

    ''' <summary>
    ''' Chooses which layer-type UID GetLayerByName passes to IMap.Layers.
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
    ''' <summary>
    ''' The application is cast to IMxApplication, and the selection environment's default colour is
    ''' cast to IRgbColor. Any failed cast or call returns Nothing, so callers must check for it.
    ''' </summary>
    Public Shared Function ReturnMapSelectionColor(ByVal pApp As IApplication) As IRgbColor
        Dim pColor As IColor, pMxApp As IMxApplication, pRGBColor As IRgbColor
        Dim pSelectionEnv As ISelectionEnvironment

        Try

            pMxApp = pApp
            pSelectionEnv = pMxApp.SelectionEnvironment
            pColor = pSelectionEnv.DefaultColor
            pRGBColor = pColor

            Return pRGBColor

        Catch
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Returns the chosen output as a full path, or "" on cancel, on a rejected name or on an
    ''' error. On OK it also writes the dialog's folder into sLocation and the final full path into
    ''' sName. Example: a location of C:\data, a typed name of roads.shp and the Shapefiles filter
    ''' give roads, then roads.shp, and the method returns C:\data\roads.shp.
    ''' </summary>
    Public Shared Function BrowseForOutputName(ByRef sName As String, ByRef sLocation As String, ByRef eType As esriDatasetType, ByRef hParentHwnd As Integer, Optional ByRef intFeatType As Integer = 0) As String
        Dim pGxDialog As IGxDialog
        Dim pGxFilter As IGxObjectFilter
        Dim pGxFilter2 As IGxObjectFilter
        Dim pGxFilterColl As IGxObjectFilterCollection
        Dim pGxObject As IGxObject
        Dim sSubName As String
        Dim i As Short
        Dim sFilter As String

        Try

            pGxDialog = New GxDialogClass 'open catalog dialog
            pGxFilterColl = pGxDialog 'set a variable to access for collection methods

            'adds filters for FGDB and shapefiles
            Select Case eType
                Case esriDatasetType.esriDTFeatureClass
                    pGxDialog.Title = "Save Features As" 'change browse dialog title
                    ' intFeatType picks the filters offered. 0 gives file geodatabase feature
                    ' classes only, 1 gives shapefiles only, and the esriBrowseFile value offers
                    ' both. When both are offered, the geodatabase filter is added last and is the
                    ' default.
                    Select Case intFeatType
                        Case 0
                            pGxFilter = New GxFilterFGDBFeatureClasses
                            pGxFilterColl.AddFilter(pGxFilter, True)
                        Case 1
                            pGxFilter = New GxFilterShapefiles
                            pGxFilterColl.AddFilter(pGxFilter, True)
                        Case esriBrowseType.esriBrowseFile 'allows selectingof FGDB or shapefiles as output
                            pGxFilter2 = New GxFilterFGDBFeatureClasses
                            pGxFilter = New GxFilterShapefiles
                            pGxFilterColl.AddFilter(pGxFilter, False)
                            pGxFilterColl.AddFilter(pGxFilter2, True)
                    End Select
                Case esriDatasetType.esriDTRasterDataset
            End Select

            ' The name checks below run only for feature class output and return "" before any
            ' path is built or file is deleted.
            pGxDialog.RememberLocation = True
            If pGxDialog.DoModalSave(hParentHwnd) Then 'checks to see whether user clicked OK in dialog
                pGxObject = pGxDialog.FinalLocation 'sets workspace name and location
                sLocation = pGxObject.FullName
                sName = pGxDialog.Name
                If eType = esriDatasetType.esriDTFeatureClass Then
                    If InStr(sName, " ") > 0 Then
                        MsgBox("A featureclass name can not contain spaces.  Please enter a name without spaces.", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "Invalid Featureclass Name")
                        Return ""
                    ElseIf sName.Contains("@") Or sName.Contains("!") Or sName.Contains("#") Or sName.Contains("$") _
                    Or sName.Contains("%") Or sName.Contains("^") Or sName.Contains("&") Or sName.Contains("*") _
                    Or sName.Contains("(") Or sName.Contains(")") Or sName.Contains("-") Or sName.Contains("=") _
                    Or sName.Contains("+") Then
                        MsgBox("A featureclass name can not contain special characters.  Please enter a name without special characters.", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "Invalid Featureclass Name")
                        Return ""
                    End If
                End If

                ' Everything from the first dot onward is dropped, so my.roads becomes my. The
                ' extension is then re-added from the selected filter's name, and filters not
                ' listed here get no extension.
                i = InStr(sName, ".") 'want a name without a file extension
                If i > 0 Then
                    sName = Left(sName, i - 1)
                End If

                sSubName = pGxDialog.ObjectFilter.Name

                Select Case sSubName 'add file extension for specific rasters
                    Case "IMAGINE Image"
                        sName = sName & ".img"
                    Case "TIFF"
                        sName = sName & ".tif"
                    Case "Shapefiles"
                        sName = sName & ".shp"
                End Select

                'asks if file already exists
                sName = sLocation & "\" & sName
                ' When the user confirmed replacing an existing item, it is deleted now. If the
                ' delete fails, "" is returned so the caller never writes over a file it could not
                ' remove.
                If pGxDialog.ReplacingObject Then

                    If CBool(ClearFiles(sName, sSubName)) = True Then 'removes file if necessary
                        Return sName
                    Else
                        Return ""
                    End If

                Else
                    Return sName
                End If
            Else
                Return ""
            End If

        Catch ex As Exception
            AppUtil.reportException(ex, "An error occurred while browsing for output name.", Nothing, Nothing, Nothing)
            Return ""
        End Try
    End Function
    ''' <summary>
    ''' Deletes an existing output so it can be replaced, and returns True when done or when the
    ''' format has no handler here. It returns False only when a shapefile reports it cannot be
    ''' deleted. Exceptions are not caught here, so they reach BrowseForOutputName's handler.
    ''' </summary>
    Private Shared Function ClearFiles(ByVal sName As String, ByVal sFormat As String)
        Dim pFeatClass As IFeatureClass
        Dim pDataset As IDataset

        Select Case sFormat
            Case "Shapefiles" 'shapefiles names are returned from catalog without .shp so we can't delete it,
                'so have to use the workspace method.
                pFeatClass = ReturnFeatureClass(sName)
                pDataset = pFeatClass
                If pDataset.CanDelete = True Then
                    pDataset.Delete()
                Else
                    MsgBox(sName & " cannot be deleted.  It may be in use.  Please choose another name.", vbCritical)
                    Return False
                End If
            Case "IMAGINE Image"
                ' The raster cases delete only the single file at the path, which already carries
                ' its .img or .tif extension.
                My.Computer.FileSystem.DeleteFile(sName)
            Case "TIFF"
                My.Computer.FileSystem.DeleteFile(sName)
        End Select
        Return True
    End Function

    ''' <summary>
    ''' Returns everything before the last backslash, for example C:\data\a.gdb\roads gives
    ''' C:\data\a.gdb. A path with no backslash gives "".
    ''' </summary>
    Public Shared Function SplitWorkspaceName(ByRef sWholeName As String) As String
        Dim i As Short

        Try
            i = InStrRev(sWholeName, "\")
            If i > 0 Then
                Return Mid(sWholeName, 1, i - 1)
            Else
                Return ""
            End If
        Catch ex As Exception
            MsgBox("An error occurred in SplitWorkspaceName: " & ex.Message, vbCritical)
            Return ""
        End Try
    End Function
    ''' <summary>
    ''' Returns the part after the last backslash. Names containing .img or .tif are returned whole,
    ''' other names are cut at their first dot, and a trailing backslash gives "". Example:
    ''' C:\data\roads.shp has its last backslash at position 8, so the workspace is C:\data, sFile
    ''' is roads.shp and the result is roads.
    ''' </summary>
    Public Shared Function SplitFileName(ByRef sWholeName As String) As String
        Dim sWorkspaceName As String
        Dim sFile As String
        Dim i As Short
        Try
            i = InStrRev(sWholeName, "\")
            If i > 0 Then
                sWorkspaceName = Mid(sWholeName, 1, i - 1)
                If i = Len(sWholeName) Then
                    sFile = ""
                    Return sFile
                End If
                ' The length passed to Mid is at least the number of characters left after the
                ' backslash, so sFile always runs to the end of the string.
                sFile = Mid(sWholeName, i + 1, Len(sWholeName) - Len(sWorkspaceName))
                i = InStr(sFile, ".")
                If (InStr(sFile, ".img") Or InStr(sFile, ".tif")) Then
                    Return sFile
                End If
                If i > 0 Then
                    sFile = Mid(sFile, 1, i - 1)
                    Return sFile
                Else
                    Return sFile
                End If
            Else
                Return ""
            End If
        Catch ex As Exception
            MsgBox("An error occurred in SplitFileName: " & ex.Message, vbCritical)
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Counts matching layers with recursion on, so layers inside group layers are included. Any
    ''' exception gives 0, which looks the same as an empty map.
    ''' </summary>
    Public Shared Function GetFeatureLayerCountInMap(ByVal pMap As IMap) As Integer
        Try
            Dim intCount As Integer = 0
            Dim pEnumLyr As IEnumLayer
            Dim pLayer As ILayer
            Dim pUID As UID = New ESRI.ArcGIS.esriSystem.UIDClass
            pUID.Value = "{40A9E885-5533-11d0-98BE-00805F7CED21}"

            ' The second argument, True, makes the enumeration recurse into group layers.
            pEnumLyr = pMap.Layers(pUID, True)
            pEnumLyr.Reset()
            pLayer = pEnumLyr.Next

            Do Until pLayer Is Nothing
                intCount = intCount + 1
                pLayer = pEnumLyr.Next
            Loop

            Return intCount
        Catch ex As Exception
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Appends the names of valid feature layers to cbx without clearing it first, so calling it
    ''' twice lists each name twice. Passing a geometry type keeps only layers whose feature class
    ''' has that shape type; esriGeometryAny keeps them all.
    ''' </summary>
    Public Shared Sub AddFeatureLayerToComboBox(ByVal cbx As ComboBox, ByVal pMap As IMap, _
                                                Optional ByVal geometryType As esriGeometryType = esriGeometryType.esriGeometryAny)
        Dim pEnumLyr As IEnumLayer
        Dim pLayer As ILayer
        Dim pUID As UID
        Dim pFeatClass As IFeatureClass
        Dim pFeatLayer As IFeatureLayer

        Try
            pUID = New ESRI.ArcGIS.esriSystem.UIDClass
            pUID.Value = "{40A9E885-5533-11d0-98BE-00805F7CED21}"

            ' If the map cannot enumerate layers, the method leaves quietly with the combo box
            ' unchanged and shows no message.
            Try
                pEnumLyr = pMap.Layers(pUID, True)
            Catch
                Exit Sub
            End Try

            pLayer = pEnumLyr.Next

            Do Until pLayer Is Nothing
                ' Layers with Valid = False are skipped before FeatureClass is read, because their
                ' data source may not be available.
                If TypeOf pLayer Is IFeatureLayer And pLayer.Valid = True Then
                    pFeatLayer = pLayer
                    pFeatClass = pFeatLayer.FeatureClass
                    If geometryType = esriGeometryType.esriGeometryAny Or geometryType = pFeatClass.ShapeType Then
                        cbx.Items.Add(pLayer.Name)
                    End If
                End If
                pLayer = pEnumLyr.Next
            Loop
            Exit Sub
        Catch ex As Exception
            MsgBox("An error has occurred in AddFeatureLayerToComboBox: " & ex.Message, vbCritical)
        End Try
    End Sub
    ''' <summary>
    ''' Finds a layer by name in the application's focus map. It resolves the map from the document
    ''' and otherwise works like the IMap overload below.
    ''' </summary>
    Public Shared Function GetLayerByName(ByVal strLayerName As String, ByVal pApp As IApplication, ByVal enumDataType As enumLayerType) As ILayer
        Dim pEnumLyr As IEnumLayer
        Dim pLayer As ILayer
        Dim pMxDoc As IMxDocument
        Dim pMap As IMap
        Dim pUID As New UID

        Select Case enumDataType
            Case enumLayerType.Vector
                pUID.Value = "{40A9E885-5533-11d0-98BE-00805F7CED21}"
            Case enumLayerType.Raster
                pUID.Value = "{D02371C7-35F7-11D2-B1F2-00C04F8EDEFF}"
            Case enumLayerType.All
                pUID.Value = "{6CA416B1-E160-11D2-9F4E-00C04F6BC78E}"
        End Select

        Try
            pMxDoc = DirectCast(pApp.Document, IMxDocument)
            pMap = pMxDoc.FocusMap
            pEnumLyr = pMap.Layers(pUID, True) 'feature classes
            pEnumLyr.Reset()
            pLayer = pEnumLyr.Next

            ' The first layer of the requested type with an exactly equal name wins, in the map's
            ' nested layer order. Nothing means no layer of that type has that name.
            Do Until pLayer Is Nothing
                If pLayer.Name = strLayerName Then
                    Return pLayer
                End If
                pLayer = pEnumLyr.Next
            Loop

            Return Nothing
        Catch ex As Exception
            MsgBox("An error occurred in GetLayerByName: " & ex.Message, vbCritical)
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Works like the IApplication overload but searches the map it is given. The first exact,
    ''' case-sensitive name match in nested order wins, and Nothing is returned when no layer
    ''' matches.
    ''' </summary>
    Public Shared Function GetLayerByName(ByVal strLayerName As String, ByVal pMap As IMap, ByVal enumDataType As enumLayerType) As ILayer
        Dim pEnumLyr As IEnumLayer
        Dim pLayer As ILayer

        Dim pUID As New UID

        Select Case enumDataType
            Case enumLayerType.Vector
                pUID.Value = "{40A9E885-5533-11d0-98BE-00805F7CED21}"
            Case enumLayerType.Raster
                pUID.Value = "{D02371C7-35F7-11D2-B1F2-00C04F8EDEFF}"
            Case enumLayerType.All
                pUID.Value = "{6CA416B1-E160-11D2-9F4E-00C04F6BC78E}"
        End Select

        Try

            pEnumLyr = pMap.Layers(pUID, True) 'feature classes
            pEnumLyr.Reset()
            pLayer = pEnumLyr.Next

            Do Until pLayer Is Nothing
                If pLayer.Name = strLayerName Then
                    Return pLayer
                End If
                pLayer = pEnumLyr.Next
            Loop

            Return Nothing
        Catch ex As Exception
            MsgBox("An error occurred in GetLayerByName: " & ex.Message, vbCritical)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Opens the feature class at strName and adds it to pMap as a new layer. The layer is named
    ''' strLyrName if that is non-empty, otherwise the class alias. Returns False after showing a
    ''' message if the workspace or class cannot be opened.
    ''' </summary>
    Public Shared Function AddFeatureLayerToMapFromFile(ByRef strName As String, ByRef pMap As IMap, Optional ByRef strLyrName As String = Nothing) As Boolean
        Dim strFileName As String
        Dim strWorkspace As String
        Dim pFeatureLayer As IFeatureLayer
        Dim pFWS As IFeatureWorkspace
        Dim pWSF As IWorkspaceFactory

        Try
            strWorkspace = SplitWorkspaceName(strName)

            strFileName = SplitFileName(strName)

            ' The workspace factory is chosen from the last four characters of the folder part.
            ' Example: C:\w\data.gdb\roads opens the file geodatabase C:\w\data.gdb and the class
            ' roads. Any other folder is treated as a shapefile directory.
            If Microsoft.VisualBasic.Right(strWorkspace, 4) = ".gdb" Then
                pWSF = New ESRI.ArcGIS.DataSourcesGDB.FileGDBWorkspaceFactoryClass
            ElseIf Microsoft.VisualBasic.Right(strWorkspace, 4) = ".mdb" Then
                pWSF = New ESRI.ArcGIS.DataSourcesGDB.AccessWorkspaceFactoryClass
            Else
                pWSF = New ESRI.ArcGIS.DataSourcesFile.ShapefileWorkspaceFactoryClass
            End If

            If pWSF.IsWorkspace(strWorkspace) Then
                pFWS = pWSF.OpenFromFile(strWorkspace, 0)
            Else
                MsgBox("Could not located workspace " & strWorkspace & ".  " & _
                strName & " could not be loaded into the map.", vbCritical, "Invalid Workspace")
                Return False
            End If

            ' Adding the layer to the map happens last, so a failure while opening the class
            ' leaves the map unchanged.
            pFeatureLayer = New FeatureLayer
            pFeatureLayer.FeatureClass = pFWS.OpenFeatureClass(strFileName)
            If Not strLyrName Is Nothing AndAlso (strLyrName.Length > 0) Then
                pFeatureLayer.Name = strLyrName
            Else
                pFeatureLayer.Name = pFeatureLayer.FeatureClass.AliasName
            End If
            pMap.AddLayer(pFeatureLayer)
            Return True
        Catch ex As Exception
            MsgBox("An error has occurred in AddFeatureLayerToMapFromFileName: " & ex.Message, vbCritical)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Returns the full data source path of a vector layer in the focus map, in the same form that
    ''' ReturnFeatureClass and AddFeatureLayerToMapFromFile accept.
    ''' </summary>
    Public Shared Function GetFeatureFileName(ByRef strFeatureName As String, ByRef pApp As IApplication) As String
        Dim pMxDoc As IMxDocument
        Dim pMap As IMap
        Dim pFeatLayer As IFeatureLayer

        Try
            pMxDoc = DirectCast(pApp.Document, IMxDocument)
            pMap = pMxDoc.FocusMap

            ' An empty name returns Nothing without a lookup, and a name not in the map returns
            ' Nothing without a message.
            If Len(strFeatureName) > 0 Then
                pFeatLayer = GetLayerByName(strFeatureName, pApp, DataExplorer.MapUtil.enumLayerType.Vector)
                If pFeatLayer Is Nothing Then Return Nothing
                ' The path is copied into a string before the layer's COM reference is released on
                ' the next line.
                Dim sTmp As String = getFeatureLayerFileName(pFeatLayer)

                If System.Runtime.InteropServices.Marshal.IsComObject(pFeatLayer) Then System.Runtime.InteropServices.Marshal.FinalReleaseComObject(pFeatLayer)

                Return sTmp
            End If
        Catch ex As Exception
            MsgBox("An error occurred in GetFeatureFileName: " & ex.Message, vbCritical)
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Joins the workspace path and the dataset name, and adds .shp only for shapefile data
    ''' sources. Example: a workspace of C:\data and a dataset roads give C:\data\roads.shp, while
    ''' geodatabase classes get no extension.
    ''' </summary>
    Private Shared Function getFeatureLayerFileName(pFeatureLayer As IFeatureLayer) As String
        Dim strFileName As String
        Dim pDataset As IDataset

        pDataset = pFeatureLayer.FeatureClass

        strFileName = pDataset.Workspace.PathName & "\" & pDataset.Name

        If pFeatureLayer.DataSourceType = "Shapefile Feature Class" Then strFileName = strFileName & ".shp"

        Return strFileName
    End Function
    ''' <summary>
    ''' Opens a feature class from a full path. Any path containing .gdb uses the file geodatabase
    ''' factory; all others are treated as shapefiles, and the extension is stripped by
    ''' SplitFileName. If the folder is not a workspace, it returns Nothing without a message.
    ''' </summary>
    Public Shared Function ReturnFeatureClass(ByRef strFeatureFileName As String) As IFeatureClass
        Dim strFeatClass As String
        Dim strWorkspace As String
        Dim pWSF As IWorkspaceFactory
        Dim pFWS As IFeatureWorkspace
        Dim pFeatClass As IFeatureClass

        Try
            If InStr(strFeatureFileName, ".gdb") > 0 Then
                pWSF = New ESRI.ArcGIS.DataSourcesGDB.FileGDBWorkspaceFactoryClass
                strWorkspace = SplitWorkspaceName(strFeatureFileName)
            Else
                pWSF = New ESRI.ArcGIS.DataSourcesFile.ShapefileWorkspaceFactoryClass
                ' The shapefile workspace path is given a trailing backslash, so C:\data\roads.shp
                ' opens the workspace C:\data\ and the class roads.
                strWorkspace = SplitWorkspaceName(strFeatureFileName) & "\"
            End If

            strFeatClass = SplitFileName(strFeatureFileName)

            If pWSF.IsWorkspace(strWorkspace) Then
                pFWS = pWSF.OpenFromFile(strWorkspace, 0)
                pFeatClass = pFWS.OpenFeatureClass(strFeatClass)
                If Not (pFeatClass Is Nothing) Then
                    Return pFeatClass
                Else
                    MsgBox("Featureclass " & strFeatureFileName & " does not exist.", vbCritical, "FeatureClass Not Found")
                    Return Nothing
                End If
            Else
                Return Nothing
            End If
        Catch ex As Exception
            MsgBox("An error occurred in ReturnFeatureClass: " & ex.Message, vbCritical)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Appends the field names of the named vector layer to cbx without clearing it. With
    ''' numericFieldsOnly set, only Double, Integer, Single and SmallInteger fields are listed.
    ''' Otherwise every field except Blob and Geometry fields is listed.
    ''' </summary>
    Public Shared Sub AddFieldsFromLayerToComboBox(ByVal strLyrName As String, ByVal pApp As IApplication, _
                                ByVal cbx As ComboBox, ByVal numericFieldsOnly As Boolean)
        Dim pFeatLayer As IFeatureLayer
        Dim pMap As IMap
        Dim pMxDoc As IMxDocument
        Dim pTable As ITable
        Dim pFields As IFields
        Dim i As Integer

        Try
            pMxDoc = DirectCast(pApp.Document, IMxDocument)
            pMap = pMxDoc.FocusMap
            pFeatLayer = GetLayerByName(strLyrName, pApp, enumLayerType.Vector)

            ' The layer is used as an ITable to reach its fields. If no layer has that name,
            ' pTable is Nothing and no fields are added.
            pTable = pFeatLayer
            If Not pTable Is Nothing Then
                pFields = pTable.Fields
                For i = 0 To pFields.FieldCount - 1
                    ' The first clause admits all non-blob, non-geometry fields when
                    ' numericFieldsOnly is False. The numeric clauses matter only when it is True,
                    ' and on their own they limit the list to the four numeric types.
                    If (Not numericFieldsOnly AndAlso pFields.Field(i).Type <> esriFieldType.esriFieldTypeBlob AndAlso _
                        pFields.Field(i).Type <> esriFieldType.esriFieldTypeGeometry) OrElse _
                       pFields.Field(i).Type = esriFieldType.esriFieldTypeDouble OrElse _
                       pFields.Field(i).Type = esriFieldType.esriFieldTypeInteger OrElse _
                       pFields.Field(i).Type = esriFieldType.esriFieldTypeSingle OrElse _
                       pFields.Field(i).Type = esriFieldType.esriFieldTypeSmallInteger Then
                        cbx.Items.Add(pFields.Field(i).Name)
                    End If
                Next i
            End If

        Catch ex As Exception
            MsgBox("An error occurred in AddFieldsFromLayerToComboBox: " & ex.Message, vbCritical, "Error")
        End Try
    End Sub

    ''' <summary>
    ''' Runs a geoprocessing tool by name with up to nine positional parameters. It does not catch
    ''' errors, so tool failures reach the caller. The geoprocessor's COM object is released whether
    ''' or not the tool succeeds.
    ''' </summary>
    Public Shared Sub execGeoProcess(ByVal toolName As String, ByVal Optional param1 As Object = Nothing, _
                                     ByVal Optional param2 As Object = Nothing, ByVal Optional param3 As Object = Nothing, _
                                     ByVal Optional param4 As Object = Nothing, ByVal Optional param5 As Object = Nothing, _
                                     ByVal Optional param6 As Object = Nothing, ByVal Optional param7 As Object = Nothing, _
                                     ByVal Optional param8 As Object = Nothing, ByVal Optional param9 As Object = Nothing)
        Dim params As Object() = {param1, param2, param3, param4, param5, param6, param7, param8, param9}

        ' Loop through parameters to build variant array
        Dim parameter As Object
        Dim parameters As IVariantArray = New VarArrayClass()
        ' Collection stops at the first Nothing, so parameters must be passed without gaps.
        ' Example: with param1 and param2 set, param3 Nothing and param4 set, only the first two
        ' reach the tool.
        For Each parameter In params
            If Not parameter Is Nothing Then
                parameters.Add(parameter)
            Else
                Exit For
            End If
        Next parameter

        Dim gp As IGeoProcessor = New ESRI.ArcGIS.Geoprocessing.GeoProcessor
        With gp
            ' Existing outputs with the same name are overwritten instead of making the tool fail.
            .OverwriteOutput = True
            .AddOutputsToMap = False 'addoutput in my toolbox causes null reference exception
        End With
        Try
            gp.Execute(toolName, parameters, Nothing)
        Finally
            If System.Runtime.InteropServices.Marshal.IsComObject(gp) Then System.Runtime.InteropServices.Marshal.FinalReleaseComObject(gp)
        End Try

    End Sub

End Class
