' Runs a map-analysis form that charts one field of a chosen feature layer, shows summary
' statistics and builds SQL-style where clauses that select, filter or export features. Picking a
' layer fills the field list, and picking a field goes through ChangeFields, which draws the chart
' with CreateChart and fills the All statistics with FillStats. Range drags on a numeric
' histogram, or clicks on a text bar chart, go to AttributeQuery, which selects features, records
' the clause in m_strWhereClause and fills the Selected statistics. The query box can be verified,
' applied as a layer definition expression, or saved as a new feature class with an optional PDF
' report. m_booFieldIsText is set by CreateChart and decides how every later handler and
' statistics routine behaves, so CreateChart must run before them for the current field.
Imports System.Text
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geometry
Imports System.Windows.Forms
Imports System.Drawing
Imports System.IO
Imports Dundas.Charting.WinControl
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.ADF
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.esriSystem

Public Class DataExplorerForm

#Region "Class Level Variables"
    ''' <summary>
    ''' The host application handle; the map document and focus map below are read from it once, in
    ''' the constructor.
    ''' </summary>
    Private m_pApplication As IApplication
    Private m_pMap As IMap
    Private m_pMxDoc As IMxDocument
    ''' <summary>
    ''' The last where clause built by AttributeQuery. btnQuery_Click copies it into the query box,
    ''' and ClearMapSelection empties it.
    ''' </summary>
    Private m_strWhereClause As String
    ''' <summary>
    ''' Name of the layer whose fields are loaded. cboLayerName_SelectedIndexChanged compares it
    ''' with the new choice to find a definition query that would be left behind.
    ''' </summary>
    Private m_strCurrentLayer As String
    ''' <summary>
    ''' Red, green and blue of the map selection colour, in elements 0 to 2. They colour the
    ''' highlighted text bar and are passed to the histogram helper.
    ''' </summary>
    Private m_intColors As Integer()
    ''' <summary>
    ''' True while a non-empty numeric range is selected on the chart; cmdQuery.Enabled follows it.
    ''' </summary>
    Private m_booSelectionRange As Boolean = False
    Private m_booIn As Boolean = True
    ''' <summary>
    ''' Set by CreateChart: True when the charted field is a string field. It picks between the
    ''' bar-chart and histogram paths and between "n/a" and numeric statistics.
    ''' </summary>
    Private m_booFieldIsText As Boolean = False
    Private _fullWidth As Integer
    Private _fullHeight As Integer
    ''' <summary>
    ''' Trimmed query texts that passed TestQuery and were exported. FormClosing reads it to know
    ''' whether the current query was kept, and ToString lists it.
    ''' </summary>
    Private _savedQueries As New List(Of String)
#End Region

#Region "Conversion Methods"
    ''' <summary>
    ''' Builds a multi-line, tab-indented snapshot of the form's state: map, layer, field, range,
    ''' mode, both statistics columns, query and saved queries. It is passed as the detail text to
    ''' AppUtil.reportException when saving or reporting fails.
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim s As New StringBuilder

        s.AppendLine("Data Explorer[")
        s.Append(vbTab).Append("Map: ")

        ' The map name line is left blank when no map was found, so the rest of the layout stays
        ' the same.
        If Not m_pMap Is Nothing Then
            s.AppendLine(m_pMap.Name)
        Else
            s.AppendLine()
        End If
        s.Append(vbTab).Append("Selected Layer: ").AppendLine(Me.cboLayerName.Text)
        s.Append(vbTab).Append("Selected Field: ").AppendLine(Me.cboFieldNames.Text)
        s.Append(vbTab).Append("Is Text Field: ").AppendLine(m_booFieldIsText)
        s.Append(vbTab).Append("Is Selection Range: ").AppendLine(m_booSelectionRange)
        s.Append(vbTab).Append("Min: ").Append(txtMin.Text).Append(", Max: ").AppendLine(txtMax.Text)
        s.Append(vbTab).Append("Select Data: ").AppendLine(optSelect.Checked.ToString)
        s.Append(vbTab).Append("Zoom In: ").AppendLine(optZoomIn.Checked.ToString)
        s.Append(vbTab).AppendLine("Statistics:")
        s.Append(vbTab).Append(vbTab).Append(vbTab).Append("All").Append(vbTab).AppendLine("Selected (Features)")
        s.Append(vbTab).Append(vbTab).Append("Count:").Append(vbTab).Append(Me.lblCount.Text).Append(vbTab).AppendLine(Me.lblCountSel.Text)
        s.Append(vbTab).Append(vbTab).Append("Min:").Append(vbTab).Append(Me.lblMin.Text).Append(vbTab).AppendLine(Me.lblMinSel.Text)
        s.Append(vbTab).Append(vbTab).Append("Max:").Append(vbTab).Append(Me.lblMax.Text).Append(vbTab).AppendLine(Me.lblMaxSel.Text)
        s.Append(vbTab).Append(vbTab).Append("Sum:").Append(vbTab).Append(Me.lblSum.Text).Append(vbTab).AppendLine(Me.lblSumSel.Text)
        s.Append(vbTab).Append(vbTab).Append("Mean:").Append(vbTab).Append(Me.lblMean.Text).Append(vbTab).AppendLine(Me.lblMeanSel.Text)
        s.Append(vbTab).Append(vbTab).Append("Median:").Append(vbTab).Append(Me.lblMedian.Text).Append(vbTab).AppendLine(Me.lblMedianSel.Text)
        s.Append(vbTab).Append(vbTab).Append("StdDev:").Append(vbTab).Append(Me.lblStdDev.Text).Append(vbTab).AppendLine(Me.lblStdDevSel.Text)
        s.Append(vbTab).Append("Query: ").AppendLine(Me.txtQuery.Text)
        s.Append(vbTab).Append("Where Clause: ").AppendLine(m_strWhereClause)
        s.Append(vbTab).AppendLine("Saved Queries: ")
        ' Saved queries are numbered from 1, e.g. two entries print as "1: ..." and "2: ...".
        If _savedQueries.Count > 0 Then
            For index As Integer = 0 To _savedQueries.Count - 1
                s.Append(vbTab).Append(vbTab).Append(index + 1).Append(": ").AppendLine(_savedQueries(index))
            Next
        End If
        s.AppendLine("]")

        Return s.ToString
    End Function

#End Region

#Region "Constructor"
    ''' <summary>
    ''' Requires an application whose Document is a map document, because the constructor casts it
    ''' to IMxDocument and reads its focus map at once.
    ''' </summary>
    Public Sub New(ByVal app As IApplication)
        InitializeComponent()

        Me.m_pApplication = app
        Me.m_pMxDoc = Me.m_pApplication.Document
        Me.m_pMap = Me.m_pMxDoc.FocusMap

        Dim pRGBColor As ESRI.ArcGIS.Display.IRgbColor
        ' The selection colour is read once here, so a change to the map's selection colour later
        ' does not reach this form.
        pRGBColor = MapUtil.ReturnMapSelectionColor(Me.m_pApplication)
        ReDim Me.m_intColors(3)
        Me.m_intColors(0) = pRGBColor.Red
        Me.m_intColors(1) = pRGBColor.Green
        Me.m_intColors(2) = pRGBColor.Blue

        MapUtil.AddFeatureLayerToComboBox(Me.cboLayerName, m_pMap, ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryAny)
        ' Selecting the first layer fills its fields through cboLayerName_SelectedIndexChanged.
        If Me.cboLayerName.Items.Count > 0 Then Me.cboLayerName.SelectedIndex = 0

        ' Shows the start of the statement that the query box completes, e.g. "Select * FROM
        ' Parcels Where".
        lblSelect.Text = "Select * FROM " & cboLayerName.Text & " Where"
    End Sub
#End Region

#Region "Data Chart"
    ''' <summary>
    ''' Handles only the zoom-reset button on an axis scrollbar. Marking the event handled stops the
    ''' chart's own handling of the click.
    ''' </summary>
    Private Sub chrtHistogram_AxisScrollBarClicked(ByVal sender As System.Object, ByVal e As Dundas.Charting.WinControl.ScrollBarEventArgs) Handles chrtHistogram.AxisScrollBarClicked
        ' Check if zoom reset button was pressed
        If (e.ButtonType = ScrollBarButtonType.ZoomReset) Then
            e.Handled = True

            ' Reset Zoom and selections
            chrtHistogram.ChartAreas("Default").AxisX.View.ZoomReset()
            chrtHistogram.ChartAreas("Default").AxisY.View.ZoomReset()

            ' Panel2 is the panel FillStats enables when it fills the Selected statistics, so a
            ' zoom reset greys it out again.
            Panel2.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' For text fields only, a click on a bar selects the features that have that bar's value.
    ''' Clicks that hit no data point (PointIndex below zero) do nothing.
    ''' </summary>
    Private Sub chrtHistogram_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chrtHistogram.MouseDown
        If m_booFieldIsText Then
            Dim result As HitTestResult = chrtHistogram.HitTest(e.X, e.Y)

            If result.PointIndex >= 0 Then
                ' Clears the highlight from every bar first, so only one bar is highlighted at a
                ' time.
                For Each pOldDtPnt As DataPoint In chrtHistogram.Series(0).Points
                    pOldDtPnt.BackGradientEndColor = Color.Black
                    pOldDtPnt.BackHatchStyle = ChartHatchStyle.None
                    pOldDtPnt.BorderWidth = 1
                Next

                Dim pDtPnt As DataPoint = chrtHistogram.Series(0).Points(result.PointIndex)

                pDtPnt.BackGradientEndColor = Color.FromArgb(m_intColors(0), m_intColors(1), m_intColors(2))
                pDtPnt.BackHatchStyle = ChartHatchStyle.Percent90
                pDtPnt.BorderWidth = 1

                ' The tooltip holds the full category value, because CreateChart shortens axis
                ' labels to six characters plus "...". Single quotes are doubled, e.g. O'Neil on
                ' field NAME gives "NAME = 'O''Neil'".
                Dim strValue As String = pDtPnt.ToolTip
                Dim strWhereClause As String = cboFieldNames.Text & " = '" & Replace(strValue, "'", "''") & "'"
                ' Because a clause is passed, the 0 and 0 range bounds are ignored by
                ' AttributeQuery.
                AttributeQuery(cboLayerName.Text, cboFieldNames.Text, 0, 0, strWhereClause)
                cmdQuery.Enabled = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Shows a hand cursor over bars only when the chart is a clickable text bar chart. Numeric
    ''' histograms always keep the default cursor.
    ''' </summary>
    Private Sub chrtHistogram_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chrtHistogram.MouseMove
        'Objects for HitTest
        If m_booFieldIsText Then
            Dim result As HitTestResult = chrtHistogram.HitTest(e.X, e.Y)

            ' Change cursor shape if cursor is over an element
            If result.ChartElementType = ChartElementType.DataPoint Then
                Me.Cursor = Cursors.Hand
            Else
                Me.Cursor = Cursors.Default
            End If
        Else
            Me.Cursor = Cursors.Default
        End If
    End Sub

    ''' <summary>
    ''' Turns a drag on a numeric histogram into a range selection while Select mode is on. In Zoom
    ''' mode or on text fields the drag does nothing here. cmdSetRange_Click also calls this with a
    ''' range it builds itself.
    ''' </summary>
    Private Sub chrtHistogram_SelectionRangeChanged(ByVal sender As System.Object, ByVal e As Dundas.Charting.WinControl.CursorEventArgs) Handles chrtHistogram.SelectionRangeChanged

        System.Windows.Forms.Cursor.Current = Cursors.AppStarting
        If Not m_booFieldIsText AndAlso optSelect.Checked Then

            ClearMapSelection()
            Dim dblStart As Double = e.NewSelectionStart
            Dim dblEnd As Double = e.NewSelectionEnd
            ' A zero-width selection, such as a plain click, clears the range, the Selected
            ' statistics and the min and max boxes instead of querying.
            If Not e.NewSelectionEnd = e.NewSelectionStart Then
                m_booSelectionRange = True
                cmdQuery.Enabled = m_booSelectionRange
                ' A drag can run right to left, so the ends are put in order first. For example,
                ' start 250.5 and end 10 put 10 in txtMin and 250.5 in txtMax, and query with max
                ' 250.5 and min 10.
                If dblStart < dblEnd Then
                    txtMin.Text = dblStart
                    txtMax.Text = dblEnd
                    AttributeQuery(cboLayerName.Text, cboFieldNames.Text, dblEnd, dblStart)
                Else
                    txtMin.Text = dblEnd
                    txtMax.Text = dblStart
                    AttributeQuery(cboLayerName.Text, cboFieldNames.Text, dblStart, dblEnd)
                End If
            Else
                ClearSelectedFrame()
                m_booSelectionRange = False
                cmdQuery.Enabled = m_booSelectionRange
                txtMin.Clear()
                txtMax.Clear()
            End If
            System.Windows.Forms.Cursor.Current = Cursors.Default
        End If
    End Sub

