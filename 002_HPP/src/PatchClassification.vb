''' <summary>
''' Lets the user choose how land cover classes are reclassified into habitat. Simple maps every
''' checked class to one habitat named "Habitat" with value 1, Unique keeps each checked class's own
''' name and value, and Grouped puts classes under named tree groups numbered by sorted group order.
''' Each option's CheckedChanged handler builds its sub-control once, fills it from the classes
''' page, restores earlier choices from saved wizard settings or from its own last state, and shows
''' it in panelClassification. tryForward selects the saved option on its first call and rebuilds
''' the current option on later calls. checkUserInputs validates the shown control, and
''' classificationType and landCoverClasses expose the result.
''' </summary>
Public Class PatchClassification
  Implements WizardPage

#Region "Private Members"
  Private _simpleClassification As SimpleClassification
  Private _uniqueClassification As UniqueClassification
  Private _groupedClassification As GroupedClassification
  ''' <summary>
  ''' Set by the first tryForward call, so later calls refresh the current option instead of
  ''' applying saved settings again.
  ''' </summary>
  Private _initialized As Boolean = False
  Private _wizard As HabitatClassificationWizard
  ''' <summary>
  ''' Dataset and value field the controls were last built for; earlier checks and groups are
  ''' carried over only while both still match the wizard's current pages.
  ''' </summary>
  Private _landCoverDataset As String
  Private _landCoverValueField As String
