Imports System.IO
Imports System.Text.RegularExpressions
Imports Xunit
Imports ESRI.ArcGIS.Carto
Imports HPP
Imports LandCoverClass = HPP.HabitatClassificationSettings.LandCoverClass

''' <summary>The PDF reports (classification, analysis, Data Explorer project) and the KML export, read back as a user would.</summary>
Public Class ReportTests
    Implements IDisposable

    Private ReadOnly _folder As String = TestData.NewFolder()

    ''' <summary>The PDF's text as pdftotext reads it, runs of blanks made one space.</summary>
    Private Shared Function PdfText(ByVal file As String) As String
        Dim info As New ProcessStartInfo("pdftotext", "-layout """ & file & """ -") With {.UseShellExecute = False, .RedirectStandardOutput = True}
        Using p As Process = Process.Start(info)
            Dim text As String = p.StandardOutput.ReadToEnd()
            p.WaitForExit()
            Return Regex.Replace(text, "[ \t]+", " ")
        End Using
    End Function

    ''' <summary>Runs the action, answering the message boxes it shows; returns their text.</summary>
    Private Shared Function Answered(ByVal action As Action) As String
        Using dialogs As New Dialogs()
            action()
            Return dialogs.All
        End Using
    End Function

    Private Shared Function Viewer() As ReportViewer
        Return Application.OpenForms.OfType(Of ReportViewer)().Last()
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each form As ReportViewer In Application.OpenForms.OfType(Of ReportViewer)().ToList()
            form.Close()
        Next
    End Sub

    Private Function ClassificationSettings() As HabitatClassificationSettings
        Return New HabitatClassificationSettings With {.outputPatchName = "Oak Patches", .outputPatchFile = Path.Combine(_folder, "patches.shp"),
            .settingsFile = "oak.xml", .dateCreated = "2024-05-06 10:30", .processingTime = "12 seconds", .landCoverFile = "landcover.shp",
            .landCoverValueField = "LC_CODE", .landCoverNameField = "LC_NAME", .classificationType = "Multiple Classes",
            .reportFile = Path.Combine(_folder, "classification.pdf"),
            .landCoverClasses = {New LandCoverClass With {.className = "Forest", .classValue = 1, .reclassification = True, .newName = "Woodland", .newValue = 10},
                                 New LandCoverClass With {.className = "Water", .classValue = 2}}}
    End Function

    <Fact>
    Public Sub ClassificationReportIsShownAndWritten()
        Dim settings As HabitatClassificationSettings = ClassificationSettings()
        Answered(Sub() HabitatClassificationReport.createReport(settings))
        Dim text As String = PdfText(settings.reportFile)
        For Each expected As String In {"Habitat Classification Report", "Start date: 2024-05-06 10:30", "Processing time: 12 seconds", "Project Name: Oak Patches",
                                        "Project Settings File: oak.xml", "Base Data Set: landcover.shp", "Value Field: LC_CODE", "Name Field: LC_NAME",
                                        "Minimum Patch Size: Not Specified", "Classification Scheme: Multiple Classes", "Forest (1) Woodland (10)", "Not Specified."}
            Assert.Contains(expected, text)
        Next
        Assert.DoesNotContain("Water", text)
        Assert.Equal("Page 1 of 1", Viewer().Controls.Find("lblPage", True).Single().Text)
        Assert.NotNull(CType(Viewer().Controls.Find("picPage", True).Single(), PictureBox).Image)

        settings.limitPatchSize = True : settings.minimalPatchSize = 5 : settings.patchSizeUnits = "acres"
        settings.landUseScenarios = {New HabitatClassificationSettings.LandUseScenario With {.layerFile = "roads.shp", .layerName = "roads", .className = "Urban"}}
        Answered(Sub() HabitatClassificationReport.createReport(settings))
        text = PdfText(settings.reportFile)
        Assert.Contains("Minimum Patch Size: 5 acres", text)
        Assert.Contains("Change Dataset: roads.shp", text)
        Assert.Contains("Change Name: Urban", text)
        Assert.DoesNotContain("Not Specified", text)
    End Sub

    <Fact>
    Public Sub PdfExportFailureIsReported()
        Dim settings As HabitatClassificationSettings = ClassificationSettings()
        settings.reportFile = Path.Combine(_folder, "missing", "classification.pdf")
        Assert.Contains("An Error occurred while exporting to the pdf report.", Answered(Sub() HabitatClassificationReport.createReport(settings)))
        Assert.Equal("Page 1 of 1", Viewer().Controls.Find("lblPage", True).Single().Text)
    End Sub

    ''' <summary>An analysed patch layer: Forest patches with Perim_Area 1, 2 and 9 (mean 4, median 2), one Marsh patch; Pres is a custom presence/absence field.</summary>
    Private Function AnalysedPatches() As String
        Return TestData.Squares(_folder, "patches", {"Cls_Name", "Area_Hect", "Perim_Area", "Pres"},
            New Object() {500000, 5000000, 10, "Forest", 1.5, 1.0, "True"}, New Object() {500020, 5000000, 10, "Forest", 2.5, 2.0, "False"},
            New Object() {500040, 5000000, 10, "Forest", 3.0, 9.0, "True"}, New Object() {500060, 5000000, 10, "Marsh", 4.25, 3.0, "False"})
    End Function

    <Fact>
    Public Sub AnalysisReportSummarisesEachClass()
        Dim patches As String = AnalysedPatches()
        Dim settings As New HabitatAnalysisSettings With {.outputPatchName = "Oak Analysis", .settingsFile = "analysis.xml", .dateCreated = "2024-05-07 09:00",
            .processingTime = "3 seconds", .patchLayerName = "patches", .patchLayerFile = patches, .outputPatchFile = patches, .distanceUnits = "meters",
            .areaUnits = "hectares", .calculatePerimeterAreaRatio = True, .reportFile = Path.Combine(_folder, "analysis.pdf"),
            .customAnalyses = {New HabitatAnalysisSettings.CustomAnalysis With {.analysisName = "Roads", .analysisType = "Presence/Absence", .layerFile = "roads.shp", .fieldName = "Pres"}}}
        Dim classification As HabitatClassificationSettings = ClassificationSettings()
        classification.outputPatchFile = patches
        Dim settingsFile As String = Path.Combine(AppUtil.getAppDocumentPath("Patch Settings"), "report-test-" & Guid.NewGuid().ToString("N") & ".xml")
        Using writer As New StreamWriter(settingsFile)
            Dim serializer As New Xml.Serialization.XmlSerializer(GetType(HabitatClassificationSettings))
            serializer.Serialize(writer, classification)
        End Using
        Dim reporter As Object = Activator.CreateInstance(GetType(HabitatAnalysisSettings).Assembly.GetType("HPP.HabitatAnalysisReporter"), True)
        Try
            Answered(Sub() reporter.CreateReport(settings))
        Finally
            File.Delete(settingsFile)
        End Try
        Dim text As String = PdfText(settings.reportFile)
        For Each expected As String In {"Habitat Analysis Report", "Project Name: Oak Analysis", "Habitat Layer: patches (" & patches & ")", "Analysis Area Units: hectares",
                                        "Land Cover Raster: landcover.shp", "Classification Type: Multiple Classes", "Forest (1)", "Woodland (10)",
                                        "Name: Roads", "Land Cover Classes", "Forest", "Total features: 3", "Area: 7", "Marsh", "Total features: 1", "Area: 4.25",
                                        "Perim_Area 3 4 2 3.56 1 9", "Area_Hect 3 2.33 2.5 0.62 1.5 3", "True Count: 2", "False Count: 1"}
            Assert.Contains(expected, text)
        Next
        Assert.Matches("Forest[\s\S]*Marsh", text)

        Answered(Sub() reporter.CreateReport(settings))
        Assert.Contains("Habitat Layer File Properties - Settings File Not Found", PdfText(settings.reportFile))
    End Sub

    <Fact>
    Public Sub DataExplorerProjectReportAfterSaveResultAs()
        Dim land As String = TestData.Squares(_folder, "land", {"AREA"}, New Object() {0, 0, 10, 1.0}, New Object() {10, 0, 10, 2.0}, New Object() {20, 0, 10, 3.0})
        Dim app As ESRI.ArcGIS.Framework.HostApplication = TestData.App(land)
        Dim command As New DataExplorerCmd()
        command.OnCreate(app)
        command.OnClick()
        Dim form As Form = Application.OpenForms.Cast(Of Form).Last(Function(f) f.GetType().Name = "DataExplorerForm")
        form.Controls.Find("txtQuery", True).Single().Text = "AREA >= 2"
        Dim pdf As String = Path.Combine(_folder, "project.pdf")
        Try
            ESRI.ArcGIS.CatalogUI.GxDialog.Answer = Function(d) Path.Combine(_folder, "big.shp")
            Using dialogs As New Dialogs("Yes")
                dialogs.OnShown = Sub(window)
                                      If window.Text = "Save As" Then
                                          window.Controls.OfType(Of ComboBox)().First(Function(c) c.GetType() Is GetType(ComboBox) AndAlso c.DropDownStyle = ComboBoxStyle.DropDown).Text = pdf
                                          dialogs.Answer = "Save"
                                      End If
                                  End Sub
                CType(form.Controls.Find("cmdSave", True).Single(), Button).PerformClick()
            End Using
            Dim text As String = PdfText(pdf).Replace("\", "/")
            For Each expected As String In {"Data Explorer Project Report", "Source Layer: land", "Source Dataset: " & land, "Query: AREA >= 2",
                                            "New Feature Class: " & Path.Combine(_folder, "big"), "Feature Count: 2"}
                Assert.Contains(expected, text)
            Next

            ESRI.ArcGIS.CatalogUI.GxDialog.Answer = Function(d) Path.Combine(_folder, "big2.shp")
            Using dialogs As New Dialogs("Yes")
                CType(form.Controls.Find("cmdSave", True).Single(), Button).PerformClick()
                Assert.Contains("The report is not generated because you did not specify " & vbCrLf & "a file name.", dialogs.All)
            End Using
        Finally
            ESRI.ArcGIS.CatalogUI.GxDialog.Answer = Nothing
            Using New Dialogs("Yes")
                form.Close()
            End Using
        End Try
    End Sub

    <Fact>
    Public Sub HabitatPatchesAreExportedAsKml()
        Dim patches As String = AnalysedPatches()
        Dim layer As ILayer = TestData.App(patches).Map.Layer(0)
        Dim kmz As String = Path.Combine(_folder, "patches.kmz")
        MapUtil.saveLayerAsKml(layer, kmz)
        Dim kml As XDocument
        Using zip As New Compression.ZipArchive(File.OpenRead(kmz)), entry As Stream = zip.GetEntry("doc.kml").Open()
            kml = XDocument.Load(entry)
        End Using
        Dim placemarks = kml.Descendants().Where(Function(e) e.Name.LocalName = "Placemark").ToList()
        Assert.Equal(4, placemarks.Count)
        Assert.Contains("Marsh", placemarks(3).Elements().Single(Function(e) e.Name.LocalName = "description").Value)
        Assert.Contains("Perim_Area", placemarks(3).Elements().Single(Function(e) e.Name.LocalName = "description").Value)
        ' The squares lie from 500000 to 500070 m east, 5000000 to 5000010 m north in UTM zone 10N: longitude -123 to -122.9991, latitude 45.1535 to 45.1536.
        For Each c As String() In placemarks.SelectMany(Function(p) p.Descendants().Where(Function(e) e.Name.LocalName = "coordinates")).SelectMany(Function(e) e.Value.Split({" "c, vbLf(0)}, StringSplitOptions.RemoveEmptyEntries)).Select(Function(s) s.Split(","c))
            Assert.InRange(Double.Parse(c(0), Globalization.CultureInfo.InvariantCulture), -123.000001, -122.9991)
            Assert.InRange(Double.Parse(c(1), Globalization.CultureInfo.InvariantCulture), 45.1534, 45.1536)
        Next
    End Sub
End Class
