' Stand-in for ArcObjects (ESRI.ArcGIS.Geoprocessing) written for this project.
Imports ESRI.ArcGIS.esriSystem

Namespace ESRI.ArcGIS.Geoprocessing

    Public Interface IGeoProcessor
        Property OverwriteOutput As Boolean
        Property AddOutputsToMap As Boolean
        Function Execute(ByVal name As String, ByVal parameters As IVariantArray, ByVal trackCancel As ITrackCancel) As Object
        Function GetMessages(ByRef severity As Object) As String
    End Interface

    Public Interface IGPTool
        ReadOnly Property Name As String
    End Interface

    Public Interface IGPToolCommandHelper
        Sub SetTool(ByVal tool As IGPTool)
        Sub Invoke(ByVal parent As Object)
    End Interface

    ''' <summary>
    ''' Runs the toolbox tools the project uses on the stand-in's data (GeoprocessingTools.vb,
    ''' GeoprocessingKml.vb): CopyFeatures, FeatureClassToFeatureClass, Clip, Union, Dissolve,
    ''' BuildRasterAttributeTable, LayerToKML. Tool names are matched without case, with or without
    ''' their toolbox suffix. Execute runs the tool at once and returns its output (a path); on failure
    ''' it throws a COMException whose message is the reason, and GetMessages holds the tool's log.
    ''' </summary>
    Public Class GeoProcessor
        Implements IGeoProcessor

        Private ReadOnly _messages As New List(Of KeyValuePair(Of Integer, String))

        ''' <summary>When False (the default), a tool whose output exists fails; when True the output is replaced.</summary>
        Public Property OverwriteOutput As Boolean Implements IGeoProcessor.OverwriteOutput
        ''' <summary>When True, feature class outputs are added as layers to the running map (HostApplication.Current).</summary>
        Public Property AddOutputsToMap As Boolean = True Implements IGeoProcessor.AddOutputsToMap

        Public Function Execute(ByVal name As String, ByVal parameters As IVariantArray, ByVal trackCancel As ITrackCancel) As Object Implements IGeoProcessor.Execute
            _messages.Clear()
            Dim args As New List(Of Object)
            If parameters IsNot Nothing Then
                For i As Integer = 0 To parameters.Count - 1
                    args.Add(parameters.Element(i))
                Next
            End If
            Dim started As Date = Date.Now
            AddMessage(0, "Executing: " & name & " " & String.Join(" ", args.Select(AddressOf GPToolRun.Describe)))
            AddMessage(0, "Start Time: " & started.ToString("ddd MMM d HH:mm:ss yyyy", Globalization.CultureInfo.InvariantCulture))
            Try
                Dim run As New GPToolRun(args, OverwriteOutput, AddOutputsToMap, trackCancel, AddressOf AddMessage)
                Dim result As Object = run.Run(name)
                AddMessage(0, "Succeeded at " & Date.Now.ToString("ddd MMM d HH:mm:ss yyyy", Globalization.CultureInfo.InvariantCulture) &
                           " (Elapsed Time: " & (Date.Now - started).TotalSeconds.ToString("0.00", Globalization.CultureInfo.InvariantCulture) & " seconds)")
                Return result
            Catch ex As Exception
                AddMessage(2, "ERROR: " & ex.Message)
                AddMessage(2, "Failed to execute (" & If(name, "") & ").")
                Throw New Runtime.InteropServices.COMException(ex.Message, ex)
            End Try
        End Function

        Private Sub AddMessage(ByVal severity As Integer, ByVal text As String)
            _messages.Add(New KeyValuePair(Of Integer, String)(severity, text))
        End Sub

        ''' <summary>The messages of the last Execute, one a line: severity 0 (or not a number) gives all, 1 the warnings, 2 the errors.</summary>
        Public Function GetMessages(ByRef severity As Object) As String Implements IGeoProcessor.GetMessages
            Dim level As Integer = 0
            If severity IsNot Nothing AndAlso IsNumeric(severity) Then level = CInt(severity)
            Return String.Join(vbNewLine, _messages.Where(Function(m) level = 0 OrElse m.Key = level).Select(Function(m) m.Value))
        End Function
    End Class

    ''' <summary>A toolbox tool known by its name.</summary>
    Public Class GPTool
        Implements IGPTool
        Public Sub New(ByVal name As String)
            Me.Name = name
        End Sub
        Public ReadOnly Property Name As String Implements IGPTool.Name
    End Class

End Namespace
