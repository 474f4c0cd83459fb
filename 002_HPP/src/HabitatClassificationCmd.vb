Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ADF.CATIDs
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.ArcMapUI
Imports System.Drawing
Imports ESRI.ArcGIS.Carto

''' <summary>
''' ClassId must stay constant because registration keys on the type's GUID. Changing it means
''' unregistering under the old value and registering again.
''' </summary>
<ComClass(HabitatClassificationCmd.ClassId, HabitatClassificationCmd.InterfaceId, HabitatClassificationCmd.EventsId)> _
<ProgId("HPP.CreatePatchesMnuCmd")> _
Public NotInheritable Class HabitatClassificationCmd
    Inherits BaseCommand

#Region "COM GUIDs"
    Public Const ClassId As String = "c78b6b54-92a7-4cd6-91a1-b664de751c69"
    Public Const InterfaceId As String = "b752d1b0-c687-4b56-9dae-041cbd380860"
    Public Const EventsId As String = "bf5cc4d2-33da-4a3a-9d6f-c0f0362c30d9"
#End Region

    Private m_application As IApplication

    ''' <summary>
    ''' Required method for ArcGIS Component Category registration -
    ''' Do not modify the contents of this method with the code editor.
    ''' </summary>
    <ComRegisterFunction(), ComVisibleAttribute(False)> _
    Public Shared Sub RegisterFunction(ByVal registerType As Type)
        ' Required for ArcGIS Component Category Registrar support
        ArcGISCategoryRegistration(registerType)

        'Add any COM registration code after the ArcGISCategoryRegistration() call

    End Sub
    ''' <summary>
    ''' Required method for ArcGIS Component Category unregistration -
    ''' Do not modify the contents of this method with the code editor.
    ''' </summary>
    <ComUnregisterFunction(), ComVisibleAttribute(False)> _
    Public Shared Sub UnregisterFunction(ByVal registerType As Type)
        ' Required for ArcGIS Component Category Registrar support
        ArcGISCategoryUnregistration(registerType)

        'Add any COM unregistration code after the ArcGISCategoryUnregistration() call

    End Sub

#Region "ArcGIS Component Category Registrar generated code"
    ''' <summary>
    ''' Required method for ArcGIS Component Category registration -
    ''' Do not modify the contents of this method with the code editor.
    ''' </summary>
    Private Shared Sub ArcGISCategoryRegistration(ByVal registerType As Type)
        ' Doubled braces emit literal braces, giving HKEY_CLASSES_ROOT\CLSID\{guid}.
        Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
        ' MxCommands registers this as an ArcMap command, so it can appear in the menu and in
        ' customize lists.
        MxCommands.Register(regKey)

    End Sub
    ''' <summary>
    ''' Required method for ArcGIS Component Category unregistration -
    ''' Do not modify the contents of this method with the code editor.
    ''' </summary>
    Private Shared Sub ArcGISCategoryUnregistration(ByVal registerType As Type)
        Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
        MxCommands.Unregister(regKey)

    End Sub

#End Region

    Public Sub New()
        m_category = "DALMELIA GARVANEX Tools" 'localizable text
        m_caption = "Classify Habitats..."  'localizable text 
        m_message = "Starts the habitat patch classification module."  'localizable text 
        m_toolTip = "Classify Habitats"  'localizable text 
        m_name = "QUARALIX_Tools_HPP_HabitatClassification"   'unique id, non-localizable (e.g. "MyCategory_MyCommand")
        Try
            Dim strBitmapResourceName As String = "overlay_4.bmp"
            ' The bitmap is loaded as an embedded resource scoped to this type's namespace. A
            ' missing resource is only traced, and the command then has no icon.
            m_bitmap = New Bitmap(Me.GetType(), strBitmapResourceName)
        Catch ex As Exception
            System.Diagnostics.Trace.WriteLine(ex.Message, "Invalid Bitmap")
        End Try

    End Sub

    Public Overrides Sub OnCreate(ByVal hook As Object)
        If Not hook Is Nothing Then
            m_application = CType(hook, IApplication)
            'Disable if it is not ArcMap
            If TypeOf (hook) Is IMxApplication Then
                m_enabled = True
            Else
                m_enabled = False
            End If
        End If

    End Sub

    Public Overrides Sub OnClick()
        Dim map As IMap
        ' OnClick assumes OnCreate ran with an ArcMap hook, so m_application and its document are
        ' set.
        Dim doc As IMxDocument = CType(m_application.Document, IMxDocument)
        map = doc.FocusMap
        Try
            ' An empty focus map is refused before the wizard opens, because classification starts
            ' from a land cover layer.
            If (map.LayerCount = 0) Then
                MsgBox("No layers found in the current map.  You must have at least the land " & vbCrLf & _
                       "cover layer present to begin the Habitat Classification Wizard.")
            Else
                Dim wzClassifyHabitats As New HabitatClassificationWizard(m_application)
                wzClassifyHabitats.Show()
            End If
        Catch ex As Exception
            ' Any failure while checking the map or opening the wizard is reported here instead of
            ' escaping into ArcMap.
            AppUtil.reportException(ex, Nothing, Nothing, Nothing, Nothing)
        End Try
    End Sub
End Class
