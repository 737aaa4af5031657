' Holds the shared coordinate reference settings (hemisphere, UTM zone, reference frame, local
' transformation and whether it is applied), reads them from configuration and summarises them on
' a toolbar button. The same class is also the form that edits them. The form lists WGS84 plus the
' frames named in the registry and lets the user pick a point on a map: a web map control when
' there is internet and the option allows it, otherwise a static world bitmap. Zone and hemisphere
' are derived from the picked point, and OK writes every value back. Because the settings are
' shared, the button and the form read the same values, and _processa keeps the change handlers
' from reacting to programmatic updates.
Imports Microsoft.Win32
Imports System.ComponentModel
Imports System.Windows.Forms

Public NotInheritable Class RefEditor

#Region "Public Shared String de Configuração"
    ''' <summary>
    ''' Clamped to 0..1 and defaults to Sul, so a stored 5 becomes 1.
    ''' </summary>
    Public Shared Property Hemisferio As Hemisferio = Math.Min(1, Math.Max(0, GERAL.GetCyretiaConfig("GERAL", "HEMISFERIO", cyretia.Utils5.Hemisferio.Sul)))
    ''' <summary>
    ''' Clamped to 1..60 and defaults to 22, so a stored 0 becomes 1 and a stored 75 becomes 60.
    ''' </summary>
    Public Shared Property Fuso As Integer = Math.Min(60, Math.Max(1, GERAL.GetCyretiaConfig("GERAL", "FUSO", 22)))
    ''' <summary>
    ''' Id "0" is WGS84, which the settings never store.
    ''' </summary>
    Public Shared Property Referencial As Referencial2 = LoadReferencial()
    Public Shared Property Transforma As New Transforma
    Public Shared Property ApplyTrans As Boolean = GERAL.GetCyretiaConfig("GERAL", "TRANSFORMA", False)


#End Region

#Region "Botã toolStrip"
    ''' <summary>
    ''' Builds the button from the model and fills its text. On click it waits for the synchronous
    ''' "refereceeditor" request to return, then reloads the settings into the button.
    ''' </summary>
    Public Shared Function AddRefButton(modelo As ToolStripButton) As ToolStripButton

        '************************* !!!!!!! ********************** SE USAR botoes separados muda aqui!!!!
        Dim bt = GERAL.AddToolStripButton(modelo)
        '******************************************************************************************

        bt.Image = My.Resources.referencia
        bt.ImageScaling = modelo.ImageScaling
        bt.RightToLeft = Windows.Forms.RightToLeft.No
        AtualizaRefButton(bt)
        AddHandler bt.Click, Sub()
                                 GERAL.GetCyretiaClientIO().GetSyncResponse("refereceeditor", GERAL.LANG)
                                 AtualizaRefButton(bt)
                             End Sub
        Return bt
    End Function


    ''' <summary>
    ''' Uses the same clamps as the field initialisers. Transforma is replaced with a new instance,
    ''' so edits that were never saved are dropped.
    ''' </summary>
    Public Shared Sub LoadParams()
        Hemisferio = Math.Min(1, Math.Max(0, GERAL.GetCyretiaConfig("GERAL", "HEMISFERIO", cyretia.Utils5.Hemisferio.Sul)))
        Fuso = Math.Min(60, Math.Max(1, GERAL.GetCyretiaConfig("GERAL", "FUSO", 22)))
        Referencial = LoadReferencial()
        ApplyTrans = GERAL.GetCyretiaConfig("GERAL", "TRANSFORMA", False)
        Transforma = New Transforma()

    End Sub

    ''' <summary>
    ''' The default "0" maps to the built-in WGS84. Any other id is passed to the Referencial2
    ''' constructor.
    ''' </summary>
    Private Shared Function LoadReferencial() As Referencial2
        Dim id As String = GERAL.GetCyretiaConfig("GERAL", "REFERENCIAL", "0")
        Return If(id = "0", Referencial2.WGS84, New Referencial2(id))
    End Function

    Public Shared Sub AtualizaRefButton(bt As ToolStripButton)
        ' Reloads from configuration first, so the tooltip shows stored values rather than
        ' in-memory ones.
        LoadParams()
        bt.ToolTipText = Referencial.Nome + ", " + GERAL.h("Fuso") + ": " + CStr(Fuso) + ", " + GERAL.h("Hemisferio") + ": " + GERAL.TransEnum(Hemisferio) + ", " + GERAL.h("Transforma") + ": " + GERAL.h(If(ApplyTrans, "Sim", "Nao"))
        ' "..." is always appended, even when the tooltip is shorter than 20 characters, because
        ' Mid then returns the whole string.
        bt.Text = Mid(bt.ToolTipText, 1, 20) + "..."
    End Sub

#End Region

#Region "Codigo do Form"

    ''' <summary>
    ''' Backs the grid. WGS84 is always added first.
    ''' </summary>
    Dim ReadOnly _listaRef As New BindingList(Of Referencial2)
    ''' <summary>
    ''' False while controls are being set from code. It starts false, so grid and control events
    ''' raised during construction and Load are ignored until Load enables it.
    ''' </summary>
    Dim _processa As Boolean = False
    Dim ReadOnly _opMapaGoogle As Boolean = False
    ReadOnly _opRefeditor As Boolean = cyretia.Utils5.GERAL.GetCyretiaConfig("GERAL", "OPREFEDITOR", True)

    Public Sub New()
        Me.New(GERAL.LANG)
    End Sub

    Friend Sub New(lang As String)
        ' This call is required by the designer.
        Try
            ' InitializeComponent runs under the requested culture so the designer loads localized
            ' resources.
            Using New MyCultureOverride(lang)
                InitializeComponent()
            End Using
            Botoes1.HELPFILE = cyretia.Utils5.GERAL.Galrivio2HelpFile(lang)

            'locais
            'Incluir WGS84
            _listaRef.Add(Referencial2.WGS84)
            GERAL.LoadReferencesFromIniFileIfEmpty()

            ' CreateSubKey opens the key, or creates it empty when it is missing, so the loop
            ' below never sees a null key.
            Dim key As RegistryKey = GERAL.Galrivio2Key().CreateSubKey("REFERENCIAL")

            ' Each value name is treated as a reference id. "0" is skipped because WGS84 is
            ' already in the list, and a name whose Referencial2 constructor throws is left out
            ' without notice.
            For Each name As String In key.GetValueNames()
                Try
                    If name <> "0" Then _listaRef.Add(New Referencial2(name))
                Catch
                End Try
            Next

            dt.DataSource = _listaRef

            ' Hemisferio is 0 or 1 after clamping, which matches the two combo entries.
            cbHmsf.SelectedIndex = Hemisferio

            pgTransforma.SelectedObject = Transforma
            pgTransforma.Enabled = ApplyTrans
            cbTransforma.Checked = ApplyTrans
            _opMapaGoogle = cyretia.Utils5.GERAL.TemInternet And _opRefeditor
            ' Only one map surface stays in the panel: the web control when _opMapaGoogle is set,
            ' PictureBox1 otherwise.
            SplitContainer1.Panel1.Controls.Remove(If(Not _opMapaGoogle, DirectCast(GMC, Control), PictureBox1))

        Catch
            ' Any failure above only shows a message, so the form can still open partly
            ' initialised.
            MsgBox("erro: " + Err.Description)
        End Try

    End Sub

    'Start Here
    Private Sub RefEditor_Load() Handles MyBase.Load
        ' Selects and scrolls to the row whose ID matches the current Referencial. _processa is
        ' still false, so SelectionChanged ignores this.
        dt.ClearSelection()
        For Each dRow As DataGridViewRow In dt.Rows
            If Not dRow.IsNewRow Then
                dRow.Selected = dRow.DataBoundItem.ID = Referencial.ID
                If dRow.Selected Then
                    'current e first
                    dt.CurrentCell = dRow.Cells(0)
                    dt.FirstDisplayedCell = dt.CurrentCell
                    Exit For
                End If
            End If
        Next

        ' The web map must finish navigating before a marker can be placed, so processing starts
        ' in Navigated. The bitmap path can start at once.
        If _opMapaGoogle Then
            GMC.MapDisplay = MapOpts.Google
            GMC.CoordsVisible = False
            GMC.Zoom = 2
            AddHandler GMC.Navigated, Sub()
                                          _processa = True
                                          SetLatLng(Transforma.RefUtm.toLatLon)
                                      End Sub
        Else
            _processa = True
            SetLatLng(Transforma.RefUtm.toLatLon)
        End If
    End Sub

    Private Sub me_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode = Keys.F1 Then
            Botoes1.btAjuda.PerformClick()
        End If
        If e.KeyCode = Keys.Escape Then
            Botoes1.btCancel.PerformClick()
        End If
    End Sub

    ''' <summary>
    ''' Saves the shared values, then every non-WGS84 frame under REFERENCIAL keyed by its ID, then
    ''' the transformation parameters under GERAL.
    ''' </summary>
    Private Sub BtOk_Click() Handles Botoes1.BtOKClick
        'transforma
        cyretia.Utils5.GERAL.SetCyretiaConfig("GERAL", "FUSO", Fuso)
        If Referencial IsNot Nothing Then cyretia.Utils5.GERAL.SetCyretiaConfig("GERAL", "REFERENCIAL", Referencial.ID)
        cyretia.Utils5.GERAL.SetCyretiaConfig("GERAL", "HEMISFERIO", CInt(Hemisferio))
        cyretia.Utils5.GERAL.SetCyretiaConfig("GERAL", "TRANSFORMA", ApplyTrans)
        For Each r As Referencial2 In _listaRef
            If r.ID <> "0" Then cyretia.Utils5.GERAL.SetCyretiaConfig("REFERENCIAL", r.ID, r.ToString)
        Next
        With Transforma
            cyretia.Utils5.GERAL.SetCyretiaConfig("GERAL", "REFLOCALX", .RefLocal.X)
            cyretia.Utils5.GERAL.SetCyretiaConfig("GERAL", "REFLOCALY", .RefLocal.Y)
            cyretia.Utils5.GERAL.SetCyretiaConfig("GERAL", "ROTLOCALX", .RotLocal.X)
            cyretia.Utils5.GERAL.SetCyretiaConfig("GERAL", "ROTLOCALY", .RotLocal.Y)

            cyretia.Utils5.GERAL.SetCyretiaConfig("GERAL", "REFUTME", .RefUtm.E)
            cyretia.Utils5.GERAL.SetCyretiaConfig("GERAL", "REFUTMN", .RefUtm.N)
            cyretia.Utils5.GERAL.SetCyretiaConfig("GERAL", "ROTUTME", .RotUtm.E)
            cyretia.Utils5.GERAL.SetCyretiaConfig("GERAL", "ROTUTMN", .RotUtm.N)

            cyretia.Utils5.GERAL.SetCyretiaConfig("GERAL", "USEROT", .UseRot)
            cyretia.Utils5.GERAL.SetCyretiaConfig("GERAL", "ANG", .Ang)

        End With
    End Sub

    Private Sub cbTransforma_CheckedChanged(sender As Object, e As EventArgs) Handles cbTransforma.CheckedChanged
        ApplyTrans = cbTransforma.Checked
        pgTransforma.Enabled = ApplyTrans
        ' OK stays enabled only while a reference frame is selected.
        Botoes1.btOk.Enabled = Referencial IsNot Nothing
    End Sub

    Private Sub nuFuso_ValueChanged() Handles nuFuso.ValueChanged
        ' _processa is cleared while nuMeridiano is set, so its handler does not write Fuso back
        ' and start a loop.
        If Not _processa Then Exit Sub
        _processa = False
        Fuso = nuFuso.Value
        ' Central meridian of the zone, for example zone 22 gives 6*22-183 = -51 and zone 1 gives
        ' -177.
        nuMeridiano.Value = (6 * Fuso) - 183
        _processa = True
        Desenha()
    End Sub

    Private Sub nuMeridiano_ValueChanged() Handles nuMeridiano.ValueChanged
        If Not _processa Then Exit Sub
        _processa = False
        ' Inverse of the meridian formula: -51 gives (132)/6 = 22. A meridian between zones is
        ' rounded by CInt, so -50 gives 22.17, which becomes 22.
        Fuso = CInt(((nuMeridiano.Value + 183) / 6))
        nuFuso.Value = Fuso
        _processa = True
        Desenha()
    End Sub

    Private Sub cbHmsf_SelectedIndexChanged() Handles cbHmsf.SelectedIndexChanged
        If Not _processa Then Exit Sub
        ' No guard is needed here because no other control is changed.
        Hemisferio = cbHmsf.SelectedIndex
        Desenha()
    End Sub

    ''' <summary>
    ''' Runs on every paint. Cells of the WGS84 row are made read-only and grey so the built-in
    ''' frame cannot be edited.
    ''' </summary>
    Private Sub dt_CellPainting(sender As Object, e As System.Windows.Forms.DataGridViewCellPaintingEventArgs) Handles dt.CellPainting
        If e.RowIndex < 0 Or e.ColumnIndex < 0 Then
            Exit Sub
        End If
        Dim r As Referencial2 = CType(dt.Rows(e.RowIndex).DataBoundItem, Referencial2)
        If r IsNot Nothing AndAlso r.ID = "0" Then
            Dim cc As DataGridViewCell = dt(e.ColumnIndex, e.RowIndex)
            cc.ReadOnly = True
            cc.Style.BackColor = Color.LightGray
        End If
    End Sub

    Private Sub dt_SelectionChanged(sender As Object, e As System.EventArgs) Handles dt.SelectionChanged
        ' The grid also raises this with no row selected, while the selection moves or the grid
        ' is disposed.
        If Not _processa OrElse dt.SelectedRows.Count = 0 Then Exit Sub
        ' The first selected row becomes the shared Referencial.
        Referencial = CType(dt.SelectedRows(0).DataBoundItem, Referencial2)
        Desenha()
    End Sub

    ''' <summary>
    ''' Refreshes OK, the map and the property grid after any change to zone, hemisphere, frame or
    ''' point.
    ''' </summary>
    Private Sub Desenha()
        Botoes1.btOk.Enabled = Referencial IsNot Nothing

        If Referencial Is Nothing Then Exit Sub

        If _opMapaGoogle Then
            Dim ll As New LatLon(Transforma.RefUtm.Lat, Transforma.RefUtm.Lng)
            GMC.MarkerLocation = ll
            GMC.SendWebMessage()
        Else
            Try
                'carrega bitmap
                Dim bm As System.Drawing.Bitmap
                bm = My.Resources.glogo
                Dim g = Graphics.FromImage(bm)
                Dim h = bm.Height
                ' q is pixels per degree of longitude. On a 720-pixel-wide bitmap q = 2, so zone
                ' 22 starts at x = 21*6*2 = 252 and is 12 pixels wide.
                Dim q = bm.Width / 360
                Dim x As Single = CSng(((Fuso - 1) * 6) * q)
                ' Northern zones use the top half of the bitmap and southern zones the bottom
                ' half.
                Dim y As Single = If(Hemisferio = Hemisferio.Sul, h / 2, 0)
                Using caneta As New Pen(Color.Yellow, 2)
                    g.DrawRectangle(caneta, New Rectangle(CInt(x), CInt(y), CInt(6 * q), CInt((h / 2) - 2)))
                End Using
                g.Dispose()
                ' Each redraw loads a fresh map, so the one it replaces is released.
                Dim anterior = PictureBox1.Image
                PictureBox1.Image = bm
                If anterior IsNot Nothing Then anterior.Dispose()
            Catch
                MsgBox(Err.Description)
            End Try
        End If


        'atualiza propgrid
        Dim t = pgTransforma.SelectedGridItem
        ' Reassigning SelectedObject forces the grid to show the new RefUtm. The selected item is
        ' restored afterwards so the user keeps their place.
        pgTransforma.SelectedObject = Transforma
        pgTransforma.SelectedGridItem = t

    End Sub

