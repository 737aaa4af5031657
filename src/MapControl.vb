Imports Microsoft.Web.WebView2.Core

''' <summary>
''' The web map that RefEditor shows: a WebView2 holding the page My.Resources.newhtm, with one
''' draggable marker. The page posts "marker,lat,lng" when the marker is moved and "mouse,lat,lng"
''' when the mouse moves; SendWebMessage posts "lat,lng,zoom,source,coordsVisible" to the page.
''' </summary>
Public Class MapControl
    Inherits UserControl

    Private ReadOnly webView As New Microsoft.Web.WebView2.WinForms.WebView2 With {.Dock = DockStyle.Fill}

    Public Property MapDisplay As MapOpts = MapOpts.Google
    Public Property CoordsVisible As Boolean = True
    Public Property Zoom As Integer = 2
    Public Property MarkerLocation As New LatLon(0, 0)
    Public Property MouseCoords As New LatLon(0, 0)

    Public Event Navigated()
    Public Event mapMarkerChanged()
    Public Event mapMouseMove()

    Public Sub New()
        Controls.Add(webView)
    End Sub

    ''' <summary>
    ''' The page is loaded once the control is placed on a shown form, so a map that its form
    ''' removes never loads.
    ''' </summary>
    Protected Overrides Async Sub OnHandleCreated(e As EventArgs)
        MyBase.OnHandleCreated(e)
        If webView.CoreWebView2 IsNot Nothing Then Return
        Dim dataFolder As String = IO.Path.Combine(IO.Path.GetTempPath(), "cyretia")
        IO.Directory.CreateDirectory(dataFolder)
        Await webView.EnsureCoreWebView2Async(Await CoreWebView2Environment.CreateAsync(Nothing, dataFolder))
        AddHandler webView.CoreWebView2.WebMessageReceived, AddressOf PageMessage
        AddHandler webView.NavigationCompleted, Sub() RaiseEvent Navigated()
        webView.CoreWebView2.NavigateToString(My.Resources.newhtm)
    End Sub

    ''' <summary>
    ''' Moves the page's marker to MarkerLocation and applies Zoom, MapDisplay and CoordsVisible.
    ''' </summary>
    Public Sub SendWebMessage()
        If webView.CoreWebView2 Is Nothing Then Return
        Using New MyCultureOverride("en")
            webView.CoreWebView2.PostWebMessageAsString(MarkerLocation.ToLatLngString() & "," & Zoom & "," & MapDisplay.ToString() & "," & CoordsVisible)
        End Using
    End Sub

    Private Sub PageMessage(sender As Object, e As CoreWebView2WebMessageReceivedEventArgs)
        Dim msg As String = e.TryGetWebMessageAsString()
        Dim ll As LatLon = LatLon.FromLatLngStr(msg.Substring(msg.IndexOf(",") + 1))
        If msg.StartsWith("marker,") Then
            MarkerLocation = ll
            RaiseEvent mapMarkerChanged()
        ElseIf msg.StartsWith("mouse,") Then
            MouseCoords = ll
            RaiseEvent mapMouseMove()
        End If
    End Sub

End Class
