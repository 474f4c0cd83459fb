' Stand-in for ArcObjects (ESRI.ArcGIS.Framework progress dialog) written for this project.
Imports ESRI.ArcGIS.esriSystem

Namespace ESRI.ArcGIS.Framework

    ''' <summary>
    ''' The dialog made by ProgressDialogFactoryClass.Create: a small modeless window with a title, a
    ''' description, a message, a bar and a Cancel button. Cancel (button, or Esc when CancelOnKeyPress)
    ''' calls Cancel on the tracker given to Create, so its Continue returns False.
    ''' </summary>
    Public Class ProgressDialog
        Implements IProgressDialog2, IStepProgressor

        Private ReadOnly _trackCancel As ITrackCancel
        Private ReadOnly _form As New Form
        Private ReadOnly _description As New Label
        Private ReadOnly _message As New Label
        Private ReadOnly _bar As New ProgressBar
        Private ReadOnly _cancel As New Button
        Private _min As Integer
        Private _max As Integer = 100
        Private _position As Integer
        Private _animation As esriProgressAnimationTypes

        Public Sub New(ByVal trackCancel As ITrackCancel, Optional ByVal parentHWnd As Integer = 0)
            _trackCancel = trackCancel
            Dim parent As Control = If(parentHWnd = 0, Nothing, Control.FromHandle(New IntPtr(parentHWnd)))
            If parent IsNot Nothing Then _form.Owner = parent.FindForm()
            With _form
                .FormBorderStyle = FormBorderStyle.FixedDialog
                .MinimizeBox = False
                .MaximizeBox = False
                .ShowInTaskbar = False
                .StartPosition = FormStartPosition.CenterScreen
                .ClientSize = New Size(360, 130)
                .KeyPreview = True
                .TopMost = True
            End With
            _description.SetBounds(12, 8, 336, 20)
            _message.SetBounds(12, 32, 336, 20)
            _bar.SetBounds(12, 58, 336, 20)
            _bar.Style = ProgressBarStyle.Continuous
            _cancel.Text = "Cancel"
            _cancel.SetBounds(273, 92, 75, 26)
            _form.Controls.AddRange(New Control() {_description, _message, _bar, _cancel})
            AddHandler _cancel.Click, Sub() DoCancel()
            AddHandler _form.KeyDown, Sub(s, e)
                                          If e.KeyCode = Keys.Escape AndAlso (_trackCancel Is Nothing OrElse _trackCancel.CancelOnKeyPress) Then DoCancel()
                                      End Sub
            AddHandler _form.FormClosing, Sub(s, e)
                                              If e.CloseReason = CloseReason.UserClosing AndAlso _form.Visible Then
                                                  e.Cancel = True
                                                  If _cancel.Enabled Then DoCancel()
                                              End If
                                          End Sub
        End Sub

        Private Sub DoCancel()
            If Not _cancel.Enabled Then Return
            If _trackCancel IsNot Nothing Then _trackCancel.Cancel()
            _message.Text = "Canceling..."
        End Sub

        Public Property Title As String Implements IProgressDialog2.Title
            Get
                Return _form.Text
            End Get
            Set(value As String)
                _form.Text = value
            End Set
        End Property

        Public Property Description As String Implements IProgressDialog2.Description
            Get
                Return _description.Text
            End Get
            Set(value As String)
                _description.Text = value
            End Set
        End Property

        Public Property Animation As esriProgressAnimationTypes Implements IProgressDialog2.Animation
            Get
                Return _animation
            End Get
            Set(value As esriProgressAnimationTypes)
                ' The value is only stored and no animation is drawn, whereas the ArcObjects
                ' progress dialog plays the chosen animation.
                _animation = value
            End Set
        End Property

        Public Property CancelEnabled As Boolean Implements IProgressDialog2.CancelEnabled
            Get
                Return _cancel.Enabled
            End Get
            Set(value As Boolean)
                _cancel.Enabled = value
            End Set
        End Property

        Public Sub ShowDialog() Implements IProgressDialog2.ShowDialog
            If Not _form.Visible Then _form.Show()
            _form.Refresh()
        End Sub

        Public Sub HideDialog() Implements IProgressDialog2.HideDialog
            If _form.Visible Then _form.Hide()
            _form.Dispose()
        End Sub

        Public Property MinRange As Integer Implements IStepProgressor.MinRange
            Get
                Return _min
            End Get
            Set(value As Integer)
                _min = value
                _position = Math.Max(_position, _min)
                UpdateBar()
            End Set
        End Property

        Public Property MaxRange As Integer Implements IStepProgressor.MaxRange
            Get
                Return _max
            End Get
            Set(value As Integer)
                _max = value
                UpdateBar()
            End Set
        End Property

        Public Property StepValue As Integer = 1 Implements IStepProgressor.StepValue

        Public Property Message As String Implements IStepProgressor.Message
            Get
                Return _message.Text
            End Get
            Set(value As String)
                _message.Text = value
                If _form.Visible Then _message.Refresh()
            End Set
        End Property

        Public Sub [Step]() Implements IStepProgressor.Step
            _position = Math.Min(_position + StepValue, Math.Max(_max, _min))
            UpdateBar()
        End Sub

        Private Sub UpdateBar()
            If _form.IsDisposed Then Return
            Dim hi As Integer = Math.Max(_max, _min)
            _bar.Minimum = 0
            _bar.Maximum = Math.Max(hi - _min, 1)
            _bar.Value = Math.Max(0, Math.Min(_position - _min, _bar.Maximum))
            If _form.Visible Then _bar.Refresh()
        End Sub
    End Class

End Namespace
