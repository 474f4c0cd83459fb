' A plain stand-in for ArcMap, written for this project: the map holds one layer per file named on
' the command line, and the window shows the layer list, the status bar line and the HPP toolbar as a
' menu. No map is drawn.
Imports System.Reflection
Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.Framework

Public Module Program
    <STAThread()>
    Public Sub Main(ByVal args As String())
        Application.EnableVisualStyles()
        Dim app As HostApplication = HostApplication.Create(Array.ConvertAll(args, AddressOf System.IO.Path.GetFullPath))
        Application.Run(New MainWindow(app))
    End Sub

    ''' <summary>The ArcGIS version an installed ArcGIS leaves in the registry, where MapUtil.getArcGISVersion reads it.</summary>
    Public Sub WriteArcGISVersion()
        Microsoft.Win32.Registry.SetValue("HKEY_LOCAL_MACHINE\SOFTWARE\ESRI\ArcGIS", "RealVersion", "9.3")
    End Sub

    ''' <summary>
    ''' Creates the class whose ProgId attribute is progId, as COM's CreateObject would, looking in the
    ''' loaded assemblies and in those they reference.
    ''' </summary>
    Public Function CreateObject(ByVal progId As String) As Object
        Dim assemblies As New List(Of Assembly)(AppDomain.CurrentDomain.GetAssemblies())
        For Each loaded As Assembly In assemblies.ToArray()
            For Each name As AssemblyName In loaded.GetReferencedAssemblies()
                Try
                    Dim referenced As Assembly = Assembly.Load(name)
                    If Not assemblies.Contains(referenced) Then assemblies.Add(referenced)
                Catch ex As System.IO.FileNotFoundException
                End Try
            Next
        Next
        For Each candidate As Assembly In assemblies
            Dim types As Type()
            Try
                types = candidate.GetTypes()
            Catch ex As ReflectionTypeLoadException
                Continue For
            End Try
            For Each t As Type In types
                Dim attribute As System.Runtime.InteropServices.ProgIdAttribute = t.GetCustomAttribute(Of System.Runtime.InteropServices.ProgIdAttribute)()
                If Not attribute Is Nothing AndAlso String.Equals(attribute.Value, progId, StringComparison.OrdinalIgnoreCase) Then Return Activator.CreateInstance(t)
            Next
        Next
        Throw New Exception("Cannot create ActiveX component " & progId & ".")
    End Function
End Module

''' <summary>The ArcMap window: the map's layers, the status bar line and the HPP toolbar as a menu.</summary>
Public Class MainWindow
    Inherits Form

    Public ReadOnly Application As HostApplication
    Public ReadOnly LayerList As New ListBox With {.Dock = DockStyle.Fill}
    Public ReadOnly MenuBar As New MenuStrip
    Public ReadOnly StatusLine As New ToolStripStatusLabel

    Public Sub New(ByVal app As HostApplication)
        Application = app
        WriteArcGISVersion()
        Text = "ArcMap"
        Size = New Size(640, 420)
        Dim status As New StatusStrip
        status.Items.Add(StatusLine)
        Controls.Add(LayerList)
        Controls.Add(status)
        Controls.Add(MenuBar)
        MainMenuStrip = MenuBar
        AddHandler app.HostStatusBar.MessageChanged, Sub(pane As Integer, message As String) StatusLine.Text = message
        AddHandler app.Map.ContentsChanged, AddressOf ShowLayers
        ShowLayers()
        AddBar(MenuBar.Items, New HPP.MainToolbar())
    End Sub

    Private Sub ShowLayers()
        LayerList.Items.Clear()
        For i As Integer = 0 To Application.Map.LayerCount - 1
            LayerList.Items.Add(Application.Map.Layer(i).Name)
        Next
    End Sub

    ''' <summary>Adds a toolbar or menu as a drop-down item holding its commands and menus.</summary>
    Private Sub AddBar(ByVal parent As ToolStripItemCollection, ByVal bar As BaseCommandBar)
        Dim barItem As New ToolStripMenuItem(bar.Caption)
        parent.Add(barItem)
        For Each entry As BarItem In bar.Items
            Dim created As Object
            If entry.ItemType Is Nothing Then created = CreateObject(entry.ProgId) Else created = Activator.CreateInstance(entry.ItemType)
            If entry.BeginsGroup Then barItem.DropDownItems.Add(New ToolStripSeparator)
            If TypeOf created Is BaseCommandBar Then
                AddBar(barItem.DropDownItems, CType(created, BaseCommandBar))
            Else
                Dim command As BaseCommand = CType(created, BaseCommand)
                command.OnCreate(Application)
                Dim item As New ToolStripMenuItem(command.Caption, command.Bitmap, Sub(sender As Object, e As EventArgs) command.OnClick())
                item.ToolTipText = command.Tooltip
                item.Enabled = command.Enabled
                barItem.DropDownItems.Add(item)
            End If
        Next
    End Sub
End Class
