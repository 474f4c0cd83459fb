' Stand-in for DataDynamics ActiveReports (report engine), written for this project.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Xml
Imports DataDynamics.ActiveReports.DataSources
Imports DataDynamics.ActiveReports.Document

Namespace DataDynamics.ActiveReports

    Public Class Margins
        Public Property Top As Single = 1
        Public Property Bottom As Single = 1
        Public Property Left As Single = 1
        Public Property Right As Single = 1
    End Class

    ''' <summary>Paper size and margins in inches (Letter, 1 inch margins unless set).</summary>
    Public Class PageSettings
        Public Property PaperWidth As Single = 8.5
        Public Property PaperHeight As Single = 11
        Public ReadOnly Property Margins As Margins = New Margins
    End Class

    Public Class ControlCollection
        Inherits Collection(Of ARControl)

        Public Sub AddRange(controls As ARControl())
            For Each c As ARControl In controls
                Add(c)
            Next
        End Sub
    End Class

    Public MustInherit Class Section
        Public Property Name As String = ""
        Public Property Height As Single
        Public Property CanGrow As Boolean = True
        Public Property CanShrink As Boolean
        Public Property KeepTogether As Boolean
        Public Property ColumnSpacing As Single
        Public ReadOnly Property Controls As ControlCollection = New ControlCollection

        Public Event Format As EventHandler

        Friend Sub RaiseFormat()
            RaiseEvent Format(Me, EventArgs.Empty)
        End Sub
    End Class

    Public Class Detail
        Inherits Section
    End Class

    Public Class ReportHeader
        Inherits Section
    End Class

    Public Class ReportFooter
        Inherits Section
    End Class

    Public Class PageHeader
        Inherits Section
    End Class

    Public Class PageFooter
        Inherits Section
    End Class

    Public Class SectionCollection
        Inherits Collection(Of Section)
    End Class

    Public Class StyleSheet
        Inherits Collection(Of DDCssLib.StyleSheetRule)
    End Class

    ''' <summary>Section content laid out top to bottom: items at band coordinates (inches), forced page breaks, height.</summary>
    Friend Class Band
        Public Items As New List(Of PageItem)
        Public Breaks As New List(Of Single)
        Public Height As Single
        Public KeepTogether As Boolean

        Public Sub Append(other As Band)
            Items.AddRange(other.Items.Select(Function(i) i.Shifted(0, Height)))
            Breaks.AddRange(other.Breaks.Select(Function(b) b + Height))
            Height += other.Height
        End Sub
    End Class

    ''' <summary>
    ''' A report: Run() raises ReportStart, then lays out the sections in Sections order page by page
    ''' (page header on every page, report header once, Detail once per record of the DataSource or once
    ''' with no DataSource, report footer once, page footer at the bottom of every page) into Document.
    ''' </summary>
    Public Class ActiveReport
        Inherits Component
        Implements ISupportInitialize

        Private _document As New Global.DataDynamics.ActiveReports.Document.Document

        Public Event ReportStart As EventHandler

        Public ReadOnly Property PageSettings As PageSettings = New PageSettings
        Public ReadOnly Property Sections As SectionCollection = New SectionCollection
        Public ReadOnly Property StyleSheet As StyleSheet = New StyleSheet
        Public Property PrintWidth As Single = 6.5
        Public Property MasterReport As Boolean
        Public Property DataSource As Object

        Public ReadOnly Property Document As Global.DataDynamics.ActiveReports.Document.Document
            Get
                Return _document
            End Get
        End Property

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

        Public Sub Run()
            RaiseEvent ReportStart(Me, EventArgs.Empty)
            Dim pager As New Pager(Me)
            For Each b As Band In BodyBands(Nothing)
                pager.Place(b)
            Next
            pager.Finish()
            _document = pager.Document
        End Sub

#Region "Engine"
        Friend Shared Function SelectNodes(record As XmlNode, xpath As String) As List(Of XmlNode)
            Return record.SelectNodes(xpath).Cast(Of XmlNode)().ToList()
        End Function

        ''' <summary>The CSS properties for a control's Style over the "Normal" rule (and the rules it is based on).</summary>
        Friend Function ResolveStyle(style As String) As Dictionary(Of String, String)
            Dim result As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
            Dim chain As New List(Of DDCssLib.StyleSheetRule)
            Dim rule As DDCssLib.StyleSheetRule = StyleSheet.FirstOrDefault(Function(r) r.Name = "Normal")
            Do While rule IsNot Nothing AndAlso Not chain.Contains(rule)
                chain.Insert(0, rule)
                Dim baseName As String = rule.BaseName
                rule = If(baseName = "", Nothing, StyleSheet.FirstOrDefault(Function(r) r.Name = baseName))
            Loop
            For Each css As String In chain.Select(Function(r) r.Css).Concat({style})
                For Each decl As String In If(css, "").Split(";"c)
                    Dim i As Integer = decl.IndexOf(":"c)
                    If i > 0 Then result(decl.Substring(0, i).Trim()) = decl.Substring(i + 1).Trim()
                Next
            Next
            Return result
        End Function

        ''' <summary>The records a Detail is printed for: the given nodes, else those of the DataSource, else one empty record.</summary>
        Private Function Records(nodes As List(Of XmlNode)) As List(Of XmlNode)
            If nodes IsNot Nothing Then Return nodes
            If DataSource Is Nothing Then Return New List(Of XmlNode) From {Nothing}
            Dim xml As XMLDataSource = TryCast(DataSource, XMLDataSource)
            ' In this stub, any DataSource other than an XMLDataSource throws, unlike
            ' ActiveReports, which also binds ADO.NET sources such as a DataTable.
            If xml Is Nothing Then Throw New NotImplementedException("ActiveReport.DataSource of type " & DataSource.GetType().Name)
            Return xml.Records()
        End Function

        ''' <summary>Lays out one section for one record: binds DataFields, raises Format, renders the controls and pushes down the controls below any that grew.</summary>
        Friend Function RenderSection(section As Section, record As XmlNode) As Band
            If record IsNot Nothing Then
                ' Only TextBox controls get DataField values in this stub; ActiveReports also
                ' binds other data-bound controls such as CheckBox and Picture.
                For Each tb As TextBox In section.Controls.OfType(Of TextBox)()
                    If tb.DataField = "" Then Continue For
                    Dim node As XmlNode = SelectNodes(record, tb.DataField).FirstOrDefault()
                    If node IsNot Nothing Then tb.Text = node.InnerText
                Next
            End If
            section.RaiseFormat()
            Dim band As New Band With {.KeepTogether = section.KeepTogether}
            Dim done As New List(Of Tuple(Of ARControl, Single, Single))   ' control, actual top, actual bottom
            For Each c As ARControl In section.Controls.OrderBy(Function(x) x.DesignTop)
                Dim r As Rendered = c.Render(Me, record)
                Dim above = done.Where(Function(d) d.Item1.DesignTop + d.Item1.DesignHeight <= c.DesignTop + 0.001)
                Dim delta As Single = If(above.Any(), Math.Max(0, above.Max(Function(d) d.Item3 - (d.Item1.DesignTop + d.Item1.DesignHeight))), 0)
                Dim top As Single = c.DesignTop + delta
                band.Items.AddRange(r.Items.Select(Function(i) i.Shifted(0, top)))
                band.Breaks.AddRange(r.Breaks.Select(Function(b) b + top))
                done.Add(Tuple.Create(c, top, top + r.Height))
            Next
            Dim bottom As Single = If(done.Count = 0, 0, done.Max(Function(d) d.Item3))
            Dim growth As Single = If(done.Count = 0, 0, Math.Max(0, done.Max(Function(d) d.Item3 - (d.Item1.DesignTop + d.Item1.DesignHeight))))
            band.Height = If(Not section.CanGrow, section.Height, If(section.CanShrink, bottom, Math.Max(section.Height + growth, bottom)))
            Return band
        End Function

        ''' <summary>The report's bands in print order, without page headers and footers.</summary>
        Friend Iterator Function BodyBands(nodes As List(Of XmlNode)) As IEnumerable(Of Band)
            Dim recs As List(Of XmlNode) = Nothing
            For Each s As Section In Sections
                If TypeOf s Is PageHeader OrElse TypeOf s Is PageFooter Then Continue For
                If TypeOf s Is Detail Then
                    If recs Is Nothing Then recs = Records(nodes)
                    For Each rec As XmlNode In recs
                        Yield RenderSection(s, rec)
                    Next
                Else
                    Yield RenderSection(s, Nothing)
                End If
            Next
        End Function

        ''' <summary>Runs the report as a subreport: ReportStart, then all body bands stacked into one.</summary>
        Friend Function RenderBody(nodes As List(Of XmlNode)) As Band
            RaiseEvent ReportStart(Me, EventArgs.Empty)
            Dim result As New Band
            For Each b As Band In BodyBands(nodes)
                result.Append(b)
            Next
            Return result
        End Function

        ''' <summary>Puts bands on pages: rows of items that do not fit start a new page, as do page breaks.</summary>
        Private Class Pager
            Public ReadOnly Document As New Global.DataDynamics.ActiveReports.Document.Document
            Private ReadOnly _report As ActiveReport
            Private ReadOnly _left, _top, _bodyBottom As Single
            Private _page As Page
            Private _y, _bodyTop As Single

            Public Sub New(report As ActiveReport)
                _report = report
                Dim ps As PageSettings = report.PageSettings
                _left = ps.Margins.Left
                _top = ps.Margins.Top
                Dim footer As Section = report.Sections.FirstOrDefault(Function(s) TypeOf s Is PageFooter)
                _bodyBottom = ps.PaperHeight - ps.Margins.Bottom - If(footer Is Nothing, 0, footer.Height)
            End Sub

            Private Sub PlaceFixed(section As Section, y As Single)
                If section Is Nothing Then Return
                Dim b As Band = _report.RenderSection(section, Nothing)
                _page.Items.AddRange(b.Items.Select(Function(i) i.Shifted(_left, y)))
                If TypeOf section Is PageHeader Then _y = y + b.Height
            End Sub

            Private Sub NewPage()
                EndPage()
                _page = New Page(_report.PageSettings.PaperWidth, _report.PageSettings.PaperHeight)
                Document.Pages.Add(_page)
                _y = _top
                PlaceFixed(_report.Sections.FirstOrDefault(Function(s) TypeOf s Is PageHeader), _top)
                _bodyTop = _y
            End Sub

            Private Sub EndPage()
                If _page IsNot Nothing Then PlaceFixed(_report.Sections.FirstOrDefault(Function(s) TypeOf s Is PageFooter), _bodyBottom)
            End Sub

            Public Sub Place(band As Band)
                If _page Is Nothing Then NewPage()
                If band.KeepTogether AndAlso _y + band.Height > _bodyBottom AndAlso _y > _bodyTop + 0.001 AndAlso band.Height <= _bodyBottom - _bodyTop Then NewPage()
                Dim shift As Single = _y
                Dim breaks As New Queue(Of Single)(band.Breaks.OrderBy(Function(b) b))
                For Each row In band.Items.GroupBy(Function(i) Math.Round(i.Top, 3)).OrderBy(Function(g) g.Key)
                    Dim rowTop As Single = CSng(row.Key)
                    Dim rowHeight As Single = row.Max(Function(i) i.Top + i.Extent) - rowTop
                    Do While breaks.Count > 0 AndAlso rowTop >= breaks.Peek() - 0.001
                        Dim b As Single = breaks.Dequeue()
                        NewPage()
                        shift = _y - b
                    Loop
                    If rowTop + shift + rowHeight > _bodyBottom + 0.001 AndAlso rowTop + shift > _bodyTop + 0.001 Then
                        NewPage()
                        shift = _y - rowTop
                    End If
                    _page.Items.AddRange(row.Select(Function(i) i.Shifted(_left, shift)))
                Next
                _y = Math.Max(_y, band.Height + shift)
            End Sub

            Public Sub Finish()
                If _page Is Nothing Then NewPage()
                EndPage()
            End Sub
        End Class
#End Region

    End Class

    ''' <summary>The report base class of ActiveReports 3; the same engine as ActiveReport.</summary>
    Public Class ActiveReport3
        Inherits ActiveReport
    End Class

End Namespace
