''' <summary>
''' Holds a geographic point as latitude, longitude (in degrees) and elevation, and converts it to
''' and from several forms. It reads and writes comma-separated text, and maps to and from square
''' Mercator pixel grids in two layouts chosen by MapOrigin. The UTM and XY properties delegate to
''' the shared RefEditor state. UTM goes through RefEditor.Referencial, and XY also passes through
''' RefEditor.Transforma when RefEditor.ApplyTrans is set, so both need that state to be set up
''' before use.
''' </summary>
Public NotInheritable Class LatLon
    Public Sub New()

    End Sub
    Public Sub New(latitude As Double, longitude As Double)
        Lat = latitude
        Lng = longitude
        Elevation = 0
    End Sub
    Public Sub New(latitude As Double, longitude As Double, elev As Double)
        Lat = latitude
        Lng = longitude
        Elevation = elev
    End Sub
    ''' <summary>
    ''' Parses "lng,lat[,elev]" text, longitude first. The parameter is untyped, so Split and the
    ''' conversions to Double are late-bound and use the current culture. Fewer than two parts
    ''' throws IndexOutOfRangeException. An elevation is read only when there are exactly three
    ''' parts, so "10,20,30,40" gives elevation 0.
    ''' </summary>
    Public Shared Function FromLngLatStr(strLngLat) As LatLon
        Dim p As String() = strLngLat.Split(",")

        Dim Lat As Double = p(1)
        Dim Lng As Double = p(0)
        Dim Elev As Double = If(p.Count = 3, p(2), 0)

        Return New LatLon(Lat, Lng, Elev)

    End Function
    ''' <summary>
    ''' Parses "lat,lng[,elev]" inside MyCultureOverride("en"). Fewer than two parts returns a
    ''' default point at 0,0,0 instead of throwing, and four or more parts drop the elevation.
    ''' </summary>
    Public Shared Function FromLatLngStr(strLatLng As String) As LatLon
        Using New MyCultureOverride("en")
            Dim p As String() = strLatLng.Split(",")
            If p.Count < 2 Then Return New LatLon

            Dim Lat As Double = p(0)
            Dim Lng As Double = p(1)
            Dim Elev As Double = If(p.Count = 3, p(2), 0)
            Return New LatLon(Lat, Lng, Elev)
        End Using
    End Function
    ' Constructors
    Public Sub New(pixelX As Single, pixelY As Single, zoomLevel As Integer, map As MapOrigin)
        ' Conversion from pixel to geo
        Me.Elevation = 0
        If map = MapOrigin.GoogleMaps Then
            ' The world at this zoom is a square of 256·2^zoom pixels with longitude 0 and the
            ' equator at its centre. For example, zoom 1 gives 512 pixels, and pixel (256,256)
            ' maps to 0°,0°.
            Dim mapPixels As Double = 256 * 2 ^ zoomLevel
            Dim halfSize As Single = mapPixels / 2
            Me.Lng = (pixelX - halfSize) / (mapPixels / 360.0)
            ' Inverse Mercator with y growing downwards, hence the negative scale. At zoom 0,
            ' pixelY 0 gives (0−128)·(−2π/256) = π, then 2·atan(e^π) − π/2 ≈ 85.05°.
            Me.Lat = (2 * Math.Atan(Math.Exp((pixelY - halfSize) / (mapPixels / -(2 * Math.PI)))) - Math.PI / 2) * 180.0 / Math.PI
        ElseIf map = MapOrigin.Bing Then
            ' determine the map scale at this zoom level
            Dim mapPixels As Double = MapSize(zoomLevel)
            ' Pixels are clipped into the map and normalised so x runs from −0.5 to just under
            ' 0.5. Positions outside the map give edge coordinates instead of extrapolating.
            Dim x = (Clip(pixelX, 0, mapPixels - 1) / mapPixels) - 0.5
            ' use a left-handed coordinate system
            Dim y = 0.5 - (Clip(pixelY, 0, mapPixels - 1) / mapPixels)

            ' Same inverse Mercator with y flipped to point north. y = 0 gives 90 − 360·(π/4)/π =
            ' 0°.
            Me.Lat = 90 - 360 * Math.Atan(Math.Exp(-y * 2 * Math.PI)) / Math.PI
            Me.Lng = 360 * x
        End If
    End Sub

    ' Methods
    Public Overrides Function ToString() As String
        ' Longitude comes first, matching FromLngLatStr, and numbers use the current culture,
        ' unlike ToLatLngString.
        Return Me.Lng & "," & Me.Lat & "," & Me.Elevation
    End Function

    ''' <summary>
    ''' Latitude comes first, matching FromLatLngStr, and elevation is not written.
    ''' </summary>
    Public Function ToLatLngString() As String
        Using New MyCultureOverride("en")
            Return Me.Lat & "," & Me.Lng
        End Using
    End Function
    ''' <summary>
    ''' A MapOrigin other than the two handled falls through and returns a default PointF.
    ''' </summary>
    Public Function Pixel(zoomLevel As Integer, map As MapOrigin) As PointF
        If map = MapOrigin.GoogleMaps Then
            Dim mapPixels As Double = 256 * 2 ^ zoomLevel
            Dim halfSize As Single = mapPixels / 2
            Dim pixelX As Double = halfSize + Me.Lng * mapPixels / 360.0
            ' sin(lat) is clamped to ±0.9999 so the logarithm below stays finite at the poles. In
            ' pixel terms this caps latitude near ±89.19°.
            Dim sinLat As Double = Math.Min(Math.Max(Math.Sin(Me.Lat * Math.PI / 180), -0.9999), 0.9999)
            Dim pixelY As Double = halfSize + 0.5 * Math.Log((1 + sinLat) / (1 - sinLat)) * mapPixels / -(2 * Math.PI)
            ' Rounded to whole pixels. Unlike the Bing branch, the result is not clipped, so
            ' longitudes beyond ±180° land outside the map.
            Return New PointF(Math.Round(pixelX), Math.Round(pixelY))
        ElseIf map = MapOrigin.Bing Then
            ' Both angles are clipped to the MinLatitude..MaxLatitude and
            ' MinLongitude..MaxLongitude bounds before projecting, which keeps the logarithm
            ' finite.
            Dim latitude As Double = Clip(Me.Lat, MinLatitude, MaxLatitude)
            Dim longitude As Double = Clip(Me.Lng, MinLongitude, MaxLongitude)

            Dim x = (longitude + 180) / 360
            Dim sinLatitude As Double = Math.Sin(latitude * Math.PI / 180)
            Dim y = 0.5 - Math.Log((1 + sinLatitude) / (1 - sinLatitude)) / (4 * Math.PI)
            Dim mapPixels = MapSize(zoomLevel)

            ' Adding 0.5 and truncating rounds to the nearest pixel, then the result is clipped to
            ' 0..mapPixels−1. For example, at zoom 1 (512 px), longitude 0 gives 0.5·512 + 0.5 =
            ' 256.5, which becomes 256.
            Return New PointF(CInt(Math.Truncate(Clip(x * mapPixels + 0.5, 0, mapPixels - 1))), CInt(Math.Truncate(Clip(y * mapPixels + 0.5, 0, mapPixels - 1))))
        End If

    End Function

    ' Utils
    Private Function Clip(n As Double, minValue As Double, maxValue As Double) As Double
        Return Math.Min(Math.Max(n, minValue), maxValue)
    End Function

    Private Function MapSize(levelOfDetail As Integer) As UInteger
        ' Width of the Bing map in pixels. For example, level 3 gives 2048.
        Return CUInt(256) << levelOfDetail
    End Function

    Private _Lat As Double
    Private _Lng As Double
    Private _Elevation As Double

    <SRCat("Geografica")>
    Public Property Lat() As Double
        Get
            Return _Lat
        End Get
        Set(value As Double)
            _Lat = value
        End Set
    End Property

    <SRCat("Geografica")>
    Public Property Lng() As Double
        Get
            Return _Lng
        End Get
        Set(value As Double)
            _Lng = value
        End Set
    End Property

    <SRCat("Geografica")>
    Public Property Elevation() As Double
        Get
            Return _Elevation
        End Get
        Set(value As Double)
            _Elevation = value
        End Set
    End Property

    <SRCat("UTM")>
    Public Property UTM As Ponto2D
        Get
            ' Returns Nothing when no reference system is loaded, so callers of UTM and XY must
            ' handle a missing point.
            If RefEditor.Referencial Is Nothing Then Return Nothing
            Return RefEditor.Referencial.geo2utm(Me)
        End Get
        Set(value As Ponto2D)
            ' Only Lat and Lng are replaced, and Elevation keeps its previous value.
            Dim pt = RefEditor.Referencial.utm2geo(value.X, value.Y)
            Lat = pt.Lat
            Lng = pt.Lng
        End Set
    End Property

    <SRCat("Topográfica")>
    Public Property XY As Ponto2D
        Get
            If RefEditor.Referencial Is Nothing Then Return Nothing
            ' With ApplyTrans set, the UTM point goes through Transforma.Utm2Local; otherwise XY
            ' and UTM are the same point.
            If RefEditor.ApplyTrans Then
                Return RefEditor.Transforma.Utm2Local(Me.UTM)
            End If
            Return Me.UTM
        End Get
        Set(value As Ponto2D)
            ' Mirror of the getter: local coordinates are first taken back to UTM, then stored
            ' through the UTM setter.
            Me.UTM = If(RefEditor.ApplyTrans, RefEditor.Transforma.Local2Utm(value), value)
        End Set
    End Property

    Public Function ToWgs84() As LatLon
        ' Shifts the point from the current datum to WGS84. It returns this same instance when the
        ' current system is named WGS84.
        Return RefEditor.Referencial.Geo2WGS84(Me)
    End Function
End Class
