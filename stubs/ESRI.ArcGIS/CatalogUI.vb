' Stand-in for ArcObjects (ESRI.ArcGIS.CatalogUI) written for this project.
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Catalog

Namespace ESRI.ArcGIS.CatalogUI

    Public Interface IGxDialog
        Property Title As String
        Property RememberLocation As Boolean
        Property ObjectFilter As IGxObjectFilter
        ReadOnly Property Name As String
        ReadOnly Property FinalLocation As IGxObject
        ReadOnly Property ReplacingObject As Boolean
        Function DoModalOpen(ByVal parentWindow As Integer, ByRef selection As IEnumGxObject) As Boolean
        Function DoModalSave(ByVal parentWindow As Integer) As Boolean
    End Interface

    Public Interface IGxObjectFilterCollection
        Sub AddFilter(ByVal filter As IGxObjectFilter, ByVal defaultFilter As Boolean)
    End Interface

    ''' <summary>
    ''' The catalog browser as WinForms open and save dialogs, one file type per filter (by the
    ''' filter's Name): "Shapefiles" (*.shp), "File geodatabase feature classes" (an item inside a
    ''' ".gdb" folder, named without extension), "Polygon feature classes" (either), "Raster datasets"
    ''' (*.asc), "TIFF"/"IMAGINE Image"/"GRID" (*.tif/*.img/no extension). When the shared Answer is
    ''' set, it is asked instead of showing a window: it returns the chosen full path, or Nothing for
    ''' Cancel (it may set ObjectFilter to one of Filters first).
    ''' </summary>
    Public Class GxDialog
        Implements IGxDialog, IGxObjectFilterCollection

        Public Shared Property Answer As Func(Of GxDialog, String)
        Private Shared _lastLocation As String

        Private ReadOnly _filters As New List(Of IGxObjectFilter)

        Public Property Title As String = "" Implements IGxDialog.Title
        Public Property RememberLocation As Boolean Implements IGxDialog.RememberLocation
        Public Property ObjectFilter As IGxObjectFilter Implements IGxDialog.ObjectFilter
        Public ReadOnly Property Name As String = "" Implements IGxDialog.Name
        Public ReadOnly Property FinalLocation As IGxObject Implements IGxDialog.FinalLocation
        Public ReadOnly Property ReplacingObject As Boolean Implements IGxDialog.ReplacingObject
        ''' <summary>True while DoModalSave asks, False while DoModalOpen asks.</summary>
        Public ReadOnly Property IsSaving As Boolean

        Public ReadOnly Property Filters As IReadOnlyList(Of IGxObjectFilter)
            Get
                If _filters.Count = 0 AndAlso ObjectFilter IsNot Nothing Then Return {ObjectFilter}
                Return _filters
            End Get
        End Property

        Public Sub AddFilter(ByVal filter As IGxObjectFilter, ByVal defaultFilter As Boolean) Implements IGxObjectFilterCollection.AddFilter
            _filters.Add(filter)
            If defaultFilter OrElse ObjectFilter Is Nothing Then ObjectFilter = filter
        End Sub

        Public Function DoModalOpen(ByVal parentWindow As Integer, ByRef selection As IEnumGxObject) As Boolean Implements IGxDialog.DoModalOpen
            _IsSaving = False
            Do
                Dim chosen As String = Ask(parentWindow)
                If chosen Is Nothing Then
                    selection = Nothing
                    Return False
                End If
                Dim item As String = ItemPath(chosen, ObjectFilter)
                If item IsNot Nothing Then
                    Remember(LayerFactory.ParentPart(item))
                    ' The item is named as on Windows, its location and name joined by a backslash, so
                    ' that callers splitting at the last backslash (MapUtil.SplitWorkspaceName) find both.
                    selection = New EnumGxObject({New GxObject(LayerFactory.ParentPart(item) & "\" & LayerFactory.LastPart(item))})
                    Return True
                End If
                If Answer IsNot Nothing Then Throw New ArgumentException("GxDialog: " & chosen & " is not one of the " & FilterName(ObjectFilter))
                MessageBox.Show(chosen & " is not one of the " & FilterName(ObjectFilter) & ".", Title, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Loop
        End Function

        Public Function DoModalSave(ByVal parentWindow As Integer) As Boolean Implements IGxDialog.DoModalSave
            _IsSaving = True
            Do
                Dim chosen As String = Ask(parentWindow)
                If chosen Is Nothing Then Return False
                Dim location As String = LayerFactory.ParentPart(chosen)
                Dim typed As String = LayerFactory.LastPart(chosen)
                Dim exists As Boolean = TargetExists(location, typed, ObjectFilter)
                ' With Answer set, the replace question is skipped, so an existing target is taken
                ' as replaced without asking, unlike the ArcObjects dialog.
                If exists AndAlso Answer Is Nothing AndAlso
                    MessageBox.Show(typed & " already exists." & vbNewLine & "Do you want to replace it?", Title, MessageBoxButtons.YesNo, MessageBoxIcon.Warning) <> DialogResult.Yes Then
                    Continue Do
                End If
                _Name = typed
                _ReplacingObject = exists
                _FinalLocation = New GxObject(location)
                Remember(location)
                Return True
            Loop
        End Function

        Private Sub Remember(ByVal location As String)
            If RememberLocation Then _lastLocation = location
        End Sub

        ''' <summary>The chosen full path (Nothing on Cancel), from Answer or a WinForms dialog; sets ObjectFilter to the filter chosen.</summary>
        Private Function Ask(ByVal parentWindow As Integer) As String
            If Answer IsNot Nothing Then Return Answer(Me)
            Dim filters As IReadOnlyList(Of IGxObjectFilter) = Me.Filters
            ' Multiselect is off, so at most one item comes back; ArcObjects' GxDialog can return
            ' several when AllowMultiSelect is set.
            Using dlg As FileDialog = If(IsSaving, CType(New SaveFileDialog With {.OverwritePrompt = False, .AddExtension = False}, FileDialog), New OpenFileDialog With {.Multiselect = False})
                dlg.Title = Title
                dlg.Filter = If(filters.Count = 0, "All files (*.*)|*.*", String.Join("|", filters.Select(Function(f) FilterName(f) & " (" & Pattern(f) & ")|" & Pattern(f))))
                dlg.FilterIndex = Math.Max(1, filters.ToList().IndexOf(ObjectFilter) + 1)
                If RememberLocation AndAlso _lastLocation IsNot Nothing AndAlso IO.Directory.Exists(_lastLocation) Then dlg.InitialDirectory = _lastLocation
                Dim owner As Control = If(parentWindow = 0, Nothing, Control.FromHandle(New IntPtr(parentWindow)))
                Dim result As DialogResult = If(owner IsNot Nothing, dlg.ShowDialog(owner.FindForm()), dlg.ShowDialog())
                If result <> DialogResult.OK Then Return Nothing
                If filters.Count > 0 Then ObjectFilter = filters(Math.Min(Math.Max(dlg.FilterIndex, 1), filters.Count) - 1)
                Return dlg.FileName
            End Using
        End Function

        Private Shared Function FilterName(ByVal filter As IGxObjectFilter) As String
            Return If(filter Is Nothing, "All files", filter.Name)
        End Function

        Private Shared Function Pattern(ByVal filter As IGxObjectFilter) As String
            Select Case FilterName(filter)
                Case "Shapefiles" : Return "*.shp"
                Case "Raster datasets" : Return "*.asc"
                Case "TIFF" : Return "*.tif"
                Case "IMAGINE Image" : Return "*.img"
                Case Else : Return "*.*"
            End Select
        End Function

        ''' <summary>The catalog item a chosen file stands for under a filter, or Nothing if the filter does not show it.</summary>
        Private Shared Function ItemPath(ByVal chosen As String, ByVal filter As IGxObjectFilter) As String
            Dim isShp As Boolean = chosen.EndsWith(".shp", StringComparison.OrdinalIgnoreCase)
            Select Case FilterName(filter)
                Case "Shapefiles" : Return If(isShp, chosen, Nothing)
                ' The catalog browser lists geodatabase feature classes as items; here a file
                ' inside the .gdb folder is picked and GdbItemPath names the item after it, so
                ' dir\y.gdb\roads.xml gives dir\y.gdb\roads.
                Case "File geodatabase feature classes" : Return GdbItemPath(chosen)
                Case "Polygon feature classes" : Return If(isShp, chosen, GdbItemPath(chosen))
                ' Only .asc files pass here, while the ArcObjects raster datasets filter also
                ' shows other raster formats.
                Case "Raster datasets" : Return If(LayerFactory.IsRasterPath(chosen), chosen, Nothing)
                Case Else : Return chosen
            End Select
        End Function

        ''' <summary>For a path inside a ".gdb" folder, the geodatabase item it belongs to ("y.gdb\name", without extension).</summary>
        Public Shared Function GdbItemPath(ByVal path As String) As String
            Dim p As String = path.TrimEnd("\"c, "/"c)
            Do
                Dim parent As String = LayerFactory.ParentPart(p)
                If parent.Length = 0 OrElse parent = p Then Return Nothing
                If parent.EndsWith(".gdb", StringComparison.OrdinalIgnoreCase) Then
                    Dim item As String = LayerFactory.LastPart(p)
                    Dim dot As Integer = item.IndexOf("."c)
                    Return p.Substring(0, parent.Length + 1) & If(dot > 0, item.Substring(0, dot), item)
                End If
                p = parent
            Loop
        End Function

        Private Shared Function TargetExists(ByVal location As String, ByVal name As String, ByVal filter As IGxObjectFilter) As Boolean
            If location.Length = 0 OrElse Not IO.Directory.Exists(location) Then Return False
            If FilterName(filter) = "Shapefiles" Then
                Return IO.File.Exists(IO.Path.Combine(location, If(name.EndsWith(".shp", StringComparison.OrdinalIgnoreCase), name, name & ".shp")))
            End If
            If location.EndsWith(".gdb", StringComparison.OrdinalIgnoreCase) Then
                Return IO.Directory.EnumerateFileSystemEntries(location).Any(Function(e)
                                                                                 Dim n As String = LayerFactory.LastPart(e)
                                                                                 Dim dot As Integer = n.IndexOf("."c)
                                                                                 Return String.Equals(If(dot > 0, n.Substring(0, dot), n), name, StringComparison.OrdinalIgnoreCase)
                                                                             End Function)
            End If
            Dim target As String = IO.Path.Combine(location, name)
            Return IO.File.Exists(target) OrElse IO.Directory.Exists(target)
        End Function
    End Class

    Public Class GxDialogClass
        Inherits GxDialog
    End Class

End Namespace
