''' <summary>
''' Models one plane curve piece from a start point to an end point. The start point carries the
''' piece's kind (straight line, circular arc or spiral), its bulge or spiral start radius, and its
''' spiral end radius and length. Centre, radius, sweep and length are derived on demand from these
''' two points. GetPointAtParam maps a parameter, 0 at Inicio and 1 at Final, onto the curve, and
''' the closest-point, parameter-at-point and on-curve tests are built on it. Crossings come from
''' CalcCruzaExtend on the full line or circle and are trimmed with isOver, while spirals are cut
''' into chords and intersected piece by piece. The class also writes itself as an SVG path and
''' reports a bounding box.
''' </summary>
Public Class Curva2D
    Implements DesenhaSvg

    ''' <summary>
    ''' Distances along the spiral from its zero-curvature point to the start (_L1) and to the end
    ''' (_L2). Only the Final setter writes them, and only when Tipo is Espiral; Length,
    ''' CalcPtOrDeriv and GetParamAtPoint read them.
    ''' </summary>
    Private _L1, _L2 As Double

    Private _final As Ponto2D
    Private _inicio As Ponto2D

    Property Inicio As Ponto2D
        Get
            Return _inicio
        End Get
        Set
            _inicio = Value
        End Set
    End Property

    ''' <summary>
    ''' Truncated series for a clothoid point at arc length L from its zero-curvature origin, with R
    ''' the radius at that point, in the spiral's own frame with X along the origin tangent. L of 0
    ''' gives (0,0), and an infinite R gives X = L and Y = 0.
    ''' </summary>
    Private Sub CalcXY(ByVal L As Double, R As Double, ByRef X As Double, ByRef Y As Double)
        X = L * (1 - (L ^ 2) / (40 * R ^ 2) + (L ^ 4) / (3456 * R ^ 4))
        Y = (L ^ 2) / (6 * R) * (1 - (L ^ 2) / (56 * R ^ 2) + (L ^ 4) / (7040 * R ^ 4))
    End Sub

    Property Final As Ponto2D
        Get
            Return _final
        End Get
        Set
            _final = Value
            ' Radius times length stays constant along a spiral. With Raio 200, R2 100 and
            ' Inicio.L 50: _L1 = 50/(2 - 1) = 50 and _L2 = 100, since 200*50 = 100*100. With R2
            ' infinite the spiral ends at zero curvature, so _L1 = Inicio.L and _L2 = 0. _inicio
            ' is read here, so Inicio must be set before Final. A spiral whose radius grows (Raio <
            ' R2) runs toward the zero-curvature point: with Raio 100 and R2 200, _L1 = 100 and _L2
            ' = 50.
            If Me.Tipo = TipoCurva.Espiral Then
                ' Both lengths are reset because the infinite-R2 branch sets only _L1, so _L2 must
                ' not keep an earlier value.
                _L1 = 0
                _L2 = 0
                If Double.IsInfinity(Me.R2) Then
                    _L1 = _inicio.L
                Else
                    _L1 = _inicio.L / Math.Abs((Me.Raio / Me.R2) - 1)
                    _L2 = _L1 + If(Me.Raio > Me.R2, 1, -1) * _inicio.L
                End If
            End If
        End Set
    End Property

    Property Bulge As Double
        Get
            Return Me.Inicio.Bulge
        End Get
        Set
            _inicio.Bulge = Value
            ' For a spiral the bulge is the start radius (see Raio), so Final is re-assigned to
            ' recompute _L1 and _L2 from it.
            Final = _final
        End Set
    End Property

    ReadOnly Property Tipo As TipoCurva
        Get
            Return _inicio.Tipo
        End Get
    End Property

    ReadOnly Property AngInit As Double
        Get
            Dim pc, pf As Ponto2D
            pc = (Me.Inicio - Me.Centro)
            pf = (Me.Final - Me.Centro)
            ' The cosine is clamped to [-1, 1] so rounding cannot push it outside the domain of
            ' Acos and give NaN. Acos only reaches π, so a bulge above 1 in size, whose sweep
            ' passes 180°, takes the complement: bulge 2 sweeps 253.7°, Acos gives 106.3°, and 360
            ' - 106.3 = 253.7.
            AngInit = Math.Acos(Math.Min(Math.Max((pc.ProdInterno(pf) / (pc.Norma * pf.Norma)), -1), 1))
            If Math.Abs(Me.Bulge) > 1 Then
                AngInit = 2 * Math.PI - AngInit
            End If
        End Get
    End Property

    ReadOnly Property Centro As Ponto2D
        Get
            If Me.Tipo = TipoCurva.Arco Then
                ' Bulge is the tangent of a quarter of the sweep, and alfa scales the chord's
                ' left-turned normal, measured from the chord midpoint, to reach the centre. With
                ' Inicio (0,0), Final (2,0) and bulge 0.5, alfa is 0.75, the centre is (1, 0.75)
                ' and the radius is 1.25. A bulge of 1 gives alfa 0, with the centre at the chord
                ' midpoint.
                Dim alfa As Double = (1 / Me.Bulge - Me.Bulge) / 2
                Centro = New Ponto2D((Me.Inicio.X + Me.Final.X - (Me.Final.Y - Me.Inicio.Y) * alfa) / 2, _
                                     (Me.Inicio.Y + Me.Final.Y + (Me.Final.X - Me.Inicio.X) * alfa) / 2)
            Else
                Centro = Ponto2D.Nulo
            End If
        End Get
    End Property

    ReadOnly Property Corda As Double
        Get
            Return Me.Inicio.DistanceTo(Me.Final)
        End Get
    End Property

    ReadOnly Property Raio As Double
        Get
            Select Case Me.Tipo
                Case TipoCurva.Reta
                    Raio = Double.PositiveInfinity
                Case TipoCurva.Arco
                    ' Both end distances equal the radius in exact arithmetic, and averaging them
                    ' spreads any rounding over the two ends.
                    Raio = Centro.DistanceTo(Me.Final) / 2 + Centro.DistanceTo(Me.Inicio) / 2
                Case Else
                    ' A spiral stores its start radius as the magnitude of the bulge.
                    Raio = Math.Abs(Me.Inicio.Bulge)
            End Select
        End Get
    End Property

    Property R2 As Double
        Get
            Return _inicio.R2
        End Get
        Set
            _inicio.R2 = Value
            ' As with Bulge, re-assigning Final recomputes _L1 and _L2 for the new end radius.
            Final = _final
        End Set
    End Property

    ReadOnly Property Length As Double
        Get
            ' Coinciding end points give 0 for every kind, before Tipo is looked at.
            If Me.Inicio.Equal(Me.Final) Then
                Length = 0
            Else
                Select Case Me.Tipo
                    Case TipoCurva.Reta
                        Length = Corda
                    Case TipoCurva.Arco
                        ' Radius times sweep: the half circle from (0,0) to (2,0) with bulge 1 has
                        ' radius 1, sweep π and length π.
                        Length = Me.Raio * AngInit
                    Case Else
                        'espiral
                        Length = Math.Abs(_L1 - _L2)
                End Select
            End If
        End Get
    End Property

    Property ClockWise As Boolean
        Get
            ' A negative bulge means clockwise, and a zero bulge, as on a line, reads as not
            ' clockwise.
            Return Me.Inicio.Bulge < 0
        End Get
        Set(value As Boolean)
            ' The setter only flips the bulge's sign to match, so a zero bulge stays zero. The
            ' spiral lengths need no refresh, because Raio uses the bulge's magnitude.
            If value Then
                If _inicio.Bulge > 0 Then _inicio.Bulge *= -1
            ElseIf _inicio.Bulge < 0 Then
                _inicio.Bulge *= -1
            End If
        End Set
    End Property

    Function Sentido(pm As Ponto2D) As Boolean
        ' True only for points strictly right of the Inicio-to-Final chord; points on its line
        ' give False.
        Return Me.Sinal(Me.Inicio, Me.Final, pm) > 0
    End Function

    Function GetBulgeTo(pt As Ponto2D) As Double
        ' Rebuilds the piece from Inicio to pt as an arc through three points, using the curve
        ' point at half of pt's parameter as the middle point. A point off the curve gives NaN. On
        ' an arc the parameter is proportional to angle, so param/2 falls on the piece's midpoint.
        If Not isOver(pt) Then Return Double.NaN
        Dim param As Double = GetParamAtPoint(pt)
        Dim pm As Ponto2D = GetPointAtParam(param / 2)
        GetBulgeTo = (New Curva2D(Inicio, pt, pm)).Bulge
    End Function


    Function GetBulgeFrom(pt As Ponto2D) As Double
        If Not isOver(pt) Then Return Double.NaN
        Dim param As Double = GetParamAtPoint(pt)
        ' The parameter halfway between pt's parameter and 1 is (param + 1)/2, written here as 0.5
        ' + param/2.
        Dim pm As Ponto2D = GetPointAtParam(0.5 + param / 2)
        GetBulgeFrom = (New Curva2D(pt, Me.Final, pm)).Bulge
    End Function

    Overloads Function GetPointAtDist(dist As Double) As Ponto2D
        ' The distance, measured from Inicio, becomes a parameter by dividing it by Length, so
        ' half of Length gives 0.5.
        Return GetPointAtParam(GetParamAtDist(dist))
    End Function

    ''' <summary>
    ''' The kind, bulge and radii of the new curve come from ptBulgeIni, because Tipo and Bulge are
    ''' read from Inicio; fim only gives the end position.
    ''' </summary>
    Sub New(ptBulgeIni As Ponto2D, fim As Ponto2D)
        'cria um arco com bulge ptBulgeIni ate fim
        Me.Inicio = ptBulgeIni
        Me.Final = fim
    End Sub

    Sub New(ini As Ponto2D, fim As Ponto2D, ptInter As Ponto2D)
        'cria um arco que intercecta
        Me.Inicio = New Ponto2D(ini.X, ini.Y)
        Me.Final = fim
        ' When ini-to-ptInter and ptInter-to-fim point the same way, the three points are
        ' collinear and no circle passes through them. Construction then stops with only the end
        ' points set.
        If Equal(ini.AngleTo(ptInter), ptInter.AngleTo(fim), PRECISAO - 2) Then Exit Sub

        Dim medInitInter As Ponto2D = (ini + ptInter) / 2
        Dim medInterFim As Ponto2D = (ptInter + fim) / 2
        ' Unit-length segments along the perpendicular bisectors of the two chords. Their
        ' crossing, found on the extended supports, is the centre of the circle through all three
        ' points.
        Dim rInit As New Curva2D(medInitInter, medInitInter.Polar(ini.AngleTo(ptInter) + Math.PI / 2, 1))
        Dim rFim As New Curva2D(medInterFim, medInterFim.Polar(ptInter.AngleTo(fim) + Math.PI / 2, 1))
        Dim pts As Ponto2D() = rInit.CalcCruzaExtend(rFim)
        If pts.Count = 0 OrElse Double.IsNaN(pts(0).X) OrElse Double.IsNaN(pts(0).Y) Then
            Exit Sub
        Else
            Dim ptCentro As Ponto2D = pts(0)
            Dim pmIniFim As Ponto2D = (ini + fim) / 2
            Dim dist As Double = ptCentro.DistanceTo(ini)
            If Double.IsNaN(dist) OrElse Double.IsInfinity(dist) Then Exit Sub
            Dim cordaIniFim As Double = ini.DistanceTo(fim)
            Dim angAux As Double = ptCentro.AngleTo(pmIniFim)
            ' These are the two points where the line through the centre and the chord midpoint
            ' meets the circle. The one on ptInter's side of the chord is the arc's middle point.
            ' Its distance to the chord midpoint is the sagitta s, and the bulge is 2s/chord with
            ' that side's sign. For ini (-4,3), fim (4,3) and ptInter (0,5): centre (0,0), middle
            ' (0,5), s = 2, chord 8, bulge -0.5, a clockwise arc.
            Dim pts2r As Ponto2D() = {ptCentro.Polar(angAux, dist), ptCentro.Polar(angAux, -dist)}
            Dim sinalInter As Double = Me.Sinal(ini, fim, ptInter)
            Dim pCentro As Ponto2D = If(Me.Sinal(ini, fim, pts2r(0)) = sinalInter, pts2r(0), pts2r(1))
            Dim distPM As Double = pCentro.DistanceTo(pmIniFim)
            _inicio.Bulge = sinalInter * 2 * distPM / cordaIniFim
        End If
    End Sub

    Private Function Sinal(ini As Ponto2D, fim As Ponto2D, ptInter As Ponto2D) As Double
        ' The sign of the cross product of (ptInter - ini) and (fim - ini): +1 right of the
        ' directed chord, -1 left of it, 0 on its line. With ini (0,0) and fim (1,0), the point
        ' (0,-1) gives +1 and (0,1) gives -1.
        Return Math.Sign((ptInter.X - ini.X) * (fim.Y - ini.Y) - (fim.X - ini.X) * (ptInter.Y - ini.Y))
    End Function

    Sub New()

    End Sub

    ''' <summary>
    ''' Splits the parameter range [ini, fim] into 100 straight chords and intersects each one with
    ''' c2. A hit within 10^(2 - PRECISAO) of its nearest spiral point is stored as that spiral
    ''' point. Otherwise that chord's own sub-range is searched again with 100 finer chords, so
    ''' extra work is spent only where a chord strays from the spiral.
    ''' </summary>
    Private Sub GetIntersecSpiral(c2 As Curva2D, ini As Double, fim As Double, ByRef ptsInter As PolyVertice)
        Dim n As Integer = 100
        Dim pt As Ponto2D = GetPointAtParam(ini)
        Dim dx As Double = (fim - ini) / n
        For i As Integer = 1 To n
            Dim pt2 As Ponto2D = GetPointAtParam(ini + i * dx)
            Dim r As New Curva2D(pt, pt2)
            Dim ptsInt As Ponto2D() = r.Cruza(c2)
            If ptsInt.Count > 0 Then
                For Each pi As Ponto2D In ptsInt
                    Dim pc As Ponto2D = GetClosestPointTo(pi)
                    If pc.DistanceTo(pi) < 10 ^ (2 - PRECISAO) Then
                        ptsInter.Add(pc)
                    Else
                        GetIntersecSpiral(c2, ini + (i - 1) * dx, ini + i * dx, ptsInter)
                    End If
                Next
            End If
            pt = pt2
        Next
    End Sub

    Overloads Function Cruza(c2 As Curva2D) As Ponto2D()
        Dim ptsInter As Ponto2D()
        If Me.Tipo = TipoCurva.Espiral Then
            Dim ponto As New PolyVertice
            ' The whole spiral, parameters 0 to 1, is searched.
            GetIntersecSpiral(c2, 0.0, 1.0, ponto)
            Return ponto.ToArray
        ElseIf c2.Tipo = TipoCurva.Espiral Then
            ' The operands are swapped so the spiral is always the curve that is cut into chords.
            Return c2.Cruza(Me)
        End If

        ptsInter = CalcCruzaExtend(c2)
        Dim PolyRetorno As New PolyVertice

        ' Each candidate from the extended supports is kept only if it lies on both trimmed
        ' curves.
        If ptsInter.Count > 0 Then
            If Me.isOver(ptsInter(0)) And c2.isOver(ptsInter(0)) Then
                PolyRetorno.Add(ptsInter(0))
            End If
        End If

        If ptsInter.Count > 1 Then
            If Me.isOver(ptsInter(1)) And c2.isOver(ptsInter(1)) Then
                PolyRetorno.Add(ptsInter(1))
            End If
        End If

        If PolyRetorno.Count = 0 Then
            Return {}
        Else
            Return PolyRetorno.ToArray()
        End If
    End Function

    Overloads Function Cruza(poly As PolyVertice) As Ponto2D()
        Dim ptRet As New List(Of Ponto2D)

        ' An open polyline of n vertices has n - 1 segments, and a closed one adds the segment
        ' back to the first vertex, giving n. A crossing found on two neighbouring segments, such
        ' as at their shared vertex, is kept once.
        For i As Integer = 0 To poly.Count - If(poly.Fechada, 1, 2)
            For Each p As Ponto2D In Cruza(poly.Curva(i))
                If Not ptRet.Any(Function(a) a.Equal(p)) Then
                    ptRet.Add(p)
                End If
            Next
        Next
        Return ptRet.ToArray
    End Function

    Function InterfereCom(c2 As Curva2D) As Boolean
        ' Any shared end point makes this False, even if the curves also cross elsewhere, so
        ' neighbouring pieces of a chain do not count as interfering.
        If (Me.Inicio.Equal(c2.Inicio) Or Me.Inicio.Equal(c2.Final) Or Me.Final.Equal(c2.Inicio) Or Me.Final.Equal(c2.Final)) Then Return False
        Return Cruza(c2).Count > 0
    End Function

    Function GetPointAtParam(param As Double) As Ponto2D
        Select Case Me.Tipo
            Case TipoCurva.Reta
                ' Linear: param 0 is Inicio and 1 is Final, and values outside [0, 1] continue
                ' along the line.
                Return Me.Inicio + (Me.Final - Me.Inicio) * param
            Case TipoCurva.Arco
                ' The start angle plus the signed share of the sweep; clockwise arcs turn through
                ' negative angles.
                Dim arc As Double = Me.Centro.AngleTo(Me.Inicio) + If(Me.ClockWise, -1, +1) * Me.AngInit * param
                Return Me.Centro.Polar(arc, Me.Raio)
            Case Else
                Return CalcPtOrDeriv(param, True)
        End Select
    End Function

    Private Function CalcPtOrDeriv(param As Double, calcPt As Boolean) As Ponto2D
        Dim lt, xt, yt As Double
        Dim X1, Y1, X2, Y2 As Double
        ' In the local frame, B is the start (at _L1 with the start radius) and A is the end (at
        ' _L2 with R2). The point at param lies at distance lt from the zero-curvature origin,
        ' with radius rt taken from the constant R·L. With Raio 200, R2 100, _L1 50 and _L2 100,
        ' param 0.5 gives lt 75 and rt = 100·100/75 ≈ 133.3.
        Me.CalcXY(_L1, Me.Raio, X1, Y1)
        Me.CalcXY(_L2, Me.R2, X2, Y2)
        Dim rt As Double
        If Me.Raio > Me.R2 Then
            lt = _L1 + param * Me.Length
            rt = Me.R2 * _L2 / lt
        Else
            lt = _L2 + (1 - param) * Me.Length
            rt = Me.Raio * _L1 / lt
        End If
        Me.CalcXY(lt, rt, xt, yt)
        'ponto A no sistema de curvatura nula
        Dim sn As Integer = If(Me.ClockWise, +1, -1) * If(Me.R2 < Me.Raio, -1, +1)
        Dim A As New Ponto2D(X2, Y2 * sn)
        Dim B As New Ponto2D(X1, Y1 * sn)
        Dim fimIni As Ponto2D = (Me.Final - Me.Inicio) / Me.Final.DistanceTo(Me.Inicio)
        Dim AB As Ponto2D = (A - B) / A.DistanceTo(B)
        ' The signed angle that turns the local chord B-to-A onto the real chord Inicio-to-Final.
        ' Its sign comes from which side of the unit chord the local one lies on; the curve built
        ' from the origin is used only for that side test.
        Dim ang As Double = If((New Curva2D(New Ponto2D(0, 0), fimIni)).Sentido(AB), +1, -1) * Math.Acos(fimIni.ProdInterno(AB))
        Dim C As New Ponto2D(xt, sn * yt)
        ' C takes the same shift that puts B on Inicio and the same rotation about Inicio, so the
        ' whole spiral is placed by one rigid move.
        Dim ptRot As Ponto2D = C.Desloca(B, Me.Inicio).Rotaciona(Me.Inicio, ang)
        If calcPt Then
            Return ptRot
        Else
            ' The tangent angle of a clothoid at distance lt where the radius is rt, which is
            ' lt/(2·rt) because R·L is constant. D is one unit from C along that tangent.
            Dim angC As Double = lt / (2 * rt)
            Dim D As Ponto2D = C + New Ponto2D(Math.Cos(angC), sn * (Math.Sin(angC)))
            D = D.Desloca(B, Me.Inicio).Rotaciona(Me.Inicio, ang)
            ' Returns a vector, not a point: the unit tangent after the same placement. When the
            ' radius grows, lt runs down as param runs up, so the tangent is turned round.
            Return (D - ptRot) * If(Me.Raio > Me.R2, 1, -1)
        End If
    End Function

    Function GetFirstDerivAt(param As Double) As Ponto2D
        Select Case Me.Tipo
            Case TipoCurva.Reta
                ' The unit direction of the line, the same for every param.
                Return (Me.Final - Me.Inicio) / Me.Length
            Case TipoCurva.Arco
                Dim ang As Double = Me.Centro.AngleTo(GetPointAtParam(param))
                Dim deltaAngle As Double = Math.PI
                ' The tangent is the radius direction turned a quarter turn, in the arc's own
                ' sense, as GetPointAtParam turns.
                Dim dAngle As Double = ang + deltaAngle / If(Me.ClockWise, -2, 2)
                Return New Ponto2D(Math.Cos(dAngle), Math.Sin(dAngle))
            Case Else
                Return CalcPtOrDeriv(param, False)
        End Select
    End Function

    Function GetParamAtDist(dist As Double) As Double
        Return dist / Me.Length
    End Function

    Function isOver(pt As Ponto2D) As Boolean
        ' End points count as on the curve for every kind, before any tolerance test.
        If pt.Equal(Me.Inicio) Or pt.Equal(Me.Final) Then
            Return True
        Else
            Select Case Me.Tipo
                Case TipoCurva.Reta
                    ' For a point on the segment the two distances add up to the length; a point
                    ' beside it or past an end makes the sum larger.
                    Return Equal(pt.DistanceTo(Me.Inicio) + pt.DistanceTo(Me.Final), Me.Length, PRECISAO - 2)
                Case TipoCurva.Arco
                    If Not Equal(pt.DistanceTo(Me.Centro), Me.Raio, PRECISAO - 2) Then
                        Return False
                    Else
                        ' A point on the circle is on the arc only when it lies on the same side
                        ' of the chord as the arc's middle point.
                        Return Sentido(GetPointAtParam(0.5)) = Sentido(pt)
                    End If
                Case Else
                    Return GetClosestPointTo(pt).Equal(pt)
            End Select
        End If
    End Function

    Function GetDistAtPoint(pt As Ponto2D) As Double
        Return GetParamAtPoint(pt) * Me.Length
    End Function

    Function GetParamAtPoint(pt As Ponto2D) As Double
        ' Projects pt onto a line or arc first, so a point off the curve gets its nearest point's
        ' parameter. A spiral's branch below narrows in on the nearest point itself.
        If Me.Tipo <> TipoCurva.Espiral Then pt = GetClosestPointTo(pt)
        If pt.Equal(Me.Inicio) Then
            Return 0
        ElseIf pt.Equal(Me.Final) Then
            Return 1
        Else
            Select Case Me.Tipo
                Case TipoCurva.Reta
                    pt = GetClosestPointTo(pt)
                    Return GetParamAtDist(Me.Inicio.DistanceTo(pt))
                Case TipoCurva.Arco
                    Dim angIni As Double = Me.Centro.AngleTo(Me.Inicio)
                    ' Both angles are brought into [0, 2π), so their difference lies between -2π
                    ' and 2π.
                    If angIni < 0 Then angIni += 2 * Math.PI
                    Dim angPt As Double = Me.Centro.AngleTo(pt)
                    If angPt < 0 Then angPt += 2 * Math.PI
                    Dim angFreio = angPt - angIni
                    ' The raw difference becomes the sweep from Inicio to pt in the arc's own
                    ' direction, with the branch chosen by the side of the chord that pt lies on.
                    ' It is then divided by the whole sweep.
                    If Me.Sentido(pt) Then
                        If angFreio < 0 Then angFreio = 2 * Math.PI + angFreio
                    Else
                        If angFreio < 0 Then
                            angFreio = -angFreio
                        Else
                            angFreio = 2 * Math.PI - angFreio
                        End If
                    End If
                    Return angFreio / Me.AngInit

                Case Else
                    'espiral
                    'achar o ponto mais proximo:
                    Dim dist1, dist2, Pm As Double
                    ' Narrows a range of distances from the zero-curvature point, starting with
                    ' the whole spiral, by comparing pt's distance to the range's two ends and to
                    ' its midpoint. A nearer end pulls the far bound to the midpoint; if the
                    ' midpoint is nearest, both bounds move halfway toward it. A distance d
                    ' becomes the parameter (d - smaller of _L1, _L2) / Length, so with _L1 50 and
                    ' _L2 100 the first midpoint, 75, is parameter 0.5.
                    dist1 = _L1
                    dist2 = _L2
                    Do
                        Pm = (dist1 + dist2) / 2
                        Dim P1 As Ponto2D = GetPointAtParam(If(_L1 < _L2, dist1 - _L1, dist1 - _L2) / Me.Length)
                        Dim P2 As Ponto2D = GetPointAtParam(If(_L1 < _L2, dist2 - _L1, dist2 - _L2) / Me.Length)
                        Dim ptM As Ponto2D = GetPointAtParam(If(_L1 < _L2, Pm - _L1, Pm - _L2) / Me.Length)
                        Dim dist_p1 As Double = P1.DistanceTo(pt)
                        Dim dist_p2 As Double = P2.DistanceTo(pt)
                        Dim dist_pm As Double = ptM.DistanceTo(pt)
                        If dist_p1 < dist_pm Then
                            dist2 = Pm
                        ElseIf dist_p2 < dist_pm Then
                            dist1 = Pm
                        Else
                            dist1 = (dist1 + Pm) / 2
                            dist2 = (Pm + dist2) / 2
                        End If
                    Loop Until Equal(dist1, dist2, 10)

                    GetParamAtPoint = If(_L1 < _L2, Pm - _L1, Pm - _L2) / Me.Length

            End Select

        End If
    End Function

    Function GetClosestPointTo(pt As Ponto2D) As Ponto2D
        ' A zero-length curve has only its start point to offer.
        If Me.Inicio.Equal(Me.Final) Then
            Return New Ponto2D(Me.Inicio.X, Me.Inicio.Y)
        End If
        pt = New Ponto2D(pt.X, pt.Y)
        Select Case Me.Tipo
            Case TipoCurva.Reta
                'cria a reta perpendicular
                Dim perp As New Curva2D(pt, pt.Polar(Me.Inicio.AngleTo(Me.Final) + Math.PI / 2, 1))
                GetClosestPointTo = CalcCruzaExtend(perp)(0)
            Case TipoCurva.Arco
                'cria a reta perpendicular
                Dim perp As New Curva2D(pt, Me.Centro)
                Dim pts As Ponto2D() = CalcCruzaExtend(perp)
                GetClosestPointTo = If(pts(0).DistanceTo(pt) < pts(1).DistanceTo(pt), pts(0), pts(1))
            Case Else
                ' For a spiral, GetParamAtPoint searches without calling back here, so the two
                ' methods do not loop; lines and arcs call here from GetParamAtPoint instead.
                Return GetPointAtParam(GetParamAtPoint(pt))
        End Select

        ' A foot outside the trimmed curve is replaced by the nearer end point, so the result lies
        ' on the curve.
        If isOver(GetClosestPointTo) Then
            Return GetClosestPointTo
        ElseIf GetClosestPointTo.DistanceTo(Me.Inicio) < GetClosestPointTo.DistanceTo(Me.Final) Then
            Return Me.Inicio
        Else
            Return Me.Final
        End If
    End Function

    ''' <summary>
    ''' Moves Final to the first crossing, in segment order, between this curve's extended support
    ''' and a polyline segment. The crossing is checked against the segment only, so the curve can
    ''' grow or shrink while Inicio stays fixed. Returns False and leaves Final alone when no
    ''' segment is crossed.
    ''' </summary>
    Public Overloads Function ExtendTo(poly As PolyVertice) As Boolean

        For i As Integer = 0 To poly.Count - If(poly.Fechada, 1, 2)

            Dim c2 As Curva2D = poly.Curva(i)
            Dim pts As Ponto2D() = CalcCruzaExtend(c2)

            If pts.Count > 0 AndAlso c2.isOver(pts(0)) Then
                Final = pts(0)
                Return True
            End If

            If pts.Count > 1 AndAlso c2.isOver(pts(1)) Then
                Final = pts(1)
                Return True
            End If

        Next

        Return False

    End Function

    ''' <summary>
    ''' Tests whether pt lies in the region between the arc and its chord, so a point outside the
    ''' circle fails at once. The segment from the centre to pt crosses the chord only when pt is
    ''' across the chord from the centre. That is the arc's side for arcs under 180° and the other
    ''' side for arcs over 180°. A half circle, whose centre lies on the chord, uses a side test
    ''' instead.
    ''' </summary>
    Function PointInsideArc(pt As Ponto2D) As Boolean
        If Centro.DistanceTo(pt) > Raio Then Return False
        Dim crt As Curva2D = New Curva2D(New Ponto2D(Inicio.X, Inicio.Y), Me.Final)
        Dim crtC As Curva2D = New Curva2D(Me.Centro, pt)
        Dim bolInter As Boolean = crtC.InterfereCom(crt)
        If Math.Abs(Me.Bulge) < 1 Then
            'arco menor que 180°
            Return bolInter
        ElseIf Math.Abs(Me.Bulge) > 1 Then
            'arco maior que 180°
            Return Not bolInter
        Else
            ' For a half circle, the inside is the side given by the bulge's sign, and points on
            ' the chord itself also count as inside.
            Return crt.Sentido(pt) = If(Me.Bulge >= 0, True, False) Or crt.isOver(pt)
        End If
    End Function

    ''' <summary>
    ''' Intersections of the untrimmed supports: infinite lines and whole circles. Parallel lines,
    ''' and circles that miss, touch or share a centre, give an empty array. A spiral throws
    ''' NotImplementedException.
    ''' </summary>
    Function CalcCruzaExtend(c2 As Curva2D) As Ponto2D()
        Dim pts As New PolyVertice

        'reduzindo as coordenadas de forma que as incognitas nao tenham valores muito altos
        'teorema para matrizes: f(M*r)= f(M)*f(r). para um sistema f(matriz especial escalada)=escala*c
        Dim P1x, P2x, P1y, P2y, P3x, P4x, P3y, P4y As Double
        P1x = Me.Final.X
        P2x = Me.Inicio.X
        P1y = Me.Final.Y
        P2y = Me.Inicio.Y
        P3x = c2.Final.X
        P4x = c2.Inicio.X
        P3y = c2.Final.Y
        P4y = c2.Inicio.Y
        'calculando os deslocamentos escalares
        Dim deltaX As Double = Math.Min(Math.Min(P1x, P2x), Math.Min(P3x, P4x))
        Dim deltaY As Double = Math.Min(Math.Min(P1y, P2y), Math.Min(P3y, P4y))
        'deslocando para a origem
        P1x = P1x - deltaX
        P2x = P2x - deltaX
        P3x = P3x - deltaX
        P4x = P4x - deltaX
        P1y = P1y - deltaY
        P2y = P2y - deltaY
        P3y = P3y - deltaY
        P4y = P4y - deltaY

        Select Case Me.Tipo
            Case TipoCurva.Reta
                Select Case c2.Tipo
                    Case TipoCurva.Reta
                        If Not Equal(Me.Length, 0.0, PRECISAO) AndAlso Not Equal(c2.Length, 0.0, PRECISAO) Then
                            'retas nao degeneradas
                            Dim dy1 As Double = P1y - P2y
                            Dim dx1 As Double = P1x - P2x
                            Dim dy2 As Double = P3y - P4y
                            Dim dx2 As Double = P3x - P4x
                            ' With Me vertical, its X is the answer's X, and Y comes from c2: c2's
                            ' own Y when c2 is horizontal, otherwise c2's line equation through
                            ' c2.Inicio.
                            If Equal(dx1, 0.0, PRECISAO) Then
                                'reta vertical: x = x1
                                If Equal(dy2, 0.0, PRECISAO) Then
                                    'coincidindo y
                                    pts.Add(New Ponto2D(Me.Final.X, c2.Final.Y))
                                ElseIf Not Equal(dx2, 0.0, PRECISAO) Then
                                    ' Two vertical lines never cross at one point.
                                    pts.Add(New Ponto2D(Me.Final.X, (dy2 / dx2 * (Me.Inicio.X - c2.Inicio.X) + c2.Inicio.Y)))
                                End If

                            Else
                                ' Equal cross products of the direction vectors mean parallel
                                ' lines, which give no point. Otherwise x solves both line
                                ' equations: Me from (0,0) to (2,2) and c2 from (0,2) to (2,0)
                                ' give numerator 8 and denominator 8, so x is 1 and y is 1. y
                                ' follows Me's slope, which is finite because Me is not vertical.
                                If Not Equal(dy1 * dx2, dy2 * dx1, PRECISAO) Then
                                    Dim x As Double = ((P4y - P2y) * dx1 * dx2 + dy1 * dx2 * P2x - dy2 * dx1 * P4x) / (dy1 * dx2 - dy2 * dx1)
                                    Dim y As Double = P2y + dy1 / dx1 * (x - P2x)
                                    x += deltaX
                                    y += deltaY
                                    pts.Add(New Ponto2D(x, y))
                                End If
                            End If
                        End If

                    Case TipoCurva.Arco
                        ' Points on Me's line are Inicio + t(Final - Inicio). Setting their
                        ' distance to c2's centre equal to its radius gives a t² + b t + c = 0.
                        ' For Me (0,0)-(2,0) and a unit circle at (1,0): a 4, b -4, c 0, roots 1
                        ' and 0, so the points are (2,0) and (0,0). Roots outside [0, 1] lie
                        ' beyond Me's ends and are still returned.
                        Dim dx As Double = P1x - P2x
                        Dim dy As Double = P1y - P2y
                        Dim a As Double = dx ^ 2 + dy ^ 2
                        Dim dxC As Double = P2x - (c2.Centro.X - deltaX)
                        Dim dyC As Double = P2y - (c2.Centro.Y - deltaY)
                        Dim b As Double = 2 * (dx * dxC + dy * dyC)
                        Dim c As Double = dxC ^ 2 + dyC ^ 2 - c2.Raio ^ 2
                        Dim delta As Double = b ^ 2 - 4 * a * c
                        ' A zero a means a zero-length line, and a negative discriminant means a
                        ' miss. A discriminant within tolerance of zero is a tangent and yields
                        ' one point.
                        If Not (Equal(a, 0.0, PRECISAO) Or delta < 0) Then
                            Dim t1 As Double
                            If Equal(delta, 0.0, PRECISAO) Then
                                t1 = -b / (2 * a)
                                pts.Add(New Ponto2D(Me.Inicio.X + t1 * dx, Me.Inicio.Y + t1 * dy))
                            Else
                                t1 = (-b + delta ^ 0.5) / (2 * a)
                                pts.Add(New Ponto2D(Me.Inicio.X + t1 * dx, Me.Inicio.Y + t1 * dy))
                                t1 = (-b - delta ^ 0.5) / (2 * a)
                                pts.Add(New Ponto2D(Me.Inicio.X + t1 * dx, Me.Inicio.Y + t1 * dy))
                            End If

                        End If

                    Case Else
                        Throw New NotImplementedException
                End Select
            Case TipoCurva.Arco
                Select Case c2.Tipo
                    Case TipoCurva.Reta
                        Return c2.CalcCruzaExtend(Me)
                    Case TipoCurva.Arco

                        'calculo da distancia entre os centros
                        Dim dij = Centro.DistanceTo(c2.Centro)
                        'teste de cruzamento
                        If dij < Me.Raio + c2.Raio And dij > Math.Abs(Me.Raio - c2.Raio) And Not dij = 0 Then
                            ' a is the distance from Me's centre, along the line of centres, to
                            ' the common chord of the two circles, and h is half that chord. The
                            ' two points lie h to either side of the chord's midpoint.
                            Dim a As Double = (Me.Raio ^ 2 - c2.Raio ^ 2 + dij ^ 2) / (2 * dij)
                            Dim h As Double = Math.Sqrt(Me.Raio ^ 2 - a ^ 2)
                            Dim ux As Double = (c2.Centro.X - Me.Centro.X) / dij
                            Dim uy As Double = (c2.Centro.Y - Me.Centro.Y) / dij
                            Dim xCross As Double = Me.Centro.X + a * ux
                            Dim yCross As Double = Me.Centro.Y + a * uy
                            pts.Add(New Ponto2D(xCross + h * uy, yCross - h * ux))
                            pts.Add(New Ponto2D(xCross - h * uy, yCross + h * ux))
                        End If
                    Case Else
                        'tipo curva nao prevista
                        ' A spiral hands an arc back here, so this throws as the line's branch does.
                        Throw New NotImplementedException
                End Select


            Case Else
                'c1 espiral
                If c2.Tipo = TipoCurva.Espiral Then Throw New NotImplementedException
                Return c2.CalcCruzaExtend(Me)
        End Select


        Return pts.ToArray

    End Function

    Private _Estilo As String
    Property Estilo As String Implements DesenhaSvg.Estilo
        Get
            Return _Estilo
        End Get
        Set(value As String)
            _Estilo = value
        End Set
    End Property

    Private _Id As String
    Property Id As String Implements DesenhaSvg.Id
        Get
            Return _Id
        End Get
        Set(value As String)
            _Id = value
        End Set
    End Property

    Function Svg(start As Ponto2D) As String Implements DesenhaSvg.Svg
        ' Y is mirrored as start.Y - Y and X is shifted by start.X, so start maps to the SVG
        ' origin and the model's upward Y becomes the SVG's downward Y.
        Dim s As String
        'move:
        s = "<path fill='transparent' d='M " & Inicio.X - start.X & " " & start.Y - Inicio.Y & " "

        Select Case Me.Tipo
            Case TipoCurva.Reta
                s = s & " L " & Me.Final.X - start.X & " " & start.Y - Me.Final.Y
            Case TipoCurva.Arco
                ' The large-arc flag is set when the bulge exceeds 1 in size, meaning the sweep
                ' passes 180°; the sweep flag follows ClockWise.
                s = s & " A " & Me.Raio & " " & Me.Raio & " 0 " & If(Math.Abs(Me.Bulge) > 1, 1, 0) & If(Me.ClockWise, 1, 0) & " " & Me.Final.X - start.X & " " & start.Y - Me.Final.Y
            Case Else
                ' The path already starts at Inicio, so the spiral is drawn as straight L segments
                ' to points sampled every 0.01 of the parameter, from 0.01 up to the end.
                For i As Double = 0.01 To 1.01 Step 0.01
                    Dim Pfilho As Ponto2D = Me.GetPointAtParam(i)
                    s = s & " L " & Pfilho.X - start.X & " " & start.Y - Pfilho.Y
                Next
        End Select


        ' Id, Estilo and ClassName are HTML-encoded before they go into the single-quoted
        ' attributes.
        s = s & "' id='" & Net.WebUtility.HtmlEncode(Id) & "' style='" & Net.WebUtility.HtmlEncode(Estilo) & "' class='" & Net.WebUtility.HtmlEncode(ClassName) & "'/>"
        Return s
    End Function

    Private _ClassName As String
    Property ClassName As String Implements DesenhaSvg.ClassName
        Get
            Return _ClassName
        End Get
        Set(value As String)
            _ClassName = value
        End Set
    End Property

    Public Function MaxP() As Ponto2D Implements DesenhaSvg.MaxP
        ' An arc reports the box of its whole circle, which can be larger than the arc's own.
        If Me.Tipo = TipoCurva.Arco Then
            'arco
            Return Me.Centro + New Ponto2D(Me.Raio, Me.Raio)
        ElseIf Me.Tipo = TipoCurva.Reta Then
            Return New Ponto2D(Math.Max(Me.Inicio.X, Me.Final.X), Math.Max(Me.Inicio.Y, Me.Final.Y))
        Else
            'espiral
            Dim maxX As Double = Double.MinValue
            Dim maxY As Double = Double.MinValue
            ' The spiral's box is that of points sampled every 0.1 of the parameter, so it can
            ' fall short of the curve between samples; starting at Double.MinValue lets the first
            ' sample set the maximum.
            For Param As Double = 0 To 1 Step 0.1
                Dim ptemp As Ponto2D = Me.GetPointAtParam(Param)
                maxX = Math.Max(maxX, ptemp.X)
                maxY = Math.Max(maxY, ptemp.Y)
            Next
            Return New Ponto2D(maxX, maxY)
        End If
    End Function

    Public Function MinP() As Ponto2D Implements DesenhaSvg.MinP
        If Me.Tipo = TipoCurva.Arco Then
            'Arco
            Return Me.Centro - New Ponto2D(Me.Raio, Me.Raio)

        ElseIf Me.Tipo = TipoCurva.Reta Then
            Return New Ponto2D(Math.Min(Me.Inicio.X, Me.Final.X), Math.Min(Me.Inicio.Y, Me.Final.Y))


        Else
            'espiral
            Dim minX As Double = Double.MaxValue
            Dim minY As Double = Double.MaxValue
            For Param As Double = 0 To 1 Step 0.1
                Dim ptemp As Ponto2D = Me.GetPointAtParam(Param)
                minX = Math.Min(minX, ptemp.X)
                minY = Math.Min(minY, ptemp.Y)
            Next
            Return New Ponto2D(minX, minY)
        End If
    End Function

    Public Function Valido() As Boolean Implements DesenhaSvg.Valido
        If Me.Inicio.isNull OrElse Me.Final.isNull Then Return False
        ' A curve of zero length, including one whose ends coincide, is not valid.
        Return Me.Inicio.Valido And Me.Final.Valido And Me.Length > 0
    End Function

End Class
