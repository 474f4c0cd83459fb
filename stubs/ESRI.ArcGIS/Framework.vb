' Stand-in for ArcObjects (ESRI.ArcGIS.Framework) written for this project.
Imports ESRI.ArcGIS.esriSystem

Namespace ESRI.ArcGIS.Framework

    Public Interface IDocument
    End Interface

    Public Interface IApplication
        ReadOnly Property Document As IDocument
        ReadOnly Property StatusBar As IStatusBar
        Function FindExtensionByCLSID(ByVal extensionCLSID As UID) As IExtension
    End Interface

    Public Interface IStatusBar
        Property Message(ByVal pane As Integer) As String
    End Interface

    Public Interface IProgressDialogFactory
        Function Create(ByVal trackCancel As ITrackCancel, ByVal parentHWnd As Integer) As IStepProgressor
    End Interface

    Public Interface IProgressDialog2
        Property Title As String
        Property Description As String
        Property Animation As esriProgressAnimationTypes
        Property CancelEnabled As Boolean
        Sub ShowDialog()
        Sub HideDialog()
    End Interface

    Public Class ProgressDialogFactoryClass
        Implements IProgressDialogFactory

        Public Function Create(ByVal trackCancel As ITrackCancel, ByVal parentHWnd As Integer) As IStepProgressor Implements IProgressDialogFactory.Create
            Dim dlg As New ProgressDialog(trackCancel, parentHWnd)
            ' This stub shows the dialog as it is created; in ArcObjects the caller must show it
            ' with ShowDialog.
            dlg.ShowDialog()
            Return dlg
        End Function
    End Class

End Namespace
