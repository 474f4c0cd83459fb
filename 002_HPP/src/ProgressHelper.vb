' Shows an ArcGIS progress dialog tied to a cancel tracker so that long work can report step
' progress and be stopped by the user. The constructor builds the tracker first, then the dialog
' bound to it, then sets a range of 0 to steps on that same dialog. Callers call Advance once per
' unit of work and catch UserCanceledException when the user cancels. KillDialog hides the dialog
' and drops all three references, so Advance must not be called after it.
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.esriSystem

Public Class ProgressHelper
    Private _pProgressDialog As IProgressDialog2
    Private _pStepProgressor As IStepProgressor
    Private _pTrackCancel As ITrackCancel

    Public ReadOnly Property CanContinue() As Boolean
        Get
            If _pTrackCancel IsNot Nothing Then
                Return Me._pTrackCancel.Continue()
            Else
                ' After KillDialog clears the tracker, this reports False rather than throwing.
                Return False
            End If
        End Get
    End Property

    Public Sub New(ByVal steps As Integer, ByVal title As String, ByVal hWnd As Integer, Optional ByVal description As String = Nothing)
        Me._pTrackCancel = New ESRI.ArcGIS.Display.CancelTrackerClass()
        With Me._pTrackCancel
            .CancelOnClick = True
            .CancelOnKeyPress = True
        End With

        Dim progressDialogFactory As IProgressDialogFactory = New ProgressDialogFactoryClass()
        Me._pProgressDialog = CType(progressDialogFactory.Create(Me._pTrackCancel, hWnd), IProgressDialog2)
        With Me._pProgressDialog
            .Animation = esriProgressAnimationTypes.esriProgressSpiral
            .CancelEnabled = True
            .Title = title
            If description IsNot Nothing AndAlso description.Trim().Length > 0 Then
                .Description = description
            End If
        End With
        ' The dialog is also the step progressor; with steps = 5, five Advance calls fill the bar.
        Me._pStepProgressor = CType(Me._pProgressDialog, IStepProgressor)
        With Me._pStepProgressor
            .MinRange = 0
            .MaxRange = steps
            .StepValue = 1
        End With
    End Sub

    Public Sub Advance(Optional ByVal message As String = Nothing)
        ' A null or blank message leaves the previous text showing.
        If message IsNot Nothing AndAlso message.Trim().Length > 0 Then
            Me._pStepProgressor.Message = message
        End If

        Me._pStepProgressor.Step()
        ' Pumping messages lets the dialog repaint and register a cancel click or key press before
        ' Continue is checked.
        System.Windows.Forms.Application.DoEvents()

        If _pTrackCancel.Continue() = False Then _
            Throw New UserCanceledException("Operation canceled by the user: " & message)

    End Sub

    Public Sub KillDialog()
        Me._pProgressDialog.HideDialog()
        Me._pTrackCancel = Nothing
        Me._pStepProgressor = Nothing
        Me._pProgressDialog = Nothing
    End Sub

    Public Class UserCanceledException
        Inherits System.Exception
        Public Sub New(Optional ByVal message As String = "Operation canceled by the user.")
            MyBase.New(message)
        End Sub
        Public Sub New(ByVal message As String, ByVal innerException As Exception)
            MyBase.New(message, innerException)
        End Sub
    End Class
End Class
