''' <summary>Coordinates, datums, the local grid and the plane geometry behind the SVG items.</summary>
Public Class GeometryTests

    ''' <summary>
    ''' Every test that converts coordinates calls this first, because the conversions read the
    ''' shared RefEditor datum, zone and hemisphere rather than taking them as arguments.
    ''' </summary>
    Private Shared Sub Zona(fuso As Integer, hemisferio As Hemisferio)
        RefEditor.Referencial = Referencial2.WGS84
        RefEditor.Fuso = fuso
        RefEditor.Hemisferio = hemisferio
    End Sub

    ''' <summary>
    ''' One case lies south of the equator and one north, each in its own zone. Eastings and
    ''' northings are checked to 1 mm, and the round trip is checked to 1e-7 degree, about a
    ''' centimetre.
    ''' </summary>
    <Theory>
    <InlineData(-23.5505, -46.6333, 23, Hemisferio.Sul, 333287.9151, 7394588.3186)>
    <InlineData(40.7128, -74.006, 18, Hemisferio.Norte, 583959.3723, 4507350.9982)>
    Sub LatLonToUtmAndBack(lat As Double, lng As Double, fuso As Integer, hemisferio As Hemisferio, e As Double, n As Double)
        Zona(fuso, hemisferio)
        Dim utm = New LatLon(lat, lng).UTM
        Assert.Equal(e, utm.X, 3)
        Assert.Equal(n, utm.Y, 3)
        ' Assigning UTM to an empty LatLon runs the inverse conversion, using the same RefEditor
        ' zone and hemisphere that Zona set.
        Dim volta As New LatLon With {.UTM = utm}
        Assert.Equal(lat, volta.Lat, 7)
        Assert.Equal(lng, volta.Lng, 7)
    End Sub

    <Fact>
    Sub DatumShiftToWgs84AndBack()
        ' SAD69 to WGS84 by three parameters; expected from an iterative geocentric conversion.
        Dim sad69 As New Referencial2 With {.Nome = "SAD69", .SemiEixoMaior = 6378160, .Achatamento = 298.25, .dx = -57, .dy = 1, .dz = -41}
        ' Achatamento holds the inverse flattening (298.25). The expected shift is -0.000479196
        ' degree in latitude, about 53 m, and -0.000398741 degree in longitude, about 41 m at this
        ' latitude.
        Dim wgs = sad69.Geo2WGS84(New LatLon(-23.5, -46.6))
        Assert.Equal(-23.500479196, wgs.Lat, 7)
        Assert.Equal(-46.600398741, wgs.Lng, 7)
        ' The inverse must land back within 1e-7 degree, so Geo2WGS84 and WGS2GEO must apply the
        ' same parameters with opposite sense.
        Dim volta = sad69.WGS2GEO(wgs)
        Assert.Equal(-23.5, volta.Lat, 7)
        Assert.Equal(-46.6, volta.Lng, 7)
    End Sub

    <Fact>
    Sub LocalGridScalesAndRotatesAboutTheReference()
        Zona(23, Hemisferio.Sul)
        ' With Ang = π/2, local +X maps onto UTM north. So a point 100 east of RefLocal keeps
        ' RefUtm's easting and lands 100·K north, where K is the scale factor at the reference.
        Dim t As New Transforma With {.RefLocal = New XY(1000, 1000), .RefUtm = New UTM(333287.9151, 7394588.3186), .Ang = Math.PI / 2}
        Dim p = t.Local2Utm(New Ponto2D(1100, 1000))
        Assert.Equal(333287.9151, p.X, 3)
        Assert.Equal(7394588.3186 + 100 * t.K, p.Y, 3)
        ' Utm2Local must undo both the rotation and the K scaling, to 1e-6 local units.
        Dim volta = t.Utm2Local(p)
        Assert.Equal(1100, volta.X, 6)
        Assert.Equal(1000, volta.Y, 6)
    End Sub

    <Theory>
    <InlineData(-10)>
    <InlineData(10)>
    Sub LocalGridAngleFromThePointPairsKeepsItsSign(graus As Double)
        Zona(23, Hemisferio.Sul)
        ' USEROT is shared configuration, so the Finally restores it to True even when an
        ' assertion fails, and later tests are not affected.
        GERAL.SetCyretiaConfig("GERAL", "USEROT", False)
        Try
            Dim refUtm As New Ponto2D(333287.9151, 7394588.3186)
            ' RotUtm lies 100 m from the reference at ±10 degrees, so both signs of the derived
            ' angle are exercised.
            Dim rotUtm = refUtm.Polar(graus * Math.PI / 180, 100)
            Dim t As New Transforma With {.RefLocal = New XY(1000, 1000), .RotLocal = New XY(1100, 1000),
                                          .RefUtm = New UTM(refUtm.X, refUtm.Y), .RotUtm = New UTM(rotUtm.X, rotUtm.Y)}
            Dim p = t.Local2Utm(t.RotLocal) - refUtm
            Dim rumo = rotUtm - refUtm
            ' A zero cross product makes the mapped RotLocal parallel to the UTM bearing, and the
            ' positive dot product rules out the opposite direction. A sign flip at -10 degrees
            ' would give a vector 20 degrees off.
            Assert.Equal(0, p.X * rumo.Y - p.Y * rumo.X, 6)
            Assert.True(p.ProdInterno(rumo) > 0)
        Finally
            GERAL.SetCyretiaConfig("GERAL", "USEROT", True)
        End Try
    End Sub

    <Fact>
    Sub ScaleFactorUsesTheLatitudeBandInDegrees()
        Zona(23, Hemisferio.Sul)
        Dim utm = New LatLon(-23.55, -46.63).UTM
        Dim t As New Transforma With {.RefUtm = New UTM(utm.X, utm.Y)}
        ' K is derived from RefUtm alone, and it must come out as 0.99996 to five places.
        Assert.Equal(0.99996, t.K, 5)
    End Sub

    <Fact>
    Sub UtmLatCrossingTheEquatorKeepsTheLongitude()
        Zona(23, Hemisferio.Sul)
        Dim p = New LatLon(-1, -46).UTM
        Dim u As New UTM(p.X, p.Y)
        ' Moving the point from -1 to +1 latitude changes hemisphere. The northing of about 110.5
        ' km is counted from the equator without the southern false northing, while easting and
        ' longitude stay as they were at -1.
        u.Lat = 1
        Assert.Equal(388736.188, u.E, 2)
        Assert.Equal(110547.106, u.N, 2)
        Assert.Equal(-46, u.Lng, 6)
    End Sub

    <Fact>
    Sub DefaultReferenceSettingIsWgs84()
        GERAL.SetCyretiaConfig("GERAL", "REFERENCIAL", "0")
        ' Setting REFERENCIAL to "0" and reloading must select the WGS84 datum by its name.
        RefEditor.LoadParams()
        Assert.Equal(Referencial2.nome_WGS84, RefEditor.Referencial.Nome)
    End Sub

    <Fact>
    Sub WebMapPixelsAndBack()
        Dim ll As New LatLon(0, 0)
        ' At zoom 0 the world is one 256-pixel tile, so latitude 0, longitude 0 falls at its
        ' centre.
        Assert.Equal(New PointF(128, 128), ll.Pixel(0, MapOrigin.GoogleMaps))
        Dim p = New LatLon(-23.5505, -46.6333).Pixel(10, MapOrigin.GoogleMaps)
        Dim volta As New LatLon(p.X, p.Y, 10, MapOrigin.GoogleMaps)
        ' The 2-decimal tolerance allows for the pixel grid; at zoom 10 one pixel spans about
        ' 0.0014 degree of longitude.
        Assert.Equal(-23.5505, volta.Lat, 2)
        Assert.Equal(-46.6333, volta.Lng, 2)
    End Sub

    <Fact>
    Sub ArcThroughThreePoints()
        ' The three points fix a half circle centred at (1,0) with radius 1. Its bulge is tan(π/4)
        ' = 1, its length is π, and parameter 0.5 is its top point. Only |Bulge| is checked, since
        ' the sign depends on direction.
        Dim arco As New Curva2D(New Ponto2D(0, 0), New Ponto2D(2, 0), New Ponto2D(1, 1))
        Assert.Equal(1.0, Math.Abs(arco.Bulge), 8)
        Assert.Equal(1.0, arco.Raio, 8)
        Assert.True(arco.Centro.Equal(New Ponto2D(1, 0)))
        Assert.Equal(Math.PI, arco.Length, 8)
        Assert.True(arco.GetPointAtParam(0.5).Equal(New Ponto2D(1, 1)))
    End Sub

    <Fact>
    Sub ArcTangentAtTheEndsFollowsTheArc()
        Dim arco As New Curva2D(New Ponto2D(0, 0), New Ponto2D(2, 0), New Ponto2D(1, 1))
        ' A positive dot product with the chord to parameter 0.01, and with the chord from
        ' parameter 0.99, shows that the tangent points forward along the parameter at both ends.
        Assert.True(arco.GetFirstDerivAt(0).ProdInterno(arco.GetPointAtParam(0.01) - arco.GetPointAtParam(0)) > 0)
        Assert.True(arco.GetFirstDerivAt(1).ProdInterno(arco.GetPointAtParam(1) - arco.GetPointAtParam(0.99)) > 0)
    End Sub

    <Fact>
    Sub GrowingSpiralStartsAtItsStartPoint()
        ' Per Espiral's summary, the extra arguments are the start and end radii (100, 200) and
        ' the length (50). Parameter 0 must sit exactly on the start point.
        Dim espiral As New Curva2D(New Ponto2D(10, 20, 100, 200, 50), New Ponto2D(60, 20))
        Assert.Equal(50, espiral.Length, 8)
        Assert.True(espiral.GetPointAtParam(0).Equal(New Ponto2D(10, 20)))
    End Sub

    ''' <summary>A spiral from r1 to r2 over 50, with Final put where the curve ends.</summary>
    Private Shared Function Espiral(r1 As Double, r2 As Double) As Curva2D
        Dim c As New Curva2D(New Ponto2D(10, 20, r1, r2, 50), New Ponto2D(60, 20))
        ' Final is reset to the point the spiral really reaches at parameter 1, so start, radii,
        ' length and end agree for the projection and crossing tests.
        c.Final = c.GetPointAtParam(1)
        Return c
    End Function

    <Fact>
    Sub SpiralGivenANewEndRadiusFollowsIt()
        Dim c As New Curva2D(New Ponto2D(10, 20, 200, 100, 50), New Ponto2D(60, 20))
        ' Changing R2 after construction must give the same geometry as building with R2 = 150,
        ' which is checked at mid-parameter.
        c.R2 = 150
        Dim feita As New Curva2D(New Ponto2D(10, 20, 200, 150, 50), New Ponto2D(60, 20))
        Assert.True(c.GetPointAtParam(0.5).Equal(feita.GetPointAtParam(0.5)))
    End Sub

    <Theory>
    <InlineData(200, 100)>
    <InlineData(-100, 200)>
    Sub PointBesideASpiralProjectsOntoItAndALineCrossesIt(r1 As Double, r2 As Double)
        Dim c = Espiral(r1, r2)
        Dim p = c.GetPointAtParam(0.4371234)
        ' The central difference over ±0.001 approximates the tangent, and Perpendicular turns it
        ' into a sideways offset. The second case starts from a negative radius.
        Dim normal = (c.GetPointAtParam(0.4381234) - c.GetPointAtParam(0.4361234)).Perpendicular
        Dim perto = c.GetClosestPointTo(p + normal * 2)
        Assert.True(perto.DistanceTo(p) < 0.000001)
        Assert.True(c.isOver(perto))
        ' The closest point must be on the curve, and GetParamAtPoint and GetPointAtParam must
        ' invert each other there.
        Assert.True(c.GetPointAtParam(c.GetParamAtPoint(perto)).Equal(perto))
        ' A segment through p, reaching past both sides of the curve, must meet it exactly once,
        ' at p.
        Dim cruza = c.Cruza(New Curva2D(p + normal * 2, p - normal * 2))
        Assert.Single(cruza)
        Assert.True(cruza(0).DistanceTo(p) < 0.000001)
    End Sub

    <Theory>
    <InlineData(-200, 100)>
    <InlineData(100, 200)>
    <InlineData(100, Double.PositiveInfinity)>
    Sub SpiralTangentPointsFromInicioToFinal(r1 As Double, r2 As Double)
        ' The cases include a negative start radius and an infinite end radius, which gives a
        ' straight end.
        Dim c = Espiral(r1, r2)
        Dim rumo = c.GetPointAtParam(0.501) - c.GetPointAtParam(0.5)
        ' The derivative at 0.5 must point the same way as the unit forward chord from 0.5 to
        ' 0.501, that is, from Inicio toward Final.
        Assert.True(c.GetFirstDerivAt(0.5).ProdInterno(rumo / rumo.Norma) > 0.999)
    End Sub

    <Fact>
    Sub ParallelVerticalLinesDoNotCross()
        Dim a As New Curva2D(New Ponto2D(0, 0), New Ponto2D(0, 10))
        Dim b As New Curva2D(New Ponto2D(5, 0), New Ponto2D(5, 10))
        ' Vertical lines have no finite slope. Two of them, 5 apart, must give no extended
        ' crossing rather than a spurious point.
        Assert.Empty(a.CalcCruzaExtend(b))
        ' The slanted line from (-5,2) to (5,4) meets x = 0 at y = 3, once.
        Assert.Single(a.CalcCruzaExtend(New Curva2D(New Ponto2D(-5, 2), New Ponto2D(5, 4))))
    End Sub

    <Fact>
    Sub ExtendingAnArcToASpiralIsNotImplemented()
        Dim arco As New Curva2D(New Ponto2D(0, 0), New Ponto2D(2, 0), New Ponto2D(1, 1))
        ' The test pins that arc-to-spiral extension throws in both directions.
        Assert.Throws(Of NotImplementedException)(Function() arco.CalcCruzaExtend(Espiral(200, 100)))
        Assert.Throws(Of NotImplementedException)(Function() Espiral(200, 100).CalcCruzaExtend(arco))
    End Sub

    ''' <summary>
    ''' Closed unit square. With antiHorario the vertices run anticlockwise from (0,0), otherwise
    ''' clockwise.
    ''' </summary>
    Private Shared Function Quadrado(antiHorario As Boolean) As PolyVertice
        Dim q As New PolyVertice With {.Fechada = True}
        q.AddRange(If(antiHorario, {New Ponto2D(0, 0), New Ponto2D(1, 0), New Ponto2D(1, 1), New Ponto2D(0, 1)},
                                   {New Ponto2D(0, 0), New Ponto2D(0, 1), New Ponto2D(1, 1), New Ponto2D(1, 0)}))
        Return q
    End Function

    <Fact>
    Sub PolylineLengthAreaAndPointInPolygon()
        Dim q = Quadrado(True)
        ' Because Fechada is set, the closing side from (0,1) back to (0,0) counts, giving length
        ' 4.
        Assert.Equal(4, q.Length, 8)
        Assert.Equal(1, q.Area, 8)
        Assert.True(q.Centroide.Equal(New Ponto2D(0.5, 0.5)))
        Assert.True(q.PointInPolygon(New Ponto2D(0.5, 0.5)))
        Assert.False(q.PointInPolygon(New Ponto2D(1.5, 0.5)))
    End Sub

    <Fact>
    Sub OpenPolylineReversesEndToEnd()
        Dim p As New PolyVertice
        ' Bulge 1 on (2,0) makes the segment from (2,0) to (2,2), Curva(1), a half circle.
        p.AddRange({New Ponto2D(0, 0), New Ponto2D(2, 0, 1), New Ponto2D(2, 2)})
        Dim meio = p.Curva(1).GetPointAtParam(0.5)
        p.Reverse()
        Assert.True(p(0).Equal(New Ponto2D(2, 2)) And p(1).Equal(New Ponto2D(2, 0)) And p(2).Equal(New Ponto2D(0, 0)))
        ' After Reverse, that arc is Curva(0), running from (2,2) to (2,0). Its midpoint stays put
        ' only if the bulge moves with its segment and has its sign flipped.
        Assert.True(p.Curva(0).GetPointAtParam(0.5).Equal(meio))
    End Sub

    <Theory>
    <InlineData(True)>
    <InlineData(False)>
    Sub InteriorAngleOfASquareIsRightInBothSenses(antiHorario As Boolean)
        ' The angle at vertex 1 must be 90 whichever way the square is wound.
        Assert.Equal(90, Quadrado(antiHorario).GetAngInt(1), 8)
    End Sub

    <Fact>
    Sub HalfDiscCentroid()
        Dim meioDisco As New PolyVertice With {.Fechada = True}
        ' The arc from (0,0) to (2,0), closed by the straight chord back, is a half disc of radius
        ' 1, with area π/2.
        meioDisco.AddRange({New Ponto2D(0, 0, 1), New Ponto2D(2, 0)})
        Assert.Equal(Math.PI / 2, meioDisco.Area, 8)
        Assert.Equal(1, meioDisco.Centroide.X, 4)
        ' Bulge 1 turns anticlockwise from (0,0) to (2,0), through (1,-1).
        Assert.True(meioDisco.Curva(0).GetPointAtParam(0.5).Equal(New Ponto2D(1, -1)))
        ' A half disc's centroid lies 4r/(3π) ≈ 0.4244 from its diameter on the arc's side, here
        ' below the x axis.
        Assert.Equal(-4 / (3 * Math.PI), meioDisco.Centroide.Y, 4)
    End Sub

    <Fact>
    Sub ItemSvgMarkupIsOffsetFromTheStart()
        Dim p As New Ponto2D(10.5, 20) With {.Id = "p1", .Estilo = "fill:red", .ClassName = "pt"}
        Using New MyCultureOverride("en")
            ' The markup is relative to (2,5): cx = 10.5 - 2, and cy = -(20 - 5), because SVG's y
            ' grows downward. The "en" culture keeps '.' as the decimal mark.
            Assert.Equal("<circle cx='8.5' cy='-15' r='1' id='p1' style='fill:red' class='pt'/>", p.Svg(New Ponto2D(2, 5)))
        End Using
    End Sub

End Class
