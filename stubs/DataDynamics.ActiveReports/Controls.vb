' Stand-in for DataDynamics ActiveReports (report controls), written for this project.
Imports System.ComponentModel
Imports System.IO
Imports System.Xml
Imports DataDynamics.ActiveReports.Document

Namespace DataDynamics.ActiveReports

    Public Enum BorderLineStyle
        None = 0
    End Enum

    Public Enum PictureAlignment
        TopLeft
        TopRight
    End Enum

    Public Enum SizeModes
        Clip
        Zoom
    End Enum

    ''' <summary>
    ''' The border colours and styles are only stored: no Render in this stub reads them, so no
    ''' border is ever drawn, unlike ActiveReports, which draws a control's border from these
    ''' settings.
    ''' </summary>
    Public Class Border
        Public Property TopColor As Color = Color.Black
        Public Property LeftColor As Color = Color.Black
        Public Property RightColor As Color = Color.Black
        Public Property BottomColor As Color = Color.Black
        Public Property TopStyle As BorderLineStyle
        Public Property LeftStyle As BorderLineStyle
        Public Property RightStyle As BorderLineStyle
        Public Property BottomStyle As BorderLineStyle
    End Class

    ''' <summary>What a control gives its section: items (X in section inches, Y from the control's top), its height and page breaks.</summary>
    Friend Class Rendered
        Public Items As New List(Of PageItem)
        Public Height As Single
        Public Breaks As New List(Of Single)
    End Class

    ''' <summary>Base of the report controls. Positions and sizes are in inches within the section.</summary>
    Public MustInherit Class ARControl
        Implements ISupportInitialize

        Public Property Name As String = ""
        Public Property Left As Single
        Public Property Top As Single
        Public Property Width As Single = 1
        Public Property Height As Single = 0.2
        Public ReadOnly Property Border As Border = New Border

        Public Property Size As SizeF
            Get
                Return New SizeF(Width, Height)
            End Get
            Set(value As SizeF)
                Width = value.Width
                Height = value.Height
            End Set
        End Property

        Public Property Location As PointF
            Get
                Return New PointF(Left, Top)
            End Get
            Set(value As PointF)
                Left = value.X
                Top = value.Y
            End Set
        End Property

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

        Friend Overridable ReadOnly Property DesignTop As Single
            Get
                Return Top
            End Get
        End Property

        Friend Overridable ReadOnly Property DesignHeight As Single
            Get
                Return Height
            End Get
        End Property

        ''' <summary>Lays the control out for the current record (Nothing when the report has no data).</summary>
        Friend MustOverride Function Render(report As ActiveReport, record As XmlNode) As Rendered
    End Class

    ''' <summary>A text control: its text is drawn wrapped at its width, in the "Normal" style rule plus its own Style.</summary>
    Public MustInherit Class TextControl
        Inherits ARControl

        Public Property Style As String = ""
        Public Property Text As String = ""

        Friend Overridable ReadOnly Property Grows As Boolean
            Get
                Return True
            End Get
        End Property

        Friend Overridable Function TextStyle(report As ActiveReport) As TextStyle
            Return TextStyle.FromCss(report.ResolveStyle(Style))
        End Function

        Friend Overrides Function Render(report As ActiveReport, record As XmlNode) As Rendered
            Dim r As New Rendered
            Dim laid As Single = TextLayout.Lay(r.Items, If(Text, ""), TextStyle(report), Left, Width, Height, Grows)
            r.Height = If(Grows, Math.Max(laid, If(ShrinkAllowed, 0, Height)), Height)
            Return r
        End Function

        Friend Overridable ReadOnly Property ShrinkAllowed As Boolean
            Get
                Return False
            End Get
        End Property
    End Class

    Public Class TextBox
        Inherits TextControl

        ''' <summary>
        ''' DataField is stored but never read here, so the box always shows its Text; in
        ''' ActiveReports a TextBox bound to a field shows that field's value for each record.
        ''' </summary>
        Public Property DataField As String = ""
    End Class

    Public Class Label
        Inherits TextControl

        ''' <summary>
        ''' The link is kept but no Render reads it, so nothing in the output links anywhere, unlike
        ''' ActiveReports, whose exports carry a label's hyperlink.
        ''' </summary>
        Public Property HyperLink As String

        Friend Overrides ReadOnly Property Grows As Boolean
            Get
                Return False
            End Get
        End Property
    End Class

    Public Class CheckBox
        Inherits TextControl

        Public Property Checked As Boolean

        Friend Overrides ReadOnly Property Grows As Boolean
            Get
                Return False
            End Get
        End Property

        Friend Overrides Function Render(report As ActiveReport, record As XmlNode) As Rendered
            Dim r As New Rendered With {.Height = Height}
            Dim style As TextStyle = TextStyle(report)
            Const box As Single = 0.11F
            Dim y As Single = Math.Max(0, (Math.Min(Height, style.LineHeight) - box) / 2)
            r.Items.Add(PageItem.Box(Left, y, box, box, 0.75F, Color.Black))
            If Checked Then
                r.Items.Add(PageItem.Line(Left + 0.02F, y + box * 0.5F, box * 0.3F, box * 0.35F, 1.2F, Color.Black))
                r.Items.Add(PageItem.Line(Left + 0.02F + box * 0.3F, y + box * 0.85F, box * 0.55F, -box * 0.7F, 1.2F, Color.Black))
            End If
            TextLayout.Lay(r.Items, If(Text, ""), style, Left + 0.17F, Math.Max(0.1F, Width - 0.17F), Height, False)
            Return r
        End Function
    End Class

    ''' <summary>Rich text: shown as plain text; Text set in code replaces the RTF.</summary>
    Public Class RichTextBox
        Inherits TextControl

        ''' <summary>
        ''' AutoReplaceFields and BackColor are only stored: field names in the text are never
        ''' replaced and no background is painted, whereas ActiveReports does both when they are
        ''' set.
        ''' </summary>
        Public Property AutoReplaceFields As Boolean
        Public Property CanShrink As Boolean
        Public Property Font As Font = New Font("Arial", 10)
        Public Property BackColor As Color
        Public Property ForeColor As Color = Color.Black

        ''' <summary>
        ''' Setting RTF keeps only the plain text, so fonts, colours and bold or italic runs inside
        ''' the RTF are lost and the whole box uses Font and ForeColor; the property also cannot be
        ''' read back, while ActiveReports keeps the formatting and returns the RTF.
        ''' </summary>
        Public WriteOnly Property RTF As String
            Set(value As String)
                Text = TextLayout.RtfToText(value)
            End Set
        End Property

        Friend Overrides ReadOnly Property ShrinkAllowed As Boolean
            Get
                Return CanShrink
            End Get
        End Property

        Friend Overrides Function TextStyle(report As ActiveReport) As TextStyle
            Dim f As Font = If(Font, New Font("Arial", 10))
            Return New TextStyle With {.Family = f.Name, .Size = f.SizeInPoints, .Bold = f.Bold, .Italic = f.Italic, .Color = If(ForeColor.IsEmpty, Color.Black, ForeColor)}
        End Function
    End Class

    Public Class Line
        Inherits ARControl

        Public Property LineWeight As Single = 1
        Public Property X1 As Single
        Public Property X2 As Single
        Public Property Y1 As Single
        Public Property Y2 As Single

        Friend Overrides ReadOnly Property DesignTop As Single
            Get
                Return Math.Min(Y1, Y2)
            End Get
        End Property

        Friend Overrides ReadOnly Property DesignHeight As Single
            Get
                Return Math.Abs(Y2 - Y1)
            End Get
        End Property

        Friend Overrides Function Render(report As ActiveReport, record As XmlNode) As Rendered
            Dim r As New Rendered With {.Height = DesignHeight}
            r.Items.Add(PageItem.Line(X1, Y1 - DesignTop, X2 - X1, Y2 - Y1, LineWeight, Color.Black))
            Return r
        End Function
    End Class

    ''' <summary>A picture from ImageData (or Image); Zoom fits it in the box keeping its proportions, Clip draws it at 96 dpi cut to the box.</summary>
    Public Class Picture
        Inherits ARControl

        Private _data As Byte()

        Public Property Image As Image
        Public Property PictureAlignment As PictureAlignment
        Public Property SizeMode As SizeModes
        Public Property HyperLink As String
        Public Property LineWeight As Single

        Public Property ImageData As Stream
            Get
                Return If(_data Is Nothing, Nothing, New MemoryStream(_data, False))
            End Get
            Set(value As Stream)
                If value Is Nothing Then
                    _data = Nothing
                Else
                    If value.CanSeek Then value.Position = 0
                    Using ms As New MemoryStream
                        value.CopyTo(ms)
                        _data = ms.ToArray()
                    End Using
                End If
            End Set
        End Property

        Friend Overrides Function Render(report As ActiveReport, record As XmlNode) As Rendered
            Dim r As New Rendered With {.Height = Height}
            Dim img As RasterImage = RasterImage.FromData(_data, Image)
            If img IsNot Nothing AndAlso Width > 0 AndAlso Height > 0 Then
                Dim w As Single = img.Width / 96.0F, h As Single = img.Height / 96.0F
                If SizeMode = SizeModes.Zoom Then
                    Dim k As Single = Math.Min(Width / w, Height / h)
                    w *= k : h *= k
                End If
                Dim x As Single = If(PictureAlignment = PictureAlignment.TopRight, Left + Width - w, Left)
                r.Items.Add(New PageItem With {.Kind = ItemKind.Image, .X = Left, .Y = 0, .W = Width, .H = Height, .Image = img, .ImageX = x, .ImageY = 0, .ImageW = w, .ImageH = h})
            End If
            Return r
        End Function
    End Class

    ''' <summary>Starts a new page at its position.</summary>
    Public Class PageBreak
        Inherits ARControl

        Friend Overrides Function Render(report As ActiveReport, record As XmlNode) As Rendered
            Dim r As New Rendered With {.Height = 0}
            r.Breaks.Add(0)
            Return r
        End Function
    End Class

    ''' <summary>
    ''' Prints another report inside its rectangle. Its records are the nodes its DataField selects
    ''' (XPath) from the current record; with no DataField or no current record the subreport uses its
    ''' own DataSource, or prints its Detail once.
    ''' </summary>
    Public Class SubReport
        Inherits ARControl

        Public Property CloseBorder As Boolean
        Public Property DataField As String = ""
        Public Property Report As ActiveReport
        Public Property ReportName As String = ""

        Friend Overrides Function Render(report As ActiveReport, record As XmlNode) As Rendered
            Dim r As New Rendered With {.Height = Height}
            If Me.Report Is Nothing Then Return r
            Dim records As List(Of XmlNode) = Nothing
            If record IsNot Nothing AndAlso DataField <> "" Then records = ActiveReport.SelectNodes(record, DataField)
            Dim band As Band = Me.Report.RenderBody(records)
            r.Items.AddRange(band.Items.Select(Function(i) i.Shifted(Left, 0)))
            r.Breaks.AddRange(band.Breaks)
            r.Height = Math.Max(Height, band.Height)
            Return r
        End Function
    End Class

End Namespace