#End Region

#Region "General Combo Boxes"
    ''' <summary>
    ''' Loads the fields of the newly chosen layer and resets the chart, statistics, query box and
    ''' map selection. When the layer being left has a definition query, the user is first asked
    ''' whether to drop it.
    ''' </summary>
    Private Sub cboLayerName_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboLayerName.SelectedIndexChanged
        Dim indexField As Integer = -1

        'Keep rollback point on query
        Dim strFieldName As String = Me.cboFieldNames.Text
        Dim strQuery As String = Me.txtQuery.Text

        'Check if preview has been set on current layer
        If Not m_strCurrentLayer Is Nothing Then
            ' The prompt is skipped when the "new" layer equals m_strCurrentLayer, which is the
            ' case when the rollback below calls back in, and also on the first selection made by
            ' the constructor.
            If Not (m_strCurrentLayer.Equals(cboLayerName.Text)) Then
                Dim result As MsgBoxResult

                'Ask user if they want to remove the query
                If CheckQueryDef(m_strCurrentLayer) Then
                    result = MsgBox("You have a query preview applied to " & _
                                    m_strCurrentLayer & ". Changing layers will clear this query preview." & _
                                       vbCrLf & "Would you like to continue?", MsgBoxStyle.YesNo, "Change Layers?")
                    If (result = MsgBoxResult.No) Then
                        ' Putting the old layer back fires this handler again, and that nested
                        ' call reloads the old fields and clears the query. The saved field and
                        ' query text are then restored, and choosing the field rebuilds its chart
                        ' through ChangeFields.
                        Me.cboLayerName.SelectedIndex = Me.cboLayerName.FindStringExact(m_strCurrentLayer, 0)
                        Me.cboFieldNames.SelectedIndex = Me.cboFieldNames.FindStringExact(strFieldName, 0)
                        Me.txtQuery.Text = strQuery
                        Return
                    ElseIf (result = MsgBoxResult.Yes) Then
                        ' An empty expression removes the definition query from the layer being
                        ' left; False means no confirmation message.
                        SetDefQuery(m_strCurrentLayer, "", False)
                    End If
                End If
            End If
        End If

        ClearSelectedFrame()
        ClearAllFrame()
        ResetMinMaxBoxes()
        txtQuery.Clear()
        m_pMap.ClearSelection()
        ' The chart stays hidden until a field is picked and ChangeFields draws it.
        Me.chrtHistogram.ChartAreas("Default").Visible = False

        Me.cboFieldNames.Items.Clear()
        MapUtil.AddFieldsFromLayerToComboBox(Me.cboLayerName.Text, m_pApplication, Me.cboFieldNames, False)

        lblSelect.Text = "Select * FROM " & cboLayerName.Text & " Where"
        ' Recorded last, so a rollback above leaves the previous layer name in place.
        m_strCurrentLayer = cboLayerName.Text
    End Sub

    ''' <summary>
    ''' Empties the range boxes and collapses the chart's X selection to 0, so the old range is no
    ''' longer drawn.
    ''' </summary>
    Private Sub ResetMinMaxBoxes()
        txtMin.Clear()
        txtMax.Clear()

        chrtHistogram.ChartAreas("Default").CursorX.SelectionStart = 0
        chrtHistogram.ChartAreas("Default").CursorX.SelectionEnd = 0
        chrtHistogram.ChartAreas("Default").CursorX.Position = 0
    End Sub

    ''' <summary>
    ''' Each new field rebuilds the chart and statistics through ChangeFields.
    ''' </summary>
    Private Sub cboFieldNames_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboFieldNames.SelectedIndexChanged
        ChangeFields()
    End Sub

