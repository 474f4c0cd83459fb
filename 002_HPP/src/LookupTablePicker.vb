Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase

''' <summary>
''' Reads a list of values (classes) and their names either from a lookup table file, in the
''' format PatchClasses writes ("Value, Description" header, then one "value, name" line each), or
''' from the attribute table of a map layer. With a dataset name it reads that layer's table
''' without being shown: the caller sets valueField and nameField and reads valueNames.
''' </summary>
Public Class LookupTablePicker
    Private _pApp As IApplication
    ''' <summary>
    ''' Fixed for the dialog's whole life: it decides which controls the constructor shows and
    ''' whether readValueNames reads _fileRows or _table.
    ''' </summary>
    Private _fromLookupFile As Boolean
    ''' <summary>
    ''' Nothing until a layer with an attribute table has been loaded; btnOK refuses to close in
    ''' layer mode while it is Nothing.
    ''' </summary>
    Private _table As ITable
    ''' <summary>
    ''' Stays Nothing until a file has been read; while it is Nothing, the Shown handler opens the
    ''' browse dialog and btnOK refuses to close.
    ''' </summary>
    Private _lookupFile As String
    ' Lookup file lines as {value text, name text}, and the file's two column names.
    Private _fileRows As New List(Of String())
    ''' <summary>
    ''' Replaced by the header's names in loadLookupFile; readValueNames looks up the chosen fields
    ''' in this array with an exact, case-sensitive comparison.
    ''' </summary>
    Private _fileFields As String() = {"Value", "Description"}
    ''' <summary>
    ''' Only names in this list count as a field: findField checks stored names against it, so a
    ''' stored name that is not here reads back as Nothing.
    ''' </summary>
    Private _valueCandidates As New List(Of String)
    ''' <summary>
    ''' The Integer and SmallInteger fields of the layer, used only by chooseDefaultFields to prefer
    ''' a whole-number value field over a text one.
    ''' </summary>
    Private _integerFields As New List(Of String)
    Private _nameCandidates As New List(Of String)
    Private _valueField As String
    Private _nameField As String
    ''' <summary>
    ''' Cache for valueNames: every change of file, layer or field sets it to Nothing, so the next
    ''' read goes back to the data.
    ''' </summary>
    Private _valueNames As SortedDictionary(Of Integer, String)
    ''' <summary>
    ''' Set while code fills or selects items in the combo boxes, so the SelectedIndexChanged
    ''' handlers ignore those changes instead of overwriting the stored fields or loading the layer
    ''' again.
    ''' </summary>
    Private _loading As Boolean = False
    ''' <summary>
    ''' Set in Load. Before that, refreshPreview does nothing and loadLayer shows no message, so a
    ''' caller that only sets fields and reads valueNames never touches the list view.
    ''' </summary>
    Private _shown As Boolean = False

    Public Sub New(ByVal pApp As IApplication, ByVal datasetName As String, ByVal fromLookupFile As Boolean)
        InitializeComponent()
        _pApp = pApp
        _fromLookupFile = fromLookupFile
        lblLookupFile.Visible = fromLookupFile
        txtLookupFile.Visible = fromLookupFile
        btnBrowse.Visible = fromLookupFile
        lblLayer.Visible = Not fromLookupFile
        cboLayer.Visible = Not fromLookupFile
        If fromLookupFile Then
            Me.Text = "Load Values from Lookup Table"
            ' In file mode each combo box holds only the file's one column, so there is nothing to
            ' choose.
            cboValueField.Enabled = False
            cboNameField.Enabled = False
        Else
            Me.Text = "Compile Values from Attribute Table"
            fillLayers()
            If Not String.IsNullOrEmpty(datasetName) Then
                _loading = True
                ' FindStringExact gives -1 when the name is not listed, which leaves no layer
                ' selected; _loading stops the layer handler from loading the layer a second time.
                cboLayer.SelectedIndex = cboLayer.FindStringExact(datasetName)
                _loading = False
                ' Runs even when the name was not found in the list.
                loadLayer(datasetName)
            End If
        End If
    End Sub

#Region "Properties"
    ''' <summary>
    ''' The name field as spelled in the table, or Nothing when it is not set or not in the table.
    ''' </summary>
    Public Property nameField() As String
        Get
            ' Maps the stored name to the table's spelling without regard to case; for example,
            ' "value" stored while the table has "VALUE" gives "VALUE".
            Return findField(_nameField, _nameCandidates)
        End Get
        Set(ByVal value As String)
            ' Stored as given even when the current table lacks it; the getter then returns
            ' Nothing until a table with that field is loaded.
            _nameField = value
            _valueNames = Nothing
            selectField(cboNameField, value)
        End Set
    End Property

    ''' <summary>
    ''' The value field as spelled in the table, or Nothing when it is not set or not in the table.
    ''' </summary>
    Public Property valueField() As String
        Get
            Return findField(_valueField, _valueCandidates)
        End Get
        Set(ByVal value As String)
            _valueField = value
            _valueNames = Nothing
            selectField(cboValueField, value)
        End Set
    End Property

    ''' <summary>
    ''' Each distinct value of the value field mapped to its name (Nothing without a name field). A
    ''' value that is not a whole number is left out; for a value met twice the first non-blank
    ''' name wins.
    ''' </summary>
    Public ReadOnly Property valueNames() As SortedDictionary(Of Integer, String)
        Get
            ' Read on first use after any change; an error while reading is not caught here
            ' (refreshPreview catches it, btnOK does not).
            If _valueNames Is Nothing Then _valueNames = readValueNames()
            Return _valueNames
        End Get
    End Property
