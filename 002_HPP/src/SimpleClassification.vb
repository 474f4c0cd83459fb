Public Class SimpleClassification

    Private Sub lstLandClasses_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lstLandClasses.MouseMove
        Dim idx As Integer = lstLandClasses.IndexFromPoint(e.X, e.Y)
        ' Long class texts may not fit the list width, so they are shown in a tooltip.
        If idx >= 0 AndAlso lstLandClasses.Items(idx).ToString.Length > 40 Then
            If ToolTip1.GetToolTip(lstLandClasses) <> lstLandClasses.Items(idx).ToString Then ToolTip1.SetToolTip(lstLandClasses, lstLandClasses.Items(idx).ToString)
        Else
            ToolTip1.RemoveAll()
        End If
    End Sub

End Class
