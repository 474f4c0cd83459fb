Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.ADF.CATIDs
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.ADF.BaseClasses

''' <summary>
''' ClassId must stay constant because registration keys on the type's GUID. Changing it means
''' unregistering under the old value and registering again.
''' </summary>
<ComClass(MainMenu.ClassId, MainMenu.InterfaceId, MainMenu.EventsId), _
ProgId("HPP.MenuMain")> _
Public NotInheritable Class MainMenu
    Inherits BaseMenu

#Region "COM GUIDs"
    Public Const ClassId As String = "e450fc46-9856-4fba-8f8a-5f2081c35f76"
    Public Const InterfaceId As String = "485cae57-fa52-477a-8105-952df987d615"
    Public Const EventsId As String = "d4d8d12b-e0f0-43f1-a753-8c7c527867a4"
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
        ' Registering under the MxCommandBars category is what lets ArcMap offer this class as a
        ' menu.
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
        MyBase.AddItem(GetType(HabitatClassificationCmd))
        MyBase.AddItem(GetType(HabitatAnalysisCmd))
        ' BeginGroup puts a separator before the next item, so the wizards, the data explorer and
        ' help form three groups.
        MyBase.BeginGroup()
        ' This item is added by ProgID string, so the command is resolved only at run time and
        ' must be registered on the machine.
        MyBase.AddItem("DataExplorer.DataExplorerCmd")
        MyBase.BeginGroup()
        MyBase.AddItem(GetType(HelpCmd))

    End Sub

    Public Overrides ReadOnly Property Caption() As String
        Get
            Return "Habitat Priority Planner"
        End Get
    End Property

    Public Overrides ReadOnly Property Name() As String
        Get
            ' This name is kept distinct from the toolbar's and the commands' names.
            Return "QUARALIX_Tools_HPP_MainMenu"
        End Get
    End Property

End Class