#End Region

    ''' <summary>
    ''' Returns the first candidate equal to name without regard to case; a Nothing name or no match
    ''' gives Nothing.
    ''' </summary>
    Private Shared Function findField(ByVal name As String, ByVal candidates As List(Of String)) As String
        If name Is Nothing Then Return Nothing
        For Each candidate As String In candidates
            If String.Equals(candidate, name, StringComparison.OrdinalIgnoreCase) Then Return candidate
        Next
        Return Nothing
    End Function

    Private Sub selectField(ByVal cbo As ComboBox, ByVal name As String)
        _loading = True
        Dim idx As Integer = -1
        If name IsNot Nothing Then idx = cbo.FindStringExact(name)
        ' When the name is missing and the list starts with the blank entry (the name list in
        ' layer mode), the blank entry is selected, meaning no name field; otherwise -1 clears the
        ' selection. The handler is suppressed, so the stored name is kept.
        If idx < 0 AndAlso cbo.Items.Count > 0 AndAlso cbo.Items(0).ToString = "" Then idx = 0
        cbo.SelectedIndex = idx
        _loading = False
        refreshPreview()
    End Sub

#Region "Reading"
    ''' <summary>
    ''' Returns an empty dictionary, never Nothing, when no value field resolves or there is no data
    ''' to read.
    ''' </summary>
    Private Function readValueNames() As SortedDictionary(Of Integer, String)
        Dim result As New SortedDictionary(Of Integer, String)
        Dim vField As String = Me.valueField
        If vField Is Nothing Then Return result
        Dim nField As String = Me.nameField

        If _fromLookupFile Then
            ' vField and nField come from the one-name candidate lists of the file, so they equal
            ' the names in _fileFields exactly.
            Dim vIdx As Integer = Array.FindIndex(_fileFields, Function(f) f = vField)
            Dim nIdx As Integer = If(nField Is Nothing, -1, Array.FindIndex(_fileFields, Function(f) f = nField))
            For Each row As String() In _fileRows
                addValueName(result, row(vIdx), If(nIdx < 0, Nothing, row(nIdx)))
            Next
        ElseIf _table IsNot Nothing Then
            Dim vIdx As Integer = _table.FindField(vField)
            Dim nIdx As Integer = If(nField Is Nothing, -1, _table.FindField(nField))
            ' A value field missing from the table gives an empty result rather than an error.
            If vIdx < 0 Then Return result
            ' A Nothing query filter selects every row of the table.
            Dim cursor As ICursor = _table.Search(Nothing, False)
            Dim row As IRow = cursor.NextRow()
            While row IsNot Nothing
                Dim name As String = Nothing
                If nIdx >= 0 Then
                    Dim n As Object = row.Value(nIdx)
                    ' Null and blank names become Nothing or "" after trimming, so a later row
                    ' with a real name can still replace them in addValueName.
                    If n IsNot Nothing AndAlso Not IsDBNull(n) Then name = n.ToString.Trim
                End If
                addValueName(result, row.Value(vIdx), name)
                row = cursor.NextRow()
            End While
        End If
        Return result
    End Function

    ''' <summary>
    ''' Text values are trimmed and parsed, for example " 7 " gives 7 and "A" is skipped; other
    ''' values go through CInt, and one that fails to convert is skipped.
    ''' </summary>
    Private Shared Sub addValueName(ByVal result As SortedDictionary(Of Integer, String), ByVal value As Object, ByVal name As String)
        If value Is Nothing OrElse IsDBNull(value) Then Exit Sub
        Dim key As Integer
        If TypeOf value Is String Then
            If Not Integer.TryParse(CStr(value).Trim, key) Then Exit Sub
        Else
            Try
                key = CInt(value)
            Catch ex As Exception
                Exit Sub
            End Try
        End If
        ' The first row with a key fixes it; a later row only fills in a blank name. For example,
        ' rows (3, ""), (3, "Forest"), (3, "Wood") give 3 → "Forest".
        If Not result.ContainsKey(key) Then
            result.Add(key, name)
        ElseIf String.IsNullOrEmpty(result(key)) AndAlso Not String.IsNullOrEmpty(name) Then
            result(key) = name
        End If
    End Sub

    ''' <summary>
    ''' Reads a lookup file: lines "value, name" split at the first comma (or tab when a line has
    ''' no comma), so names may hold commas. A first line whose value is not a number is the
    ''' header naming the two columns. Returns the number of lines whose value is not a number.
    ''' </summary>
    Private Function loadLookupFile(ByVal fileName As String) As Integer
        Dim rows As New List(Of String())
        Dim fields As String() = {"Value", "Description"}
        Dim badLines As Integer = 0
        Dim first As Boolean = True
        ' ReadAllLines throws on a missing or unreadable file; since all state is assigned only
        ' after the loop, a failed read leaves the previous file loaded.
        For Each line As String In IO.File.ReadAllLines(fileName)
            ' Blank lines are skipped and do not use up the one chance for a header line.
            If line.Trim.Length = 0 Then Continue For
            ' A tab separates only in lines without any comma: "3<tab>Grass" splits at the tab,
            ' while "3<tab>Grass, wet" splits at the comma, giving a value that is not a number.
            Dim separator As Char = If(line.IndexOf(","c) < 0 AndAlso line.IndexOf(vbTab) >= 0, ControlChars.Tab, ","c)
            ' At most two parts, so "4, Forest, mixed" gives "4" and "Forest, mixed".
            Dim parts As String() = line.Split({separator}, 2)
            Dim valueText As String = unquote(parts(0))
            Dim nameText As String = If(parts.Length > 1, unquote(parts(1)), "")
            Dim number As Integer
            If Integer.TryParse(valueText, number) Then
                rows.Add(New String() {valueText, nameText})
            ElseIf first Then
                ' For example, "Class, Label" names the columns "Class" and "Label". An empty
                ' value column falls back to "Value", and a name column that is empty or equal to
                ' the value column falls back to "Description".
                fields = New String() {If(valueText = "", "Value", valueText), If(nameText = "" OrElse nameText = valueText, "Description", nameText)}
            Else
                ' A first line that is not a number counts as the header, not as a bad line; a
                ' first line that is a number keeps the default column names.
                badLines += 1
            End If
            first = False
        Next
        _lookupFile = fileName
        _fileRows = rows
        _fileFields = fields
        _valueCandidates = New List(Of String) From {fields(0)}
        _nameCandidates = New List(Of String) From {fields(1)}
        _valueField = fields(0)
        _nameField = fields(1)
        _valueNames = Nothing
        ' Selecting index 0 below would otherwise fire the handlers, which rewrite the stored
        ' fields.
        _loading = True
        cboValueField.Items.Clear()
        cboValueField.Items.Add(fields(0))
        cboValueField.SelectedIndex = 0
        cboNameField.Items.Clear()
        cboNameField.Items.Add(fields(1))
        cboNameField.SelectedIndex = 0
        _loading = False
        Return badLines
    End Function

    ''' <summary>
    ''' For example, "Forest ""old""" in quotes gives Forest "old"; text without a closing quote is
    ''' returned as trimmed.
    ''' </summary>
    Private Shared Function unquote(ByVal text As String) As String
        text = text.Trim
        If text.Length >= 2 AndAlso text.StartsWith("""") AndAlso text.EndsWith("""") Then text = text.Substring(1, text.Length - 2).Replace("""""", """")
        Return text
    End Function

    ''' <summary>
    ''' With no focus map, the list stays empty. Layers are searched with a Nothing UID and
    ''' recursion, so layers inside group layers are listed too, but only valid layers that have an
    ''' attribute table.
    ''' </summary>
    Private Sub fillLayers()
        Dim pMap As IMap = MapUtil.getFocusMap(_pApp)
        If pMap Is Nothing Then Exit Sub
        Dim pEnumLayer As IEnumLayer = pMap.Layers(Nothing, True)
        pEnumLayer.Reset()
        Dim pLayer As ILayer = pEnumLayer.Next()
        While pLayer IsNot Nothing
            If TypeOf pLayer Is IAttributeTable AndAlso pLayer.Valid Then cboLayer.Items.Add(pLayer.Name)
            pLayer = pEnumLayer.Next()
        End While
    End Sub

    ''' <summary>
    ''' Reads the fields of the layer's attribute table, as PatchClasses does: Integer,
    ''' SmallInteger and String fields can hold values, String fields can hold names.
    ''' </summary>
    Private Sub loadLayer(ByVal layerName As String)
        ' All state is cleared first, so a layer that is not found or has no attribute table
        ' leaves no fields and no table.
        _table = Nothing
        _valueCandidates = New List(Of String)
        _integerFields = New List(Of String)
        _nameCandidates = New List(Of String)
        _valueNames = Nothing
        Dim layer As ILayer = MapUtil.GetLayerByName(layerName, _pApp, MapUtil.enumLayerType.All)
        If TypeOf layer Is IAttributeTable Then _table = CType(layer, IAttributeTable).AttributeTable
        If _table IsNot Nothing Then
            For i As Integer = 0 To _table.Fields.FieldCount - 1
                Dim field As IField = _table.Fields.Field(i)
                ' Text fields may serve as the value field (each row is parsed) or as the name
                ' field; whole-number fields only as the value field. Other field types are never
                ' offered.
                If field.Type = esriFieldType.esriFieldTypeString Then
                    _valueCandidates.Add(field.Name)
                    _nameCandidates.Add(field.Name)
                ElseIf field.Type = esriFieldType.esriFieldTypeInteger OrElse field.Type = esriFieldType.esriFieldTypeSmallInteger Then
                    _valueCandidates.Add(field.Name)
                    _integerFields.Add(field.Name)
                End If
            Next
        End If
        _loading = True
        cboValueField.Items.Clear()
        cboValueField.Items.AddRange(_valueCandidates.ToArray)
        ' A value field chosen earlier stays selected when the new table has a field of that name
        ' in any case; otherwise nothing is selected.
        cboValueField.SelectedIndex = cboValueField.FindStringExact(If(Me.valueField, ""))
        cboNameField.Items.Clear()
        ' The blank first entry stands for "no name field", and Math.Max selects it when the
        ' earlier name is not in this table.
        cboNameField.Items.Add("")
        cboNameField.Items.AddRange(_nameCandidates.ToArray)
        cboNameField.SelectedIndex = Math.Max(0, cboNameField.FindStringExact(If(Me.nameField, "")))
        _loading = False
        ' Called from the constructor before the form is shown, a missing table gives no message.
        If _shown AndAlso _table Is Nothing Then MsgBox("Layer """ & layerName & """ has no attribute table.", MsgBoxStyle.Exclamation, Me.Text)
    End Sub

    ''' <summary>
    ''' Picks likely fields when none is chosen yet: a whole-number field named Value (or the first
    ''' whole-number field), and the first text field other than the value field.
    ''' </summary>
    Private Sub chooseDefaultFields()
        ' For example, integer fields {"COUNT", "VALUE"} give "VALUE"; with no integer fields the
        ' first text field is used. Setting the property also selects the combo item and refreshes
        ' the preview.
        If Me.valueField Is Nothing Then
            Dim pick As String = findField("Value", _integerFields)
            If pick Is Nothing AndAlso _integerFields.Count > 0 Then pick = _integerFields(0)
            If pick Is Nothing AndAlso _valueCandidates.Count > 0 Then pick = _valueCandidates(0)
            If pick IsNot Nothing Then Me.valueField = pick
        End If
        If Me.nameField Is Nothing Then
            For Each candidate As String In _nameCandidates
                ' Both sides use the table's spelling, so the exact comparison keeps the name
                ' field from repeating the value field.
                If candidate <> Me.valueField Then
                    Me.nameField = candidate
                    Exit For
                End If
            Next
        End If
    End Sub
#End Region

#Region "Dialog"
    Private Sub refreshPreview()
        If Not _shown Then Exit Sub
        lvwValues.BeginUpdate()
        lvwValues.Items.Clear()
        Try
            ' Reading valueNames here may read the whole table.
            For Each pair As KeyValuePair(Of Integer, String) In Me.valueNames
                lvwValues.Items.Add(New ListViewItem(New String() {pair.Key.ToString, If(pair.Value, "")}))
            Next
        Catch ex As Exception
            ' On error an empty result is cached, so later reads, including btnOK's, see no values
            ' rather than failing again.
            _valueNames = New SortedDictionary(Of Integer, String)
            AppUtil.reportException(ex, "An error occurred while reading the values.", Nothing, Nothing, Nothing)
        Finally
            lvwValues.EndUpdate()
        End Try
        lblCount.Text = lvwValues.Items.Count & " value(s)"
    End Sub

    Private Sub LookupTablePicker_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Set before chooseDefaultFields, so its property setters refresh the preview.
        _shown = True
        If Not _fromLookupFile Then chooseDefaultFields()
        refreshPreview()
    End Sub

    Private Sub LookupTablePicker_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        ' In file mode the file chooser opens by itself as soon as the dialog appears.
        If _fromLookupFile AndAlso _lookupFile Is Nothing Then btnBrowse.PerformClick()
    End Sub

    Private Sub btnBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBrowse.Click
        Dim dialog As New OpenFileDialog
        With dialog
            .Title = "Open Lookup Table"
            .Filter = "Lookup tables (*.csv;*.txt)|*.csv;*.txt|Comma separated values (*.csv)|*.csv|Text files (*.txt)|*.txt|All files (*.*)|*.*"
            If _lookupFile IsNot Nothing Then .FileName = _lookupFile
        End With
        ' Cancelling keeps the file already loaded.
        If dialog.ShowDialog(Me) <> DialogResult.OK Then Exit Sub
        Try
            Dim badLines As Integer = loadLookupFile(dialog.FileName)
            txtLookupFile.Text = dialog.FileName
            refreshPreview()
            ' Shown after the preview has been filled.
            If badLines > 0 Then MsgBox(badLines & " line(s) of the lookup table do not start with a whole number and were skipped.", MsgBoxStyle.Exclamation, Me.Text)
        Catch ex As Exception
            AppUtil.reportException(ex, "An error occurred while reading the lookup table.", Nothing, Nothing, Nothing)
        End Try
    End Sub

    Private Sub cboLayer_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboLayer.SelectedIndexChanged
        If _loading OrElse cboLayer.SelectedIndex < 0 Then Exit Sub
        loadLayer(cboLayer.Text)
        ' Before Load the caller sets the fields itself; once shown, empty fields get defaults.
        If _shown Then chooseDefaultFields()
        refreshPreview()
    End Sub

    Private Sub cboValueField_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboValueField.SelectedIndexChanged
        If _loading Then Exit Sub
        ' -1 means no selection, which stores Nothing.
        _valueField = If(cboValueField.SelectedIndex < 0, Nothing, cboValueField.Text)
        _valueNames = Nothing
        refreshPreview()
    End Sub

    Private Sub cboNameField_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboNameField.SelectedIndexChanged
        If _loading Then Exit Sub
        ' The blank entry stores Nothing, meaning no name field.
        _nameField = If(cboNameField.Text = "", Nothing, cboNameField.Text)
        _valueNames = Nothing
        refreshPreview()
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Dim problem As String = Nothing
        ' The checks run in this order, and only the first problem is reported; the dialog stays
        ' open until all pass.
        If _fromLookupFile AndAlso _lookupFile Is Nothing Then
            problem = "Please choose a lookup table file."
        ElseIf Not _fromLookupFile AndAlso _table Is Nothing Then
            problem = "Please select a map layer with an attribute table."
        ElseIf Me.valueField Is Nothing Then
            problem = "Please select a value field."
        ElseIf Me.valueNames.Count = 0 Then
            problem = "No whole-number values were found in the value field."
        End If
        If problem IsNot Nothing Then
            MsgBox(problem, MsgBoxStyle.Exclamation, Me.Text)
            Exit Sub
        End If
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub
#End Region
End Class
