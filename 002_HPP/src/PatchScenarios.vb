' Lets the user build a list of land use change scenarios, each pairing a polygon feature layer
' from the map with a reclassified land cover class, and optionally only that layer's selected
' features. The page passes these to the wizard as LandUseScenario records. Each list view row
' keeps its data as text: the layer name, then the selected-features flag as "True"/"False", the
' class value and the class name in subitems 1–3. Both landUseScenarios and checkUserInputs parse
' these strings back. tryForward refills the layer and class combo boxes each time it runs; the
' first call loads rows from saved settings and later calls revalidate them. A map
' selection-changed handler, attached in the constructor and detached by removeMapHandlers, keeps
' the selected-features checkbox in step with the map.
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geometry

Public Class PatchScenarios
    Inherits System.Windows.Forms.UserControl
    Implements WizardPage


#Region "private variables"
    ''' <summary>
    ''' Becomes True at the end of the first tryForward, so saved settings are copied into the list
    ''' only once; later calls revalidate the existing rows instead.
    ''' </summary>
    Private _initialized As Boolean
    Private _wizard As HabitatClassificationWizard
#End Region

    Public Sub New(ByVal wizard As HabitatClassificationWizard)
        InitializeComponent()
        _wizard = wizard
        ' Re-evaluates chkSelectedFeatures whenever the map selection changes; the handler stays
        ' attached until removeMapHandlers is called.
        AddHandler CType(_wizard.map, IActiveViewEvents_Event).SelectionChanged, AddressOf OnActiveViewEventsSelectionChanged
    End Sub

    Public Sub removeMapHandlers()
        ' Detaches the handler added in the constructor; until this runs, the page keeps reacting
        ' to map selection changes.
        RemoveHandler CType(_wizard.map, IActiveViewEvents_Event).SelectionChanged, AddressOf OnActiveViewEventsSelectionChanged
    End Sub

#Region "Public properties"
    Public ReadOnly Property applyLandUseScenarios() As Boolean
        Get
            Return chkApplyScenarios.Checked
        End Get
    End Property

    Public ReadOnly Property landUseScenarios() As HabitatClassificationSettings.LandUseScenario()
        Get
            ' Callers get Nothing rather than an empty array when scenarios are off or no rows
            ' exist; tryForward reads Nothing in saved settings the same way, as scenarios
            ' switched off.
            If Not chkApplyScenarios.Checked OrElse (lstViewScenario.Items.Count = 0) Then Return Nothing

            Dim result(lstViewScenario.Items.Count - 1) As HabitatClassificationSettings.LandUseScenario
            Dim i As Integer
            Dim item As ListViewItem
            For i = 0 To lstViewScenario.Items.Count - 1
                item = lstViewScenario.Items(i)
                result(i) = New HabitatClassificationSettings.LandUseScenario
                result(i).layerName = item.Text
                ' The layer file is resolved from the layer name each time the property is read,
                ' not stored in the row.
                result(i).layerFile = MapUtil.getLayerFileName(item.Text, _wizard._pApp)
                ' Subitem 1 holds Boolean.ToString output and subitem 2 an integer as text; CBool
                ' and CInt throw if a row's text is not in those forms.
                result(i).useSelected = CBool(item.SubItems(1).Text)
                result(i).classValue = CInt(item.SubItems(2).Text)
                result(i).className = item.SubItems(3).Text
            Next

            Return result
        End Get
    End Property
#End Region

