' Builds a per-land-class statistics report for a habitat patch feature class, shows it in a
' viewer and exports it to PDF. The public CreateReport opens the output patch feature class and
' lists its distinct Cls_Name values. For each class it collects the feature count, the summed
' area and per-field statistics into a HabitatAnalysisReportSettings tree. That tree is serialized
' to a temporary XML file whose path is kept in _reportXmlFile. The private CreateReport overload
' then fills the report header from the analysis and classification settings and binds the report
' to that XML file, so the save has to come first. Every query helper reads m_pHabFeatClass, which
' the public CreateReport sets before calling any of them.
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.esriSystem

Class HabitatAnalysisReporter

    ''' <summary>
    ''' Report tree filled by the public CreateReport, then serialized and passed to the private
    ''' overload.
    ''' </summary>
    Private ReportSettings As HabitatAnalysisReportSettings
    ''' <summary>
    ''' Feature class read by every query helper; it must be assigned before any helper runs.
    ''' </summary>
    Private m_pHabFeatClass As IFeatureClass
    ''' <summary>
    ''' Distinct class count, written as a side effect of ReturnUniqueDescValues and used to size
    ''' landClassReports.
    ''' </summary>
    Private m_intClasses As Integer
    ''' <summary>
    ''' Path of the temporary XML file; SaveSettingsFile sets it and the report data source reads
    ''' it.
    ''' </summary>
    Private _reportXmlFile As String

    ''' <summary>
    ''' Runs an unfiltered search and has DataStatistics collect the distinct Cls_Name values,
    ''' returning them as an enumerator and storing their count in m_intClasses. Both values are
    ''' read before the cursor is released.
    ''' </summary>
    Private Function ReturnUniqueDescValues(ByVal pHabFeatClass As IFeatureClass) As System.Collections.IEnumerator
        Dim pFeatCursor As IFeatureCursor
        Dim pDataStats As IDataStatistics
        With pHabFeatClass
            pFeatCursor = .Search(Nothing, False)
            pDataStats = New DataStatistics
            With pDataStats
                .Field = "Cls_Name"
                .Cursor = pFeatCursor
            End With
            ReturnUniqueDescValues = pDataStats.UniqueValues
            m_intClasses = pDataStats.UniqueValueCount()
            If System.Runtime.InteropServices.Marshal.IsComObject(pFeatCursor) Then System.Runtime.InteropServices.Marshal.FinalReleaseComObject(pFeatCursor)
        End With
    End Function
    ''' <summary>
    ''' Builds the ordered list of fields to report: enabled built-in metrics first, then one area
    ''' field, then each custom analysis field. For example, core area and proximity enabled, units
    ''' "acres" and one custom field "X" give Core_Area, Proximity, Area_Acre, X.
    ''' </summary>
    Private Function ReturnAnalysisFields(ByVal analysisSettings As HabitatAnalysisSettings) As Collection
        Dim aFieldsCollection As New Collection
        If analysisSettings.calculateCoreArea = True Then
            aFieldsCollection.Add("Core_Area")
        End If
        If analysisSettings.calculateNearestNeighbor = True Then
            aFieldsCollection.Add("NNeighbor")
        End If
        If analysisSettings.calculatePerimeterAreaRatio = True Then
            aFieldsCollection.Add("Perim_Area")
        End If
        If analysisSettings.calculateProximity = True Then
            aFieldsCollection.Add("Proximity")
        End If
        ' Any unit value other than exactly "acres" selects the hectare field.
        If analysisSettings.areaUnits = "acres" Then
            aFieldsCollection.Add("Area_Acre")
        Else
            aFieldsCollection.Add("Area_Hect")
        End If
        If Not analysisSettings.customAnalyses Is Nothing Then
            Dim intCustom As Integer
            For intCustom = 0 To analysisSettings.customAnalyses.Length - 1
                aFieldsCollection.Add(analysisSettings.customAnalyses(intCustom).fieldName)
            Next
        End If
        ReturnAnalysisFields = aFieldsCollection
    End Function
    ''' <summary>
    ''' Derives the field list from the feature class schema instead, keeping only fields that
    ''' likeHabitatAnalysisField accepts.
    ''' </summary>
    Private Function ReturnAnalysisFields(ByVal pFeatureClass As IFeatureClass) As Collection
        Dim aFieldsCollection As New Collection
        Dim i As Integer
        Dim strFieldName As String
        For i = 0 To pFeatureClass.Fields.FieldCount - 1
            If HabitatAnalysis.likeHabitatAnalysisField(pFeatureClass.Fields.Field(i)) = True Then
                strFieldName = pFeatureClass.Fields.Field(i).Name
                ' The four built-in metric names are always kept, compared case-insensitively
                ' against the whole name.
                If System.Text.RegularExpressions.Regex.IsMatch(strFieldName, "^(Core_Area|NNeighbor|Proximity|Perim_Area)$", System.Text.RegularExpressions.RegexOptions.IgnoreCase) = True Then
                    aFieldsCollection.Add(strFieldName)
                ElseIf Not System.Text.RegularExpressions.Regex.IsMatch(strFieldName, "^.+_(OID|01|Pct)$", System.Text.RegularExpressions.RegexOptions.IgnoreCase) = True Then
                    aFieldsCollection.Add(strFieldName)
                End If
            End If

        Next
        ReturnAnalysisFields = aFieldsCollection
    End Function
    ''' <summary>
    ''' Entry point, and the order of steps matters. The feature class is stored before any helper
    ''' query, ReturnUniqueDescValues runs before the ReDim that needs m_intClasses, and
    ''' SaveSettingsFile runs before the overload that reads _reportXmlFile.
    ''' </summary>
    Public Sub CreateReport(ByVal analysisSettings As HabitatAnalysisSettings)
        'Create HAR xml file
        Dim i As Integer = 0
        Dim j As Integer
        Dim x As Integer = 0
        Dim pFeatClass As IFeatureClass
        Dim strLandClass As Object
        Dim strField As Object
        Dim pField As IField
        Dim statRes As IStatisticsResults
        pFeatClass = MapUtil.ReturnFeatureClass(analysisSettings.outputPatchFile)
        m_pHabFeatClass = pFeatClass
        ReportSettings = New HabitatAnalysisReportSettings
        Dim strUniqueClasses As IEnumerator = ReturnUniqueDescValues(pFeatClass)
        Dim aFieldCollect As Collection
        aFieldCollect = ReturnAnalysisFields(analysisSettings)
        ' MoveNext places the enumerator on the first class; the While loop ends once Current
        ' gives Nothing.
        strUniqueClasses.MoveNext()
        strLandClass = strUniqueClasses.Current
        ' One slot per distinct class, indexed by i. For example, three classes give slots 0 to 2.
        ReDim ReportSettings.landClassReports(m_intClasses - 1)
        Dim landClassReport As HabitatAnalysisReportSettings.LandClassReport
        Dim landClassField As HabitatAnalysisReportSettings.LandClassReport.FieldStats
        While Not (strLandClass Is Nothing)
            landClassReport = New HabitatAnalysisReportSettings.LandClassReport
            landClassReport.landClassName = CType(strLandClass, String)
            landClassReport.featureCount = ReturnLandCoverFeatCount(strLandClass)
            ' The area field chosen here follows the same units test as ReturnAnalysisFields.
            If analysisSettings.areaUnits = "acres" Then
                landClassReport.landClassArea = Format(ReturnLandCoverArea(strLandClass, "Area_Acre"), "Standard")
            Else
                landClassReport.landClassArea = Format(ReturnLandCoverArea(strLandClass, "Area_Hect"), "Standard")
            End If
            ' One slot per reported field, indexed by x, which is reset to 0 after each class.
            ReDim landClassReport.habitatFieldStats(aFieldCollect.Count - 1)
            For Each strField In aFieldCollect
                j = m_pHabFeatClass.FindField(CType(strField, String))

                pField = m_pHabFeatClass.Fields.Field(j)
                landClassField = New HabitatAnalysisReportSettings.LandClassReport.FieldStats
                ' Numeric fields get full statistics. String fields are treated as True/False
                ' flags: only their two counts are reported, folded into fieldName as extra lines,
                ' and the numeric members keep their defaults.
                If Not pField.Type = esriFieldType.esriFieldTypeString Then
                    statRes = CalculateStatistics(CType(strField, String), CType(strLandClass, String))
                    With landClassField
                        .fieldName = CType(strField, String)
                        .fieldCount = statRes.Count
                        .fieldMean = Format(statRes.Mean, "Standard")
                        ' The median comes from a separate scan, because the statistics result
                        ' used here supplies count, mean, deviation, minimum and maximum but no
                        ' median.
                        .fieldMedian = Format(CalculateMedian(CType(strField, String), CType(strLandClass, String)), "Standard")
                        .fieldStdDev = Format(statRes.StandardDeviation, "Standard")
                        .fieldMin = Format(statRes.Minimum, "Standard")
                        .fieldMax = Format(statRes.Maximum, "Standard")
                    End With
                Else
                    With landClassField
                        .fieldName = CType(strField, String) & vbNewLine & "True Count: " & GetTrueFalseCount(CType(strField, String), CType(strLandClass, String), "True") & vbNewLine & "False Count: " & GetTrueFalseCount(CType(strField, String), CType(strLandClass, String), "False")
                    End With
                End If
                landClassReport.habitatFieldStats(x) = landClassField
                x = x + 1
            Next
            ReportSettings.landClassReports(i) = landClassReport
            ' Advance before incrementing i, so the next pass fills the next slot.
            strUniqueClasses.MoveNext()
            strLandClass = strUniqueClasses.Current
            i = i + 1
            x = 0
        End While

        ' Writing the XML first sets _reportXmlFile, which the overload binds as its data source.
        SaveSettingsFile(ReportSettings)
        CreateReport(analysisSettings, ReportSettings)

    End Sub
    ''' <summary>
    ''' Fills the report's header controls from the analysis settings and from the matching
    ''' classification settings. It then describes the metric options and custom analyses, binds the
    ''' per-class XML records, runs the report, shows it in a viewer and exports it to the PDF path.
    ''' </summary>
    Private Sub CreateReport(ByVal analysisSettings As HabitatAnalysisSettings, ByVal ReportSettings As HabitatAnalysisReportSettings)
        Dim rpt As New HabitatAnalysisReport
        With rpt
            .txtProjectName.Text = analysisSettings.outputPatchName
            .txtProjectfile.Text = analysisSettings.settingsFile
            .txtBoxDate.Text = "Start date: " & analysisSettings.dateCreated
            .txtBoxRuntime.Text = "Processing time: " & analysisSettings.processingTime
            .txtLayerName.Text = analysisSettings.patchLayerName & " (" & analysisSettings.patchLayerFile & ")"
            .txtDistUnits.Text = analysisSettings.distanceUnits
            .txtAreaUnits.Text = analysisSettings.areaUnits
            .chkCoreArea.Checked = analysisSettings.calculateCoreArea
            .chkNearNeigh.Checked = analysisSettings.calculateNearestNeighbor
            .chkPA.Checked = analysisSettings.calculatePerimeterAreaRatio
            .chkProximity.Checked = analysisSettings.calculateProximity

        End With
        Dim settings As HabitatClassificationSettings
        ' Looks up the classification run whose output patch file matches the analysed layer file.
        settings = FindPatchSettings(analysisSettings.patchLayerFile)
        If Not settings Is Nothing Then
            With rpt
                .txtDate.Text = settings.dateCreated
                .txtLCRaster.Text = settings.landCoverFile
                .txtValueField.Text = settings.landCoverValueField
                .txtNameField.Text = settings.landCoverNameField
                .txtClassType.Text = settings.classificationType
                If settings.limitPatchSize = True Then
                    .txtMinPatchSize.Text = "" & settings.minimalPatchSize & " " & settings.patchSizeUnits
                Else
                    .txtMinPatchSize.Text = "Not Specified"
                End If

            End With
            Dim strClasses As String = "Original (Value)" & vbNewLine
            Dim strClassesNew As String = "New (Value)" & vbNewLine
            Dim i As Integer
            ' Only classes flagged for reclassification are listed, appending one line to each
            ' text at a time. Line n of the original list therefore pairs with line n of the new
            ' list.
            For i = 0 To settings.landCoverClasses.Length - 1
                If settings.landCoverClasses(i).reclassification = True Then
                    strClasses = strClasses & settings.landCoverClasses(i).className & " (" & settings.landCoverClasses(i).classValue & ")" & vbNewLine
                    strClassesNew = strClassesNew & settings.landCoverClasses(i).newName & " (" & settings.landCoverClasses(i).newValue & ")" & vbNewLine
                End If
            Next
            rpt.rtxtClasses.Text = strClasses
            rpt.rtxtClassesNew.Text = strClassesNew
        Else
            ' Without classification settings, the classification fields stay as designed and only
            ' the label is marked.
            rpt.lblLayerFile.Text = rpt.lblLayerFile.Text & " - Settings File Not Found"
        End If
        If analysisSettings.calculateCoreArea = True Then
            rpt.txtCoreArea.Text = " - " & analysisSettings.coreAreaBuffer & " " & analysisSettings.distanceUnits & " buffer"
        End If
        If analysisSettings.calculateNearestNeighbor = True Then
            If analysisSettings.nearestNeighborFromCenter = True Then
                rpt.txtNearNeigh.Text = " - Buffered from Center"
            Else
                rpt.txtNearNeigh.Text = " - Buffered from Edge"
            End If
        End If
        If analysisSettings.calculateProximity = True Then
            rpt.txtProximity.Text = " - " & analysisSettings.proximityBuffer & " " & analysisSettings.distanceUnits & " buffer"
        End If
        ' Builds one multi-line block per custom analysis with tab-indented details.
        Dim strCustom As String = ""
        If Not analysisSettings.customAnalyses Is Nothing Then
            Dim i As Integer
            For i = 0 To analysisSettings.customAnalyses.Length - 1
                strCustom = strCustom & "Name:  " & analysisSettings.customAnalyses(i).analysisName & vbNewLine & vbTab & "Type:  " & analysisSettings.customAnalyses(i).analysisType & vbNewLine & vbTab & "Analysis Layer:  " & analysisSettings.customAnalyses(i).layerFile & vbNewLine & vbTab & "Field Name:  " & analysisSettings.customAnalyses(i).fieldName & vbNewLine
            Next
            rpt.rtxtCustom.Text = strCustom
        Else
            rpt.rtxtCustom.Text = "No custom analysis selected"
        End If
        ' The XML comes from SaveSettingsFile. The "//LandClassReport" pattern makes each
        ' LandClassReport element one record, so the report body repeats once per land class.
        Dim dsLandClass As New DataDynamics.ActiveReports.DataSources.XMLDataSource
        dsLandClass.FileURL = _reportXmlFile
        dsLandClass.RecordsetPattern = "//LandClassReport"
        rpt.DataSource = dsLandClass
        rpt.Run()
        Dim reportView As New ReportViewer
        reportView.Show()
        ' The PDF export below reads the document from the viewer, so this assignment must come
        ' before it.
        reportView.Report = rpt.Document
        ' An export failure only raises a message box; the viewer stays open with the report.
        Try
            Dim pdfExport As New DataDynamics.ActiveReports.Export.Pdf.PdfExport
            pdfExport.Export(reportView.Report, analysisSettings.reportFile)
        Catch ex As Exception
            MsgBox("An Error occurred while exporting to the pdf report." & vbNewLine & "Error: " & ex.ToString, MsgBoxStyle.Critical, "Error Exporting to PDF")
        End Try


    End Sub
    ''' <summary>
    ''' Deserializes each XML file in the "Patch Settings" document folder as
    ''' HabitatClassificationSettings and returns the first one whose outputPatchFile matches. Any
    ''' exception stops the scan, is reported, and gives Nothing. GetFiles sits outside the Try, so
    ''' its exceptions reach the caller.
    ''' </summary>
    Private Function FindPatchSettings(ByVal outputFile As String) As HabitatClassificationSettings
        Dim newSettings As HabitatClassificationSettings
        Dim aryFiles() As String
        Dim patchFile As String
        Dim settingsFilePath As String = AppUtil.getAppDocumentPath("Patch Settings")

        aryFiles = System.IO.Directory.GetFiles(settingsFilePath, "*.xml")
        Try
            For Each patchFile In aryFiles
                Dim mySerializer As New System.Xml.Serialization.XmlSerializer(GetType(HabitatClassificationSettings))
                Using myFileStream As New System.IO.StreamReader(patchFile)
                    newSettings = CType(mySerializer.Deserialize(myFileStream), HabitatClassificationSettings)
                End Using
                ' Both sides are upper-cased, so the match ignores case. Like treats wildcard
                ' characters such as * ? # in outputFile as patterns.
                If UCase(newSettings.outputPatchFile) Like UCase(outputFile) Then
                    Return newSettings
                End If
            Next
        Catch ex As Exception
            AppUtil.reportException(ex, Nothing, Nothing, Nothing, Nothing)
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Serializes the report tree as UTF-8 XML into a uniquely named file in the temp folder and
    ''' stores that path in _reportXmlFile. Errors are shown as a message and not rethrown.
    ''' </summary>
    Private Sub SaveSettingsFile(ByVal xmlreportset As HabitatAnalysisReportSettings)
        Try
            Dim strTmpPath As String = System.IO.Path.GetTempPath
            _reportXmlFile = strTmpPath & "\" & AppUtil.getUniqueFileName(strTmpPath, "report_", ".xml")
            Dim myStream As New System.IO.FileStream(_reportXmlFile, System.IO.FileMode.Create)
            Dim myWriter As New System.IO.StreamWriter(myStream, New System.Text.UTF8Encoding())
            Dim myReportsSerializer As New System.Xml.Serialization.XmlSerializer(GetType(HabitatAnalysisReportSettings))
            myReportsSerializer.Serialize(myWriter, xmlreportset)
            myWriter.Close()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' Sums the given area field over the features of one class. Single quotes in the class name
    ''' are doubled inside the SQL literal, so "Farmer's Field" becomes 'Farmer''s Field'. It
    ''' returns 0 when nothing matches. For example, features of 1.5, 2.0 and 0.5 give 4.0.
    ''' </summary>
    Private Function ReturnLandCoverArea(ByVal strLandCoverClass As String, ByVal strAreaField As String) As Double
        Dim pFeatCursor As IFeatureCursor
        Dim pFeature As IFeature
        Dim pQueryFilt As IQueryFilter
        Dim intAreaIndex As Integer
        pQueryFilt = New QueryFilter
        pQueryFilt.WhereClause = "Cls_Name = '" & Replace(strLandCoverClass, "'", "''") & "'"
        intAreaIndex = m_pHabFeatClass.Fields.FindField((strAreaField))
        ReturnLandCoverArea = 0
        pFeatCursor = m_pHabFeatClass.Search(pQueryFilt, False)
        pFeature = pFeatCursor.NextFeature
        Do Until pFeature Is Nothing
            ReturnLandCoverArea = ReturnLandCoverArea + CDbl(pFeature.Value(intAreaIndex))
            pFeature = pFeatCursor.NextFeature
        Loop
        If System.Runtime.InteropServices.Marshal.IsComObject(pFeatCursor) Then System.Runtime.InteropServices.Marshal.FinalReleaseComObject(pFeatCursor)
    End Function
    ''' <summary>
    ''' Counts features with the same class filter the area sum uses.
    ''' </summary>
    Private Function ReturnLandCoverFeatCount(ByVal strLandCoverClass As String) As Integer
        Dim pQueryFilt As IQueryFilter
        pQueryFilt = New QueryFilter
        pQueryFilt.WhereClause = "Cls_Name = '" & Replace(strLandCoverClass, "'", "''") & "'"
        ReturnLandCoverFeatCount = m_pHabFeatClass.FeatureCount(pQueryFilt)
    End Function
    ''' <summary>
    ''' Counts the class's features whose string field equals the text "True" or "False". The value
    ''' is quoted with doubled quotes, and the field name is inserted as given.
    ''' </summary>
    Private Function GetTrueFalseCount(ByVal strFieldname As String, ByVal strLandCoverClass As String, ByVal strTrueFalse As String) As Integer
        Dim pQueryFilt As IQueryFilter
        pQueryFilt = New QueryFilter
        pQueryFilt.WhereClause = "Cls_Name = '" & Replace(strLandCoverClass, "'", "''") & "' AND " & strFieldname & " = '" & Replace(strTrueFalse, "'", "''") & "'"
        GetTrueFalseCount = m_pHabFeatClass.FeatureCount(pQueryFilt)
    End Function
    ''' <summary>
    ''' Computes statistics on one field over a cursor filtered to the class. The result is read
    ''' before the cursor is released.
    ''' </summary>
    Private Function CalculateStatistics(ByVal strFieldName As String, ByVal strLandCoverClass As String) As IStatisticsResults
        Dim pFeatCursor As IFeatureCursor
        Dim pDataStats As IDataStatistics
        Dim pQueryFilt As IQueryFilter
        pQueryFilt = New QueryFilter
        pQueryFilt.WhereClause = "Cls_Name = '" & Replace(strLandCoverClass, "'", "''") & "'"
        pFeatCursor = m_pHabFeatClass.Search(pQueryFilt, False)
        pDataStats = New DataStatistics
        With pDataStats
            .Cursor = pFeatCursor
            .Field = strFieldName
        End With
        CalculateStatistics = pDataStats.Statistics
        If System.Runtime.InteropServices.Marshal.IsComObject(pFeatCursor) Then System.Runtime.InteropServices.Marshal.FinalReleaseComObject(pFeatCursor)
    End Function
    ''' <summary>
    ''' Scans every feature and filters by class in code with exact, case-sensitive string equality,
    ''' skipping null values of the field. The collected values go to MathAverage.Average with the
    ''' Median type.
    ''' </summary>
    Private Function CalculateMedian(ByVal strFieldName As String, ByVal strLandCoverClass As String) As Decimal
        Dim values As New List(Of Decimal)
        Dim intField As Integer = m_pHabFeatClass.FindField(strFieldName)
        Dim intClass As Integer = m_pHabFeatClass.FindField("Cls_Name")
        Dim pFeatCursor As IFeatureCursor = m_pHabFeatClass.Search(Nothing, False)
        Dim pFeature As IFeature = pFeatCursor.NextFeature
        Do Until pFeature Is Nothing
            If CStr(pFeature.Value(intClass)) = strLandCoverClass AndAlso Not IsDBNull(pFeature.Value(intField)) Then values.Add(CDec(pFeature.Value(intField)))
            pFeature = pFeatCursor.NextFeature
        Loop
        If System.Runtime.InteropServices.Marshal.IsComObject(pFeatCursor) Then System.Runtime.InteropServices.Marshal.FinalReleaseComObject(pFeatCursor)
        ' With no values, 0 is returned instead of calling MathAverage.
        If values.Count = 0 Then Return 0
        Return MathAverage.Average(values.ToArray, MathAverage.enumAverageType.Median)
    End Function


End Class

''' <summary>
''' Shape of the XML written by SaveSettingsFile; XmlSerializer turns each public field into an
''' element. landClassReports holds one entry per distinct class.
''' </summary>
Public Class HabitatAnalysisReportSettings
    Public landClassReports As LandClassReport()

    Public Class LandClassReport

        ''' <summary>
        ''' One entry per reported field, in the order given by ReturnAnalysisFields.
        ''' </summary>
        Public habitatFieldStats As FieldStats()
        Public landClassName As String
        Public featureCount As Integer
        Public landClassArea As Double
        Public Class FieldStats
            Public fieldMin As Double
            Public fieldMax As Double
            Public fieldMean As Double
            Public fieldMedian As Double
            Public fieldStdDev As Double
            Public fieldCount As Integer
            ''' <summary>
            ''' For string fields this also carries the True and False count lines.
            ''' </summary>
            Public fieldName As String
        End Class
    End Class
End Class
