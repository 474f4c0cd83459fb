' Provides a wizard page for choosing a land cover layer's value field and optional name field,
' and for building the list of land cover classes (value and name) from them. tryForward fills
' both combo boxes from the dataset chosen on the wizard's dataset page. Each value field
' selection asks a LookupTablePicker for a value-to-name dictionary, and updateValueNames turns
' that dictionary into list rows. The buttons reload names from other tables, save the list as
' CSV, or create a new integer value field numbered from a string name field. The combo boxes, the
' list and the _initialized flag are state shared by all these handlers, and later wizard steps
' read the result through the three read-only properties.
Option Strict Off
Option Explicit On

Imports System.IO

Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.DataSourcesOleDB
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.ADF
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Display

Public Class PatchClasses
    Inherits System.Windows.Forms.UserControl
    Implements WizardPage

    ''' <summary>
    ''' Set on the first tryForward so that later visits only reload the fields when the dataset
    ''' page names a different dataset.
    ''' </summary>
    Dim _initialized As Boolean = False
    Dim _wizard As HabitatClassificationWizard = Nothing

#Region "Class Properties"
    Public ReadOnly Property landCoverValueField() As String
        Get
            ' Index 0 is the blank entry that setLandCoverDataset inserts first, so only an index
            ' above 0 means a real field; both 0 and -1 give Nothing.
            If cbxValueField.SelectedIndex > 0 Then
                Return Me.cbxValueField.Text
            Else
                Return Nothing
            End If
        End Get
    End Property

    Public ReadOnly Property landCoverNameField() As String
        Get
            ' A name field is reported only together with a value field, so callers never get a
            ' name without a value.
            If cbxValueField.SelectedIndex > 0 AndAlso cbxNameField.SelectedIndex > 0 Then
                Return Me.cbxNameField.Text
            Else
                Return Nothing
            End If
        End Get
    End Property

    Public ReadOnly Property landCoverClasses() As HabitatClassificationSettings.LandCoverClass()
        Get
            ' Gives Nothing rather than an empty array when there is no value field or the list is
            ' empty.
            If landCoverValueField Is Nothing OrElse lstLandCoverClasses.Items.Count = 0 Then
                Return Nothing
            End If

            Dim listLandCoverClasses(lstLandCoverClasses.Items.Count - 1) As HabitatClassificationSettings.LandCoverClass
            Dim i As Integer
            For i = 0 To lstLandCoverClasses.Items.Count - 1
                listLandCoverClasses(i) = New HabitatClassificationSettings.LandCoverClass()
                ' Each list row's text is an integer class value written by updateValueNames, and
                ' column 1 holds its name, possibly "".
                listLandCoverClasses(i).classValue = CInt(lstLandCoverClasses.Items(i).Text)
                listLandCoverClasses(i).className = lstLandCoverClasses.Items(i).SubItems(1).Text
            Next i

            Return listLandCoverClasses
        End Get
    End Property

