' Stand-in for the Microsoft.Web.WebView2 WinForms control on builds that are not Windows: the
' real one needs the Windows-only WebView2 runtime and loader. It renders nothing and runs no
' script. Navigate fetches the page over HTTP, NavigateToString holds the given text, and both
' then raise NavigationCompleted; ExecuteScriptAsync answers the held page as a JSON string
' literal, for the one script the program runs (document.documentElement.outerHTML).
' Only the members that FormReg2 and MapControl call are here.
Imports System.ComponentModel
Imports System.Net
Imports System.Threading
Imports System.Threading.Tasks
Imports System.Web

Namespace Global.Microsoft.Web.WebView2.Core

    Public NotInheritable Class CoreWebView2Environment
        ''' <summary>Completes later, as the real one does, so a caller's Await resumes after it returns.</summary>
        Public Shared Function CreateAsync(browserExecutableFolder As String, userDataFolder As String) As Task(Of CoreWebView2Environment)
            Return Task.Run(Function() New CoreWebView2Environment())
        End Function
    End Class

    Public NotInheritable Class CoreWebView2CreationProperties
    End Class

    Public NotInheritable Class CoreWebView2NavigationCompletedEventArgs
        Inherits EventArgs
    End Class

    Public NotInheritable Class CoreWebView2WebMessageReceivedEventArgs
        Inherits EventArgs
        Private ReadOnly _message As String

        Friend Sub New(message As String)
            _message = message
        End Sub

        Public Function TryGetWebMessageAsString() As String
            Return _message
        End Function
    End Class

    Public NotInheritable Class CoreWebView2
        Friend Page As String = ""
        Public Event NavigationCompleted As EventHandler(Of CoreWebView2NavigationCompletedEventArgs)
        Public Event WebMessageReceived As EventHandler(Of CoreWebView2WebMessageReceivedEventArgs)

        Public Sub Navigate(uri As String)
            Try
                Using client As New WebClient()
                    Page = client.DownloadString(uri)
                End Using
            Catch
                Page = ""
            End Try
            Completed()
        End Sub

        Public Sub NavigateToString(htmlContent As String)
            Page = htmlContent
            Completed()
        End Sub

        ''' <summary>No script runs here, so the page never sees the message.</summary>
        Public Sub PostWebMessageAsString(webMessageAsString As String)
        End Sub

        ''' <summary>Raised later on the UI thread, as the real control does.</summary>
        Private Sub Completed()
            Dim args As New CoreWebView2NavigationCompletedEventArgs()
            Dim contexto = SynchronizationContext.Current
            If contexto Is Nothing Then
                RaiseEvent NavigationCompleted(Me, args)
            Else
                contexto.Post(Sub() RaiseEvent NavigationCompleted(Me, args), Nothing)
            End If
        End Sub
    End Class

End Namespace

Namespace Global.Microsoft.Web.WebView2.WinForms

    Public Class WebView2
        Inherits System.Windows.Forms.Control
        Implements ISupportInitialize

        Public Property AllowExternalDrop As Boolean
        Public Property CreationProperties As Core.CoreWebView2CreationProperties
        Public Property DefaultBackgroundColor As System.Drawing.Color
        Public Property ZoomFactor As Double = 1.0
        Public ReadOnly Property CoreWebView2 As Core.CoreWebView2
        Public Event NavigationCompleted As EventHandler(Of Core.CoreWebView2NavigationCompletedEventArgs)

        Public Function EnsureCoreWebView2Async(Optional environment As Core.CoreWebView2Environment = Nothing) As Task
            If _CoreWebView2 Is Nothing Then
                _CoreWebView2 = New Core.CoreWebView2()
                AddHandler _CoreWebView2.NavigationCompleted, Sub(s, e) RaiseEvent NavigationCompleted(Me, e)
            End If
            Return Task.CompletedTask
        End Function

        Public Function ExecuteScriptAsync(javaScript As String) As Task(Of String)
            Return Task.FromResult(HttpUtility.JavaScriptStringEncode(_CoreWebView2.Page, True))
        End Function

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

End Namespace