#Region "private methods"

    ''' <summary>
    ''' Looks the layer up by name as a vector layer and reports whether it has at least one
    ''' selected feature on the wizard's map; used to enable the checkbox and to validate rows.
    ''' </summary>
    Private Function checkSelectedFeatures(ByVal layerName As String) As Boolean
        Dim layer As ILayer = MapUtil.GetLayerByName(layerName, _wizard._pApp, MapUtil.enumLayerType.Vector)

        If MapUtil.GetSelectedFeatureCount(layer, _wizard.map) > 0 Then
            Return True
        Else
            Return False
        End If

    End Function

    Private Sub btnDeleteScenarios_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles btnDeleteScenarios.Click
        If lstViewScenario.SelectedItems.Count > 0 Then
            Dim item As ListViewItem
            For Each item In lstViewScenario.SelectedItems
                lstViewScenario.Items.Remove(item)
            Next

            ' Revalidates the remaining rows, so a duplicate error caused by a deleted row is
            ' cleared or the next problem is shown.
            checkUserInputs()
        End If
    End Sub

    ''' <summary>
    ''' Checks in order: a layer is chosen, the layer is not already in the list, selected features
    ''' exist if requested, and a class is chosen. It clears earlier errors and disables
    ''' btnAddScenario first, re-enabling it only when every check passes, so the combo box handlers
    ''' also use it to set the button's state.
    ''' </summary>
    Private Function validateAddScenario() As Boolean
        ErrorProvider.SetError(cbxLandUseLayer, Nothing)
        ErrorProvider.SetError(cbxLandCoverClass, Nothing)
        ErrorProvider.SetError(chkSelectedFeatures, Nothing)
        btnAddScenario.Enabled = False
        If cbxLandUseLayer.SelectedIndex < 0 Then
            ErrorProvider.SetError(cbxLandUseLayer, "Please select a land use map layer.")
            Return False
        End If

        Dim item As ListViewItem
        For Each item In lstViewScenario.Items
            If item.Text = cbxLandUseLayer.Text Then
                ErrorProvider.SetError(cbxLandUseLayer, "Map layer is already used for a change scenario.")
                Return False
            End If
        Next

        If chkSelectedFeatures.Checked Then
            If (Not checkSelectedFeatures(cbxLandUseLayer.Text)) Then
                ErrorProvider.SetError(cbxLandCoverClass, "There are no selected features in the selected map layer.")
                Return False
            End If
        End If

        If cbxLandCoverClass.SelectedIndex < 0 Then
            ErrorProvider.SetError(cbxLandCoverClass, "Please select a land cover class.")
            Return False
        End If

        btnAddScenario.Enabled = True
        Return True
    End Function

    Private Sub btnAddScenario_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles btnAddScenario.Click
        If Not validateAddScenario() Then
            Exit Sub
        End If

        Dim item As ListViewItem
        item = New ListViewItem
        item.Text = cbxLandUseLayer.Text
        item.SubItems.Add(chkSelectedFeatures.Checked.ToString)
        ' tryForward builds class entries as "value: name", and the limit of 2 splits only on the
        ' first ": ". For example, "12: Wet: grass" gives "12" and "Wet: grass", so any ": "
        ' inside a class name is kept.
        Dim split() As String = cbxLandCoverClass.Text.Split(New String() {": "}, 2, StringSplitOptions.None)
        item.SubItems.Add(split(0))
        item.SubItems.Add(split(1))

        lstViewScenario.Items.Add(item)
    End Sub

    Private Sub cbxLandCoverClass_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles cbxLandCoverClass.SelectedIndexChanged
        validateAddScenario()
    End Sub

    Private Sub cbxLandUseLayer_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles cbxLandUseLayer.SelectedIndexChanged
        If (cbxLandUseLayer.SelectedIndex >= 0) Then
            ' The checkbox is usable only when the chosen layer has a selection; unticking it
            ' otherwise stops a tick from the previous layer carrying over.
            chkSelectedFeatures.Enabled = checkSelectedFeatures(cbxLandUseLayer.Text)

            If Not chkSelectedFeatures.Enabled Then
                chkSelectedFeatures.Checked = False
            End If
        End If

        validateAddScenario()
    End Sub

