Imports System.Text

''' <summary>
''' Only prompt can create this dialog, and each call shows a new modal instance.
''' </summary>
Public Class ExtendedMessageBox
    Private _summary As String = Nothing
    Private _details As String = Nothing
    Private _help As String = Nothing

    ''' <summary>
    ''' Construct and display an Extended Message Box
    ''' </summary>
    ''' <param name="summary">User-friendly summary message</param>
    ''' <param name="details">Exception message, stack trace, etc</param>
    ''' <param name="title">Optional title for the dialog box</param>
    ''' <param name="help">Optional help string</param>
    ''' <remarks>Displays an extended Message Box with handy Details, Copy, Close buttons
    ''' and an optional Help button if a help string is provided</remarks>
    Public Overloads Shared Sub prompt(ByVal summary As String, Optional ByVal details As String = Nothing, _
                              Optional ByVal title As String = "Message Box", Optional ByVal help As String = Nothing)
        ' summary must not be Nothing; calling Trim on it throws before the dialog appears.
        Dim emb As New ExtendedMessageBox
        With emb
            'Store the strings and display the short version
            ._summary = summary.Trim
            .txtMessage.Text = ._summary
            ' Whitespace-only details count as none, leaving _details as Nothing, which the
            ' Details and Copy handlers test.
            If Not details Is Nothing AndAlso details.Trim.Length > 0 Then
                ._details = details.Trim
                .btnDetails.Enabled = True
            Else
                .btnDetails.Enabled = False
            End If

            'Set the title
            If Not title Is Nothing AndAlso title.Trim.Length > 0 Then
                ' Reached only for a non-blank title; otherwise the designer caption stays.
                .Text = title.Trim
            End If

            'Set the Help button
            If Not help Is Nothing AndAlso help.Trim.Length > 0 Then
                ._help = help.Trim
                .btnHelp.Enabled = True
                .btnHelp.Visible = True
            Else
                .btnHelp.Enabled = False
                .btnHelp.Visible = False
            End If
        End With
        'Display the window
        emb.ShowDialog()
        emb.Dispose()
    End Sub

#Region " Ctrl's "
    ''' <summary>Prevent the form from being instantiated from outside</summary>
    ''' <remarks>Access is allowed only with the 'prompt' method</remarks>
    Private Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>Close (destroy) form on close-button click</summary>
    ''' <remarks>This form should be created once for every assignment</remarks>
    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    ''' <summary>Toggle between Detail and Summary messages</summary>
    Private Sub btnDetails_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDetails.Click
        If Not Me._details Is Nothing Then
            ' The caption doubles as the toggle state, so the "Details" text here must match the
            ' designer caption exactly, or the first click shows the summary again.
            If Me.btnDetails.Text = "Details" Then
                Me.txtMessage.Text = Me._details
                Me.btnDetails.Text = "Summary"
            Else
                Me.txtMessage.Text = Me._summary
                Me.btnDetails.Text = "Details"
            End If
        End If
    End Sub

    ''' <summary>Copy contents of current message box to the Clipboard</summary>
    Private Sub btnCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCopy.Click
        Dim buffer As StringBuilder = New StringBuilder
        buffer.AppendLine("Summary:")
        buffer.AppendLine()
        buffer.AppendLine(Me._summary)
        ' Without details, the copied text holds the summary section only.
        If Not Me._details Is Nothing Then
            buffer.AppendLine()
            buffer.AppendLine("Details:")
            buffer.AppendLine()
            buffer.AppendLine(Me._details)
        End If
        ' The buffer always holds the heading, so the text passed here is never empty. Clipboard
        ' access needs an STA thread.
        Clipboard.SetText(buffer.ToString)
    End Sub

    ''' <summary>Display additional help, if applicable</summary>
    Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        AppUtil.displayHelp(Me._help)
    End Sub

#End Region

End Class