#End Region

#Region "PictureBox"

    Private Sub PictureBox1_MouseMove(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseMove
        Dim ll = pbCoordsToLatLon(e.X, e.Y)
        txt_coords.Text = ll.Lat.ToString("N5") + ", " + ll.Lng.ToString("N5")
    End Sub

    Private Sub GMC_mapMarkerChanged() Handles GMC.mapMarkerChanged
        If _opMapaGoogle Then SetLatLng(GMC.MarkerLocation)
    End Sub

    Private Sub PictureBox1_MouseClick(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseClick
        SetLatLng(pbCoordsToLatLon(e.X, e.Y))
    End Sub

    Private Sub GMC_mapMouseMove() Handles GMC.mapMouseMove
        If _opMapaGoogle Then txt_coords.Text = GMC.MouseCoords.Lat.ToString("N5") + ", " + GMC.MouseCoords.Lng.ToString("N5")
    End Sub

#End Region

#Region "Coordinates from Control"


    Private Function pbCoordsToLatLon(x As Int32, y As Int32) As LatLon
        ' Linear equirectangular mapping. On a 720x360 box, (360, 90) gives lat 90-90 = 0... and
        ' lng 0; y = 0 gives lat 90 and x = 0 gives lng -180.
        Return New LatLon(90 - y * (180 / PictureBox1.Height), x * (360 / PictureBox1.Width) - 180)
    End Function

    Private Sub SetLatLng(ll As LatLon)
        ' Six-degree zones counted from -180, so lng -51 gives 1 + floor(129/6) = 22.
        Fuso = 1 + Math.Floor((ll.Lng + 180) / 6)
        ' Latitude 0 counts as Norte.
        Hemisferio = If(ll.Lat < 0, cyretia.Utils5.Hemisferio.Sul, cyretia.Utils5.Hemisferio.Norte)
        Transforma.RefUtm = New UTM(ll.UTM.X, ll.UTM.Y)
        ' The guard is cleared so setting the three controls does not re-enter their handlers.
        ' Desenha is then called once.
        _processa = False
        cbHmsf.SelectedIndex = Hemisferio
        nuFuso.Value = Fuso
        nuMeridiano.Value = (6 * Fuso) - 183
        _processa = True
        Desenha()
    End Sub
    Private Sub pgTransforma_PropertyValueChanged() Handles pgTransforma.PropertyValueChanged
        ' After an edit in the grid, zone and hemisphere are recomputed from the edited RefUtm.
        SetLatLng(Transforma.RefUtm.toLatLon)
    End Sub

#End Region

End Class
