Imports System.IO
Imports System.Text.RegularExpressions
Imports Xunit
Imports ESRI.ArcGIS.Framework
Imports NetTopologySuite.Features
Imports NetTopologySuite.Geometries

''' <summary>
''' Answers the modal windows (message boxes, dialogs) that the code under test opens on this thread,
''' the last opened first: each one's caption and text are recorded, then the button named by Answer
''' is pressed, or the window is closed.
''' </summary>
Public Class Dialogs
    Implements IDisposable

    Public ReadOnly Seen As New List(Of String)
    Public Answer As String = Nothing
    ''' <summary>Runs on each modal window before it is answered; may fill in its controls.</summary>
    Public OnShown As Action(Of Form) = Nothing
    Private ReadOnly _timer As New Timer With {.Interval = 50}

    Public Sub New(Optional ByVal answer As String = Nothing)
        Me.Answer = answer
        AddHandler _timer.Tick, AddressOf Tick
        _timer.Start()
    End Sub

    Private Sub Tick(ByVal sender As Object, ByVal e As EventArgs)
        For Each window As Form In Application.OpenForms.Cast(Of Form).Reverse()
            If Not window.Modal OrElse Not window.Visible Then Continue For
            Seen.Add(window.Text & ": " & TextOf(window))
            If Not OnShown Is Nothing Then OnShown(window)
            Dim button As Button = Nothing
            If Not Answer Is Nothing Then button = window.Controls.OfType(Of Button)().FirstOrDefault(Function(b) b.Text.Replace("&", "") = Answer)
            If button Is Nothing Then window.Close() Else button.PerformClick()
            Return
        Next
    End Sub

    ''' <summary>The message of a message box, or the text of a window's controls.</summary>
    Public Shared Function TextOf(ByVal window As Form) As String
        Dim field = window.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        If Not field Is Nothing Then Return CStr(field.GetValue(window))
        Return String.Join(" ", AllControls(window).Select(Function(c) c.Text))
    End Function

    ''' <summary>The error report window's title, summary and, after its Details button is pressed, details.</summary>
    Public Shared Function ErrorReport(ByVal window As Form) As String()
        Dim box As TextBox = AllControls(window).OfType(Of TextBox)().First()
        Dim summary As String = box.Text
        AllControls(window).OfType(Of Button)().First(Function(b) b.Text = "Details").PerformClick()
        Return {window.Text, summary, box.Text}
    End Function

    Public Shared Function AllControls(ByVal parent As Control) As IEnumerable(Of Control)
        Return parent.Controls.Cast(Of Control).SelectMany(Function(c) {c}.Concat(AllControls(c)))
    End Function

    Public ReadOnly Property All As String
        Get
            Return String.Join(vbLf, Seen)
        End Get
    End Property

    Public Sub Dispose() Implements IDisposable.Dispose
        _timer.Stop()
        _timer.Dispose()
    End Sub
End Class