#End Region


    Public Sub New(ByVal wizard As HabitatClassificationWizard)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        _wizard = wizard
    End Sub

    ''' <summary>
    ''' Handles three cases: no value field is selected, so the error is flagged; the name field was
    ''' cleared, so the names are blanked but the values stay; or both are set, so the whole list is
    ''' rebuilt through the value field handler.
    ''' </summary>
    Private Sub cbxNameField_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbxNameField.SelectedIndexChanged
        If Me.landCoverValueField Is Nothing Then
            errorProvider.SetError(Me.cbxValueField, "Please select a value field.")
        ElseIf Me.landCoverNameField Is Nothing Then
            Dim listViewItem As ListViewItem
            For Each listViewItem In lstLandCoverClasses.Items
                listViewItem.SubItems(1).Text = ""
            Next listViewItem
        Else
            Call cbxValueField_SelectedIndexChanged(Nothing, Nothing)
        End If
    End Sub

    Private Sub cbxValueField_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbxValueField.SelectedIndexChanged
        ' The list is cleared first so that updateValueNames takes its empty-list branch and makes
        ' one row per key.
        lstLandCoverClasses.Items.Clear()

        If cbxValueField.SelectedIndex > 0 Then
            Dim lookupTable As New LookupTablePicker(_wizard._pApp, Me.txtLandCoverDataset.Text, False)
            If Not Me.landCoverNameField Is Nothing Then
                lookupTable.nameField = Me.landCoverNameField
            End If
            lookupTable.valueField = Me.landCoverValueField
            'If let's say the valuefield was created on the patchclasses page
            'then since the cbxvaluefield does not have that valuefield the sel
            'index will be -1
            If lookupTable.valueField Is Nothing Then
                ' Setting the index to -1 fires this handler again, and that pass takes the else
                ' branch, which disables the buttons and sets the error.
                cbxValueField.SelectedIndex = -1
                Exit Sub
            Else
                If lookupTable.nameField Is Nothing Then
                    cbxNameField.SelectedIndex = -1
                End If
            End If
            Me.updateValueNames(lookupTable.valueNames)

            btnCompileFromAttributeTable.Enabled = True
            btnLoadFromLookupTable.Enabled = True
            btnSaveAsTable.Enabled = True

            errorProvider.SetError(Me.cbxValueField, Nothing)
        Else
            btnCompileFromAttributeTable.Enabled = False
            btnLoadFromLookupTable.Enabled = False
            btnSaveAsTable.Enabled = False

            errorProvider.SetError(Me.cbxValueField, "Please select a value field.")
        End If
    End Sub

    ''' <summary>
    ''' When the list already has rows, for example after a lookup table is loaded, the names are
    ''' replaced only if every listed value is a key in v2n. With rows 1, 2, 3 and keys 1 and 2, the
    ''' user is warned and nothing changes. Extra keys are ignored. When the list is empty, one row
    ''' is added per key in ascending order.
    ''' </summary>
    Private Sub updateValueNames(ByVal v2n As SortedDictionary(Of Integer, String))
        Dim key As Integer
        If Not Me.landCoverValueField Is Nothing Then

            If lstLandCoverClasses.Items.Count > 0 Then

                For Each listViewItem As ListViewItem In lstLandCoverClasses.Items
                    If Not v2n.ContainsKey(CInt(listViewItem.Text)) Then
                        MsgBox("The specified lookup table does not seem to be consistent" + ControlChars.NewLine + _
                              "with the unique values of the selected value field.", _
                              MsgBoxStyle.Exclamation, "Warning")
                        Exit Sub
                    End If
                Next listViewItem

                For Each listViewItem As ListViewItem In lstLandCoverClasses.Items
                    If listViewItem.SubItems.Count < 2 Then
                        listViewItem.SubItems.Add(v2n.Item(CInt(listViewItem.Text)))
                    Else
                        listViewItem.SubItems(1).Text = v2n.Item(CInt(listViewItem.Text))
                    End If
                Next listViewItem

            Else

                For Each key In v2n.Keys

                    Dim listViewItem As New ListViewItem
                    listViewItem.Text = key.ToString
                    Dim name As String = v2n.Item(key)
                    ' A null or whitespace-only name is shown as "", so every row has a column 1
                    ' for landCoverClasses and the editors to read.
                    If name Is Nothing OrElse name.Trim.Length = 0 Then
                        listViewItem.SubItems.Add("")
                    Else
                        listViewItem.SubItems.Add(name)
                    End If
                    lstLandCoverClasses.Items.Add(listViewItem)
                Next key

            End If

        End If
    End Sub

    ''' <summary>
    ''' Only the value field is required; the name field and the class names may be left blank.
    ''' </summary>
    Public Function checkUserInputs() As Boolean Implements WizardPage.checkUserInputs
        errorProvider.Clear()
        If cbxValueField.SelectedIndex <= 0 Then
            errorProvider.SetError(Me.cbxValueField, "Please select the land cover value field.")
            Return False
        End If
        Return True
    End Function

    Public Sub tryForward() Implements WizardPage.tryForward
        If Not _initialized Then
            Me.setLandCoverDataset(_wizard.datasetPage.landCoverDataset)

            ' For backward page traversal
            If Not _wizard.settings Is Nothing _
                AndAlso _wizard.settings.landCoverDataset = Me.txtLandCoverDataset.Text Then
                ' Selecting the saved value field fires its change handler, which rebuilds the
                ' list. The name field selection then does the same before the saved names are
                ' laid on top.
                Me.cbxValueField.SelectedIndex = Me.cbxValueField.FindStringExact(_wizard.settings.landCoverValueField)
                Me.cbxNameField.SelectedIndex = Me.cbxNameField.FindStringExact(_wizard.settings.landCoverNameField)
                ' The saved names are applied only if both saved fields were found exactly in the
                ' new combo contents.
                If Me.cbxValueField.Text = _wizard.settings.landCoverValueField _
                    AndAlso Me.cbxNameField.Text = _wizard.settings.landCoverNameField Then
                    Dim listViewItem As ListViewItem
                    Dim value As Integer
                    Dim landCoverClass As HabitatClassificationSettings.LandCoverClass
                    For Each listViewItem In lstLandCoverClasses.Items
                        value = CInt(listViewItem.Text)
                        ' Each row is matched by value against every saved class, so rows with no
                        ' saved match keep the names from the lookup.
                        For Each landCoverClass In _wizard.settings.landCoverClasses
                            If value = landCoverClass.classValue Then
                                listViewItem.SubItems(1).Text = landCoverClass.className
                            End If
                        Next landCoverClass
                    Next listViewItem
                End If
            End If

            _initialized = True
        Else
            If Me.txtLandCoverDataset.Text <> _wizard.datasetPage.landCoverDataset Then
                Me.setLandCoverDataset(_wizard.datasetPage.landCoverDataset)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Does nothing when the dataset is unchanged, so the user's selections and edited names
    ''' survive moving back and forth between pages.
    ''' </summary>
    Private Sub setLandCoverDataset(ByVal landCoverDataset As String)
        If Me.txtLandCoverDataset.Text <> landCoverDataset Then
            Me.txtLandCoverDataset.Text = landCoverDataset
            lstLandCoverClasses.Items.Clear()
            Me.cbxValueField.Items.Clear()
            Me.cbxValueField.Items.Add("")
            Me.cbxNameField.Items.Clear()
            Me.cbxNameField.Items.Add("")

            Dim layer As ILayer = MapUtil.GetLayerByName(landCoverDataset, _wizard._pApp, MapUtil.enumLayerType.All)
            Dim table As ITable = CType(layer, IAttributeTable).AttributeTable

            Dim fieldIndex As Integer
            Dim field As IField
            For fieldIndex = 0 To table.Fields.FieldCount - 1
                field = table.Fields.Field(fieldIndex)
                ' String fields are offered as both name and value fields. Integer and small
                ' integer fields are offered only as value fields.
                If field.Type = esriFieldType.esriFieldTypeString Then
                    cbxNameField.Items.Add(field.Name)
                    cbxValueField.Items.Add(field.Name)
                ElseIf field.Type = esriFieldType.esriFieldTypeInteger _
                    OrElse field.Type = esriFieldType.esriFieldTypeSmallInteger Then
                    cbxValueField.Items.Add(field.Name)
                End If
            Next fieldIndex
        End If
    End Sub

    Private Sub btnLoadFromLookupTable_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnLoadFromLookupTable.Click
        Dim lookupTable As New LookupTablePicker(_wizard._pApp, Nothing, True)
        If lookupTable.ShowDialog() = DialogResult.OK Then
            Dim v2n As SortedDictionary(Of Integer, String) = lookupTable.valueNames
            ' Clearing the name field fires its handler, which blanks the names. updateValueNames
            ' then fills in the names from the picked table, and the cleared name field stops a
            ' later rebuild from overwriting them.
            If Me.cbxNameField.SelectedIndex > 0 Then
                Me.cbxNameField.SelectedIndex = -1
            End If
            Me.updateValueNames(v2n)
        End If
    End Sub

    Private Sub btnCompileFromAttributeTable_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCompileFromAttributeTable.Click
        Dim lookupTable As New LookupTablePicker(_wizard._pApp, Nothing, False)
        If lookupTable.ShowDialog() = DialogResult.OK Then
            Dim v2n As SortedDictionary(Of Integer, String) = lookupTable.valueNames
            If Me.cbxNameField.SelectedIndex > 0 Then
                Me.cbxNameField.SelectedIndex = -1
            End If
            Me.updateValueNames(v2n)
        End If
    End Sub

    Private Sub btnSaveAsTable_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSaveAsTable.Click
        Dim dialog As New SaveFileDialog
        With dialog
            .InitialDirectory = System.IO.Directory.GetCurrentDirectory()
            .Filter = "Comma separated values (*.csv)|*.csv|Text files (*.txt)|*.txt"
            .FileName = "MyLookupTable.csv"
        End With

        If dialog.ShowDialog() = DialogResult.OK Then
            Try
                ' Closing the writer also closes the stream that the dialog opened. Any failure is
                ' reported, and the list is left as it was.
                Dim writer As New StreamWriter(dialog.OpenFile())
                writer.WriteLine("Value, Description")
                Dim listViewItem As ListViewItem
                For Each listViewItem In lstLandCoverClasses.Items
                    ' Each class is written as one line, e.g. "3, Wetland", under the header line. A
                    ' description holding a comma or a quote is quoted as in CSV, so "Marsh, wet" stays
                    ' one column.
                    Dim description As String = listViewItem.SubItems(1).Text
                    If description.Contains(",") OrElse description.Contains("""") Then description = """" + description.Replace("""", """""") + """"
                    writer.WriteLine(listViewItem.Text + ", " + description)
                Next listViewItem
                writer.Flush()
                writer.Close()
            Catch ex As Exception
                AppUtil.reportException(ex, "An error occurred while saving the lookup table.", Nothing, Nothing, Nothing)
            End Try
        End If
    End Sub

    Private Sub lstLandCoverClasses_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstLandCoverClasses.DoubleClick
        ' Only a single selected row is edited. If the editor is cancelled, the current name is
        ' kept.
        If lstLandCoverClasses.SelectedItems.Count = 1 Then

            Dim editor As New SingleValueEditor()

            With editor
                .Text = "Class Name Editor"
                .description = "Description for value """ + lstLandCoverClasses.SelectedItems(0).Text + """:"
                .value = lstLandCoverClasses.SelectedItems(0).SubItems(1).Text
            End With

            If editor.ShowDialog() = DialogResult.OK Then
                lstLandCoverClasses.SelectedItems(0).SubItems(1).Text = editor.value
            End If

        End If
    End Sub

    Protected Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)
        ' When the page sits in a non-modal form, Tab is handled here and moves focus to the next
        ' control.
        If (Not Me.ParentForm.Modal) AndAlso e.KeyCode.Equals(Keys.Tab) Then
            e.Handled = True
            Me.ProcessTabKey(True)
        End If
    End Sub

    Protected Overrides ReadOnly Property ShowFocusCues() As Boolean
        Get
            ' Focus cues are always drawn in a non-modal parent and follow the default in a modal
            ' one.
            If Me.ParentForm.Modal Then
                Return MyBase.ShowFocusCues
            Else
                Return True
            End If
        End Get
    End Property

    Private Sub btnGenerateValues_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGenerateValues.Click
        If cbxNameField.SelectedIndex <= 0 Then
            MsgBox("Please select a name field based on which unique values will be generated.")
            Exit Sub
        End If

        Dim nameField As String = Me.cbxNameField.Text

        Dim valueFieldPrefix As String = "Value"
        Dim layer As ILayer = MapUtil.GetLayerByName(txtLandCoverDataset.Text, _wizard._pApp, MapUtil.enumLayerType.All)
        Dim table As ITable = CType(layer, IAttributeTable).AttributeTable
        Dim valueField As String
        Dim suffix As Integer = 1
        ' Proposes the first free field name, trying Value, then Value_2, up to Value_999. If
        ' Value and Value_2 already exist, Value_3 is suggested.
        Do
            If suffix = 1 Then
                valueField = valueFieldPrefix
            Else
                valueField = valueFieldPrefix + "_" + suffix.ToString
            End If

            If table.FindField(valueField) < 0 Then
                valueFieldPrefix = valueField
                Exit Do
            End If

            suffix += 1
        Loop While suffix <= 999

        Dim inputBox As New SingleValueEditor
        With inputBox
            .Text = "Field Name Editor"
            .description = "Value field to be generated from """ + nameField + """:"
            .validator = New System.Text.RegularExpressions.Regex("^[a-zA-Z][a-zA-Z0-9_]*$")
            .warning = "Field name should: " + ControlChars.NewLine _
                     + "    - start with a letter, " + ControlChars.NewLine _
                     + "    - consist of letters, digits, and underscores, and " + ControlChars.NewLine _
                     + "    - have up to 10 characters. "
            .value = valueFieldPrefix
        End With

        ' The dialog is shown again until the user cancels or enters a name that the table does
        ' not already have.
        While True
            If inputBox.ShowDialog() <> Windows.Forms.DialogResult.OK Then
                Exit Sub
            End If

            If table.FindField(inputBox.value.Trim()) >= 0 Then
                MsgBox("Field name """ + inputBox.value.Trim() + """ already exists.  Please try again.")
            Else
                valueFieldPrefix = inputBox.value
                Exit While
            End If
        End While

        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        ' The count is one step for each of the five labelled Advance calls, plus one per row for
        ' each of the two passes over the table. A table of 100 rows gives 205 steps.
        Dim MaxToAdd As Integer = 5 + 2 * table.RowCount(Nothing)
        Dim addProgressBar As New ProgressHelper(MaxToAdd, "Creating Value Field from Name Field", Me._wizard.Handle.ToInt32(), Nothing)
        Dim cursor As ICursor = Nothing
        Try
            addProgressBar.Advance("Creating the value field...")
            Dim newField As IField = MapUtil.TableUtil.CreateField(valueFieldPrefix, ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeInteger, 80, 2, valueFieldPrefix)

            Try
                table.AddField(newField)
            Catch ex As Exception
                ' The add error is wrapped with a permission hint. The outer Catch then reports
                ' it, and the Finally block still cleans up.
                Throw New Exception("Please make sure the data set is not read only and you have permission to modify it.  Cannot add value field: " + valueFieldPrefix + " because: " + ex.Message, ex)
            End Try

            ' The index of the new field is looked up only after AddField, because it does not
            ' exist before then.
            Dim nameIndex As Integer = table.FindField(nameField), valueIndex As Integer = table.FindField(valueFieldPrefix)

            addProgressBar.Advance("Querying unique names...")

            Dim uniqueValues As New SortedDictionary(Of String, Integer)
            cursor = table.Search(Nothing, True)
            Dim row As IRow = cursor.NextRow()
            Dim key As String
            While Not row Is Nothing
                addProgressBar.Advance(Nothing)
                ' Names are trimmed, so "Forest" and " Forest " count as one name.
                key = row.Value(nameIndex).ToString().Trim()
                If uniqueValues.ContainsKey(key) Then
                    uniqueValues(key) += 1
                Else
                    uniqueValues.Add(key, 1)
                End If
                row = cursor.NextRow()
            End While

            addProgressBar.Advance("Mapping names to values...")

            Dim valueLookupTable As New Dictionary(Of String, Integer)
            Dim identifier As Integer = 1
            ' The keys come in sorted order, so values are given alphabetically from 1. A blank
            ' name always gets 0. For names "Water", "", "Forest", the mapping is "" to 0, Forest
            ' to 1 and Water to 2.
            For Each key In uniqueValues.Keys
                If key = "" Then
                    valueLookupTable.Add(key, 0)
                Else
                    valueLookupTable.Add(key, identifier)
                    identifier += 1
                End If
            Next key

            addProgressBar.Advance("Updating the value field...")

            ' The search cursor is released before the update cursor replaces it in the same
            ' variable. The Finally block then releases only the update cursor.
            If Runtime.InteropServices.Marshal.IsComObject(cursor) Then Runtime.InteropServices.Marshal.FinalReleaseComObject(cursor)
            cursor = table.Update(Nothing, True)
            row = cursor.NextRow()
            While Not row Is Nothing
                addProgressBar.Advance(Nothing)
                key = row.Value(nameIndex).ToString().Trim()
                ' Each row's trimmed name was collected in the first pass, so the lookup finds a
                ' key for every row.
                row.Value(valueIndex) = valueLookupTable(key)
                row.Store()
                row = cursor.NextRow()
            End While

            addProgressBar.Advance("Setting the value field...")

            ' Selecting the new field fires the value field handler, which builds the class list
            ' from it. The field is integer, so it is not added to the name field list.
            Me.cbxValueField.Items.Add(valueFieldPrefix)
            Me.cbxValueField.SelectedIndex = Me.cbxValueField.FindStringExact(valueFieldPrefix)

        Catch ex As Exception
            AppUtil.reportException(ex, "Unable to create/populate the value field.", Nothing, Nothing, Nothing)
        Finally
            If Not cursor Is Nothing AndAlso Runtime.InteropServices.Marshal.IsComObject(cursor) Then Runtime.InteropServices.Marshal.FinalReleaseComObject(cursor)
            If Runtime.InteropServices.Marshal.IsComObject(table) Then Runtime.InteropServices.Marshal.FinalReleaseComObject(table)
            If Runtime.InteropServices.Marshal.IsComObject(layer) Then Runtime.InteropServices.Marshal.FinalReleaseComObject(layer)
            ' Runs on both success and failure, so the progress dialog and the wait cursor never
            ' stay up.
            addProgressBar.KillDialog()
            System.Windows.Forms.Cursor.Current = Cursors.Default
        End Try
    End Sub

End Class
