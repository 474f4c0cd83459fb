' Stand-in for ArcObjects (ESRI.ArcGIS.Framework / ArcMapUI: ArcMap's application and document, the host side) written for this project.
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Framework

Namespace ESRI.ArcGIS.Framework

    ''' <summary>
    ''' ArcMap itself: one document whose focus map holds the layers. Create(paths) opens one layer
    ''' per path (LayerFactory.OpenLayer), the first path at the top of the map.
    ''' </summary>
    Public Class HostApplication
        Implements IApplication, IMxApplication

        ''' <summary>The application created last (the running ArcMap).</summary>
        Public Shared Property Current As HostApplication

        Public Sub New()
            MxDocument = New HostDocument(New HostMap)
            HostStatusBar = New HostStatusBar
            Current = Me
        End Sub

        Public Shared Function Create(ByVal ParamArray layerPaths As String()) As HostApplication
            Dim app As New HostApplication
            For i As Integer = layerPaths.Length - 1 To 0 Step -1
                app.Map.AddLayer(LayerFactory.OpenLayer(layerPaths(i)))
            Next
            Return app
        End Function

        Public ReadOnly Property MxDocument As HostDocument
        Public ReadOnly Property HostStatusBar As HostStatusBar

        Public ReadOnly Property Map As HostMap
            Get
                Return MxDocument.Map
            End Get
        End Property

        Public ReadOnly Property Document As IDocument Implements IApplication.Document
            Get
                Return MxDocument
            End Get
        End Property

        Public ReadOnly Property StatusBar As IStatusBar Implements IApplication.StatusBar
            Get
                Return HostStatusBar
            End Get
        End Property

        ''' <summary>Only the ArcToolbox extension ("esriGeoprocessingUI.ArcToolboxExtension") is found.</summary>
        Public Function FindExtensionByCLSID(ByVal extensionCLSID As UID) As IExtension Implements IApplication.FindExtensionByCLSID
            Dim id As String = If(extensionCLSID Is Nothing OrElse extensionCLSID.Value Is Nothing, "", extensionCLSID.Value.ToString())
            If id.Equals("esriGeoprocessingUI.ArcToolboxExtension", StringComparison.OrdinalIgnoreCase) Then
                Return New ESRI.ArcGIS.GeoprocessingUI.ArcToolboxExtension
            End If
            Return Nothing
        End Function

        Public ReadOnly Property SelectionEnvironment As ISelectionEnvironment = New HostSelectionEnvironment Implements IMxApplication.SelectionEnvironment
    End Class

    ''' <summary>The status bar; each pane keeps its message, and MessageChanged tells the host window.</summary>
    Public Class HostStatusBar
        Implements IStatusBar

        Private ReadOnly _messages As New Dictionary(Of Integer, String)

        Public Event MessageChanged(ByVal pane As Integer, ByVal text As String)

        Public Property Message(ByVal pane As Integer) As String Implements IStatusBar.Message
            Get
                Dim text As String = Nothing
                Return If(_messages.TryGetValue(pane, text), text, "")
            End Get
            Set(value As String)
                _messages(pane) = If(value, "")
                RaiseEvent MessageChanged(pane, _messages(pane))
            End Set
        End Property
    End Class

    ''' <summary>The running ArcMap, for code that is given no application: every member is that of HostApplication.Current.</summary>
    Public Class AppRef
        Implements IApplication

        Public ReadOnly Property Document As IDocument Implements IApplication.Document
            Get
                Return HostApplication.Current.Document
            End Get
        End Property

        Public ReadOnly Property StatusBar As IStatusBar Implements IApplication.StatusBar
            Get
                Return HostApplication.Current.StatusBar
            End Get
        End Property

        Public Function FindExtensionByCLSID(ByVal extensionCLSID As UID) As IExtension Implements IApplication.FindExtensionByCLSID
            Return HostApplication.Current.FindExtensionByCLSID(extensionCLSID)
        End Function
    End Class

End Namespace

Namespace ESRI.ArcGIS.ArcMapUI

    ''' <summary>The map document: its focus map is also the active view (data view).</summary>
    Public Class HostDocument
        Implements IMxDocument

        Public Sub New(ByVal map As HostMap)
            Me.Map = map
        End Sub

        Public ReadOnly Property Map As HostMap

        Public ReadOnly Property FocusMap As IMap Implements IMxDocument.FocusMap
            Get
                Return Map
            End Get
        End Property

        Public ReadOnly Property ActiveView As IActiveView Implements IMxDocument.ActiveView
            Get
                Return Map
            End Get
        End Property

        ''' <summary>The host window's layer list follows the map's ContentsChanged, so there is nothing to update.</summary>
        Public Sub UpdateContents() Implements IMxDocument.UpdateContents
        End Sub
    End Class

End Namespace