#End Region


#Region "Data Query"
    ''' <summary>
    ''' Copies the last clause built from the chart into the query box, or appends it after a space
    ''' if the box already has text. For example, "AREA &gt; 5 AND" plus "POP &gt;= 10 and POP &lt;=
    ''' 20" gives "AREA &gt; 5 AND POP &gt;= 10 and POP &lt;= 20". The caret is moved to the end for
    ''' further typing.
    ''' </summary>
    Private Sub btnQuery_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdQuery.Click
        If txtQuery.Text.Trim.Length = 0 Then
            txtQuery.Text = m_strWhereClause
            txtQuery.SelectionStart = txtQuery.Text.Length
        Else
            If (m_strWhereClause.Length > 0) Then
                txtQuery.Text = txtQuery.Text & " " & m_strWhereClause
                txtQuery.SelectionStart = txtQuery.Text.Length
            End If
        End If
    End Sub

    ''' <summary>
    ''' Checks that both boxes hold numbers, then sets the chart's X selection to that range. It
    ''' then calls the selection handler directly with event arguments built from the box texts, so
    ''' typed ranges take the same query path as dragged ones.
    ''' </summary>
    Private Sub cmdSetRange_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSetRange.Click
        If txtMin.Text.Length = 0 Or Not IsNumeric(txtMin.Text) Then
            MsgBox("Please enter a numeric minimum value.", MsgBoxStyle.Information, "Enter Value")
        ElseIf txtMax.Text.Length = 0 Or Not IsNumeric(txtMax.Text) Then
            MsgBox("Please enter a numeric maximum value.", MsgBoxStyle.Information, "Enter Value")
        Else
            Dim argsUpdated As New Dundas.Charting.WinControl.CursorEventArgs _
            (chrtHistogram.ChartAreas("Default"), _
            chrtHistogram.ChartAreas("Default").AxisX, _
                txtMin.Text, txtMax.Text)
            chrtHistogram.ChartAreas("Default").CursorX.SelectionStart = CDbl(txtMin.Text)
            chrtHistogram.ChartAreas("Default").CursorX.SelectionEnd = CDbl(txtMax.Text)
            ' The cursor position is put at the maximum, so it sits at the right end of the
            ' selection.
            chrtHistogram.ChartAreas("Default").CursorX.Position = CDbl(txtMax.Text)
            chrtHistogram_SelectionRangeChanged(chrtHistogram, argsUpdated)
        End If
    End Sub

    ''' <summary>
    ''' The query counts as kept when its trimmed text is in _savedQueries. A non-empty query that
    ''' was not kept needs a Yes to close, and No cancels the close. Any close that goes ahead
    ''' removes the definition query from the selected layer.
    ''' </summary>
    Private Sub frmDataExplorer_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        Dim strQuery As String = txtQuery.Text.Trim

        If strQuery IsNot Nothing AndAlso strQuery <> "" AndAlso Not _savedQueries.Contains(strQuery) Then
            If (MsgBox("Are you sure that you would like to close the form? " & vbCrLf & _
                       "Your defined query has not been saved.", _
                       MsgBoxStyle.YesNo, "Confirmation") = MsgBoxResult.Yes) Then
                SetDefQuery(cboLayerName.Text, "", False)
            Else
                e.Cancel = True
            End If
        Else
            SetDefQuery(cboLayerName.Text, "", False)
        End If

    End Sub

    ''' <summary>
    ''' Applies the query box as the layer's definition expression after TestQuery accepts it (valid
    ''' syntax and at least one row). ChangeFields then rebuilds the chart and All statistics with
    ''' the expression in place.
    ''' </summary>
    Private Sub cmdApply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdApply.Click

        If txtQuery.Text.Length > 0 Then
            If TestQuery(Me.cboLayerName.Text, Me.txtQuery.Text) Then
                SetDefQuery(Me.cboLayerName.Text, Me.txtQuery.Text, False)
                ChangeFields()
                ' The selection and Selected statistics set here are cleared again by the two
                ' calls after it, so the map ends with the definition query and no selection.
                AttributeQuery(Me.cboLayerName.Text, Me.cboFieldNames.Text, 0, 0, Me.txtQuery.Text)
                ClearMapSelection()
                ClearSelectedFrame()
            Else
                Exit Sub
            End If
        Else
            MsgBox("Please enter a query.", MsgBoxStyle.Information, "No Query Entered")
        End If

    End Sub

#End Region

#Region "Data Selection"
    ''' <summary>
    ''' Zoom mode makes the X axis zoomable. Range selection stays on in both branches, so only
    ''' zoomability changes. The count check skips this when the chart has no areas, so the
    ''' "Default" lookup is never reached then.
    ''' </summary>
    Private Sub optZoomIn_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optZoomIn.CheckedChanged

        If chrtHistogram.ChartAreas.Count <> 0 Then
            If optZoomIn.Checked Then
                chrtHistogram.ChartAreas("Default").AxisX.View.Zoomable = True
                chrtHistogram.ChartAreas("Default").CursorX.UserSelection = True
            Else
                chrtHistogram.ChartAreas("Default").AxisX.View.Zoomable = False
                chrtHistogram.ChartAreas("Default").CursorX.UserSelection = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' The counterpart of optZoomIn_CheckedChanged: Select mode turns axis zoom off, so drags fire
    ''' SelectionRangeChanged and select features instead.
    ''' </summary>
    Private Sub optSelect_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optSelect.CheckedChanged
        If chrtHistogram.ChartAreas.Count <> 0 Then
            If optSelect.Checked Then
                chrtHistogram.ChartAreas("Default").AxisX.View.Zoomable = False
                chrtHistogram.ChartAreas("Default").CursorX.UserSelection = True
            Else
                chrtHistogram.ChartAreas("Default").AxisX.View.Zoomable = True
                chrtHistogram.ChartAreas("Default").CursorX.UserSelection = True
            End If
        End If

    End Sub

#End Region