#End Region

  Public ReadOnly Property classificationType() As String
    Get
      ' These strings match the values stored in and read from the settings' classificationType;
      ' if no option is checked the result is Nothing.
      If (optSimple.Checked) Then Return "Simple"
      If (optUnique.Checked) Then Return "Unique"
      If (optGrouped.Checked) Then Return "Grouped"
      Return Nothing
    End Get
  End Property

  Public ReadOnly Property landCoverClasses() As HabitatClassificationSettings.LandCoverClass()
    Get
      ' The classes page's array is updated in place and returned, so unselected classes keep
      ' whatever reclassification fields they already had.
      Dim classes As HabitatClassificationSettings.LandCoverClass() = _wizard.classesPage.landCoverClasses
      If optSimple.Checked Or optUnique.Checked Then
        Dim isSimple As Boolean = optSimple.Checked
        Dim classificationLst As CheckedListBox = Nothing
        If isSimple Then classificationLst = _simpleClassification.lstLandClasses Else classificationLst = _uniqueClassification.lstLandClasses
        For Each selectedObject In classificationLst.CheckedItems
          Dim selectedString As String = selectedObject.ToString
          ' Items are shown as "value: name"; splitting into at most 2 parts keeps a name
          ' containing ": " whole, so "12: Open: wet" gives "12".
          Dim splitStringArray() As String = selectedString.Split(New String() {": "}, 2, StringSplitOptions.None)
          ' Implicit conversion of the text before ": " to Integer; non-numeric text here would
          ' throw.
          Dim value As Integer = splitStringArray(0)
          For ii As Integer = 0 To classes.Length - 1
            If classes(ii).classValue = value Then
              classes(ii).reclassification = True
              ' Example: checked "12: Forest" becomes newName "Habitat", newValue 1 under Simple,
              ' or "Forest" and 12 under Unique.
              If isSimple Then
                classes(ii).newName = "Habitat"
                classes(ii).newValue = 1
              Else
                classes(ii).newName = classes(ii).className
                classes(ii).newValue = classes(ii).classValue
              End If
              ' Stops at the first class with this value, so only one class per checked item is
              ' marked.
              Exit For
            End If
          Next ii
        Next
      ElseIf optGrouped.Checked Then
        Dim trvHabitatGroups As TreeView = _groupedClassification.trvHabitatGroups
        ' Sorting first makes the group numbering below follow alphabetical group text rather than
        ' creation order.
        trvHabitatGroups.Sort()

        Dim rootNode As TreeNode = trvHabitatGroups.Nodes.Item("RootNode")
        For kk As Integer = 0 To rootNode.Nodes.Count - 1
          Dim habitatGroupString As String = rootNode.Nodes(kk).Text
          For jj As Integer = 0 To rootNode.Nodes(kk).Nodes.Count - 1
            Dim selectedString As String = rootNode.Nodes(kk).Nodes.Item(jj).Text
            Dim splitStringArray() As String = selectedString.Split(New String() {": "}, 2, StringSplitOptions.None)
            Dim value As Integer = splitStringArray(0)
            ' No Exit For here, so every class sharing this value gets the group.
            For ii As Integer = 0 To classes.Length - 1
              If classes(ii).classValue = value Then
                classes(ii).reclassification = True
                classes(ii).newName = habitatGroupString
                ' Groups are numbered from 1 by sorted position: groups "Forest" and "Wetland"
                ' give 1 and 2.
                classes(ii).newValue = kk + 1
              End If
            Next ii
          Next jj
        Next kk
      End If
      Return classes
    End Get
  End Property

  Private Sub optSimple_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optSimple.CheckedChanged
    ' Runs only for the option becoming checked; the handler also fires for the option being
    ' unchecked.
    If optSimple.Checked = False Then Exit Sub

    Dim landCoverClasses() As HabitatClassificationSettings.LandCoverClass = _wizard.classesPage.landCoverClasses
    Dim landCoverDict As New Dictionary(Of Integer, Boolean)

    ' The control is built once; on first build, saved settings are the only source of earlier
    ' checks, and only if they were made with this classification type, dataset and field.
    If _simpleClassification Is Nothing Then
      _simpleClassification = New SimpleClassification
      'Make sure there are existing settings to parse
      If _wizard.settings IsNot Nothing AndAlso _wizard.settings.classificationType = Me.classificationType AndAlso _wizard.settings.landCoverDataset = _wizard.datasetPage.landCoverDataset AndAlso _wizard.settings.landCoverValueField = _wizard.classesPage.landCoverValueField Then
        For Each landCover In _wizard.settings.landCoverClasses
          ' Dictionary.Add throws if the settings hold the same class value twice.
          landCoverDict.Add(landCover.classValue, landCover.reclassification)
        Next
      End If
    ElseIf _landCoverDataset = _wizard.datasetPage.landCoverDataset AndAlso _landCoverValueField = _wizard.classesPage.landCoverValueField Then
      ' On later builds the current checks are kept, but only when dataset and field are
      ' unchanged; otherwise the list is rebuilt with nothing checked.
      For Each selectedObject In _simpleClassification.lstLandClasses.CheckedItems
        Dim selectedString As String = selectedObject.ToString
        Dim splitStringArray() As String = selectedString.Split(New String() {": "}, 2, StringSplitOptions.None)
        Dim value As Integer = splitStringArray(0)
        landCoverDict.Add(value, True)
      Next
    End If

    _simpleClassification.lstLandClasses.Items.Clear()
    For ii As Integer = 0 To landCoverClasses.Length - 1
      ' Each class is checked only if its value is in the dictionary and mapped to True; classes
      ' no longer present are dropped.
      _simpleClassification.lstLandClasses.Items.Add(landCoverClasses(ii).classValue & ": " & landCoverClasses(ii).className, If(landCoverDict.ContainsKey(landCoverClasses(ii).classValue), landCoverDict.Item(landCoverClasses(ii).classValue), False))
    Next

    ' Recorded after the comparison above so the next call can tell whether the inputs changed.
    _landCoverDataset = _wizard.datasetPage.landCoverDataset
    _landCoverValueField = _wizard.classesPage.landCoverValueField

    ' Only the active option's control is shown; the others stay alive in their fields with their
    ' state.
    panelClassification.Controls.Clear()
    panelClassification.Controls.Add(_simpleClassification)
    ErrorProvider.Clear()
  End Sub

  Private Sub optUnique_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optUnique.CheckedChanged
    ' Same steps as the Simple handler, applied to the Unique control and its own saved or current
    ' checks.
    If optUnique.Checked = False Then Exit Sub

    Dim landCoverClasses() As HabitatClassificationSettings.LandCoverClass = _wizard.classesPage.landCoverClasses
    Dim landCoverDict As New Dictionary(Of Integer, Boolean)

    If _uniqueClassification Is Nothing Then
      _uniqueClassification = New UniqueClassification
      'Make sure there are existing settings to parse
      If _wizard.settings IsNot Nothing AndAlso _wizard.settings.classificationType = Me.classificationType AndAlso _wizard.settings.landCoverDataset = _wizard.datasetPage.landCoverDataset AndAlso _wizard.settings.landCoverValueField = _wizard.classesPage.landCoverValueField Then
        For Each landCover In _wizard.settings.landCoverClasses
          landCoverDict.Add(landCover.classValue, landCover.reclassification)
        Next
      End If
    ElseIf _landCoverDataset = _wizard.datasetPage.landCoverDataset AndAlso _landCoverValueField = _wizard.classesPage.landCoverValueField Then
      For Each selectedObject In _uniqueClassification.lstLandClasses.CheckedItems
        Dim selectedString As String = selectedObject.ToString
        Dim splitStringArray() As String = selectedString.Split(New String() {": "}, 2, StringSplitOptions.None)
        Dim value As Integer = splitStringArray(0)
        landCoverDict.Add(value, True)
      Next
    End If

    _uniqueClassification.lstLandClasses.Items.Clear()
    For ii As Integer = 0 To landCoverClasses.Length - 1
      _uniqueClassification.lstLandClasses.Items.Add(landCoverClasses(ii).classValue & ": " & landCoverClasses(ii).className, If(landCoverDict.ContainsKey(landCoverClasses(ii).classValue), landCoverDict.Item(landCoverClasses(ii).classValue), False))
    Next

    _landCoverDataset = _wizard.datasetPage.landCoverDataset
    _landCoverValueField = _wizard.classesPage.landCoverValueField

    panelClassification.Controls.Clear()
    panelClassification.Controls.Add(_uniqueClassification)
    ErrorProvider.Clear()
  End Sub

  Private Sub optGrouped_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optGrouped.CheckedChanged
    ' Rebuilds both the list of unassigned classes and the group tree.
    If optGrouped.Checked = False Then Exit Sub

    Dim landCoverClasses() As HabitatClassificationSettings.LandCoverClass = _wizard.classesPage.landCoverClasses
    Dim groupDict As New Dictionary(Of String, Integer)

    If _groupedClassification Is Nothing Then
      _groupedClassification = New GroupedClassification
      'Make sure there are existing settings to parse
      If _wizard.settings IsNot Nothing AndAlso _wizard.settings.classificationType = Me.classificationType AndAlso _wizard.settings.landCoverDataset = _landCoverDataset AndAlso _wizard.settings.landCoverValueField = _landCoverValueField Then
        ' Unlike the other handlers, the saved dataset and field are compared with the values this
        ' page recorded, which the first tryForward call sets to the current ones.
        For Each landCover In _wizard.settings.landCoverClasses
          If landCover.reclassification Then
            'Add to existing grouped classification
            For ii As Integer = 0 To landCoverClasses.Length - 1
              ' Copies the saved grouping onto the matching current class; saved classes absent
              ' from the current list only contribute their group name.
              If landCoverClasses(ii).classValue = landCover.classValue Then
                landCoverClasses(ii).reclassification = landCover.reclassification
                landCoverClasses(ii).newValue = landCover.newValue
                landCoverClasses(ii).newName = landCover.newName
                Exit For
              End If
            Next
            'Add to dictionary
            If Not groupDict.ContainsKey(landCover.newName) Then groupDict.Add(landCover.newName, landCover.newValue)
          End If
        Next
      End If
    ElseIf _landCoverDataset = _wizard.datasetPage.landCoverDataset AndAlso _landCoverValueField = _wizard.classesPage.landCoverValueField Then
      'No need to check for a settings file. (Can't simply or uniquely classify grouped data).
      landCoverClasses = Me.landCoverClasses
      ' With optGrouped already checked, Me.landCoverClasses reads the existing tree, so the
      ' current groups and memberships are carried into the rebuild.
      For ii As Integer = 0 To landCoverClasses.Length - 1
        If landCoverClasses(ii).reclassification AndAlso Not groupDict.ContainsKey(landCoverClasses(ii).newName) Then groupDict.Add(landCoverClasses(ii).newName, landCoverClasses(ii).newValue)
      Next
    End If

    _groupedClassification.lstLandClasses.Items.Clear()
    For ii As Integer = 0 To landCoverClasses.Length - 1
      ' Classes already in a group are left out of the list, so each class appears either in the
      ' list or under a group node.
      If landCoverClasses(ii).reclassification = False Then _groupedClassification.lstLandClasses.Items.Add(landCoverClasses(ii).classValue & ": " & landCoverClasses(ii).className)
    Next

    Dim rootNode As TreeNode = _groupedClassification.trvHabitatGroups.Nodes("RootNode")
    ' The tree is cleared and rebuilt from groupDict, so groups whose classes have all vanished
    ' disappear.
    rootNode.Nodes.Clear()

    For Each group In groupDict.Keys
      Dim groupNode As New TreeNode
      With groupNode
        .Tag = "Group"
        .Text = group
      End With
      rootNode.Nodes.Add(groupNode)

      For ii As Integer = 0 To landCoverClasses.Length - 1
        ' Membership is decided by matching newName to the group text.
        If landCoverClasses(ii).newName = group Then
          Dim classNode As New TreeNode
          classNode.Text = landCoverClasses(ii).classValue & ": " & landCoverClasses(ii).className
          classNode.Tag = "LandClass"
          groupNode.Nodes.Add(classNode)
        End If
      Next ii
    Next

    ' Expanded so every class under each group is visible after the rebuild.
    _groupedClassification.trvHabitatGroups.ExpandAll()

    _landCoverDataset = _wizard.datasetPage.landCoverDataset
    _landCoverValueField = _wizard.classesPage.landCoverValueField

    panelClassification.Controls.Clear()
    panelClassification.Controls.Add(_groupedClassification)
    ErrorProvider.Clear()
  End Sub

  Public Sub New(ByVal wizard As HabitatClassificationWizard)
    InitializeComponent()
    _wizard = wizard
  End Sub

  Public Function checkUserInputs() As Boolean Implements WizardPage.checkUserInputs
    ' Cleared first so only the error from this check remains.
    ErrorProvider.Clear()
    If optSimple.Checked Then
      ' The sub-control for the checked option exists, since checking an option runs its handler,
      ' which creates it.
      If _simpleClassification.lstLandClasses.CheckedItems.Count = 0 Then
        ErrorProvider.SetError(GroupBox2, "Please select at least one land cover type.")
        Return False
      End If
    ElseIf optUnique.Checked Then
      If _uniqueClassification.lstLandClasses.CheckedItems.Count = 0 Then
        ErrorProvider.SetError(GroupBox2, "Please select at least one land cover type.")
        Return False
      End If
    ElseIf optGrouped.Checked Then
      Dim rootNode As TreeNode = _groupedClassification.trvHabitatGroups.Nodes.Item("RootNode")
      ' An empty root means no groups were created.
      If rootNode.Nodes.Count = 0 Then
        ErrorProvider.SetError(GroupBox2, "Please create at least one grouped classification.")
        Return False
      Else
        'Check to verify that one land cover class is not reclassified to more than one habitat group
        Dim landClassDict As New Dictionary(Of Integer, String)
        ' Each group must hold at least one class, and a class value may appear under only one
        ' group; the dictionary records the first group seen for each value.
        For Each groupNode As TreeNode In rootNode.Nodes
          If groupNode.Nodes.Count = 0 Then
            ErrorProvider.SetError(GroupBox2, "Please add at least one land cover class to the Group named: " & groupNode.Text)
            Return False
          End If
          For Each classNode As TreeNode In groupNode.Nodes
            ' Same "value: name" parsing as the landCoverClasses property, here through the VB
            ' Split function.
            Dim splitStringArray() As String = Split(classNode.Text, ": ", 2)
            Dim classValue As Integer = splitStringArray(0)
            If landClassDict.ContainsKey(classValue) Then
              ErrorProvider.SetError(GroupBox2, "Land class """ & classNode.Text & """ cannot be reclassified to two habitat groups """ & landClassDict.Item(classValue) & """ and """ & groupNode.Text & """ at the same time.")
              Return False
            Else
              landClassDict.Add(classValue, groupNode.Text)
            End If
          Next classNode
        Next groupNode
      End If
    Else
      ' Reached when no option is checked.
      ErrorProvider.SetError(GroupBox1, "Please select a classification type.")
      Return False
    End If
    Return True
  End Function

  Public Sub tryForward() Implements WizardPage.tryForward
    ' First call: records the current dataset and field, then checks the saved option; setting
    ' Checked raises that option's handler, which builds and restores the control.
    If Not _initialized Then
      _landCoverDataset = _wizard.datasetPage.landCoverDataset
      _landCoverValueField = _wizard.classesPage.landCoverValueField
      'Initialize the classification type
      If Not _wizard.settings Is Nothing Then
        If Not _wizard.settings.classificationType Is Nothing Then
          Select Case _wizard.settings.classificationType
            Case "Simple"
              optSimple.Checked = True
            Case "Unique"
              optUnique.Checked = True
            Case "Grouped"
              optGrouped.Checked = True
          End Select
        End If
      End If
      _initialized = True
    Else
      ' Later calls rerun the current handler directly so the control reflects a dataset or field
      ' changed on earlier pages; with no option checked nothing runs.
      Select Case Me.classificationType
        Case "Simple"
          optSimple_CheckedChanged(Nothing, Nothing)
        Case "Unique"
          optUnique_CheckedChanged(Nothing, Nothing)
        Case "Grouped"
          optGrouped_CheckedChanged(Nothing, Nothing)
      End Select
    End If
  End Sub

#Region "Tab Key Handles"
  Protected Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)
    ' Outside a modal form, Tab is handled here and focus moves to the next control by hand.
    If Not Me.ParentForm.Modal AndAlso e.KeyCode.Equals(Keys.Tab) Then
      e.Handled = True
      Me.ProcessTabKey(True)
    End If
  End Sub

  Protected Overrides ReadOnly Property ShowFocusCues() As Boolean
    Get
      ' Focus cues are always shown when not modal, so the Tab handling above stays visible.
      If Me.ParentForm.Modal Then
        Return MyBase.ShowFocusCues
      Else
        Return True
      End If
    End Get
  End Property
#End Region

End Class
