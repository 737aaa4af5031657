' Describes a reference ellipsoid and datum by a name, a semi-major axis, an inverse flattening
' and a geocentric shift dx, dy, dz, with entries stored under REFERENCIAL. It converts points
' between this datum and WGS84 through geocentric coordinates. It also converts between geographic
' and transverse Mercator grid coordinates for each XTM variant, using series in the ellipsoid's
' third flattening n. Setters replace non-finite or implausible ellipsoid values with WGS84 ones
' and ignore non-finite shifts, so the math never sees NaN. XTM2Geo takes the hemisphere and zone
' from RefEditor, while Geo2XTM derives the zone from the longitude itself.
Imports System.ComponentModel
Imports cyretia

Public NotInheritable Class Referencial2

    Protected _id As String
    ''' <summary>
    ''' Shared by every instance and never decreased, so ids handed out in one session stay
    ''' distinct.
    ''' </summary>
    Private Shared _ultimoId As Integer = 1
    Const g2r As Double = Math.PI / 180 'Graus para Rad
    Private _dx, _dy, _dz As Double
    Public Const ay_WGS84 As Double = 6378137
    Public Const f_WGS84 As Double = 298.257223563
    Private _SemiEixoMaior As Double = ay_WGS84
    Private _Achatamento As Double = f_WGS84
    Public Const nome_WGS84 As String = "WGS84"
    ''' <summary>
    ''' Creating this instance runs the parameterless constructor, which scans REFERENCIAL and
    ''' advances _ultimoId once before _id is overwritten with "0". _ultimoId must be declared above
    ''' this line so its initial 1 is in place first. Geo2WGS84 and WGS2GEO recognise WGS84 by Nome,
    ''' not by this instance.
    ''' </summary>
    Public Shared ReadOnly WGS84 As New Referencial2 With {._id = "0", .Nome = nome_WGS84, .SemiEixoMaior = ay_WGS84, .Achatamento = f_WGS84, .dx = 0, .dy = 0, .dz = 0}

    <Browsable(False)>
    Public ReadOnly Property ID As String
        Get
            Return _id
        End Get
    End Property

    <SrDisplayName("Nome")>
    Public Property Nome As String

    <SrDisplayName("SemiEixoMaior")>
    <TypeConverter(GetType(GalrivioNumConvert))>
    <CasasDecimais(3)>
    Public Property SemiEixoMaior As Double
        Get
            Return _SemiEixoMaior
        End Get
        Set(value As Double)
            ' Non-finite values and anything under 6,000,000 fall back to the WGS84 semi-major
            ' axis, so a bad stored entry silently takes the WGS84 size.
            If Double.IsNaN(value) OrElse Double.IsInfinity(value) OrElse value < 6000000 Then
                value = ay_WGS84
            End If
            _SemiEixoMaior = value
        End Set
    End Property

    <SrDisplayName("SemiEixoMenor")>
    <TypeConverter(GetType(GalrivioNumConvert))>
    <CasasDecimais(3)>
    Public ReadOnly Property SemiEixoMenor As Double
        Get
            ' b = a·(1 − 1/f). For WGS84 this is 6378137·(1 − 1/298.257223563) ≈ 6356752.314.
            Return SemiEixoMaior * (1 - 1 / Achatamento)
        End Get
    End Property

    <SrDisplayName("Achatamento")>
    <TypeConverter(GetType(GalrivioNumConvert))>
    <CasasDecimais(3)>
    Public Property Achatamento As Double
        Get
            Return _Achatamento
        End Get
        Set(value As Double)
            ' Zero, negative or non-finite inverse flattening falls back to the WGS84 value.
            If Double.IsNaN(value) OrElse Double.IsInfinity(value) OrElse value <= 0 Then
                value = Referencial2.f_WGS84
            End If
            _Achatamento = value
        End Set
    End Property

    <SrDisplayName("dx")>
    <TypeConverter(GetType(GalrivioNumConvert))>
    <CasasDecimais(3)>
    Public Property dx As Double
        Get
            Return _dx
        End Get
        Set(value As Double)
            ' Non-finite shifts are ignored and the previous value is kept, which is 0 for a new
            ' instance.
            If Not Double.IsNaN(value) AndAlso Not Double.IsInfinity(value) Then _dx = value
        End Set
    End Property

    <SrDisplayName("dy")>
    <TypeConverter(GetType(GalrivioNumConvert))>
    <CasasDecimais(3)>
    Public Property dy As Double
        Get
            Return _dy
        End Get
        Set(value As Double)
            ' Same rule as dx.
            If Not Double.IsNaN(value) AndAlso Not Double.IsInfinity(value) Then _dy = value
        End Set
    End Property

    <SrDisplayName("dz")>
    <TypeConverter(GetType(GalrivioNumConvert))>
    <CasasDecimais(3)>
    Public Property dz As Double
        Get
            Return _dz
        End Get
        Set(value As Double)
            ' Same rule as dx.
            If Not Double.IsNaN(value) AndAlso Not Double.IsInfinity(value) Then _dz = value
        End Set
    End Property

    ''' <summary>
    ''' The new id is one above the highest numeric value name under REFERENCIAL, and above any id
    ''' already given out, which is not saved until OK. It is never less than 2. A non-numeric value
    ''' name makes CInt throw.
    ''' </summary>
    Public Sub New()
        Dim iProx As Integer = _ultimoId
        ' Runs before the scan, so any entries it adds to REFERENCIAL are counted in the new id.
        GERAL.LoadReferencesFromIniFileIfEmpty()
        For Each sIndice As String In GERAL.Galrivio2Key().CreateSubKey("REFERENCIAL").GetValueNames
            ' Example: value names 1, 3 and 7 with _ultimoId at 1 give iProx 7 and a new id of 8.
            ' An empty key leaves the id at _ultimoId + 1.
            iProx = Math.Max(iProx, CInt(sIndice))
        Next
        _ultimoId = iProx + 1
        ' An Integer is assigned to a String field, so the id becomes its decimal text, such as
        ' "8".
        _id = _ultimoId
    End Sub

    Public Overrides Function ToString() As String
        Using New MyCultureOverride("en")
            ' Uses the same field order that the String constructor reads back: name, axis,
            ' inverse flattening, dx, dy, dz.
            Return Nome & ", " & SemiEixoMaior & ", " & Achatamento & ", " & dx & ", " & dy & ", " & dz
        End Using
    End Function

    Public Sub New(ByVal ref As String)
        ' Reads the value named ref under REFERENCIAL. A missing entry yields an empty string,
        ' which splits into a single empty part.
        Dim parametros As String() = GERAL.GetCyretiaConfig("REFERENCIAL", ref, "").Split(",")
        _id = ref
        ' Any conversion error or short list is swallowed. Fields read so far keep their values,
        ' and the rest stay at the WGS84 axis and flattening and zero shift. For example,
        ' "X,6378388" gives name X, that axis, and WGS84 flattening.
        Try
            Using New MyCultureOverride("en")
                _Nome = parametros(0)
                SemiEixoMaior = parametros(1)
                Achatamento = parametros(2)
                dx = parametros(3)
                dy = parametros(4)
                dz = parametros(5)
            End Using
        Catch
        End Try
    End Sub

    Public Function Geo2WGS84(pt As LatLon) As LatLon
        ' Compares names only, so a system named WGS84 returns pt itself even with a non-zero
        ' shift.
        If nome_WGS84 = Nome Then Return pt
        ' The source is this ellipsoid (the from arguments) and the target is WGS84; the shift is
        ' added as stored.
        Return geo2geo(pt, Referencial2.f_WGS84, Referencial2.ay_WGS84, Achatamento, SemiEixoMaior, dx, dy, dz)
    End Function

    Public Function WGS2GEO(pt As LatLon) As LatLon
        If nome_WGS84 = Nome Then Return pt
        ' Reverse direction: the source is WGS84 and the target is this ellipsoid. The shift is
        ' negated so a round trip cancels the translation.
        Return geo2geo(pt, Achatamento, SemiEixoMaior, f_WGS84, ay_WGS84, -dx, -dy, -dz)
    End Function

    Private Function geo2geo(pt As LatLon, f_to As Double, ay_to As Double, f_from As Double, ay_from As Double, dx As Double, dy As Double, dz As Double) As LatLon
        ' Convert geodetic coordinates to geocentric coordinates
        ' in respect to the source reference ellipsoid
        Dim latRad As Double = pt.Lat * g2r
        Dim longRad As Double = pt.Lng * g2r
        ' f_from is an inverse flattening, so esq_from is the flattening f and e2 = f(2 − f) is
        ' the first eccentricity squared. For WGS84, e2 ≈ 0.00669438.
        Dim esq_from As Double = 1 / f_from
        Dim az As Double = ay_from
        Dim e2 As Double = esq_from * (2 - esq_from)
        ' Prime vertical radius of curvature at this latitude; at the equator it equals the
        ' semi-major axis.
        Dim v As Double = az / Math.Sqrt(1 - e2 * Math.Pow(Math.Sin(latRad), 2))
        Dim xa As Double = (v + pt.Elevation) * Math.Cos(latRad) * Math.Cos(longRad)
        Dim ya As Double = (v + pt.Elevation) * Math.Cos(latRad) * Math.Sin(longRad)
        Dim za As Double = (v * (1 - e2) + pt.Elevation) * Math.Sin(latRad)
        ' Apply the datum shift to the geocentric coordinates
        Dim xb As Double = xa + dx
        Dim yb As Double = ya + dy
        Dim zb As Double = za + dz
        ' Convert the new geocentric coordinates to geodetic
        ' coordinates with reference to the ellipsoid
        Dim esq_to As Double = 1 / f_to
        Dim a As Double = ay_to
        Dim e2a As Double = esq_to * (2 - esq_to)
        Dim b As Double = a * (1 - esq_to)
        Dim p As Double = Math.Sqrt(xb ^ 2 + yb ^ 2)
        ' Bowring's closed form: a parametric-latitude estimate followed by one corrected
        ' latitude, with no iteration.
        Dim latRadInterim As Double = Math.Atan(zb * a / (p * b))
        ' Second eccentricity squared, (a² − b²)/b².
        Dim e22 As Double = (a ^ 2 - b ^ 2) / b ^ 2
        Dim latRadTo As Double = Math.Atan((zb + e22 * b * Math.Sin(latRadInterim) ^ 3) / (p - e2a * a * Math.Cos(latRadInterim) ^ 3))
        Dim longRadTo As Double = Math.Atan2(yb, xb)
        Dim v_to As Double = a / Math.Sqrt(1 - e2a * Math.Pow(Math.Sin(latRadTo), 2))
        ' Height comes from p/cos(lat) − v, so the source elevation carries over, adjusted for the
        ' change of ellipsoid. As cos(lat) approaches 0 near the poles, this term loses precision.
        Return New LatLon(latRadTo / g2r, longRadTo / g2r, p / Math.Cos(latRadTo) - v_to)
    End Function

    Public Function utm2geo(east As Double, north As Double) As LatLon
        ' UTM entry points to the XTM routines. The inverse also depends on RefEditor's zone and
        ' hemisphere.
        Return XTM2Geo(east, north, XTM.UTM)
    End Function

    Public Function geo2utm(pt As LatLon) As Ponto2D
        Return Geo2XTM(pt.Lat, pt.Lng, XTM.UTM)
    End Function

    Private Function RadToDeg(rad As Double) As Double
        Return (rad / Math.PI * 180.0)
    End Function

    Private Function DegToRad(deg As Double) As Double
        Return (deg / 180.0 * Math.PI)
    End Function

    ''' <summary>
    ''' Distance along the meridian from the equator to latitude phi (in radians) on this ellipsoid.
    ''' It is a series in n up to sin 8phi and is in the units of SemiEixoMaior, so phi = 0 gives 0.
    ''' </summary>
    Private Function ArcLengthOfMeridian(phi As Double) As Double
        Dim alpha, beta, gamma, delta, epsilon As Double
        Dim n As Double
        'Precalculate n
        n = (SemiEixoMaior - SemiEixoMenor) / (SemiEixoMaior + SemiEixoMenor)
        'Precalculate alpha
        alpha = ((SemiEixoMaior + SemiEixoMenor) / 2.0) * (1.0 + (Math.Pow(n, 2.0) / 4.0) + (Math.Pow(n, 4.0) / 64.0))
        'Precalculate beta
        beta = (-3.0 * n / 2.0) + (9.0 * Math.Pow(n, 3.0) / 16.0) + (-3.0 * Math.Pow(n, 5.0) / 32.0)
        'Precalculate gamma
        gamma = (15.0 * Math.Pow(n, 2.0) / 16.0) + (-15.0 * Math.Pow(n, 4.0) / 32.0)
        'Precalculate delta
        delta = (-35.0 * Math.Pow(n, 3.0) / 48.0) + (105.0 * Math.Pow(n, 5.0) / 256.0)
        'Precalculate epsilon
        epsilon = (315.0 * Math.Pow(n, 4.0) / 512.0)
        'Now calculate the sum of the series and return
        Return alpha * (phi + (beta * Math.Sin(2.0 * phi)) + (gamma * Math.Sin(4.0 * phi)) + (delta * Math.Sin(6.0 * phi)) + (epsilon * Math.Sin(8.0 * phi)))
    End Function

    ''' <summary>
    ''' Inverse of ArcLengthOfMeridian: returns the latitude in radians whose meridian arc equals y.
    ''' It reuses the same alpha to scale y before summing the series.
    ''' </summary>
    Private Function FootpointLatitude(y As Double) As Double
        Dim y_, alpha_, beta_, gamma_, delta_, epsilon_ As Double
        Dim n As Double
        'Precalculate n (Eq. 10.18)
        n = (SemiEixoMaior - SemiEixoMenor) / (SemiEixoMaior + SemiEixoMenor)
        'Precalculate alpha (Eq. 10.22)
        'Same as alpha in Eq. 10.17)
        alpha_ = ((SemiEixoMaior + SemiEixoMenor) / 2.0) * (1 + (Math.Pow(n, 2.0) / 4) + (Math.Pow(n, 4.0) / 64))
        'Precalculate y_ (Eq. 10.23)
        y_ = y / alpha_
        'Precalculate beta_ (Eq. 10.22)
        beta_ = (3.0 * n / 2.0) + (-27.0 * Math.Pow(n, 3.0) / 32.0) + (269.0 * Math.Pow(n, 5.0) / 512.0)
        'Precalculate gamma_ (Eq. 10.22)
        gamma_ = (21.0 * Math.Pow(n, 2.0) / 16.0) + (-55.0 * Math.Pow(n, 4.0) / 32.0)
        'Precalculate delta_ (Eq. 10.22)
        delta_ = (151.0 * Math.Pow(n, 3.0) / 96.0) + (-417.0 * Math.Pow(n, 5.0) / 128.0)
        'Precalculate epsilon_ (Eq. 10.22)
        epsilon_ = (1097.0 * Math.Pow(n, 4.0) / 512.0)
        'Now calculate the sum of the series (Eq. 10.21)
        Return y_ + (beta_ * Math.Sin(2.0 * y_)) + (gamma_ * Math.Sin(4.0 * y_)) + (delta_ * Math.Sin(6.0 * y_)) + (epsilon_ * Math.Sin(8.0 * y_))
    End Function

    Public Function Geo2XTM(Latitude As Double, Longitude As Double, trans As XTM) As Ponto2D
        ' Zone width in degrees. This line and the other inline arrays are indexed by the integer
        ' value of trans, so trans must be 0, 1 or 2.
        Dim LongSide As Double = {6, 2, 1}(trans)
        ' Zones count from 1 at −180°. For UTM at longitude −35°: floor(145/6) + 1 = 25, and the
        ' central meridian is 6·24.5 − 180 = −33°. Longitude 180 gives zone 61.
        Dim LongZona = Math.Floor((Longitude + 180.0) / LongSide) + 1
        Dim LongMedia = LongSide * (LongZona - 0.5) - 180
        Dim eN As Double
        Dim eE As Double
        ' Scale factor on the central meridian: 0.9996 for UTM and 0.999995 for the other
        ' variants.
        Dim fe As Double = If(trans = XTM.UTM, 0.9996, 0.999995)
        Dim fEast As Double = {500000, 400000, 200000}(trans)
        Dim fn As Double = {10000000, 5000000, 5000000}(trans)
        'Convert degrees to radians
        Dim latRad As Double = DegToRad(Latitude)
        Dim longRad As Double = DegToRad(Longitude)
        Dim longRadMedia As Double = DegToRad(LongMedia)
        Dim ep2, nu, t, t2, l As Double
        Dim l3coef, l4coef, l5coef, l6coef, l7coef, l8coef As Double
        ' ep2 is the second eccentricity squared times cos²(lat), and nu = a²/(b·√(1+ep2)) is the
        ' prime vertical radius.
        ep2 = ((SemiEixoMaior ^ 2 - SemiEixoMenor ^ 2) / SemiEixoMenor ^ 2) * Math.Pow(Math.Cos(latRad), 2)
        nu = (SemiEixoMaior ^ 2) / (SemiEixoMenor * Math.Sqrt(1 + ep2))
        t = Math.Tan(latRad)
        t2 = t * t
        ' Longitude difference from the zone's own central meridian, in radians.
        l = longRad - longRadMedia
        'Precalculate coefficients for l**n in the equations below
        'so a normal human being can read the expressions for easting
        'and northing
        '-- l**1 and l**2 have coefficients of 1.0
        l3coef = 1.0 - t2 + ep2
        l4coef = 5.0 - t2 + 9 * ep2 + 4.0 * (ep2 * ep2)
        l5coef = 5.0 - 18.0 * t2 + (t2 * t2) + 14.0 * ep2 - 58.0 * t2 * ep2
        l6coef = 61.0 - 58.0 * t2 + (t2 * t2) + 270.0 * ep2 - 330.0 * t2 * ep2
        l7coef = 61.0 - 479.0 * t2 + 179.0 * (t2 * t2) - (t2 * t2 * t2)
        l8coef = 1385.0 - 3111.0 * t2 + 543.0 * (t2 * t2) - (t2 * t2 * t2)
        'Calculate easting (eE)
        eE = (nu * Math.Cos(latRad) * l) + (nu / 6.0 * Math.Pow(Math.Cos(latRad), 3.0) * l3coef * Math.Pow(l, 3.0)) + (nu / 120.0 * Math.Pow(Math.Cos(latRad), 5.0) * l5coef * Math.Pow(l, 5.0)) + (nu / 5040.0 * Math.Pow(Math.Cos(latRad), 7.0) * l7coef * Math.Pow(l, 7.0))
        'Calculate northing (eN)
        eN = (ArcLengthOfMeridian(latRad)) + (t / 2.0 * nu * Math.Pow(Math.Cos(latRad), 2.0) * Math.Pow(l, 2.0)) + (t / 24.0 * nu * Math.Pow(Math.Cos(latRad), 4.0) * l4coef * Math.Pow(l, 4.0)) + (t / 720.0 * nu * Math.Pow(Math.Cos(latRad), 6.0) * l6coef * Math.Pow(l, 6.0)) + (t / 40320.0 * nu * Math.Pow(Math.Cos(latRad), 8.0) * l8coef * Math.Pow(l, 8.0))
        'Adjust easting and northing for UTM system
        eE = (eE * fe) + fEast
        eN = eN * fe
        ' Southern latitudes give a negative northing and get the false northing added; northern
        ' points get none.
        If eN < 0.0 Then
            eN = eN + fn
        End If
        ' Only easting and northing are returned. The zone computed above is dropped, and XTM2Geo
        ' takes its zone from RefEditor.Fuso instead.
        Return New Ponto2D(eE, eN)
    End Function

    Public Function XTM2Geo(east As Double, north As Double, trans As XTM) As LatLon
        Dim fEast = {500000, 400000, 200000}(trans)
        Dim fn = {10000000, 5000000, 5000000}(trans)
        Dim fe As Double = If(trans = XTM.UTM, 0.9996, 0.999995)
        Dim LongSide As Double = {6, 2, 1}(trans)
        Dim longDeg As Double
        Dim latDeg As Double
        Dim eA As Double = east - fEast
        ' The false northing is removed only when RefEditor.Hemisferio is Sul; the coordinates
        ' themselves do not carry the hemisphere.
        Dim eN As Double = If(RefEditor.Hemisferio = Hemisferio.Sul, north - fn, north)
        'Remove fudge factor
        eA = eA / fe
        eN = eN / fe
        '     Calculate the Central Meridian for the given UTM Zone

        Dim longMedioRM As Double

        ' Central meridian of RefEditor.Fuso, using the same formula as Geo2XTM. For example, UTM
        ' zone 25 gives −33°.
        longMedioRM = DegToRad(LongSide * (RefEditor.Fuso - 0.5) - 180)

        ' Latitude on the central meridian whose meridian arc equals the northing. The series
        ' below correct it for the distance eA from that meridian.
        Dim footprintLatitude As Double = FootpointLatitude(eN)

        Dim a As Double = (SemiEixoMaior ^ 2 - SemiEixoMenor ^ 2) / SemiEixoMenor ^ 2

        Dim nu2, ep2, nu, t, t2 As Double
        Dim cosLat As Double = Math.Cos(footprintLatitude)
        ep2 = a * cosLat ^ 2
        nu = (SemiEixoMaior ^ 2) / (SemiEixoMenor * Math.Sqrt(1 + ep2))
        ' nu2 is multiplied by nu before each new coefficient, so vi through xiia divide by nu¹ up
        ' to nu⁸ in turn.
        nu2 = nu
        t = Math.Tan(footprintLatitude)
        t2 = t * t
        Dim t4 As Double = t2 * t2

        Dim x As Double
        Dim vii, viii, ix As Double

        Dim vi As Double = 1.0 / (nu2 * cosLat)
        nu2 = nu2 * nu
        vii = t / (2.0 * nu2)
        nu2 = nu2 * nu
        viii = 1.0 / (6.0 * nu2 * cosLat)
        nu2 = nu2 * nu
        ix = t / (24.0 * nu2)
        nu2 = nu2 * nu
        x = 1.0 / (120.0 * nu2 * cosLat)
        nu2 = nu2 * nu
        Dim xi As Double = t / (720.0 * nu2)
        nu2 = nu2 * nu
        Dim xii As Double = 1.0 / (5040.0 * nu2 * cosLat)
        nu2 = nu2 * nu
        Dim xiia As Double = t / (40320.0 * nu2)

        ' Polynomial factors in t² and ep2 for each power of eA. The even-numbered ones feed
        ' latitude and the odd-numbered ones feed longitude.
        Dim VI1180 As Double = (-1.0 - ep2)
        Dim VI1181 As Double = (-1.0 - 2.0 * t2 - ep2)
        Dim VI1182 As Double = 5.0 + 3.0 * t2 + 6.0 * ep2 - 6.0 * t2 * ep2 - 3.0 * (ep2 * ep2) - 9.0 * t2 * (ep2 * ep2)
        Dim VI1183 As Double = 5.0 + 28.0 * t2 + 24.0 * t4 + 6.0 * ep2 + 8.0 * t2 * ep2
        Dim VI1184 As Double = (-61.0 - 90.0 * t2 - 45.0 * t4 - 107.0 * ep2 + 162.0 * t2 * ep2)
        Dim VI1185 As Double = (-61.0 - 662.0 * t2 - 1320.0 * t4 - 720.0 * (t4 * t2))
        Dim VI1186 As Double = 1385.0 + 3633.0 * t2 + 4095.0 * t4 + 1575.0 * (t4 * t2)

        'Calculate latitude (Eq. 11.59)
        latDeg = RadToDeg(footprintLatitude + vii * VI1180 * (eA * eA) +
                  ix * VI1182 * eA ^ 4 + xi * VI1184 * eA ^ 6 + xiia * VI1186 * eA ^ 8)

        'Calculate longitude (Eq. 11.60)
        longDeg = RadToDeg(longMedioRM + vi * eA + viii * VI1181 * eA ^ 3.0 +
                 x * VI1183 * Math.Pow(eA, 5) + xii * VI1185 * Math.Pow(eA, 7))
        ' Elevation is 0 through the two-argument constructor.
        Return New LatLon(latDeg, longDeg)
    End Function

End Class
