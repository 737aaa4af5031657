Imports System.Xml
Imports Microsoft.Web.WebView2.Core

''' <summary>The dialogs, their resources, and the program's start and helper jobs.</summary>
Public Class DialogTests

    <Fact>
    Sub TextsComeFromTheMessageResources()
        Assert.Equal("Sem conexão com a internet.", GERAL.h("SemInternet"))
        Assert.Equal("Norte", New SRDescriptionAttribute("Norte").Description)
        Assert.Equal("Sul", GERAL.TransEnum(Hemisferio.Sul))
        Assert.Equal("ChaveQueNaoExiste", GERAL.h("ChaveQueNaoExiste"))
    End Sub

    <Fact>
    Sub MessageBoxShowsItsIconAndButton()
        Dim icone As Image = Nothing, ok As Boolean
        ' The handler is set before Show, which waits for the box to close; clicking OK there is
        ' what makes Show return OK.
        QuandoAbrir(Of MyMessageBox)(Sub(m)
                                         icone = m.Img.Image
                                         ok = m.bt_OK.Visible
                                         m.bt_OK.PerformClick()
                                     End Sub)
        Assert.Equal(DialogResult.OK, MyMessageBox.Show("pt-BR", "t", "m", MessageBoxIcon.Error))
        Assert.NotNull(icone)
        Assert.True(ok)
    End Sub

    <Fact>
    Sub IconDoubleClickOpensTheGame()
        Dim jogo As TetrisGame = Nothing
        QuandoAbrir(Of TetrisGame)(Sub(g)
                                       jogo = g
                                       g.Close()
                                   End Sub)
        Using m As New MyMessageBox("pt-BR")
            ' The handler is called by name, with the icon as sender, instead of through a real
            ' double-click.
            Invoca(m, "Img_DoubleClick", m.Img, EventArgs.Empty)
        End Using
        Assert.NotNull(jogo)
    End Sub

    <Fact>
    Sub GamePiecesMoveLandAndClearFullRows()
        ' Only the bottom row is filled, so the first piece can move and must land on it.
        Using g As New TetrisGame
            Dim linha = TetrisGame.Linhas - 1
            For c = 0 To TetrisGame.Colunas - 1
                g.Celula(linha, c).IsEmpty = False
            Next
            ' Every piece shape has a square in column 0 and starts shifted three columns right,
            ' so one step left is free whatever piece came.
            Dim antes = g.Peca.Min(Function(p) p.X)
            Assert.True(g.Move(-1, 0))
            Assert.Equal(antes - 1, g.Peca.Min(Function(p) p.X))
            ' Whether the turn fits depends on the random piece, so its result isn't checked.
            g.Gira()
            g.Solta()
            ' The full row is gone, and the piece that landed on it moved down into its place.
            Dim cheias = Enumerable.Range(0, TetrisGame.Linhas).Sum(Function(r) Enumerable.Range(0, TetrisGame.Colunas).Count(Function(c) Not g.Celula(r, c).IsEmpty))
            ' Ten fixed blocks plus the landed piece's four make fourteen; clearing the bottom row
            ' takes ten, leaving four. The next piece is only highlighted, so it isn't counted.
            Assert.Equal(4, cheias)
            Assert.Contains(Enumerable.Range(0, TetrisGame.Colunas), Function(c) Not g.Celula(linha, c).IsEmpty)
            ' The new piece still fits at the top, so the game goes on.
            Assert.False(g.Fim)
        End Using
    End Sub

    <Fact>
    Sub RefEditorUsesTheWorldMapWithoutInternet()
        Using r As New RefEditor("pt-BR")
            r.Show()
            ' With no internet the web map has been taken off the form, and the picture box holds
            ' the world map instead.
            Assert.Null(CType(Privado(r, "GMC"), Control).Parent)
            Dim mapa = CType(Privado(r, "PictureBox1"), PictureBox)
            Assert.NotNull(mapa.Image)
            Assert.True(mapa.Width > 300 AndAlso mapa.Height > 300)
            ' The zone is read back through a shared property while the editor is still open.
            CType(Privado(r, "nuFuso"), NumericUpDown).Value = 23
            Assert.Equal(23, RefEditor.Fuso)
            r.Close()
        End Using
    End Sub

    <Fact>
    Sub TwoDatumsAddedInOneSessionAreBothSaved()
        Dim ids As New List(Of String)
        Using r As New RefEditor("pt-BR")
            r.Show()
            Dim lista = CType(Privado(r, "_listaRef"), ComponentModel.BindingList(Of Referencial2))
            For Each nome In {"Novo1", "Novo2"}
                ' AddNew gives each datum its ID; both are kept to check and remove afterward.
                Dim novo = lista.AddNew()
                novo.Nome = nome
                ids.Add(novo.ID)
            Next
            CType(Privado(r, "Botoes1"), OkCancelHelp).btOk.PerformClick()
        End Using
        Dim chave = GERAL.Galrivio2Key().CreateSubKey("REFERENCIAL")
        Try
            Assert.StartsWith("Novo1,", GERAL.GetCyretiaConfig("REFERENCIAL", ids(0), ""))
            Assert.StartsWith("Novo2,", GERAL.GetCyretiaConfig("REFERENCIAL", ids(1), ""))
        Finally
            ' Distinct keeps a repeated ID from being deleted twice, since deleting a missing
            ' value throws.
            ids.Distinct().ToList().ForEach(Sub(id) chave.DeleteValue(id))
        End Try
    End Sub

    <Fact>
    Sub MapMessagesMoveTheMarker()
        Dim mapa As New MapControl
        Dim movido = False
        AddHandler mapa.mapMarkerChanged, Sub() movido = True
        ' PageMessage is called directly; the map has no handle, so no page loads and only the
        ' parse is tested. The text after the first comma is read as the location.
        Invoca(mapa, "PageMessage", Nothing, New CoreWebView2WebMessageReceivedEventArgs("marker,-23.5,-46.25"))
        Assert.True(movido)
        Assert.Equal(-23.5, mapa.MarkerLocation.Lat)
        Assert.Equal(-46.25, mapa.MarkerLocation.Lng)
        Invoca(mapa, "PageMessage", Nothing, New CoreWebView2WebMessageReceivedEventArgs("mouse,10,20"))
        Assert.Equal(20, mapa.MouseCoords.Lng)
    End Sub

    <Fact>
    Sub ColumnOrderDialogMovesAColumnIn()
        Dim grid As New DataGridView2
        For Each nome In {"a", "b", "c"}
            grid.Columns.Add(nome, nome)
        Next
        grid.Columns("c").Visible = False
        Dim doc As New XmlDocument
        doc.LoadXml("<raiz><modelos current=''><!-- modelos --></modelos></raiz>")
        Using f As New FormOrdenaCols("pt-BR", grid, doc.DocumentElement.FirstChild)
            f.Show()
            Dim origem = CType(Privado(f, "lbOrigem"), ListBox), destino = CType(Privado(f, "lbDestino"), ListBox)
            ' The hidden column c is not listed among the destination items.
            Assert.Equal({"a", "b"}, destino.Items.Cast(Of Object).Select(Function(o) o.ToString()).ToArray())
            origem.SelectedIndex = 0
            destino.SelectedIndex = 0
            Invoca(f, "ItemClicked", Nothing, New ToolStripItemClickedEventArgs(CType(Privado(f, "btAddSelecionado"), ToolStripItem)))
            CType(Privado(f, "OkCancelHelp1"), OkCancelHelp).btOk.PerformClick()
        End Using
        ' The result a, c, b shows the origin item went in after the selected destination item a
        ' and was made visible.
        Assert.Equal({"a", "c", "b"}, grid.Columns.Cast(Of DataGridViewColumn).Select(Function(c) c.Name & If(c.Visible, "", "-")).ToArray())
        ' With no stored template, OK records the order under the name default.
        Assert.Equal("default", doc.DocumentElement.FirstChild.Attributes("current").Value)
    End Sub

    <Fact>
    Sub TemplateListsItsStoredOrderAndOnlyOkAppliesIt()
        Dim grid As New DataGridView2
        For Each nome In {"A", "B", "C", "D", "E"}
            grid.Columns.Add(nome, nome)
        Next
        Dim doc As New XmlDocument
        doc.LoadXml("<raiz><modelos current='t'><item id='t'><E visible='True' index='0'/><A visible='True' index='1'/>" &
                    "<C visible='True' index='2'/><D visible='True' index='3'/><B visible='False' index='4'/></item></modelos></raiz>")
        ' The pass without OK runs first; after OK the grid already has the template order, so a
        ' later unchanged check would prove nothing.
        For Each confirma In {False, True}
            Using f As New FormOrdenaCols("pt-BR", grid, doc.DocumentElement.FirstChild)
                f.Show()
                Assert.Equal({"E", "A", "C", "D"}, CType(Privado(f, "lbDestino"), ListBox).Items.Cast(Of Object).Select(Function(o) o.ToString()).ToArray())
                If confirma Then CType(Privado(f, "OkCancelHelp1"), OkCancelHelp).btOk.PerformClick()
            End Using
            ' B is hidden in the template, so only four visible columns remain after OK.
            Assert.Equal(If(confirma, {"E", "A", "C", "D"}, {"A", "B", "C", "D", "E"}), grid.GetColumnsVisibleSortedByDisplayIndex().Select(Function(c) c.Name).ToArray())
        Next
    End Sub

    <Fact>
    Sub StartWithoutInternetShowsTheNoInternetPage()
        Using f As New FormReg2()
            ' Gives the navigation, raised later on the UI thread, time to complete before the
            ' page is read.
            Espera(0.5)
            Dim pagina = CType(Privado(f, "webView"), Microsoft.Web.WebView2.WinForms.WebView2).ExecuteScriptAsync("document.documentElement.outerHTML;").Result
            ' The page comes back as a JSON string literal, so Regex.Unescape turns its escapes
            ' back into text before the search.
            Assert.Contains(GERAL.h("SemInternet"), Text.RegularExpressions.Regex.Unescape(pagina))
            Assert.Equal(GERAL.SERVER, f.Text)
        End Using
    End Sub

    <Fact>
    Sub NavigateAnswersWhatThePageSays()
        QuandoAbrir(Of FormReg2)(Sub(f) CType(Privado(f, "OkCancelHelp1"), OkCancelHelp).btOk.PerformClick())
        Using f As New FormReg2({"navigate", "pt-BR", "ajuda.chm", "registro.html", "valida.php?x=1"}, Nothing)
            ' Without internet the page holds no server message.
            Assert.Equal({"noMessage"}, f.Valores())
        End Using
        QuandoAbrir(Of FormReg2)(Sub(f) f.Close())
        Using f As New FormReg2({"navigate", "pt-BR", "ajuda.chm", "registro.html", "user"}, Nothing)
            ' Closing the login page without OK answers Cancel.
            Assert.Equal({CyretiaIO.Cancel}, f.Valores())
        End Using
    End Sub

    ''' <summary>
    ''' The body between the marker and --&gt; follows CyretiaIO_OK; no marker gives noMessage, and
    ''' a marker with no end gives noEnd.
    ''' </summary>
    <Theory>
    <InlineData("<p><!--cyretiapipeserver:AB--></p>", "CyretiaIO_OK|AB")>
    <InlineData("<p>nada</p>", "noMessage")>
    <InlineData("<!--cyretiapipeserver:AB", "noEnd")>
    Sub ServerMessageIsTheCommentsBody(html As String, esperado As String)
        Using f As New FormReg2()
            Assert.Equal(esperado, String.Join("|", f.GetServerMessage(html)))
        End Using
    End Sub

    Private Shared Function Licenca() As Licence3
        ' A fresh licence each call, for a plug-in file in the temp folder.
        Return New Licence3("pt-BR", Path.Combine(Path.GetTempPath(), "plugin.dll"), "PROG", "PAC", 7, "CAD", "1.0", "", New Bitmap(16, 16))
    End Function

    <Fact>
    Sub LicenceIsRefusedWithoutALicenceFileOrServer()
        Assert.False(Licenca().Valida())
    End Sub

    <Fact>
    Sub AboutBoxNamesThePlugin()
        Dim texto = ""
        QuandoAbrir(Of MyMessageBox)(Sub(m)
                                         texto = m.Message
                                         m.Close()
                                     End Sub)
        Licenca().Sobre()
        Assert.Contains("PROG", texto)
        ' The name and the sixth and seventh arguments, joined by a space, appear in the box.
        Assert.Contains("CAD 1.0", texto)
    End Sub

    <Fact>
    Sub PreviewTakesOneItemOfEachKind()
        Dim arco As New Curva2D(New Ponto2D(0, 0), New Ponto2D(2, 0), New Ponto2D(1, 1)) With {.Id = "arco"}
        Dim poly As New PolyVertice With {.Id = "poly"}
        poly.AddRange({New Ponto2D(0, 0), New Ponto2D(4, 3)})
        ' Bounds come from the point at x -5 and the rectangle corner at y 9; the circle reaches
        ' only y 3 and x -1.
        Dim itens As DesenhaSvg() = {New Ponto2D(-5, 1) With {.Id = "p"}, New Circulo With {.Centro = New Ponto2D(1, 1), .Raio = 2, .Id = "c"},
            New Retangulo With {.P1 = New Ponto2D(0, 0), .P2 = New Ponto2D(3, 9), .Id = "r"}, New Texto With {.Ponto = New Ponto2D(1, 1), .Txt = "t", .Id = "t"},
            New DimAlign With {.P1 = New Ponto2D(0, 0), .P2 = New Ponto2D(10, 0), .Text = "10", .Id = "d"}, arco, poly}
        Using f As New Form, p As New Preview4 With {.Dock = DockStyle.Fill}
            f.Controls.Add(p)
            f.Show()
            p.Lista.AddRange(itens)
            p.Regen()
            p.ZoomExtents()
            p.UpdateItem(itens(0))
            p.Clear()
            ' The extents are checked after Clear, so Clear leaves pMin and pMax in place.
            Assert.Equal(-5, p.pMin.X, 8)
            Assert.Equal(9, p.pMax.Y, 8)
        End Using
    End Sub

    <Fact>
    Sub PreviewPageDrawsATextHoldingMarkupCharacters()
        Dim texto As New Texto With {.Ponto = New Ponto2D(1, 1), .Txt = "Área & Volume <m3>", .Id = "t", .Estilo = "font-family:'DejaVu Sans'"}
        Dim pagina = Path.Combine(Path.GetTempPath(), "htmlsvg.html")
        ' The script writes four results into the title, joined by |: updateItem's result, the
        ' text, the style and whether the text has a width, which shows it was drawn.
        File.WriteAllText(pagina, My.Resources.htmlsvg.Replace("</body>", "<script>var t; document.title = updateItem('t', """ & texto.Svg(New Ponto2D(0, 0)) &
                          """) + '|' + (t = document.getElementById('t')).textContent + '|' + t.getAttribute('style') + '|' + (t.getBBox().width > 0);</script></body>"))
        Dim chromium = Process.Start(New ProcessStartInfo("chromium", "--headless --no-sandbox --disable-gpu --dump-dom file://" & pagina) With {.UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True})
        ' --dump-dom prints the DOM after scripts run, so the title text appears with &, < and >
        ' escaped.
        Assert.Contains("<title>true|Área &amp; Volume &lt;m3&gt;|font-family:'DejaVu Sans'|true</title>", chromium.StandardOutput.ReadToEnd())
    End Sub

    <Fact>
    Sub HelperRefEditorAnswersOkOrCancel()
        Dim exe = GetType(GERAL).Assembly.Location
        GERAL.SetCyretiaConfig("GERAL", "REFERENCIAL", "0")
        ' The window is watched for before the request, since xdotool's --sync search waits until
        ' the helper opens it.
        Responde("key Escape")
        Assert.Equal({CyretiaIO.Cancel}, CyretiaIO.GetNewClient(exe).GetSyncResponse("refereceeditor", "pt-BR"))
        ' Escape cancels, and the setting keeps the 0 written above.
        Assert.Equal("0", GERAL.GetCyretiaConfig("GERAL", "REFERENCIAL", ""))
        ' The grid lists WGS84, then the saved datums in the order the settings give them.
        GERAL.LoadReferencesFromIniFileIfEmpty()
        Dim ids = GERAL.Galrivio2Key().CreateSubKey("REFERENCIAL").GetValueNames()
        ' Row 0 is WGS84, so a SIRGAS2000 value at name index 2 lands on row 3, clicked at y 74 +
        ' 66 = 140.
        Dim linha = 1 + Array.FindIndex(ids, Function(id) GERAL.GetCyretiaConfig("REFERENCIAL", id, "").StartsWith("SIRGAS2000,"))
        Responde("mousemove --window %1 495 " & (74 + 22 * linha) & " click 1 sleep 1 mousemove --window %1 735 497 click 1")
        Assert.Equal({CyretiaIO.Ok}, CyretiaIO.GetNewClient(exe).GetSyncResponse("refereceeditor", "pt-BR"))
        ' The helper saved the datum picked on OK, and this process reads it.
        Assert.Equal("2", GERAL.GetCyretiaConfig("GERAL", "REFERENCIAL", ""))
    End Sub

    <Fact>
    Sub EachSideSeesTheOtherEnd()
        Dim exe = GetType(GERAL).Assembly.Location
        ' A helper that ends without answering.
        Process.Start("sh", "-c 'sleep 3; pkill -f ""cyretiaUtils5.exe.CyretiaIO_Start""'")
        ' The helper is killed after 3 s without answering, and the client reports Disconected
        ' instead of waiting on.
        Assert.Equal({CyretiaIO.Disconected}, CyretiaIO.GetNewClient(exe).GetSyncResponse("semresposta"))
        ' A helper whose caller ends while it serves.
        Dim chamador = Process.Start(New ProcessStartInfo("sleep", "4") With {.UseShellExecute = False})
        ' The helper is handed the caller's process ID and a channel name, joined by the separator
        ' the client uses.
        Dim argumentos = String.Join(CyretiaIO.Separator, {CyretiaIO.StartCommand, CStr(chamador.Id), "canal"})
        Dim helper = Process.Start(New ProcessStartInfo(exe, argumentos) With {.UseShellExecute = False})
        Dim terminou = helper.WaitForExit(20000)
        ' A helper still running after 20 s is killed before the check fails, so it doesn't
        ' outlive the test.
        If Not terminou Then helper.Kill()
        Assert.True(terminou)
        ' It ends by returning from its loop, not by killing itself.
        Assert.Equal(0, helper.ExitCode)
    End Sub

    ''' <summary>Acts on the helper's RefEditor window; a helper left open after 60 s is ended.</summary>
    Private Shared Sub Responde(acao As String)
        ' --sync makes the search wait for the window; if it never appears within 60 s or an
        ' action fails, pkill ends the helper.
        Process.Start("sh", "-c 'timeout 60 xdotool search --sync --name ""Referencial e fuso UTM"" sleep 1 windowfocus --sync %1 " & acao & " || pkill -f ""cyretiaUtils5.exe.CyretiaIO_Start""'")
    End Sub

    <Fact>
    Sub SettingsReadBackWhatWasWritten()
        GERAL.SetCyretiaConfig("TESTE", "d", 1.25)
        GERAL.SetCyretiaConfig("TESTE", "i", 7)
        GERAL.SetCyretiaConfig("TESTE", "b", True)
        Using New MyCultureOverride("pt-BR")
            ' Read under pt-BR, where the decimal separator is a comma, the value still comes back
            ' as 1.25.
            Assert.Equal(1.25, GERAL.GetCyretiaConfig("TESTE", "d", 0.0))
        End Using
        Assert.Equal(7, GERAL.GetCyretiaConfig("TESTE", "i", 0))
        Assert.True(GERAL.GetCyretiaConfig("TESTE", "b", False))
        ' A name never written gives the default.
        Assert.Equal("x", GERAL.GetCyretiaConfig("TESTE", "falta", "x"))
    End Sub

End Class
