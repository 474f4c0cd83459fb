Imports System.IO

''' <summary>
''' Shared helpers of both parts: error reports, help, the settings folders and temporary folders.
''' </summary>
Public Class AppUtil
    Private Shared _helpBrowser As MiniWebBrowser

    ''' <summary>
    ''' Shows the error dialog: the summary (the exception's message when none is given), and as
    ''' details the exception followed by the caller's state dump.
    ''' </summary>
    Public Shared Sub reportException(ByVal ex As Exception, Optional ByVal summary As String = Nothing, _
                                      Optional ByVal title As String = Nothing, Optional ByVal help As String = Nothing, _
                                      Optional ByVal details As String = Nothing)
        If summary Is Nothing OrElse summary.Trim.Length = 0 Then summary = ex.Message
        Dim text As String = ex.ToString
        If Not details Is Nothing Then text = text & vbCrLf & vbCrLf & details
        ExtendedMessageBox.prompt(summary, text, title, help)
    End Sub

    ''' <summary>
    ''' Opens the help window on a topic: Nothing for the main page, a page name (with an optional
    ''' #anchor) under the help folder, or a Uri.
    ''' </summary>
    Public Shared Sub displayHelp(Optional ByVal topic As Object = Nothing)
        Dim url As String
        If TypeOf topic Is Uri Then
            url = CType(topic, Uri).AbsoluteUri
        Else
            Dim page As String = CStr(topic)
            If page Is Nothing OrElse page.Trim.Length = 0 Then page = "index.html"
            Dim anchor As String = ""
            If page.Contains("#") Then
                anchor = page.Substring(page.IndexOf("#"))
                page = page.Substring(0, page.IndexOf("#"))
            End If
            url = New Uri(Path.Combine(Path.Combine(getAppPath(), "help"), page)).AbsoluteUri & anchor
        End If
        If _helpBrowser Is Nothing OrElse _helpBrowser.IsDisposed Then
            _helpBrowser = New MiniWebBrowser
            _helpBrowser.hideOnClose = True
        End If
        _helpBrowser.url = url
        _helpBrowser.Show()
        _helpBrowser.BringToFront()
    End Sub

    ''' <summary>The folder the extension's files are installed in (the folder of this assembly).</summary>
    Public Shared Function getAppPath() As String
        Return Path.GetDirectoryName(GetType(AppUtil).Assembly.Location)
    End Function

    ''' <summary>A folder of the user's documents for the extension's files, created when missing.</summary>
    Public Shared Function getAppDocumentPath(ByVal subFolder As String) As String
        Dim folder As String = Path.Combine(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments), "HPP"), subFolder)
        Directory.CreateDirectory(folder)
        Return folder
    End Function

    ''' <summary>
    ''' A file name (without folder) of baseName and extension that does not exist in folder yet:
    ''' baseName.ext, else baseName_1.ext, baseName_2.ext, ...
    ''' </summary>
    Public Shared Function getUniqueFileName(ByVal folder As String, ByVal baseName As String, ByVal extension As String) As String
        Dim name As String = baseName & extension
        Dim i As Integer = 0
        Do While File.Exists(Path.Combine(folder, name)) OrElse Directory.Exists(Path.Combine(folder, name))
            i += 1
            name = baseName & "_" & i & extension
        Loop
        Return name
    End Function

    ''' <summary>
    ''' Creates a new folder under the system's temporary folder whose name starts with prefix (which
    ''' may hold a subfolder, as "hpp\reclass_"), and returns its path without a trailing separator.
    ''' </summary>
    Public Shared Function createTempDir(ByVal prefix As String) As String
        Dim stem As String = Path.Combine(Path.GetTempPath(), prefix.Replace("\"c, Path.DirectorySeparatorChar))
        Dim folder As String
        Do
            folder = stem & Path.GetRandomFileName().Replace(".", "")
        Loop While Directory.Exists(folder)
        Directory.CreateDirectory(folder)
        Return folder
    End Function

    ''' <summary>Deletes a temporary folder and all it holds; never throws.</summary>
    Public Shared Sub removeTempDir(ByVal folder As String)
        Try
            If Not folder Is Nothing AndAlso Directory.Exists(folder) Then Directory.Delete(folder, True)
        Catch ex As Exception
            System.Diagnostics.Trace.WriteLine(ex.Message, "removeTempDir")
        End Try
    End Sub
End Class
