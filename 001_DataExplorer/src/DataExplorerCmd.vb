Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ADF.CATIDs
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.ArcMapUI

''' <summary>
''' The HPP menu adds this command by its ProgID, DataExplorer.DataExplorerCmd. It opens the Data
''' Explorer on the focus map.
''' </summary>
<ComClass(DataExplorerCmd.ClassId, DataExplorerCmd.InterfaceId, DataExplorerCmd.EventsId)> _
<ProgId("DataExplorer.DataExplorerCmd")> _
Public NotInheritable Class DataExplorerCmd
    Inherits BaseCommand

#Region "COM GUIDs"
    ''' <summary>
    ''' ComClass reads these three constants as the class, interface and events identities that COM
    ''' registration records, so each must stay unique and must not change between builds if
    ''' existing registrations are to keep matching this class.
    ''' </summary>
    Public Const ClassId As String = "5d0c6c1e-3f43-4a52-9a07-2f1c8e0b7a61"
    Public Const InterfaceId As String = "8b2e4f7a-61c9-4d3e-b5a0-7c9d2e1f3a84"
    Public Const EventsId As String = "c3a9d5e2-4b7f-4e18-8d6c-9f0a1b2c3d45"
#End Region

    ''' <summary>
    ''' Set only by OnCreate from its hook; OnClick reads the document through it, so OnClick relies
    ''' on OnCreate having run with a non-null hook.
    ''' </summary>
    Private m_application As IApplication

    ''' <summary>
    ''' Runs during COM registration: it builds the class's CLSID key (the doubled braces in the
    ''' format string give literal { and }) and adds it to the ArcMap commands category through
    ''' MxCommands.
    ''' </summary>
    <ComRegisterFunction(), ComVisibleAttribute(False)> _
    Public Shared Sub RegisterFunction(ByVal registerType As Type)
        Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
        MxCommands.Register(regKey)
    End Sub

    ''' <summary>
    ''' The counterpart of RegisterFunction; it must build the same key so that the same entry is
    ''' removed.
    ''' </summary>
    <ComUnregisterFunction(), ComVisibleAttribute(False)> _
    Public Shared Sub UnregisterFunction(ByVal registerType As Type)
        Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
        MxCommands.Unregister(regKey)
    End Sub

    ''' <summary>
    ''' BaseCommand reads these fields as the command's category, caption, status-bar message,
    ''' tooltip and internal name.
    ''' </summary>
    Public Sub New()
        m_category = "DALMELIA GARVANEX Tools"
        m_caption = "Data Explorer..."
        m_message = "Explore the attributes of the map's feature layers and build queries"
        m_toolTip = "Habitat Priority Planner - Explore Data"
        m_name = "QUARALIX_Tools_HPP_DataExplorer"
    End Sub

    ''' <summary>
    ''' When hook is Nothing, nothing is set here and m_application stays Nothing.
    ''' </summary>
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
        Try
            Dim doc As IMxDocument = CType(m_application.Document, IMxDocument)
            ' With no feature layer in the focus map, only a message is shown and no form is
            ' created.
            If MapUtil.GetFeatureLayerCountInMap(doc.FocusMap) = 0 Then
                MsgBox("No feature layers found in the current map.  You must have at least one " & vbCrLf & _
                       "feature layer present to explore its data.")
            Else
                ' A new modeless form is made on each click, so several Data Explorer windows can
                ' be open at once.
                Dim frmDataExplorer As New DataExplorerForm(m_application)
                frmDataExplorer.Show()
            End If
        Catch ex As Exception
            ' Any failure, including a missing application or document, is caught and shown in the
            ' error dialog under this title.
            AppUtil.reportException(ex, Nothing, "Data Explorer Error", Nothing, Nothing)
        End Try
    End Sub
End Class
