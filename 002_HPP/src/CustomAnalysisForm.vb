Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geometry

''' <summary>
''' Defines one custom analysis: its type, the map layer it measures against, and the habitat field
''' that receives the result. The callers read the controls directly after OK.
''' </summary>
Public Class CustomAnalysisForm
    Private _map As IMap
    ' While True, the alias follows the field name as "HPP_" & name.
    Private _aliasAuto As Boolean = True
    Private _settingAlias As Boolean = False

    Public Sub New(ByVal pApp As IApplication)
        InitializeComponent()
        _map = MapUtil.getFocusMap(pApp)
        fillAnalysisLayers()
    End Sub

    ''' <summary>
    ''' Lists the map's feature layers that suit the chosen analysis type: lines for "Linear
    ''' Distance Within", polygons for "Polygon Overlay", any for the others. The chosen layer is
    ''' kept when it is still listed.
    ''' </summary>
    Private Sub fillAnalysisLayers()
        Dim current As String = cboAnalysisLayer.Text
        Dim geometryType As esriGeometryType = esriGeometryType.esriGeometryAny
        Select Case cboAnalysisType.Text
            Case "Linear Distance Within"
                geometryType = esriGeometryType.esriGeometryPolyline
            Case "Polygon Overlay"
                geometryType = esriGeometryType.esriGeometryPolygon
        End Select
        cboAnalysisLayer.Items.Clear()
        If _map IsNot Nothing Then MapUtil.AddFeatureLayerToComboBox(cboAnalysisLayer, _map, geometryType)
        cboAnalysisLayer.SelectedIndex = cboAnalysisLayer.FindStringExact(current)
        updateUseSelected()
    End Sub

    Private Sub updateUseSelected()
        Dim count As Integer = 0
        If cboAnalysisLayer.SelectedIndex >= 0 AndAlso _map IsNot Nothing Then
            Dim pLayer As ILayer = MapUtil.GetLayerByName(cboAnalysisLayer.Text, _map, MapUtil.enumLayerType.Vector)
            If pLayer IsNot Nothing Then count = MapUtil.GetSelectedFeatureCount(pLayer, _map)
        End If
        chkUseSelected.Enabled = count > 0
        If count > 0 Then
            chkUseSelected.Text = "Use selected features only (" & count & " selected)"
        Else
            chkUseSelected.Text = "Use selected features only"
            chkUseSelected.Checked = False
        End If
    End Sub

    Private Sub cboAnalysisType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboAnalysisType.SelectedIndexChanged
        fillAnalysisLayers()
    End Sub

    Private Sub cboAnalysisLayer_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboAnalysisLayer.SelectedIndexChanged
        updateUseSelected()
    End Sub

    Private Sub chkUseSelected_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkUseSelected.CheckedChanged
        ' A layer without a selection cannot be limited to its selection.
        If chkUseSelected.Checked AndAlso Not chkUseSelected.Enabled Then chkUseSelected.Checked = False
    End Sub

    Private Sub txtFieldName_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtFieldName.TextChanged
        If _aliasAuto Then
            _settingAlias = True
            txtFieldAlias.Text = If(txtFieldName.Text.Trim.Length = 0, "", "HPP_" & txtFieldName.Text.Trim)
            _settingAlias = False
        End If
    End Sub

    Private Sub txtFieldAlias_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtFieldAlias.TextChanged
        If Not _settingAlias Then _aliasAuto = txtFieldAlias.Text.Trim.Length = 0 OrElse txtFieldAlias.Text = "HPP_" & txtFieldName.Text.Trim
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Dim name As String = txtFieldName.Text.Trim
        Dim problem As String = Nothing
        If cboAnalysisType.SelectedIndex < 0 Then
            problem = "Please select an analysis type."
        ElseIf cboAnalysisLayer.SelectedIndex < 0 Then
            problem = "Please select an analysis layer."
        ElseIf name.Length = 0 Then
            problem = "Please enter a field name."
        ElseIf Not System.Text.RegularExpressions.Regex.IsMatch(name, "^[a-zA-Z][a-zA-Z0-9_]*$") Then
            problem = "Field name should: " & vbNewLine & "    - start with a letter, and " & vbNewLine & "    - consist of letters, digits, and underscores."
        End If
        If problem IsNot Nothing Then
            MsgBox(problem, MsgBoxStyle.Exclamation, Me.Text)
            Return
        End If

        txtFieldName.Text = name
        ' Custom analysis fields are recognised as HPP fields by an alias starting with "HPP_"
        ' (HabitatAnalysis.likeHabitatAnalysisField).
        Dim fieldAlias As String = txtFieldAlias.Text.Trim
        If fieldAlias.Length = 0 Then fieldAlias = name
        If Not fieldAlias.ToUpper.StartsWith("HPP_") Then fieldAlias = "HPP_" & fieldAlias
        _settingAlias = True
        txtFieldAlias.Text = fieldAlias
        _settingAlias = False
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub
End Class
