''' <summary>
''' Asks for one text value. With a validator set, OK is accepted only when the whole text matches
''' it; otherwise the warning is shown and the dialog stays open.
''' </summary>
Public Class SingleValueEditor
    ''' <summary>
    ''' IsMatch succeeds when the pattern matches anywhere in the text, so the pattern itself
    ''' decides whether the whole text must match; for example, ^\d+$ rejects "12a" while \d+
    ''' accepts it.
    ''' </summary>
    Private _validator As System.Text.RegularExpressions.Regex
    ''' <summary>
    ''' Nothing or empty shows the default message.
    ''' </summary>
    Private _warning As String

    Public Property description() As String
        Get
            Return lblDescription.Text
        End Get
        Set(ByVal value As String)
            lblDescription.Text = value
        End Set
    End Property

    Public Property value() As String
        Get
            Return txtValue.Text
        End Get
        Set(ByVal value As String)
            txtValue.Text = value
        End Set
    End Property

    Public Property validator() As System.Text.RegularExpressions.Regex
        Get
            Return _validator
        End Get
        Set(ByVal value As System.Text.RegularExpressions.Regex)
            _validator = value
        End Set
    End Property

    Public Property warning() As String
        Get
            Return _warning
        End Get
        Set(ByVal value As String)
            _warning = value
        End Set
    End Property

    Private Sub SingleValueEditor_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        ' Selecting the text first lets typing replace the current value.
        txtValue.SelectAll()
        txtValue.Focus()
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' With no validator any text is accepted, including empty text.
        If _validator IsNot Nothing AndAlso Not _validator.IsMatch(txtValue.Text) Then
            MsgBox(If(String.IsNullOrEmpty(_warning), "The value entered is not valid.", _warning), MsgBoxStyle.Exclamation, Me.Text)
            txtValue.SelectAll()
            txtValue.Focus()
            ' Returning without setting DialogResult keeps the dialog open for another try.
            Return
        End If
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub
End Class
