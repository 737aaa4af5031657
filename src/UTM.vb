''' <summary>
''' Holds a UTM coordinate in the inherited _pt, with X as easting and Y as northing. Latitude and
''' longitude are computed on demand through LatLon. Their setters update RefEditor's hemisphere or
''' zone first and then convert back to UTM.
''' </summary>
Public NotInheritable Class UTM
    Inherits xyut

    <System.ComponentModel.TypeConverter(GetType(GalrivioNumConvert))>
    <CasasDecimais(3)>
    Public Property N As Double
        Get
            Return _pt.Y
        End Get
        Set(value As Double)
            ' Ponto2D is rebuilt rather than changed in place, so the easting is kept.
            _pt = New Ponto2D(_pt.X, value)
        End Set
    End Property

    <System.ComponentModel.TypeConverter(GetType(GalrivioNumConvert))>
    <CasasDecimais(3)>
    Public Property E As Double
        Get
            Return _pt.X
        End Get
        Set(value As Double)
            _pt = New Ponto2D(value, _pt.Y)
        End Set
    End Property

    Public Sub New(e As Double, n As Double)
        _pt = New Ponto2D(e, n)
    End Sub

    <System.ComponentModel.TypeConverter(GetType(GalrivioNumConvert))>
    <CasasDecimais(8)>
    Public Property Lat As Double
        Get
            Return toLatLon().Lat
        End Get
        Set(value As Double)
            ' Latitudes outside the limits are ignored without error.
            If value <= MaxLatitude And value >= MinLatitude Then
                ' The longitude is read in the old hemisphere, then the new one is set on
                ' RefEditor before converting.
                Dim lngAtual As Double = Lng
                RefEditor.Hemisferio = If(value < 0, Hemisferio.Sul, Hemisferio.Norte)
                _pt = New LatLon(value, lngAtual).UTM
            End If
        End Set
    End Property

    Public Function toLatLon() As LatLon
        Return New LatLon With {.UTM = _pt}
    End Function

    <System.ComponentModel.TypeConverter(GetType(GalrivioNumConvert))>
    <CasasDecimais(8)>
    Public Property Lng As Double
        Get
            Return toLatLon().Lng
        End Get
        Set(value As Double)
            If value <= MaxLongitude And value >= MinLongitude Then
                ' Six-degree zones from -180, e.g. -45 gives floor(135/6)=22, so zone 23.
                RefEditor.Fuso = CInt(1 + Math.Floor((value + 180) / 6))
                ' The zone is stored on RefEditor before the new point is built.
                _pt = New LatLon(Lat, value).UTM
            End If
        End Set
    End Property
End Class