#End Region

    Private Sub chkApplyScenarios_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles chkApplyScenarios.CheckedChanged
        ' Only hides the group boxes; existing rows stay in the list, but landUseScenarios returns
        ' Nothing and checkUserInputs passes while this is unticked.
        Me.grpScenarios.Visible = chkApplyScenarios.Checked
        Me.grpCreateScenario.Visible = chkApplyScenarios.Checked
    End Sub

    ''' <summary>
    ''' Applies the same enable and untick rule as a layer change, and disables the checkbox when no
    ''' layer is chosen; it does not call validateAddScenario, so the add button's state is not
    ''' refreshed here.
    ''' </summary>
    Private Sub OnActiveViewEventsSelectionChanged()
        If (Me.cbxLandUseLayer.SelectedIndex >= 0) Then
            chkSelectedFeatures.Enabled = checkSelectedFeatures(Me.cbxLandUseLayer.Text)
        Else
            chkSelectedFeatures.Enabled = False
        End If


        If Not chkSelectedFeatures.Enabled Then
            chkSelectedFeatures.Checked = False
        End If
    End Sub

    ''' <summary>
    ''' Checks every row against the current classification and map and stops at the first problem,
    ''' which it shows on the list view. The order is: the class name has not drifted (the user may
    ''' be prompted and the row rewritten), the layer is still listed among the polygon layers, it
    ''' is not duplicated, it has a selection if one is required, and its class exists and is
    ''' reclassified.
    ''' </summary>
    Public Function checkUserInputs() As Boolean Implements WizardPage.checkUserInputs
        ErrorProvider.Clear()

        If Not chkApplyScenarios.Checked Then
            Return True
        End If

        'map land cover classes
        Dim landCoverClasses() As HabitatClassificationSettings.LandCoverClass
        Dim classesMap As Dictionary(Of Integer, HabitatClassificationSettings.LandCoverClass) = New Dictionary(Of Integer, HabitatClassificationSettings.LandCoverClass)
        landCoverClasses = _wizard.classificationPage.landCoverClasses
        Dim i As Integer
        For i = 0 To landCoverClasses.Length - 1
            ' Dictionary.Add throws if two land cover classes share the same classValue.
            classesMap.Add(landCoverClasses(i).classValue, landCoverClasses(i))
        Next

        Dim layerMap As Dictionary(Of String, Boolean) = New Dictionary(Of String, Boolean)

        Dim layerName As String
        Dim useSelectedFeatures As Boolean
        Dim lclassValue As Integer
        Dim lclassName As String
        Dim landCoverClass As HabitatClassificationSettings.LandCoverClass

        Dim item As ListViewItem
        For Each item In lstViewScenario.Items
            layerName = item.Text
            useSelectedFeatures = CBool(item.SubItems(1).Text)
            lclassValue = CInt(item.SubItems(2).Text)
            lclassName = item.SubItems(3).Text

            ' When the value is missing, TryGetValue sets landCoverClass to Nothing; this reset
            ' stops a class found for an earlier row from being reused for this one.
            classesMap.TryGetValue(lclassValue, landCoverClass)
            'check whether name has been changed
            If Not landCoverClass Is Nothing Then
                If (landCoverClass.className <> lclassName) Then
                    Dim ret As MsgBoxResult = MsgBox("It seems that the name following land class has been changed." & vbCrLf & _
                                                     "    Land class: " & lclassValue & vbCrLf & _
                                                     "    Old name: " & lclassName & vbCrLf & _
                                                     "    New name: " & landCoverClass.className & vbCrLf & _
                                                     "Would you like to update the name?", MsgBoxStyle.YesNo, "Warning")
                    ' Choosing Yes rewrites the row's name subitem in place, so landUseScenarios
                    ' later returns the new name.
                    If (ret = MsgBoxResult.Yes) Then
                        lclassName = landCoverClass.className
                        item.SubItems(3).Text = lclassName
                    Else
                        ErrorProvider.SetError(lstViewScenario, "Class name changed.  Class: " & lclassValue & ", old name: " & lclassName & ", new name: " & landCoverClass.className)
                        Return False
                    End If
                End If
            End If


            'check whether the mapLayer exist in feature based change layers
            If cbxLandUseLayer.FindStringExact(layerName) < 0 Then
                ErrorProvider.SetError(lstViewScenario, "Map layer cannot be found: " & layerName)
                Return False
            End If

            'check whether the mapLayer is already checked
            If layerMap.ContainsKey(layerName) Then
                ErrorProvider.SetError(lstViewScenario, "Duplicated map layer in land use scenarios: " & layerName)
                Return False
            End If

            'check whether there are any selected features if useSelectedFeatures == true
            If (useSelectedFeatures AndAlso (Not checkSelectedFeatures(layerName))) Then
                ErrorProvider.SetError(lstViewScenario, "No selected features on map layer: " & layerName)
                Return False
            End If

            'check whether the class can be found in classification scheme
            If landCoverClass Is Nothing Then
                ErrorProvider.SetError(lstViewScenario, "Land cover class does not exist: " & CStr(lclassValue))
                Return False
            End If

            'check whether the class is reclassified in classification scheme
            If (Not landCoverClass.reclassification) Then
                ErrorProvider.SetError(lstViewScenario, "No reclassification for land cover class: " & CStr(lclassValue))
                Return False
            End If

            ' Records each layer name once a row passes, so a later row with the same name fails
            ' the duplicate check.
            layerMap.Add(layerName, True)
        Next

        Return True
    End Function

    ''' <summary>
    ''' Rebuilds the class combo box with only reclassified classes, formatted "value: name", and
    ''' the layer combo box with the map's polygon feature layers. checkUserInputs relies on these
    ''' lists to find a row's layer, and btnAddScenario_Click to split a class entry.
    ''' </summary>
    Public Sub tryForward() Implements WizardPage.tryForward
        'reload classifications
        Dim landCoverClasses() As HabitatClassificationSettings.LandCoverClass
        landCoverClasses = _wizard.classificationPage.landCoverClasses
        Dim i As Integer
        cbxLandCoverClass.Items.Clear()
        For i = 0 To landCoverClasses.Length - 1
            If (landCoverClasses(i).reclassification) Then
                cbxLandCoverClass.Items.Add(CStr(landCoverClasses(i).classValue) & ": " & landCoverClasses(i).className)
            End If
        Next

        'map layer names
        cbxLandUseLayer.Items.Clear()

        MapUtil.AddFeatureLayerToComboBox(cbxLandUseLayer, _wizard.map, ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPolygon)

        If Not _initialized Then
            ' If the wizard has no settings, chkApplyScenarios keeps its current state and no rows
            ' are loaded.
            If Not _wizard.settings Is Nothing Then
                If Not _wizard.settings.landUseScenarios Is Nothing Then
                    chkApplyScenarios.Checked = True
                    Dim scenario As HabitatClassificationSettings.LandUseScenario
                    Dim item As ListViewItem
                    For Each scenario In _wizard.settings.landUseScenarios
                        item = New ListViewItem
                        item.Text = scenario.layerName
                        item.SubItems.Add(scenario.useSelected.ToString)
                        item.SubItems.Add(scenario.classValue.ToString)
                        item.SubItems.Add(scenario.className)
                        lstViewScenario.Items.Add(item)
                    Next
                Else
                    chkApplyScenarios.Checked = False
                End If
            End If

            _initialized = True
        Else
            ' On later calls, the rows are rechecked against a classification or map that may have
            ' changed since the page was last shown.
            checkUserInputs()
        End If

    End Sub

    Protected Overloads Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)
        'Shift the focus if the user presses the TAB key and their parent form is not modal
        If (Not Me.ParentForm.Modal) Then
            If e.KeyCode.Equals(Keys.Tab) Then
                e.Handled = True
                Me.ProcessTabKey(True)
            End If
        End If
    End Sub

    Protected Overloads Overrides ReadOnly Property ShowFocusCues() As Boolean
        Get
            'Always show the focus rectangle if their parent form is not modal 
            If (Me.ParentForm.Modal) Then
                Return MyBase.ShowFocusCues
            Else
                Return True
            End If
        End Get
    End Property

    Private Sub lstViewScenario_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstViewScenario.SelectedIndexChanged
        ' The delete button is enabled only while at least one row is selected.
        Me.btnDeleteScenarios.Enabled = (Me.lstViewScenario.SelectedItems.Count > 0)
    End Sub
End Class
