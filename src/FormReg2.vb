' A dialog that hosts a WebView2 browser, loads pages from SERVER and reads a reply that the page
' embeds in a marked HTML comment. SetWebView builds the browser in the background and hooks each
' finished navigation to ProcessaHtml. ProcessaHtml shows or hides the OK button, parses the reply
' into _resposta and clears _processando. For a "valida" command the constructor pumps messages
' until that reply arrives and returns without showing the dialog when its status is "ok" or
' "desatualizado". Otherwise the dialog result decides what SendMsg forwards.
Imports Microsoft.Web.WebView2.Core
Imports System.Convert
Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Threading

Friend NotInheritable Class FormReg2
    ''' <summary>
    ''' The command array; indices 1 to 4 supply the culture, help file, help topic and page path.
    ''' </summary>
    Private ReadOnly _commandoInicial As String()
    Private ReadOnly _galrivio2Server As CyretiaIO
    ''' <summary>
    ''' The first element is CyretiaIO.Ok, CyretiaIO.Cancel or an error tag; after Ok, the second
    ''' element is the Base64 reply body.
    ''' </summary>
    Private _resposta As String()
    ''' <summary>
    ''' Stays True while a navigation waits for ProcessaHtml; the "valida" wait loop polls it.
    ''' </summary>
    Private _processando As Boolean = True


    Friend Sub New()
        Using New MyCultureOverride(LANG)
            Me.InitializeComponent()
            OkCancelHelp1.HELPFILE = Galrivio2HelpFile(LANG)
            OkCancelHelp1.Topico = "apresentacao.html"
            Me.Text = SERVER
        End Using
        SetWebView()
        Navegue(SERVER & "user")
    End Sub

    Friend Sub New(comando As String(), galrivio2Server As CyretiaIO)
        Using New MyCultureOverride(comando(1))
            Me.InitializeComponent()
        End Using
        OkCancelHelp1.HELPFILE = comando(2)
        OkCancelHelp1.Topico = comando(3)
        _galrivio2Server = galrivio2Server
        _commandoInicial = comando
        SetWebView()
        _processando = True
        Navegue(SERVER & comando(4))
        If _commandoInicial(4).StartsWith("valida") Then
            Dim timeOutCount = 0
            While _processando
                Thread.Sleep(10)
                Application.DoEvents()
                timeOutCount += 1
                ' After 1000 passes (at least ten seconds of sleeping) a Cancel reply ends the
                ' loop, so the code falls through to showing the dialog.
                If timeOutCount = 1000 Then
                    _resposta = {CyretiaIO.Cancel}
                    _processando = False
                End If
            End While

            If _resposta(0) = CyretiaIO.Ok Then
                ' The decoded body is split on line feeds, and its first line is the status word.
                Dim ret = Encoding.UTF8.GetString(FromBase64String(_resposta(1))).Split(New Char() {Chr(10)})
                If ret(0) = "ok" OrElse ret(0) = "desatualizado" Then
                    SendMsg(_resposta)
                    Exit Sub
                End If
            End If
        End If
        ' On OK the reply sent is whatever the most recent navigation's ProcessaHtml stored.
        If Me.ShowDialog() = DialogResult.OK Then
            SendMsg(_resposta)
        Else
            SendMsg({CyretiaIO.Cancel})
        End If
    End Sub


    Private Sub SendMsg(msg As String())
        ' With no server, as in the parameterless constructor, the message is kept in _resposta
        ' for Valores to return.
        If _galrivio2Server Is Nothing Then
            _resposta = msg
        Else
            _galrivio2Server.Send(msg)
        End If
    End Sub

    Private Sub FormReg2_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.F1 Then OkCancelHelp1.btAjuda.PerformClick()
    End Sub

    Private Sub Navegue(url As String)
        Dim timeOutCount = 1
        ' SetWebView is Async Sub and returns before CoreWebView2 exists, so both kinds of
        ' navigation must wait for it.
        While webView.CoreWebView2 Is Nothing AndAlso timeOutCount < 1000
            Application.DoEvents()
            Thread.Sleep(10)
            timeOutCount += 1
        End While
        If webView.CoreWebView2 Is Nothing Then
            MsgBox("Tempo esgotado!")
        ElseIf TemInternet() Then
            _processando = True
            webView.CoreWebView2.Navigate(url)
        Else
            webView.CoreWebView2.NavigateToString(h("SemInternet"))
        End If
    End Sub

    '<cyretiapipeserver:*****>
    Friend Function GetServerMessage(html As String) As String()
        Try
            Dim marcador As String = "<!--cyretiapipeserver:"
            Dim i As Integer = html.IndexOf(marcador)
            If i < 0 Then
                Return {"noMessage"}
            Else
                Dim j = html.IndexOf("-->", i)
                ' The search starts at i, so j < i only when IndexOf returns -1, meaning no
                ' closing "-->" follows the marker.
                If j < i Then
                    Return {"noEnd"}
                Else
                    ' The +1 turns the 0-based index into Mid's 1-based start. For
                    ' "<!--cyretiapipeserver:AB-->", i becomes 23 and j is 24, so Mid(html, 23, 2)
                    ' gives "AB".
                    i += marcador.Length + 1
                    Return {CyretiaIO.Ok, Mid(html, i, j - i + 1)}
                End If
            End If
        Catch
            Return {CyretiaIO.Cancel}
        End Try

    End Function

    Friend Function Valores() As String()
        Return _resposta
    End Function

    Private Async Sub ProcessaHtml()
        Dim value = Regex.Unescape(Await webView.ExecuteScriptAsync("document.documentElement.outerHTML;"))
        ' ExecuteScriptAsync returns the HTML as a JSON string literal; Unescape undoes its
        ' escapes, and these two Removes strip the surrounding quotes.
        value = value.Remove(0, 1)
        value = value.Remove(value.Length - 1, 1)
        ' Because the test is "<= 0", a match at index 0 counts as absent. OK is hidden on login,
        ' register and password pages, or when the page carries cyretia_ok_invisible.
        OkCancelHelp1.btOk.Visible = value.IndexOf("notlogged") <= 0 AndAlso value.IndexOf("loginform") <= 0 AndAlso value.IndexOf("registerform") <= 0 AndAlso value.IndexOf("lostpasswordform") <= 0 AndAlso value.IndexOf("lost_reset_password") <= 0 AndAlso Not (value.IndexOf("cyretia_ok_invisible") > 0)
        If value.Contains("javascript:navCancelInit()") Then
            OkCancelHelp1.Topico = "navcancelada.html"
            webView.CoreWebView2.Navigate("mk:@MSITStore:" & OkCancelHelp1.HELPFILE & "::/navcancelada.html")
            Process.Start("inetcpl.cpl")
        End If
        _resposta = GetServerMessage(value)
        _processando = False
    End Sub

    Private Async Sub SetWebView()
        Dim dataFolder As String = Path.Combine(Path.GetTempPath(), "cyretia")
        Dim folderInfo As DirectoryInfo = New DirectoryInfo(dataFolder)
        folderInfo.Create()
        Dim webView2Environment As CoreWebView2Environment = Await CoreWebView2Environment.CreateAsync(Nothing, dataFolder)
        Await webView.EnsureCoreWebView2Async(webView2Environment)
        ' The handler is attached only once the core exists, and every completed navigation reruns
        ' ProcessaHtml.
        AddHandler webView.NavigationCompleted, AddressOf ProcessaHtml
    End Sub

End Class
