Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.ADF.CATIDs
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.ADF.BaseClasses

''' <summary>
''' ClassId must stay constant because registration keys on the type's GUID. Changing it means
''' unregistering under the old value and registering again.
''' </summary>
<ComClass(MainToolbar.ClassId, MainToolbar.InterfaceId, MainToolbar.EventsId)> _
<ProgId("HPP.toolBarMain")> _
Public NotInheritable Class MainToolbar
    Inherits BaseToolbar

#Region "COM GUIDs"
    Public Const ClassId As String = "2bb269a1-0df9-4e58-a070-6bd1ac62e388"
    Public Const InterfaceId As String = "c1af82d1-830d-4e9d-b9ab-307c57df2c24"
    Public Const EventsId As String = "35e2543a-6c47-46f7-845b-5bc6b2138848"
#End Region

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
        ' Doubled braces emit literal braces, giving HKEY_CLASSES_ROOT\CLSID\{guid} for this
        ' type's GUID.
        Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
        ' The MxCommandBars category is what makes ArcMap list this class as a toolbar.
        MxCommandBars.Register(regKey)
    End Sub
    ''' <summary>
    ''' Required method for ArcGIS Component Category unregistration -
    ''' Do not modify the contents of this method with the code editor.
    ''' </summary>
    Private Shared Sub ArcGISCategoryUnregistration(ByVal registerType As Type)
        Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
        MxCommandBars.Unregister(regKey)
    End Sub

#End Region

    Public Sub New()
        ' The toolbar holds only MainMenu, so every command is reached through that one dropdown.
        MyBase.AddItem(GetType(MainMenu))
    End Sub

    Public Overrides ReadOnly Property Caption() As String
        Get
            Return "Habitat Priority Planner"
        End Get
    End Property

    Public Overrides ReadOnly Property Name() As String
        Get
            ' Differs from the menu's name, which shares the same caption.
            Return "QUARALIX_Tools_HPP_MainToolbar"
        End Get
    End Property

End Class
