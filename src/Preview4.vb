' Shows a list of DesenhaSvg items as SVG inside an embedded WebBrowser page loaded from the
' htmlsvg resource, and passes the page's mouse input back out as events. The page is driven only
' through named script functions called with InvokeScript, so most members first check that a
' document is loaded. pMin and pMax hold the bounding box of the valid items. CalcExtents must run
' before drawing, because UpdateItem offsets each item's markup by pMin, and ZoomWindow and the
' mouse position use the same offset. Pt holds the pointer position in drawing coordinates and is
' set before PbMouseMove is raised.
Imports mshtml

Public Class Preview4
    Dim _htmlDoc As IHTMLDocument2 = Nothing
    ''' <summary>
    ''' Text scale sent to setScaleText. Each font button multiplies or divides it by 1.25, so two
    ''' enlarging clicks give 1.5625 and one shrinking click brings it back to 1.25.
    ''' </summary>
    Dim _escala As Double = 1.0
    Public Lista As New List(Of DesenhaSvg)
    Public pMin As New Ponto2D
    Public pMax As New Ponto2D

    Public Property Pt As Ponto2D
    Public Property StyleSheet As String
    ''' <summary>
    ''' Half-size of the box that ZoomWindow uses when it gets two equal corners, so that a single
    ''' point still zooms to an area around it.
    ''' </summary>
    Public Property AberturaZoomCenter As New Ponto2D(10, 10)

    Public Event PbMouseUp(sender As Object, e As MouseEventArgs)
    Public Event PbMouseMove(sender As Object)
    Public Event PbMouseClick(sender As Object, e As MouseEventArgs)

    Public Sub New()
        InitializeComponent()
        ' The page and its script functions exist only after DocumentCompleted, which is why other
        ' members guard against a missing Document.
        WebBrowser1.DocumentText = My.Resources.htmlsvg
    End Sub

    ''' <summary>
    ''' The page's mouse events reach the handlers below once the document exists.
    ''' </summary>
    Private Sub WebBrowser1_DocumentCompleted() Handles WebBrowser1.DocumentCompleted
        _htmlDoc = WebBrowser1.Document.DomDocument
        AddHandler WebBrowser1.Document.MouseMove, AddressOf WebBrowser1_MouseMove
        AddHandler WebBrowser1.Document.Click, AddressOf WebBrowser1_MouseClick
        AddHandler WebBrowser1.Document.MouseUp, AddressOf WebBrowser1_MouseUp
        ' Two handlers share MouseUp: the first calls stopMove, the second raises PbMouseUp with
        ' the button the page reports.
        AddHandler WebBrowser1.Document.MouseUp, AddressOf RaiseMouseUp
    End Sub

    Public Property mouseWhell As Boolean
        Get
            ' With no page loaded, the getter reports True and the setter does nothing. Otherwise
            ' both defer to the script functions getSentidoRoda and setSentidoRoda.
            Return If(WebBrowser1.Document Is Nothing, True, WebBrowser1.Document.InvokeScript("getSentidoRoda"))
        End Get
        Set(value As Boolean)
            If Not WebBrowser1.Document Is Nothing Then
                WebBrowser1.Document.InvokeScript("setSentidoRoda", New System.Object() {value})

            End If
        End Set
    End Property

    Public Function GetHtml() As String
        ' DocumentCompleted must have run first, since _htmlDoc is Nothing until then. Returns the
        ' markup inside the root html element.
        Return _htmlDoc.body.parentElement.innerHTML

    End Function

    Function Regen(Optional showProgressBar As Boolean = True) As Boolean
        ' Extents are recomputed first so that the new pMin offsets every item. RegenNoZoom on its
        ' own keeps the previous pMin.
        CalcExtents()

        Return RegenNoZoom(showProgressBar)

    End Function

    ''' <summary>
    ''' Redraws the page with StyleSheet and the markup of every valid item, offset by pMin, and
    ''' keeps the current view. False when no page is loaded.
    ''' </summary>
    Function RegenNoZoom(Optional showProgressBar As Boolean = True) As Boolean
        If WebBrowser1.Document Is Nothing Then Return False
        Clear()
        ' Maximum is kept at 1 or more so that an empty list still gives a valid bar.
        ProgressBar1.Maximum = Math.Max(1, Lista.Count)
        ProgressBar1.Value = 0
        ProgressBar1.Visible = showProgressBar
        WebBrowser1.Document.InvokeScript("updateItem", New System.Object() {"previewStyle", "<style id='previewStyle'>" & StyleSheet & "</style>"})
        For Each o In Lista
            If o.Valido Then UpdateItem(o)
            If showProgressBar Then ProgressBar1.Value += 1
        Next
        ProgressBar1.Visible = False
        Return True
    End Function

    Private Function getMouseEvtArgs() As MouseEventArgs
        Dim bt As Integer = WebBrowser1.Document.InvokeScript("getMouseBt")
        Dim mbt As MouseButtons
        Select Case bt

            Case 0
                mbt = MouseButtons.Left

            Case 2
                mbt = MouseButtons.Right

            Case 1
                mbt = MouseButtons.Middle
            Case Else
                mbt = MouseButtons.None

        End Select

        ' Only the button carries information: the click count is 1 and the coordinates are 0,
        ' because the position is published separately through Pt.
        Return New MouseEventArgs(mbt, 1, 0, 0, 0)
    End Function


    Public Sub ZoomExtents()
        ZoomWindow(pMin, pMax)
    End Sub

    Function getClickedItem() As DesenhaSvg

        Dim id As String = WebBrowser1.Document.InvokeScript("getClicked")
        ' An empty id means nothing was hit. An id with no match in Lista also yields Nothing from
        ' Find.
        If id = "" Then Return Nothing

        Return Lista.Find(Function(c) c.Id = id)

    End Function

    Function setObjAttribute(id As String, attr As String, valor As String, atualiza As Boolean) As Boolean
        If WebBrowser1.Document Is Nothing Then Return False
        Return WebBrowser1.Document.InvokeScript("setObjAttribute", New System.Object() {id, attr, valor, atualiza})

    End Function


    Function getObjAttribute(id As String, attr As String) As String
        If WebBrowser1.Document Is Nothing Then Return ""

        Dim res = WebBrowser1.Document.InvokeScript("getObjAttribute", New System.Object() {id, attr})
        ' A null result from the script arrives as DBNull and is turned into an empty string.
        If IsDBNull(res) Then Return ""
        Return res
    End Function

    Sub ZoomWindow(pa As Ponto2D, pb As Ponto2D)
        If WebBrowser1.Document Is Nothing Then Return

        ' Example: with the default (10,10), a click at (5,5) becomes the window (-5,-5) to
        ' (15,15).
        If pa.Equal(pb) Then
            pa -= AberturaZoomCenter
            pb += AberturaZoomCenter
        End If

        ' Corners are sorted so that either diagonal works, then shifted by pMin into the page's
        ' coordinates.
        WebBrowser1.Document.InvokeScript("zoomWindow",
                                           New System.Object() {Math.Min(pa.X, pb.X) - pMin.X,
                                                                Math.Min(pa.Y, pb.Y) - pMin.Y,
                                                                Math.Max(pa.X, pb.X) - pMin.X,
                                                                Math.Max(pa.Y, pb.Y) - pMin.Y})

    End Sub

    Public Sub CalcExtents()

        ' Starting with the box inverted lets the first valid item set it. With no valid items,
        ' pMin and pMax stay at these extreme points.
        pMin = Ponto2D.MaxPoint
        pMax = Ponto2D.MinPoint

        For Each o In Lista
            If Not o.Valido Then Continue For

            pMin.X = Math.Min(pMin.X, o.MinP.X)
            pMin.Y = Math.Min(pMin.Y, o.MinP.Y)

            pMax.X = Math.Max(pMax.X, o.MaxP.X)
            pMax.Y = Math.Max(pMax.Y, o.MaxP.Y)
        Next

    End Sub

    Sub Clear()
        If WebBrowser1.Document Is Nothing Then Return
        WebBrowser1.Document.InvokeScript("clearSVG")
    End Sub

    ''' <summary>
    ''' The markup is built under "en", so its numbers are written with a "." whatever the culture.
    ''' </summary>
    Function UpdateItem(o As DesenhaSvg) As Boolean
        If WebBrowser1.Document Is Nothing Then Return False
        Using New MyCultureOverride("en")
            Return WebBrowser1.Document.InvokeScript("updateItem", New System.Object() {o.Id, o.Svg(pMin)})
        End Using
    End Function


    Private Sub Preview4_SizeChanged(sender As Object, e As EventArgs) Handles Me.SizeChanged
        ' Keeps the three buttons pinned to the right edge, 25 pixels apart.
        btZoom.Location = New Point(Me.Width - 60, 0)
        btFonteCresce.Location = New Point(Me.Width - 85, 0)
        btFonteDiminui.Location = New Point(Me.Width - 110, 0)

    End Sub

    Private Sub btZoom_Click(sender As Object, e As EventArgs) Handles btZoom.Click
        ZoomExtents()
    End Sub

    Private Sub btFonteCresce_Click(sender As Object, e As EventArgs) Handles btFonteCresce.Click
        If WebBrowser1.Document Is Nothing Then Return


        _escala *= 1.25
        WebBrowser1.Document.InvokeScript("setScaleText", New System.Object() {_escala, True})

    End Sub

    Private Sub btFonteDiminui_Click(sender As Object, e As EventArgs) Handles btFonteDiminui.Click
        If WebBrowser1.Document Is Nothing Then Return

        _escala /= 1.25
        WebBrowser1.Document.InvokeScript("setScaleText", New System.Object() {_escala, True})

    End Sub

    Private Sub WebBrowser1_MouseMove()

        Dim lstaPt() As String = WebBrowser1.Document.InvokeScript("getPt").Split(",")
        ' A writable copy of the invariant culture with '.' as decimal separator, so the page's
        ' numbers parse the same under any machine culture.
        Dim t As New Globalization.CultureInfo("")
        t.NumberFormat.NumberDecimalSeparator = "."
        t.NumberFormat.NumberGroupSeparator = ","
        Dim x = Double.Parse(lstaPt(0), t) + pMin.X
        ' x is shifted by pMin.X, while y is subtracted from pMin.Y, so page y runs the other way.
        ' With pMin at (100,50) and getPt returning "3.5,2", Pt becomes (103.5,48).
        Dim y = pMin.Y - Double.Parse(lstaPt(1), t)
        Pt = New Ponto2D(x, y)
        RaiseEvent PbMouseMove(Me)

    End Sub

    Private Sub WebBrowser1_MouseClick()
        RaiseEvent PbMouseClick(Me, getMouseEvtArgs())

    End Sub

    Private Sub WebBrowser1_MouseUp()
        ' Control.MouseButtons gives the buttons held right now; while the middle one is reported,
        ' stopMove is skipped.
        If MouseButtons = Windows.Forms.MouseButtons.Middle Then Exit Sub
        WebBrowser1.Document.InvokeScript("stopMove")

    End Sub

    Private Sub RaiseMouseUp()
        RaiseEvent PbMouseUp(Me, getMouseEvtArgs())

    End Sub


End Class
