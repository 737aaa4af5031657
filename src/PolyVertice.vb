''' <summary>
''' Holds a chain of 2D vertices in which each vertex's Bulge shapes the segment from it to the
''' next; Curva(i) builds that segment on demand with wrap-around indices. With Fechada False, the
''' last vertex starts no segment, so segment loops end at Count-2; with it True, they run to
''' Count-1 and include the closing edge. Distance, parameter and point queries walk the segments in
''' order, where parameter i + t means position t within segment i. Area, orientation and centroid
''' are computed together and cached until calc is set again by the shadowed Add, AddRange, Remove,
''' RemoveAt or Reverse.
''' </summary>
Public Class PolyVertice
    Inherits List(Of Ponto2D)
    Implements DesenhaSvg

    ''' <summary>
    ''' Intersections are gathered segment by segment in order, and repeats are kept.
    ''' </summary>
    Public Function Cruza(pl As PolyVertice) As Ponto2D()
        Dim ls As New List(Of Ponto2D)
        For i = 0 To Count - If(Fechada, 1, 2)
            Dim l2d() = Curva(i).Cruza(pl)
            If l2d.Count > 0 Then
                ls.AddRange(l2d)
            End If
        Next
        Return ls.ToArray
    End Function

    ''' <summary>
    ''' Gives the interior angle at vertex i in degrees, in [0, 360), from the chord directions into
    ''' and out of the vertex; bulges are ignored, and neighbours wrap at both ends.
    ''' </summary>
    Public Shadows Function GetAngInt(i As Integer) As Double
        Dim p1 = Me(If(i = 0, Count - 1, i - 1))
        Dim p2 = Me(i)
        Dim p3 = Me((i + 1) Mod Count)
        If p1.Equal(p2) Or p2.Equal(p3) Or p3.Equal(p1) Then Return 0
        Dim x1 = p2.X - p1.X
        Dim y1 = p2.Y - p1.Y
        Dim x2 = p3.X - p2.X
        Dim y2 = p3.Y - p2.Y
        Dim a1 = Math.Atan2(y1, x1)
        Dim a2 = Math.Atan2(y2, x2)
        Dim dfAng As Double
        ' a1 − a2 is the turn at p2, and orientation sets its sign. For the counter-clockwise
        ' square (0,0),(1,0),(1,1),(0,1) at i = 1, a1 = 0 and a2 = π/2, so π + (0 − π/2) gives 90.
        If SentidoHorario() Then
            dfAng = Math.PI - (a1 - a2)
        Else
            dfAng = Math.PI + (a1 - a2)
        End If

        dfAng = dfAng * 180 / Math.PI

        If dfAng < 0 Then dfAng = 360 + dfAng
        If dfAng >= 360 Then dfAng = dfAng - 360
        Return dfAng
    End Function

    Public Shadows Function PointInPolygon(pt As Ponto2D) As Boolean
        Dim i, j As Integer
        j = Count - 1
        Dim insd As Boolean = False
        Dim pY = pt.Y
        Dim pX = pt.X
        For i = 0 To Count - 1
            ' A ray-crossing count over the straight chords, always including the closing one: it
            ' counts chords that span pX and pass below pt, and the half-open X test counts a
            ' shared vertex only once.
            If (Me(i).X < pX And Me(j).X >= pX Or Me(j).X < pX And Me(i).X >= pX) AndAlso
                (Me(i).Y + (pX - Me(i).X) / (Me(j).X - Me(i).X) * (Me(j).Y - Me(i).Y) < pY) Then
                insd = Not insd
            End If
            j = i
        Next
        Dim oppSentido = SentidoHorario()
        For i = 0 To Count - 1
            Dim l2d = Curva(i)
            ' Arcs then correct the chord result. When pt is outside, an arc whose bulge sign adds
            ' area for this orientation makes pt inside if pt lies in that arc's region. When pt
            ' is inside, an arc of the other sign cuts area away, and pt in its region counts only
            ' if it lies on the arc itself.
            If l2d.Bulge <> 0 Then
                If insd Then
                    If (oppSentido And l2d.Bulge > 0) Or Not oppSentido And l2d.Bulge < 0 Then
                        If l2d.PointInsideArc(pt) Then Return l2d.isOver(pt)
                    End If
                Else
                    If (oppSentido And l2d.Bulge < 0) Or Not oppSentido And l2d.Bulge > 0 Then
                        If l2d.PointInsideArc(pt) Then Return True
                    End If
                End If
            End If
        Next
        Return insd
    End Function

    ''' <summary>
    ''' Indices wrap, so Curva(Count - 1) is the closing edge back to vertex 0 and Curva(Count)
    ''' equals Curva(0).
    ''' </summary>
    Public Shadows Function Curva(i As Integer) As Curva2D
        Return New Curva2D(Me(i Mod Count), Me((i + 1) Mod Count))
    End Function

    Public Function GetParamAtDist(dist As Double) As Double
        If dist = 0 Then
            Return 0
        ElseIf dist > Length() Then
            Return Double.NaN
        End If
        For i = 0 To Count - If(Fechada, 1, 2)
            Dim l2d = Curva(i)
            ' A distance equal to a segment's length stays on that segment. With lengths 3 and 4,
            ' dist 3 gives 0 plus the end of segment 0, while dist 5 gives 1 plus the parameter at
            ' 2 on segment 1.
            If dist > l2d.Length Then
                dist -= l2d.Length
            Else
                Return i + l2d.GetParamAtDist(dist)
            End If
        Next
        Return Double.NaN
    End Function

    Public Shadows Sub Reverse()
        Dim np As New PolyVertice
        ' With 3 vertices open, i runs 2, 1, 0; closed, it runs 3, 2, 1, with 3 read as vertex 0.
        For i = If(Fechada, Count, Count - 1) To If(Fechada, 1, 0) Step -1
            Dim k As Integer = If(i Mod Count = 0, Count - 1, i - 1)
            ' New vertex order is 0, Count-1, ..., 1 when closed and Count-1, ..., 0 when open.
            ' Each vertex takes the negated bulge of the original segment that ended at it,
            ' because that segment now starts there and runs the other way.
            np.Add(New Ponto2D(Me(i Mod Count).X, Me(i Mod Count).Y, -Me(k).Bulge, Me(k).R2, Me(k).L))
        Next
        Clear()
        AddRange(np)
        calc = True
    End Sub

    Public Shadows Sub Add(o As Ponto2D)
        MyBase.Add(o)
        calc = True
    End Sub

    Public Shadows Sub Remove(item As Ponto2D)
        MyBase.Remove(item)
        calc = True
    End Sub

    ''' <summary>
    ''' Compares with Ponto2D.Equal instead of the default equality that List.Contains uses.
    ''' </summary>
    Public Shadows Function Contains(a As Ponto2D) As Boolean
        Return Any(Function(b As Ponto2D) a.Equal(b))
    End Function

    Public Shadows Sub RemoveAt(i As Integer)
        MyBase.RemoveAt(i)
        calc = True
    End Sub
    Public Shadows Sub AddRange(items As IEnumerable(Of Ponto2D))
        MyBase.AddRange(items)
        calc = True
    End Sub

    Public Function GetDistatPoint(pt As Ponto2D) As Double
        Dim acum As Double = 0
        For i = 0 To Count - If(Fechada, 1, 2)
            Dim l2d = Curva(i)
            ' A point on a shared vertex is measured on the earlier segment, and a point on no
            ' segment gives NaN.
            If l2d.isOver(pt) Then
                Return acum + l2d.GetDistAtPoint(pt)
            Else
                acum += l2d.Length
            End If
        Next
        Return Double.NaN
    End Function

    Public Function GetPointAtParam(param As Double) As Ponto2D
        Dim i As Integer = Int(param)
        ' Int floors, so 2.25 reads segment 2 at 0.25; i = Count passes this check and, through
        ' Curva's wrap, reads segment 0.
        If i > Count OrElse Count = 0 OrElse i < 0 Then Return Ponto2D.Nulo
        Return Curva(i).GetPointAtParam(param - i)
    End Function

    Public Function GetFirstDerivAt(param As Double) As Ponto2D
        Return Curva(Int(param)).GetFirstDerivAt(param - Int(param))
    End Function

    Public Sub BreakIfOverAt(i As Integer, pt As Ponto2D)
        Dim l2d = Curva(i)
        Dim _i = l2d.Inicio
        Dim _f = l2d.Final
        ' Splits segment i only when pt lies strictly inside it, inserting pt as vertex i + 1. For
        ' an arc, the start vertex gets the bulge of the part up to pt and pt gets the bulge of
        ' the rest, and the changed start is stored back at index i.
        If l2d.isOver(pt) And Not _i.Equal(pt) And Not _f.Equal(pt) Then
            pt.R2 = 0
            If l2d.Tipo = TipoCurva.Reta Then
                pt.Bulge = 0
            ElseIf l2d.Tipo = TipoCurva.Arco Then
                _i.Bulge = l2d.GetBulgeTo(pt)
                Me(i) = _i
                pt.Bulge = l2d.GetBulgeFrom(pt)
            End If
            i += 1
            Insert(i, pt)
        End If

    End Sub

    Public Function GetParamAtPoint(pt As Ponto2D) As Double
        For i = 0 To Count - If(Fechada, 1, 2)
            Dim l2d = Curva(i)
            If l2d.isOver(pt) Then
                Return i + l2d.GetParamAtPoint(pt)
            End If
        Next
        Return Double.NaN
    End Function

    Public Function GetClosestPointTo(pt As Ponto2D) As Ponto2D
        If Count = 0 Then Return Ponto2D.Nulo
        ' Keeps the nearest of the per-segment closest points, the earlier one on ties. With one
        ' vertex and Fechada False no segment exists, so this default point is returned.
        Dim rs As New Ponto2D
        Dim lsRs As Double = Double.MaxValue
        For i = 0 To Count - If(Fechada, 1, 2)
            Dim ls = Curva(i).GetClosestPointTo(pt)
            Dim d = pt.DistanceTo(ls)
            If d < lsRs Then
                lsRs = d
                rs = ls
            End If
        Next
        Return rs
    End Function

    Public Fechada As Boolean = False
    Private _area As Double
    Private _sentido As Boolean
    Private _centroide As Ponto2D
    ''' <summary>
    ''' True while _area, _sentido and _centroide are stale; it starts True so the first query
    ''' computes them.
    ''' </summary>
    Private calc As Boolean = True
    Public Function Length() As Double
        If Count < 2 Then Return 0
        Dim rs As Double = 0
        For i = 0 To Count - If(Fechada, 1, 2)
            rs += Curva(i).Length()
        Next
        Return rs
    End Function

    Public Function Area() As Double
        If calc Then
            CalcAreaSentidoCentroide()
        End If
        Return _area
    End Function

    Public Function SentidoHorario() As Boolean
        If calc Then
            CalcAreaSentidoCentroide()
        End If
        Return _sentido
    End Function

    Public Function Centroide() As Ponto2D
        If calc Then
            CalcAreaSentidoCentroide()
        End If
        Return _centroide
    End Function

    Public Sub CalcAreaSentidoCentroide()
        ' Sums use coordinates relative to the first vertex and always include the closing edge.
        ' For the square (0,0),(2,0),(2,2),(0,2), the s terms are 0, 4, 4, 0, giving area 4; the
        ' moment (24,24)/6 = (4,4), divided by 4, gives centroid (1,1).
        Dim cx = First.X
        Dim cy = First.Y
        Dim c As New Ponto2D(cx, cy)
        _area = 0
        _centroide = New Ponto2D(0, 0)
        For i = 0 To Count - 1
            Dim x1 = Me(i).X - cx
            Dim y1 = Me(i).Y - cy
            Dim x2 = Me((i + 1) Mod Count).X - cx
            Dim y2 = Me((i + 1) Mod Count).Y - cy
            Dim s = (x1 * y2 - x2 * y1)
            _area += s
            _centroide += New Ponto2D(x1 + x2, y1 + y2) * s
        Next
        _area *= 0.5
        ' The first moment of the straight-edge polygon (centroid × area), taken without dividing
        ' by the area, which is zero when only arcs enclose the shape. Arc segment moments are
        ' added to it before the division by the total area.
        _centroide /= 6 * If(_area < 0, -1, 1)

        ' A negative signed area means clockwise vertex order, so _sentido is True for clockwise.
        _sentido = _area < 0
        _area = Math.Abs(_area)
        For i = 0 To Count - 1
            If Me(i).Tipo <> TipoCurva.Reta Then
                Dim b = Me(i).Bulge
                Dim l2d = Curva(i)
                If GERAL.Equal(l2d.Length, 0, 8) Then Continue For
                Dim v = l2d.Inicio - c
                v.Bulge = b
                l2d.Inicio = v
                l2d.Final -= c
                Dim cntr = l2d.Centro
                Dim r = l2d.Raio
                Dim l = l2d.Corda
                ' Central angle from chord and radius. Asin gives the minor arc, so a bulge
                ' magnitude above 1 switches to the major arc, 2π − ang.
                Dim ang = 2 * Math.Asin(l / (2 * r))

                If Math.Abs(b) > 1 Then
                    ang = 2 * Math.PI - ang
                End If

                ' Distance from the circle centre to the centroid of the circular segment; a
                ' semicircle gives 4r / 3π.
                Dim dfv = 4 * r * Math.Pow(Math.Sin(ang / 2), 3) / (3 * (ang - Math.Sin(ang)))


                Dim ctCrd = (l2d.Inicio + l2d.Final) / 2
                Dim cntrDist = cntr.Polar(l2d.Inicio.AngleTo(l2d.Final) + If(b > 0, -1, 1) * Math.PI / 2, dfv)

                ' The segment area r²/2 × (ang − sin ang) is signed by bulge and orientation, so
                ' it adds to or removes from the chord polygon's area and moment.
                Dim dfAreaArco = (r ^ 2 / 2 * (ang - Math.Sin(ang))) * If(b < 0, 1, -1) * If(_sentido, 1, -1)
                _centroide += cntrDist * dfAreaArco
                _area += (dfAreaArco)
            End If
        Next

        ' Divides the combined moment by the combined area, then shifts the result back out of the
        ' first-vertex frame.
        _centroide /= _area
        _centroide += New Ponto2D(cx, cy)
        calc = False
    End Sub

    Public Function MaxP() As Ponto2D Implements DesenhaSvg.MaxP
        If Count = 0 Then Return Ponto2D.Nulo
        If Count = 1 Then Return First()
        ' Starts from MinPoint and widens to each segment's own box, so arcs that bulge past their
        ' end vertices are included.
        Dim rs As Ponto2D = Ponto2D.MinPoint
        For i = 0 To Count - If(Fechada, 1, 2)
            Dim p2d As Ponto2D = Curva(i).MaxP
            rs.X = Math.Max(rs.X, p2d.X)
            rs.Y = Math.Max(rs.Y, p2d.Y)
        Next
        Return rs
    End Function

    Public Function MinP() As Ponto2D Implements DesenhaSvg.MinP
        If Count = 0 Then Return Ponto2D.Nulo
        If Count = 1 Then Return First()
        Dim rs As Ponto2D = Ponto2D.MaxPoint
        For i = 0 To Count - If(Fechada, 1, 2)
            Dim p2d As Ponto2D = Curva(i).MinP
            rs.X = Math.Min(rs.X, p2d.X)
            rs.Y = Math.Min(rs.Y, p2d.Y)
        Next
        Return rs
    End Function

    Public Function Valido() As Boolean Implements DesenhaSvg.Valido
        If Count = 0 Then Return False
        Return All(Function(a As Ponto2D) a.Valido())
    End Function

    Public Property Estilo As String Implements DesenhaSvg.Estilo

    Public Property Id As String Implements DesenhaSvg.Id

    Public Function Svg(start As Ponto2D) As String Implements DesenhaSvg.Svg
        Dim rs As String = "<path d='M " & (First.X - start.X) & " " & (start.Y - First.Y) & " "
        For i = 0 To Count - If(Fechada, 1, 2)
            Dim ls = Curva(i)
            If ls.Tipo = TipoCurva.Reta Then
                rs &= " L " & (ls.Final.X - start.X) & " " & (start.Y - ls.Final.Y)
            ElseIf ls.Tipo = TipoCurva.Arco Then
                ' The large-arc flag comes from a bulge magnitude above 1, and the sweep flag from
                ' ClockWise.
                rs &= ("A " & ls.Raio & " " & ls.Raio & " 0 " & If(Math.Abs(ls.Bulge) > 1, "1", "0") & If(ls.ClockWise, "1", "0") & " " & (ls.Final.X - start.X) & " " & (start.Y - ls.Final.Y))
            Else
                ' Other segment types are approximated by straight lines through points sampled
                ' every 0.01 of the parameter.
                Dim prm As Double = 0.01
                Do
                    Dim p = ls.GetPointAtParam(prm)
                    rs &= "L " & (p.X - start.X) & " " & (start.Y - p.Y)
                    prm += 0.01
                Loop Until prm > 1.01
            End If
        Next
        If Fechada Then
            rs &= "Z"
        End If
        Return rs & "' id='" & Net.WebUtility.HtmlEncode(Id) & "' style='" & Net.WebUtility.HtmlEncode(Estilo) & "' class='" & Net.WebUtility.HtmlEncode(ClassName) & "'/>"
    End Function

    Public Property ClassName As String Implements DesenhaSvg.ClassName
End Class
