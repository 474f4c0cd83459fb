Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ADF.CATIDs
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.ArcMapUI

''' <summary>
''' ClassId must stay constant because registration keys on the type's GUID. Changing it means
''' unregistering under the old value and registering again.
''' </summary>
<ComClass(HelpCmd.ClassId, HelpCmd.InterfaceId, HelpCmd.EventsId)> _
<ProgId("HPP.HelpMnuCmd")> _
Public NotInheritable Class HelpCmd
    Inherits BaseCommand

#Region "COM GUIDs"
    Public Const ClassId As String = "880a289b-2390-4a17-81fe-c065b3cc5ee9"
    Public Const InterfaceId As String = "ff1a6307-d50b-48c0-9193-16620c722d0f"
    Public Const EventsId As String = "bda06b39-6045-42bc-b982-09889cb27816"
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

    ''' <summary>
    ''' No bitmap is set, so this command shows its caption only.
    ''' </summary>
    Public Sub New()
        m_category = "DALMELIA GARVANEX Tools" 'localizable text
        m_caption = "Habitat Priority Planner Help"  'localizable text 
        m_message = "Habitat Priority Planner Help"  'localizable text 
        m_toolTip = "Habitat Priority Planner Help"  'localizable text 
        ' m_name must stay unique among ArcMap commands. Unlike the caption, it is not meant for
        ' localization.
        m_name = "QUARALIX_Tools_HPP_Help"  'unique id, non-localizable (e.g. "MyCategory_MyCommand")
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
        AppUtil.displayHelp(Nothing)
    End Sub
End Class
