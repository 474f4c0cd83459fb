Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ADF.CATIDs
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.ArcMapUI
Imports System.Drawing

''' <summary>
''' ClassId must stay constant because registration keys on the type's GUID. Changing it means
''' unregistering under the old value and registering again.
''' </summary>
<ComClass(HabitatAnalysisCmd.ClassId, HabitatAnalysisCmd.InterfaceId, HabitatAnalysisCmd.EventsId)> _
<ProgId("HPP.NewAnalysisMnuCmd")> _
Public NotInheritable Class HabitatAnalysisCmd
    Inherits BaseCommand

#Region "COM GUIDs"
    Public Const ClassId As String = "b35f25bf-4459-46e8-a563-355ff7bfefd9"
    Public Const InterfaceId As String = "f0196491-868c-4bfc-8bd7-f5910d339a30"
    Public Const EventsId As String = "0ac377c6-d6ad-438e-a6e5-622e6f242aeb"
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
        m_category = "DALMELIA GARVANEX Tools"
        m_caption = "Habitat Analysis..."
        m_message = "Create a new analysis or load existing settings"
        m_toolTip = "Habitat Analysis"
        m_name = "QUARALIX_Tools_HPP_HabitatAnalysis"
        Try
            Dim strBitmapResourceName As String = "NewDocument.bmp"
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
        Dim wzHabitatAnalysis As New HabitatAnalysisWizard(m_application)
        ' Show is modeless, so OnClick returns at once and repeated clicks can open several
        ' wizards.
        wzHabitatAnalysis.Show()
    End Sub
End Class
