' Stand-in for ArcObjects (ESRI.ArcGIS.GeoprocessingUI) written for this project.
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geoprocessing

Namespace ESRI.ArcGIS.GeoprocessingUI

    Public Interface IArcToolbox
        Function GetToolbyNameString(ByVal name As String) As IGPTool
    End Interface

    Public Interface IArcToolboxExtension
        ReadOnly Property ArcToolbox As IArcToolbox
    End Interface

    ''' <summary>The ArcToolbox extension the application finds by "esriGeoprocessingUI.ArcToolboxExtension".</summary>
    Public Class ArcToolboxExtension
        Implements IExtension, IArcToolboxExtension, IArcToolbox
        Public ReadOnly Property ArcToolbox As IArcToolbox Implements IArcToolboxExtension.ArcToolbox
            Get
                Return Me
            End Get
        End Property
        Public Function GetToolbyNameString(ByVal name As String) As IGPTool Implements IArcToolbox.GetToolbyNameString
            Return New GPTool(name)
        End Function
    End Class

    ''' <summary>Opens a tool's dialog: here a message naming the tool, since no tool dialog exists in this stand-in.</summary>
    Public Class GPToolCommandHelperClass
        Implements IGPToolCommandHelper
        Private _tool As IGPTool
        Public Sub SetTool(ByVal tool As IGPTool) Implements IGPToolCommandHelper.SetTool
            _tool = tool
        End Sub
        ''' <summary>
        ''' The parent argument is ignored in this stub, while in ArcObjects it is the window the
        ''' opened tool dialog belongs to.
        ''' </summary>
        Public Sub Invoke(ByVal parent As Object) Implements IGPToolCommandHelper.Invoke
            If _tool Is Nothing Then Throw New InvalidOperationException("No tool set.")
            MessageBox.Show("The geoprocessing tool """ & _tool.Name & """ would open its dialog here." & vbNewLine & _
                            "Tool dialogs are not part of this ArcMap stand-in; run the tool in ArcGIS.", _tool.Name, _
                            MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Sub
    End Class

End Namespace
