''' <summary>
''' A form wrapping a WebBrowser control that exposes its address as a string and, when hideOnClose
''' is set, hides instead of closing so the same instance can be shown again.
''' </summary>
Public Class MiniWebBrowser

    Private _hideOnClose As Boolean

    Public Property url() As String
        Get
            Return WebBrowser.Url.ToString
        End Get
        Set(ByVal value As String)
            ' System.Uri throws on relative or malformed text, so callers must pass an absolute
            ' address.
            WebBrowser.Url = New System.Uri(value)
        End Set
    End Property

    Public Property hideOnClose() As Boolean
        Get
            Return _hideOnClose
        End Get
        Set(ByVal value As Boolean)
            _hideOnClose = value
        End Set
    End Property


    Private Sub MiniWebBrowser_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        If _hideOnClose Then
            ' Cancelling keeps the form and its browser alive, and Hide then removes it from view.
            e.Cancel = True
            Me.Hide()
        End If

    End Sub
End Class