''' <summary>A form's controls found by name, used as a user would.</summary>
Public Module FormControls
    Public Function Ctl(Of T As Control)(ByVal form As Form, ByVal name As String) As T
        Return CType(form.Controls.Find(name, True).Single(), T)
    End Function

    Public Sub Choose(ByVal form As Form, ByVal combo As String, ByVal item As String)
        Dim box As ComboBox = Ctl(Of ComboBox)(form, combo)
        box.SelectedIndex = box.FindStringExact(item)
    End Sub

    Public Function Click(ByVal form As Form, ByVal button As String, Optional ByVal answer As String = Nothing) As String
        Using dialogs As New Dialogs(answer)
            Ctl(Of Button)(form, button).PerformClick()
            Return dialogs.All
        End Using
    End Function
End Module

''' <summary>Small data sets written in a temporary folder, and the ArcMap stand-in holding them.</summary>
Public Class TestData
    Public Shared Function NewFolder() As String
        Dim folder As String = Path.Combine(Path.GetTempPath(), "hpp-test-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        Return folder
    End Function

    ''' <summary>A polygon shapefile of squares, one per row: {x, y, size, attribute values...} with the given field names.</summary>
    Public Shared Function Squares(ByVal folder As String, ByVal name As String, ByVal fieldNames As String(), ByVal ParamArray rows As Object()()) As String
        Dim factory As New GeometryFactory()
        Dim features As New List(Of IFeature)
        For Each row As Object() In rows
            Dim x As Double = CDbl(row(0)), y As Double = CDbl(row(1)), size As Double = CDbl(row(2))
            Dim square As Polygon = factory.CreatePolygon(New Coordinate() {New Coordinate(x, y), New Coordinate(x, y + size), New Coordinate(x + size, y + size), New Coordinate(x + size, y), New Coordinate(x, y)})
            Dim attributes As New AttributesTable()
            For i As Integer = 0 To fieldNames.Length - 1
                attributes.Add(fieldNames(i), row(i + 3))
            Next
            features.Add(New Feature(square, attributes))
        Next
        Dim file As String = Path.Combine(folder, name & ".shp")
        NetTopologySuite.IO.Esri.Shapefile.WriteAllFeatures(features, file)
        ' UTM zone 10N (NAD83), a projected coordinate system in metres.
        System.IO.File.WriteAllText(Path.Combine(folder, name & ".prj"), "PROJCS[""NAD_1983_UTM_Zone_10N"",GEOGCS[""GCS_North_American_1983"",DATUM[""D_North_American_1983"",SPHEROID[""GRS_1980"",6378137.0,298.257222101]],PRIMEM[""Greenwich"",0.0],UNIT[""Degree"",0.0174532925199433]],PROJECTION[""Transverse_Mercator""],PARAMETER[""False_Easting"",500000.0],PARAMETER[""False_Northing"",0.0],PARAMETER[""Central_Meridian"",-123.0],PARAMETER[""Scale_Factor"",0.9996],PARAMETER[""Latitude_Of_Origin"",0.0],UNIT[""Meter"",1.0]]")
        Return file
    End Function

    ''' <summary>The ArcMap stand-in with one layer per file, and the ArcGIS version written as the start program does.</summary>
    Public Shared Function App(ByVal ParamArray files As String()) As HostApplication
        ArcMap.Program.WriteArcGISVersion()
        Return HostApplication.Create(files)
    End Function

    ''' <summary>Runs action with another ArcGIS version in the registry, then writes back the start program's.</summary>
    Public Shared Sub WithArcGISVersion(ByVal version As String, ByVal action As Action)
        Microsoft.Win32.Registry.SetValue("HKEY_LOCAL_MACHINE\SOFTWARE\ESRI\ArcGIS", "RealVersion", version)
        Try
            action()
        Finally
            ArcMap.Program.WriteArcGISVersion()
        End Try
    End Sub
End Class

''' <summary>The PDF reports and the report viewer, read back as a user would.</summary>
Public Class Reports
    ''' <summary>The PDF's text as pdftotext reads it, runs of blanks made one space.</summary>
    Public Shared Function PdfText(ByVal file As String) As String
        Dim info As New ProcessStartInfo("pdftotext", "-layout """ & file & """ -") With {.UseShellExecute = False, .RedirectStandardOutput = True}
        Using p As Process = Process.Start(info)
            Dim text As String = p.StandardOutput.ReadToEnd()
            p.WaitForExit()
            Return Regex.Replace(text, "[ \t]+", " ")
        End Using
    End Function

    ''' <summary>Pages through the newest report viewer with Next, checking each page is drawn; gives the page labels and closes the viewers.</summary>
    Public Shared Function PagedThrough() As String()
        Dim viewer As HPP.ReportViewer = Application.OpenForms.OfType(Of HPP.ReportViewer)().Last()
        Dim find As Func(Of String, Control) = Function(name) viewer.Controls.Find(name, True).Single()
        Dim labels As New List(Of String)
        Do
            labels.Add(find("lblPage").Text)
            Dim page As Bitmap = CType(CType(find("picPage"), PictureBox).Image, Bitmap)
            ' Something is drawn inside the page's grey border.
            Assert.Contains(Enumerable.Range(1, page.Height \ 4 - 1), Function(y) Enumerable.Range(1, page.Width \ 4 - 1).Any(Function(x) page.GetPixel(x * 4, y * 4).GetBrightness() < 0.5))
            If Not find("btnNext").Enabled Then Exit Do
            CType(find("btnNext"), Button).PerformClick()
        Loop
        For Each form As HPP.ReportViewer In Application.OpenForms.OfType(Of HPP.ReportViewer)().ToList()
            form.Close()
        Next
        Return labels.ToArray()
    End Function
End Class
