' Plain stand-in for the sign-in and licence server that GERAL.SERVER names, which can't be had
' here. It listens on http://127.0.0.1:PORT/ (PORT is the first argument, 8765 by default):
'   user         a login page holding "loginform", so FormReg2 hides OK;
'   valida.php   a page whose <!--cyretiapipeserver:...--> carries the Base64 of a refusal status
'                ("negado"): this stand-in always refuses a licence;
'   morretbn.php an empty page.
' Anything else is 404.
Imports System.Net
Imports System.Text

Module Program
    Sub Main(args As String())
        Dim porta = If(args.Length > 0, args(0), "8765")
        Dim listener As New HttpListener()
        listener.Prefixes.Add("http://127.0.0.1:" & porta & "/")
        listener.Start()
        Console.WriteLine("listening on http://127.0.0.1:" & porta & "/")
        Do
            Dim ctx = listener.GetContext()
            Dim pagina As String = Nothing
            Select Case ctx.Request.Url.AbsolutePath.TrimStart("/"c)
                Case "user"
                    pagina = "<html><body><form id='loginform'>Login: <input name='user'> <input type='password' name='pass'></form></body></html>"
                Case "valida.php"
                    pagina = "<html><body>Licença não encontrada.<!--cyretiapipeserver:" & Convert.ToBase64String(Encoding.UTF8.GetBytes("negado" & vbLf)) & "--></body></html>"
                Case "morretbn.php"
                    pagina = ""
            End Select
            Console.WriteLine(ctx.Request.Url.PathAndQuery & If(pagina Is Nothing, " 404", ""))
            If pagina Is Nothing Then ctx.Response.StatusCode = 404 : pagina = ""
            Dim dados = Encoding.UTF8.GetBytes(pagina)
            ctx.Response.ContentType = "text/html; charset=utf-8"
            ctx.Response.OutputStream.Write(dados, 0, dados.Length)
            ctx.Response.Close()
        Loop
    End Sub
End Module