#Region "Query Operators"
    ''' <summary>
    ''' Inserts " AND " at the caret rather than at the end, then puts the caret after the five
    ''' inserted characters. For example, caret 7 in "POP &gt; 5" gives "POP &gt; 5 AND " with the
    ''' caret at 12.
    ''' </summary>
    Private Sub cmdAnd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAnd.Click
        Dim strQuery As String = txtQuery.Text
        Dim intCaret As Integer = Me.txtQuery.SelectionStart
        Me.txtQuery.Text = strQuery.Insert(intCaret, " AND ")
        Me.txtQuery.SelectionStart = intCaret + 5
        Me.txtQuery.Update()
    End Sub

    ''' <summary>
    ''' Same as the AND button, but the inserted text " OR " is four characters long, so the caret
    ''' moves by 4.
    ''' </summary>
    Private Sub cmdOr_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOr.Click
        Dim strQuery As String = txtQuery.Text
        Dim intCaret As Integer = Me.txtQuery.SelectionStart
        Me.txtQuery.Text = strQuery.Insert(intCaret, " OR ")
        Me.txtQuery.SelectionStart = intCaret + 4
        Me.txtQuery.Update()
    End Sub

    ''' <summary>
    ''' Clears the query box and, when the layer has a definition query, removes it with a
    ''' confirmation message and rebuilds the chart. The map selection and Selected statistics are
    ''' cleared in every case.
    ''' </summary>
    Private Sub cmdClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClear.Click
        txtQuery.Clear()

        If CheckQueryDef(cboLayerName.Text) Then
            SetDefQuery(cboLayerName.Text, "", True)
            ChangeFields()
        End If

        ClearMapSelection()
        ClearSelectedFrame()
        ' Numeric charts get their range boxes and chart selection reset; text charts get their
        ' bar highlights removed below.
        If Not m_booFieldIsText Then
            ResetMinMaxBoxes()
        End If

        If m_booFieldIsText Then

            For Each pOldDtPnt As DataPoint In chrtHistogram.Series(0).Points
                pOldDtPnt.BackGradientEndColor = Color.Black
                pOldDtPnt.BackHatchStyle = ChartHatchStyle.None
                pOldDtPnt.BorderWidth = 1
            Next
        End If


    End Sub

    ''' <summary>
    ''' Runs TestQuery on the query box and reports success. TestQuery shows its own message for
    ''' every failure, so the failure branch only leaves.
    ''' </summary>
    Private Sub cmdVerify_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdVerify.Click
        Dim booValidate As Boolean
        If txtQuery.Text.Length > 0 Then
            booValidate = TestQuery(cboLayerName.Text, txtQuery.Text)
        Else
            MsgBox("Please enter a query.", MsgBoxStyle.Information, "No Query Entered")
            Exit Sub
        End If

        If booValidate Then
            MsgBox("The query was successfully verified.", MsgBoxStyle.Information, "Verifying Query")
        Else
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Exports the features matching the query to a new feature class and can then write a PDF
    ''' report. The query is recorded as saved as soon as it passes TestQuery, before the output
    ''' name is chosen, so FormClosing treats it as kept even if the export is cancelled.
    ''' </summary>
    Private Sub cmdSaveResultAs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSave.Click

        If TestQuery(cboLayerName.Text, txtQuery.Text) Then

            Dim strQuery As String = txtQuery.Text.Trim
            If Not _savedQueries.Contains(strQuery) Then _savedQueries.Add(strQuery)

            'Prompt the user for feature class name
            m_pApplication.StatusBar.Message(0) = "HPP: Building a new layer from query..."
            Dim strNewLayerName As String = MapUtil.BrowseForOutputName("Export", _
                                                                                Directory.GetCurrentDirectory, _
                                                                                esriDatasetType.esriDTFeatureClass, _
                                                                                Me.Handle.ToInt32, _
                                                                                esriBrowseType.esriBrowseFile)
            ' A cancelled browse dialog returns Nothing or an empty name, and the export stops
            ' there.
            If strNewLayerName = Nothing OrElse strNewLayerName.Trim = "" Then
                MsgBox("The query result is not saved because you did not specify " & vbCrLf & _
                       "a feature class name.", MsgBoxStyle.Information)
                Return
            End If

            Try
                Me.Cursor = Cursors.AppStarting
                ' SetNewLayer shows its own messages for query and copy errors and then returns
                ' False. The Catch here handles anything raised outside those.
                Dim booSaved As Boolean = SetNewLayer(cboLayerName.Text, txtQuery.Text, strNewLayerName)
                Me.Cursor = Cursors.Default
                ' False means SetNewLayer has already told the user what went wrong, so no report
                ' is offered.
                If Not booSaved Then Return
            Catch ex As Exception
                Me.Cursor = Cursors.Default
                AppUtil.reportException(ex, "An error occurred while saving the query result.", _
                                        "Data Explorer Error", _
                                            Nothing, _
                                            ToString())
                Return
            End Try

            'Open project file naming dialog
            Dim sfdCreateNewProj As System.Windows.Forms.SaveFileDialog

            ' The report is optional, and it needs a PDF file name from the save dialog before it
            ' is generated.
            Dim boolDialogResult As Boolean = MsgBox("The query result has been successfully saved as a new " & vbCrLf & _
                                                     "feature class.  Do you want to also generate a report?", _
                                                     MsgBoxStyle.YesNo) = MsgBoxResult.Yes
            If boolDialogResult Then
                sfdCreateNewProj = New System.Windows.Forms.SaveFileDialog
                With sfdCreateNewProj
                    .Filter = "Adobe PDF Files (*.pdf)|*.pdf"
                    .InitialDirectory = Directory.GetCurrentDirectory
                End With
                boolDialogResult = sfdCreateNewProj.ShowDialog(Me) = Windows.Forms.DialogResult.OK
                If boolDialogResult Then
                    Try
                        Me.Cursor = Cursors.AppStarting
                        ' The report is built from the source layer, the new feature class name
                        ' and the query text.
                        ProjectReporter.generateProjectReport(Me.cboLayerName.Text, strNewLayerName, Me.txtQuery.Text, sfdCreateNewProj.FileName)
                        Me.Cursor = Cursors.Default
                    Catch ex As Exception
                        Me.Cursor = Cursors.Default
                        AppUtil.reportException(ex, "An error occurred while generating project report.", _
                                                "Data Explorer Error", _
                                                Nothing, _
                                                ToString())
                    End Try
                Else
                    MsgBox("The report is not generated because you did not specify " & vbCrLf & _
                           "a file name.", MsgBoxStyle.Information)
                End If
            End If
        Else
            Exit Sub
        End If
    End Sub
#End Region


#Region "Form Construction"
    ''' <summary>
    ''' Returns the form to its full size and shows the statistics, chart and query groups. Only one
    ''' of the reduce and restore buttons is visible at a time; each click swaps them.
    ''' </summary>
    Private Sub btnRestoreForm_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRestoreForm.Click
        Me.Height = 664
        Me.Width = 698
        grpStat.Visible = True
        grpHistogram.Visible = True
        grpQuery.Visible = True
        btnReduceForm.Enabled = True
        btnReduceForm.Visible = True
        btnRestoreForm.Enabled = False
        btnRestoreForm.Visible = False
    End Sub

    ''' <summary>
    ''' Shrinks the form to a fixed compact size and hides the three large groups, leaving the upper
    ''' controls.
    ''' </summary>
    Private Sub btnReduceForm_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReduceForm.Click
        Me.Height = 210
        Me.Width = 358
        grpStat.Visible = False
        grpHistogram.Visible = False
        grpQuery.Visible = False
        btnReduceForm.Enabled = False
        btnReduceForm.Visible = False
        btnRestoreForm.Enabled = True
        btnRestoreForm.Visible = True
    End Sub

    Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        AppUtil.displayHelp(Nothing)

    End Sub
#End Region

#Region "Query Generation"

    ''' <summary>
    ''' Selects features on the named layer and fills the Selected statistics. A non-empty
    ''' strConcatQuery is used as the where clause as is, and dblMax and dblMin are then ignored.
    ''' Otherwise the clause is an inclusive range, e.g. min 10 and max 250.5 on POP gives "POP
    ''' &gt;= 10 and POP &lt;= 250.5". Any failure is caught, shown in a message and ends the call.
    ''' </summary>
    Public Sub AttributeQuery(ByVal strlayername As String, ByVal strFieldName As String, ByVal dblMax As Double, ByVal dblMin As Double, Optional ByVal strConcatQuery As String = "")
        ' Created outside the Try so it exists throughout. FillStats receives it and releases it
        ' at the end of its run.
        Dim pQueryFilter As IQueryFilter = New QueryFilter

        Try
            Dim pFLayer As IFeatureLayer = MapUtil.GetLayerByName(strlayername, m_pApplication, MapUtil.enumLayerType.Vector)
            Dim pFClass As IFeatureClass = pFLayer.FeatureClass
            Dim pTable As ITable = pFLayer
            Dim pDataset As IDataset = pFClass
            Dim pCursor As ICursor
            Dim pFeatureSelection As IFeatureSelection
            Dim pSelectionSet As ISelectionSet
            Dim strQuery As String

            'Construct the query
            Me.m_pMap.ClearSelection()

            'Get the WHERE clause from the min and max values
            If strConcatQuery.Length > 0 Then   'See if the query has been provided
                strQuery = strConcatQuery
            Else
                strQuery = strFieldName & " >= " & dblMin & " and " & strFieldName & " <= " & dblMax
            End If
            ' Stored before the query runs, so btnQuery_Click and ToString see the clause even if
            ' the query then fails.
            m_strWhereClause = strQuery

            'Create the query filter and assign it's WHERE clause
            pQueryFilter.WhereClause = strQuery

            'Query the table and set the selection on the layer
            pSelectionSet = pTable.Select(pQueryFilter, esriSelectionType.esriSelectionTypeHybrid, esriSelectionOption.esriSelectionOptionNormal, pDataset.Workspace)
            ' This cursor is not read; it is only released at the end.
            pCursor = pTable.Search(pQueryFilter, True)

            'Populate the selected stats for the field
            FillStats(pFLayer, strFieldName, pQueryFilter)

            'Clean up old memory objects and refresh the screen
            pFeatureSelection = pFLayer
            ' Assigning the set and calling SelectionChanged makes the layer show the new
            ' selection after the refresh.
            pFeatureSelection.SelectionSet = pSelectionSet
            pFeatureSelection.SelectionChanged()
            Me.m_pMxDoc.ActiveView.Refresh()

            If pCursor IsNot Nothing Then If System.Runtime.InteropServices.Marshal.IsComObject(pCursor) Then System.Runtime.InteropServices.Marshal.FinalReleaseComObject(pCursor)

        Catch ex As Exception
            MsgBox("An error occurred processing the query. " & vbCrLf & _
                   "Cause: " & ex.Message, MsgBoxStyle.Critical, "Query Error")
        End Try

    End Sub

    ''' <summary>
    ''' Draws the chart for one field: a bar per distinct value for string fields, or a 15-interval
    ''' histogram for other fields. It sets m_booFieldIsText to match. It returns False, after a
    ''' message, when the field holds a null or drawing fails. The where-clause parameter is not
    ''' used; every row of the layer is read.
    ''' </summary>
    Private Function CreateChart(ByVal strLayerName As String, ByVal strFieldName As String, Optional ByVal strWhereclause As String = "") As Boolean
        Dim pFLayer As IFeatureLayer = MapUtil.GetLayerByName(strLayerName, m_pApplication, MapUtil.enumLayerType.Vector)
        Dim pTable As ITable = pFLayer
        Dim pCursor As ICursor = pTable.Search(Nothing, True)
        Dim pRow As IRow = pCursor.NextRow
        ' Sized to the layer's row count; intCount counts how many slots the loop fills.
        Dim objValues(pTable.RowCount(Nothing) - 1) As Object
        Dim varFieldToSample(1) As Object
        Dim intCount As Integer = 0

        ' The field index is read from the first row's fields.
        Dim intFieldIndex As Integer = pRow.Fields.FindField(strFieldName)

        Do Until pRow Is Nothing
            ' The first null stops the whole chart: the cursor is released, the user is told, and
            ' False is returned.
            If Not pRow.Value(intFieldIndex) Is System.DBNull.Value Then
                objValues(intCount) = pRow.Value(intFieldIndex)
                intCount = intCount + 1
                pRow = pCursor.NextRow
            Else
                MsgBox("The selected field contains null values, therefore it can not be displayed by the histogram.", MsgBoxStyle.Information, "Null Value Encountered")
                If Not pCursor Is Nothing Then If System.Runtime.InteropServices.Marshal.IsComObject(pCursor) Then System.Runtime.InteropServices.Marshal.FinalReleaseComObject(pCursor)
                Return False
            End If
        Loop

        If Not pCursor Is Nothing Then If System.Runtime.InteropServices.Marshal.IsComObject(pCursor) Then System.Runtime.InteropServices.Marshal.FinalReleaseComObject(pCursor)

        Me.chrtHistogram.AntiAliasing = Dundas.Charting.WinControl.AntiAliasing.Graphics
        Try
            ' String fields get a category bar chart and turn off the numeric range controls.
            ' Other types get a histogram of the values read above.
            If pTable.Fields.Field(intFieldIndex).Type = esriFieldType.esriFieldTypeString Then

                ' Areas and series are removed and re-added, so no styling or points from the
                ' previous field remain.
                Me.chrtHistogram.ChartAreas.Clear()
                Me.chrtHistogram.Series.Clear()
                Me.chrtHistogram.ChartAreas.Add("Default")
                Me.chrtHistogram.Series.Add("Default")

                Me.chrtHistogram.ChartAreas("Default").AxisX.View.Zoomable = True
                Me.chrtHistogram.ChartAreas("Default").CursorX.UserSelection = True
                Me.chrtHistogram.ChartAreas("Default").CursorX.UserEnabled = True
                Me.optSelect.Visible = False
                Me.optZoomIn.Visible = False
                Me.txtMin.Enabled = False
                Me.txtMax.Enabled = False
                Me.cmdSetRange.Enabled = False


                With Me.chrtHistogram.Series("Default")
                    .Type = Dundas.Charting.WinControl.SeriesChartType.Column
                    .BorderColor = System.Drawing.Color.Black
                    .BorderWidth = 1
                    .BorderStyle = Dundas.Charting.WinControl.ChartDashStyle.Solid
                    .Color = System.Drawing.Color.CornflowerBlue
                End With

                With Me.chrtHistogram.ChartAreas("Default").AxisX

                    ' Interval 1 labels every category bar.
                    .Interval = 1

                    .LabelsAutoFit = False
                    .LabelStyle.FontAngle = 30
                    .LabelStyle.OffsetLabels = False
                    .LabelStyle.Font = New System.Drawing.Font("Arial", 8)
                    .Title = strFieldName
                    .TitleFont = New System.Drawing.Font("Arial", 7, Drawing.FontStyle.Bold)
                End With

                Me.chrtHistogram.ChartAreas("Default").AxisY.Title = "Count"

                varFieldToSample = ReturnTextValueCountPair(pTable, strFieldName)

                ' Element 0 of the pair holds the category strings (X values) and element 1 the
                ' matching counts (Y values), in the same order.
                Me.chrtHistogram.Series("Default").Points.DataBindXY(varFieldToSample(0), New System.Collections.IEnumerable() {varFieldToSample(1)})
                Me.chrtHistogram.ChartAreas("Default").ReCalc()


                Dim strCurrent As String
                Dim strWrappedLabel As String
                For x As Integer = 0 To Me.chrtHistogram.Series("Default").Points.Count - 1
                    strCurrent = Me.chrtHistogram.Series("Default").Points(x).AxisLabel
                    ' Labels longer than six characters are cut to six plus "...", e.g.
                    ' "Residential" becomes "Reside...". The full text stays in the tooltip, which
                    ' chrtHistogram_MouseDown reads for its query.
                    If strCurrent.Length > 6 Then
                        strWrappedLabel = strCurrent.Substring(0, 6) & "..."
                    Else
                        strWrappedLabel = strCurrent
                    End If


                    With Me.chrtHistogram.Series("Default").Points(x)
                        .AxisLabel = strWrappedLabel
                        .ShowLabelAsValue = True
                        .LabelBackColor = Color.White
                        .Font = New Font("Arial", 7)
                        .ToolTip = strCurrent

                    End With

                Next x

                m_booFieldIsText = True
                Return True
            Else
                m_booFieldIsText = False
                ' Numeric charts start in Select mode, so a drag selects features until the user
                ' picks Zoom.
                optSelect.Checked = True
                Me.txtMin.Enabled = True
                Me.txtMax.Enabled = True
                Me.cmdSetRange.Enabled = True
                Me.chrtHistogram.Series("Default").Points.Clear()
                ' Raw values are bound first; the helper then builds the histogram from that
                ' series with the selection colour.
                Me.chrtHistogram.Series("Default").Points.DataBindY(New System.Collections.IEnumerable() {objValues})
                Dim pHistogramChart As New HistogramChartHelper
                With pHistogramChart
                    .ShowPercentOnSecondaryYAxis = True
                    .SegmentIntervalNumber = 15
                    .CreateHistogram(Me.chrtHistogram, "Default", strFieldName, Me.m_intColors)
                End With
                Return True
            End If

        Catch exp As Exception
            MsgBox(exp.Message)
            Return False
        End Try

    End Function


    ''' <summary>
    ''' Returns a two-element array. Element 0 holds each distinct value of the field as a string,
    ''' and element 1 holds how many rows have it, at the same index. For example, three rows of "A"
    ''' and one of "B" give {"A","B"} and {3,1}. Each distinct value costs one extra count query on
    ''' the table.
    ''' </summary>
    Private Function ReturnTextValueCountPair(ByVal pTable As ESRI.ArcGIS.Geodatabase.ITable, ByVal strFieldName As String) As Array
        Dim intCount As Integer = 0
        Dim pCursor As ICursor
        Dim pStatistic As IDataStatistics
        Dim pEnum As System.Collections.IEnumerator
        Dim objUniqueVal As Object
        Dim pQueryFilter As IQueryFilter = Nothing
        Dim varFieldToSample(1) As Object
        Dim varValues As Object()
        Dim varValueCountPair As Object()

        ' A null filter reads every row, so the distinct values come from the whole layer.
        pCursor = pTable.Search(pQueryFilter, True)
        pStatistic = New DataStatistics

        With pStatistic
            .Field = strFieldName
            .Cursor = pCursor
        End With

        pEnum = pStatistic.UniqueValues

        Dim intUniqueValueCount As Integer = pStatistic.UniqueValueCount
        ' The arrays are sized from UniqueValueCount, so each distinct value the enumerator yields
        ' has a slot.
        ReDim varValues(intUniqueValueCount - 1)
        ReDim varValueCountPair(intUniqueValueCount - 1)

        pEnum.Reset()
        pEnum.MoveNext()
        objUniqueVal = pEnum.Current
        Do Until objUniqueVal Is Nothing
            pQueryFilter = New QueryFilter
            ' Single quotes in the value are doubled, so the equality clause stays a valid string
            ' literal.
            pQueryFilter.WhereClause = strFieldName & " = '" & Replace(CStr(objUniqueVal), "'", "''") & "'"

            Dim intNewCount As Integer = pTable.RowCount(pQueryFilter)
            varValues(intCount) = CStr(objUniqueVal)
            varValueCountPair(intCount) = intNewCount
            intCount = intCount + 1
            pEnum.MoveNext()
            objUniqueVal = pEnum.Current
        Loop

        varFieldToSample(0) = varValues
        varFieldToSample(1) = varValueCountPair

        If Not pCursor Is Nothing Then If System.Runtime.InteropServices.Marshal.IsComObject(pCursor) Then System.Runtime.InteropServices.Marshal.FinalReleaseComObject(pCursor)
        If Not pQueryFilter Is Nothing Then If System.Runtime.InteropServices.Marshal.IsComObject(pQueryFilter) Then System.Runtime.InteropServices.Marshal.FinalReleaseComObject(pQueryFilter)

        Return varFieldToSample
    End Function

    ''' <summary>
    ''' Fills one column of the statistics panel. With a filter it fills the Selected column and
    ''' enables Panel2; with none it fills the All column and disables Panel2. String fields get
    ''' only a row count, and every other label shows "n/a". The filter passed in is released at the
    ''' end.
    ''' </summary>
    Private Sub FillStats(ByVal pLayer As IFeatureLayer, ByVal strFieldName As String, Optional ByVal pQueryFilter As IQueryFilter = Nothing)
        Dim pStatResults As IStatisticsResults = Nothing
        Dim pStatistic As IDataStatistics = New DataStatistics
        Dim dblValues() As Decimal = Nothing
        Dim pRow As IRow
        Dim pSelectionCursor As ICursor
        Dim pDataStatCursor As ICursor
        Dim intNumberOfRows As Integer = 0
        Dim intValueCount As Integer = 0

        ' -1 means a filter was given (Selected column) and 0 means none (All column).
        Dim hasSelectedFeatures As Integer
        'Cast into a table and determine the field index
        Dim pTable As ITable = pLayer

        Dim intFieldIndex As Integer = pTable.FindField(strFieldName)

        'Start by filling in the values of this field for each row in the table

        'Need to do different cursors for the different result sets...

        If Not pQueryFilter Is Nothing Then
            hasSelectedFeatures = -1
            ' Two cursors over the same rows: one is walked to collect values for the median, and
            ' the other is handed to DataStatistics, which reads it on its own.
            pSelectionCursor = pTable.Search(pQueryFilter, True)
            pDataStatCursor = pTable.Search(pQueryFilter, True)
            intNumberOfRows = pTable.RowCount(pQueryFilter)
        Else
            hasSelectedFeatures = 0
            pSelectionCursor = pTable.Search(Nothing, True)
            pDataStatCursor = pTable.Search(Nothing, True)
            intNumberOfRows = pTable.RowCount(Nothing)
        End If

        If Not m_booFieldIsText Then
            ' Sized to the filtered row count, so every returned row has a slot for the median.
            ReDim dblValues(intNumberOfRows - 1)
            pRow = pSelectionCursor.NextRow

            Do Until pRow Is Nothing
                dblValues(intValueCount) = pRow.Value(intFieldIndex)
                intValueCount = intValueCount + 1
                pRow = pSelectionCursor.NextRow
            Loop

            'Calculate statistics for this column
            pStatistic.Cursor = pDataStatCursor
            pStatistic.Field = strFieldName
            pStatResults = pStatistic.Statistics
        End If

        If hasSelectedFeatures <> 0 Then
            Panel2.Enabled = True

            If m_booFieldIsText Then
                Me.lblCountSel.Text = intNumberOfRows
            Else
                Me.lblCountSel.Text = pStatResults.Count
            End If

            ' An empty numeric result also shows "n/a", instead of statistics computed from no
            ' values.
            If (m_booFieldIsText) Or (Not m_booFieldIsText AndAlso pStatResults.Count = 0) Then
                Me.lblMinSel.Text = "n/a"
                Me.lblMaxSel.Text = "n/a"
                Me.lblSumSel.Text = "n/a"
                Me.lblMeanSel.Text = "n/a"
                Me.lblMedianSel.Text = "n/a"
                Me.lblStdDevSel.Text = "n/a"
            Else
                ' The "Standard" format uses thousands separators and two decimals, e.g. 1234.5
                ' shows as "1,234.50".
                Me.lblMinSel.Text = Format(pStatResults.Minimum, "Standard")
                Me.lblMaxSel.Text = Format(pStatResults.Maximum, "Standard")
                Me.lblSumSel.Text = Format(pStatResults.Sum, "Standard")
                Me.lblMeanSel.Text = Format(pStatResults.Mean, "Standard")
                ' The median comes from the values collected above, not from the statistics
                ' object.
                Me.lblMedianSel.Text = Format(MathAverage.Average(dblValues, MathAverage.enumAverageType.Median), "Standard")
                Me.lblStdDevSel.Text = Format(pStatResults.StandardDeviation, "Standard")
            End If
        Else
            Panel2.Enabled = False
            If m_booFieldIsText Then
                Me.lblCount.Text = intNumberOfRows
            Else
                Me.lblCount.Text = pStatResults.Count
            End If

            If m_booFieldIsText Or (Not m_booFieldIsText AndAlso pStatResults.Count = 0) Then
                Me.lblMin.Text = "n/a"
                Me.lblMax.Text = "n/a"
                Me.lblSum.Text = "n/a"
                Me.lblMean.Text = "n/a"
                Me.lblMedian.Text = "n/a"
                Me.lblStdDev.Text = "n/a"


            Else
                Me.lblCount.Text = pStatResults.Count
                Me.lblMin.Text = Format(pStatResults.Minimum, "Standard")
                Me.lblMax.Text = Format(pStatResults.Maximum, "Standard")
                Me.lblSum.Text = Format(pStatResults.Sum, "Standard")
                Me.lblMean.Text = Format(pStatResults.Mean, "Standard")
                Me.lblMedian.Text = Format(MathAverage.Average(dblValues, MathAverage.enumAverageType.Median), "Standard")
                Me.lblStdDev.Text = Format(pStatResults.StandardDeviation, "Standard")
            End If
        End If

        If Not pDataStatCursor Is Nothing Then If System.Runtime.InteropServices.Marshal.IsComObject(pDataStatCursor) Then System.Runtime.InteropServices.Marshal.FinalReleaseComObject(pDataStatCursor)
        If Not pSelectionCursor Is Nothing Then If System.Runtime.InteropServices.Marshal.IsComObject(pSelectionCursor) Then System.Runtime.InteropServices.Marshal.FinalReleaseComObject(pSelectionCursor)
        If Not pQueryFilter Is Nothing Then If System.Runtime.InteropServices.Marshal.IsComObject(pQueryFilter) Then System.Runtime.InteropServices.Marshal.FinalReleaseComObject(pQueryFilter)


    End Sub

    ''' <summary>
    ''' Clears the map's selection and forgets the last chart-built clause, so btnQuery_Click has
    ''' nothing to insert afterwards.
    ''' </summary>
    Private Sub ClearMapSelection()
        m_pMap.ClearSelection()
        m_pMxDoc.ActiveView.Refresh()
        m_strWhereClause = ""
    End Sub

    ''' <summary>
    ''' Resets the Selected column to "n/a" for string fields or "0" for numeric ones, and disables
    ''' Panel2.
    ''' </summary>
    Private Sub ClearSelectedFrame()
        If m_booFieldIsText Then
            Me.lblCountSel.Text = 0
            Me.lblMinSel.Text = "n/a"
            Me.lblMaxSel.Text = "n/a"
            Me.lblSumSel.Text = "n/a"
            Me.lblMeanSel.Text = "n/a"
            Me.lblMedianSel.Text = "n/a"
            Me.lblStdDevSel.Text = "n/a"
        Else
            Me.lblCountSel.Text = "0"
            Me.lblMinSel.Text = "0"
            Me.lblMaxSel.Text = "0"
            Me.lblSumSel.Text = "0"
            Me.lblMeanSel.Text = "0"
            Me.lblMedianSel.Text = "0"
            Me.lblStdDevSel.Text = "0"
        End If


        Panel2.Enabled = False
    End Sub

    ''' <summary>
    ''' The All-column counterpart of ClearSelectedFrame, used when the layer changes. It leaves
    ''' Panel2 alone.
    ''' </summary>
    Private Sub ClearAllFrame()
        If m_booFieldIsText Then
            Me.lblCount.Text = 0
            Me.lblMin.Text = "n/a"
            Me.lblMax.Text = "n/a"
            Me.lblSum.Text = "n/a"
            Me.lblMean.Text = "n/a"
            Me.lblMedian.Text = "n/a"
            Me.lblStdDev.Text = "n/a"
        Else
            Me.lblCount.Text = "0"
            Me.lblMin.Text = "0"
            Me.lblMax.Text = "0"
            Me.lblSum.Text = "0"
            Me.lblMean.Text = "0"
            Me.lblMedian.Text = "0"
            Me.lblStdDev.Text = "0"
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the chart and All statistics for the chosen field after clearing any selection,
    ''' Selected values and range. The progress panel shows two steps, with DoEvents letting it
    ''' repaint before each slow read. With no field chosen only the clearing happens.
    ''' </summary>
    Private Sub ChangeFields()

        ClearSelectedFrame()
        ClearMapSelection()
        ResetMinMaxBoxes()
        grpHistogram.Enabled = True
        Try
            If cboFieldNames.Text <> "" Then
                System.Windows.Forms.Cursor.Current = Cursors.AppStarting
                pnlProgress.Visible = True
                Me.pBar.Value = 33
                lblProgress.Text = "Reading data..."
                System.Windows.Forms.Application.DoEvents()
                ' CreateChart runs first because it sets m_booFieldIsText, which FillStats reads.
                ' The statistics are computed only after a chart was drawn.
                If CreateChart(Me.cboLayerName.Text, Me.cboFieldNames.Text) Then
                    pnlProgress.Visible = True
                    Me.pBar.Value = 66
                    lblProgress.Text = "Computing stats..."
                    System.Windows.Forms.Application.DoEvents()
                    FillStats(MapUtil.GetLayerByName(cboLayerName.Text, m_pApplication, MapUtil.enumLayerType.Vector), Me.cboFieldNames.Text)
                    Me.chrtHistogram.ChartAreas("Default").Visible = True
                Else
                    Me.chrtHistogram.ChartAreas("Default").Visible = False
                End If

            End If
        Catch
            Me.chrtHistogram.ChartAreas("Default").Visible = False
        Finally
            pnlProgress.Visible = False
            System.Windows.Forms.Cursor.Current = Cursors.Default
        End Try


    End Sub

    ''' <summary>
    ''' Copies the features matching strQuery from the named layer to the output path, adds the copy
    ''' to the map and gives it the source layer's renderer and a description. Errors in the query
    ''' or the copy each show their own message and return False. True is also returned when the
    ''' copy succeeds but the add to the map does not.
    ''' </summary>
    Private Function SetNewLayer(ByVal strLayerName As String, ByVal strQuery As String, ByVal strNewLayerName As String) As Boolean

        Dim pCurrentFeatureLayer As IGeoFeatureLayer
        Dim pOldFeatureLayer As IGeoFeatureLayer
        Dim pOldLayer As ILayer
        Dim pMap As IMap
        Dim pLayerGeneralProperties As ILayerGeneralProperties
        Dim pMxDoc As IMxDocument
        Dim strWorkspace, strNewFilename As String

        ' The full output path is split into its workspace (folder or database) and the new
        ' feature class name that the copy tool needs.
        strWorkspace = MapUtil.SplitWorkspaceName(strNewLayerName)
        strNewFilename = MapUtil.SplitFileName(strNewLayerName)

        pMap = Me.m_pMap
        pMxDoc = Me.m_pMxDoc

        pOldLayer = MapUtil.GetLayerByName(strLayerName, m_pApplication, MapUtil.enumLayerType.Vector)
        pOldFeatureLayer = pOldLayer

        Try
            ' The features are selected first, so the copy below works from a layer that holds
            ' this selection.
            MakeSelection(pOldLayer, strQuery)
        Catch exp As Exception
            MsgBox("An error occurred processing the query. " & vbCrLf & _
               "Please make sure the syntax is correct. " & vbCrLf & _
               "Cause: " & exp.Message, MsgBoxStyle.Critical, "Query Error")
            Return False
        End Try

        Try

            MapUtil.execGeoProcess("FeatureClassToFeatureClass", strLayerName, strWorkspace, strNewFilename, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)

            'Add new layer back to the table of contents
            If MapUtil.AddFeatureLayerToMapFromFile(strNewLayerName, Me.m_pMap, strNewFilename) Then
                ' Layer 0 is taken as the newly added layer, which relies on
                ' AddFeatureLayerToMapFromFile having put it first in the map.
                pCurrentFeatureLayer = m_pMap.Layer(0)
                'Copy renderer to new layer
                pCurrentFeatureLayer.Renderer = pOldFeatureLayer.Renderer
                pLayerGeneralProperties = pCurrentFeatureLayer
                ' The description records the source dataset file and the query, so the new layer
                ' can be traced back to its source.
                pLayerGeneralProperties.LayerDescription = "This layer was created from a Habitat Priority Planner generated file." & _
                                                                vbCrLf & _
                                                                            "Original Dataset: " & _
                                                                        MapUtil.GetFeatureFileName(cboLayerName.Text, m_pApplication) & _
                                                                vbCrLf & _
                                                                    "Selection Query: " & strQuery
                m_pMxDoc.UpdateContents()
            End If
        Catch exp As Exception
            MsgBox("An error occurred copying the feature class. " & vbCrLf & _
                   "Cause: " & exp.Message, MsgBoxStyle.Critical, "Query Error")
            Me.Show()
            Return False
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Selects the rows of the layer that match the clause, replacing any selection on the map, and
    ''' redraws the view. Unlike AttributeQuery it fills no statistics and does not catch errors, so
    ''' a bad clause reaches the caller.
    ''' </summary>
    Public Sub MakeSelection(ByVal pLayer As IFeatureLayer, ByVal strWhereClause As String)
        Dim pTable As ESRI.ArcGIS.Geodatabase.ITable
        Dim pDataset As ESRI.ArcGIS.Geodatabase.IDataset
        Dim pFSelection As ESRI.ArcGIS.Carto.IFeatureSelection
        Dim pQueryFilter As ESRI.ArcGIS.Geodatabase.IQueryFilter
        Dim pSelSet As ESRI.ArcGIS.Geodatabase.ISelectionSet

        pTable = pLayer
        pDataset = pLayer
        Dim strQuery As String

        Me.m_pMap.ClearSelection()
        'Create the WHERE clause from the text box values
        strQuery = strWhereClause

        pQueryFilter = New QueryFilter
        pQueryFilter.WhereClause = strQuery

        'Query the table and set the selection on the layer
        pSelSet = pTable.Select(pQueryFilter, esriSelectionType.esriSelectionTypeHybrid, esriSelectionOption.esriSelectionOptionNormal, pDataset.Workspace)

        'Do some clean-up of old memory objects, the toc
        pFSelection = pLayer
        pFSelection.SelectionSet = pSelSet
        pFSelection.SelectionChanged()

        Me.m_pMxDoc.ActiveView.Refresh()
        If Not pSelSet Is Nothing Then If System.Runtime.InteropServices.Marshal.IsComObject(pSelSet) Then System.Runtime.InteropServices.Marshal.FinalReleaseComObject(pSelSet)
        If Not pQueryFilter Is Nothing Then If System.Runtime.InteropServices.Marshal.IsComObject(pQueryFilter) Then System.Runtime.InteropServices.Marshal.FinalReleaseComObject(pQueryFilter)
    End Sub

    ''' <summary>
    ''' Returns True only when the query is non-blank, runs without error and matches at least one
    ''' row. Each failure shows its own message, so callers only need to stop.
    ''' </summary>
    Private Function TestQuery(ByVal layerName As String, ByVal query As String) As Boolean

        If query Is Nothing OrElse query.Trim = "" Then
            MsgBox("Query is empty.", MsgBoxStyle.Information, "Empty Query")
            Return False
        End If

        Dim pFeatureLayer As IFeatureLayer
        Dim pQueryFilter As IQueryFilter
        Dim pCursor As ICursor
        Dim pTable As ITable

        pFeatureLayer = MapUtil.GetLayerByName(layerName, m_pApplication, MapUtil.enumLayerType.Vector)
        pTable = pFeatureLayer

        'create a query filter to hold the WhereClause
        pQueryFilter = New ESRI.ArcGIS.Geodatabase.QueryFilter
        pQueryFilter.WhereClause = query

        pCursor = Nothing
        Try
            ' A clause with bad syntax fails here when the search runs, not when the filter's
            ' WhereClause is set.
            pCursor = pTable.Search(pQueryFilter, True)
        Catch ex As Exception
            MsgBox("There was an error with the query: " & vbCrLf & ex.Message & vbCrLf & vbCrLf & "Please correct the query and try again.", MsgBoxStyle.Critical, "Error")
            Return False
        End Try

        ' The count uses the same filter, so a valid clause that matches nothing is rejected as
        ' well.
        Dim intNumberOfRows As Integer = pTable.RowCount(pQueryFilter)

        If Not pCursor Is Nothing Then If System.Runtime.InteropServices.Marshal.IsComObject(pCursor) Then System.Runtime.InteropServices.Marshal.FinalReleaseComObject(pCursor)

        If intNumberOfRows = 0 Then
            MsgBox("No records were returned from the query.", MsgBoxStyle.Information, "No Records Returned")
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Sets or clears (with an empty string) the layer's definition expression and redraws. Nothing
    ''' happens for a blank layer name. Messages appear only when booConfirm is True: "applied" for
    ''' a query longer than one character, or "removed" for a blank one.
    ''' </summary>
    Private Sub SetDefQuery(ByVal layerName As String, ByVal strQuery As String, ByVal booConfirm As Boolean)
        Dim pFeatureLayer As IFeatureLayer
        Dim pFeatureLayerDef As IFeatureLayerDefinition

        'See if a layer name is passed
        If layerName Is Nothing OrElse layerName.Trim.Length = 0 Then
            Exit Sub
        End If

        'Try to set the def query
        Try
            pFeatureLayer = MapUtil.GetLayerByName(layerName, m_pApplication, MapUtil.enumLayerType.Vector)
            pFeatureLayerDef = pFeatureLayer
            pFeatureLayerDef.DefinitionExpression = strQuery
            Me.m_pMxDoc.ActiveView.Refresh()

            If strQuery.Length > 1 AndAlso booConfirm Then
                MsgBox("The query has been applied to " & pFeatureLayer.Name & ".", MsgBoxStyle.Information, "Query Applied")
            ElseIf strQuery.Trim.Length = 0 AndAlso booConfirm Then
                MsgBox("The query has been removed from " & pFeatureLayer.Name & ".", MsgBoxStyle.Information, "Query Removed")
            End If

        Catch exp As Exception
            ' An AccessViolationException is not shown to the user. Any other failure is shown,
            ' and the method then returns normally.
            If Not exp.GetType.ToString = "System.AccessViolationException" Then
                MsgBox("Error on setting the query: " & exp.Message)

            End If

        End Try
    End Sub

    ''' <summary>
    ''' Returns True when the layer has a non-blank definition expression. A blank layer name, or an
    ''' error (which is shown in a message), gives the Boolean default, False.
    ''' </summary>
    Private Function CheckQueryDef(ByVal layerName As String) As Boolean
        Dim pFeatureLayer As IFeatureLayer
        Dim pFeatureLayerDef As IFeatureLayerDefinition
        Dim strResult As String

        'See if a layer name is passed
        If layerName Is Nothing OrElse layerName.Trim.Length = 0 Then
            Exit Function
        End If

        'Try to see if a def query exists
        Try
            pFeatureLayer = MapUtil.GetLayerByName(layerName, m_pApplication, MapUtil.enumLayerType.Vector)
            pFeatureLayerDef = pFeatureLayer
            strResult = pFeatureLayerDef.DefinitionExpression

            If strResult.Trim.Length <> 0 Then
                Return True
            Else
                Return False
            End If

        Catch exp As Exception
            MsgBox("Error on definition query: " & exp.Message)

        End Try
    End Function
#End Region

End Class
