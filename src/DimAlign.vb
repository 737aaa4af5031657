''' <summary>
''' Draws an aligned dimension between P1 and P2 as one SVG group made of two extension lines, an
''' arrowed dimension line and a rotated label. Every drawn point comes from Pa and Pb, which move
''' P1 and P2 sideways by a fraction of Dist along the unit perpendicular built in vetorPerp. MaxP
''' and MinP bound P1, P2 and the fully offset points. Svg writes each coordinate relative to start,
''' with Y flipped.
''' </summary>
Public Class DimAlign
    Implements DesenhaSvg


    Public P1 As Ponto2D
    Public P2 As Ponto2D
    Private _text As String = "<>"

    Public Property Text As String
        Get
            ' Each "<>" in the stored text becomes the P1–P2 distance via CStr, so the default
            ' text shows only the measured length, for example "10" for (0,0) to (10,0).
            Return _text.Replace("<>", CStr(P1.DistanceTo(P2)))
        End Get
        Set(value As String)
            _text = value
        End Set
    End Property

    Public Dist As Double = 3

    ''' <summary>
    ''' Retorna um vector perpendicular à reta de Pa a Pb com modulo igual a distância
    ''' </summary>
    ''' <param name="dist"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function vetorPerp(dist As Double) As Ponto2D

        ' Perpendicular turns the P1→P2 direction 90° counterclockwise as a unit vector, so the
        ' offset length is dist alone; for (0,0)→(10,0) the result is (0,1)*dist.
        Return (P2 - P1).Perpendicular * dist
    End Function

    Public Function Pa(proporcao As Double) As Ponto2D
        Return P1 + vetorPerp(proporcao * Dist)
    End Function

    Public Function Pb(proporcao As Double) As Ponto2D
        Return P2 + vetorPerp(proporcao * Dist)
    End Function

    Public Function MaxP() As Ponto2D Implements DesenhaSvg.MaxP
        Dim pA As Ponto2D = Me.Pa(1)
        Dim pB As Ponto2D = Me.Pb(1)
        ' The label's text extent is not counted in this box.
        Return New Ponto2D(Math.Max(Math.Max(pA.X, pB.X), Math.Max(P1.X, P2.X)), Math.Max(Math.Max(pA.Y, pB.Y), Math.Max(P1.Y, P2.Y)))
    End Function

    Public Function MinP() As Ponto2D Implements DesenhaSvg.MinP
        Dim pA As Ponto2D = Me.Pa(1)
        Dim pB As Ponto2D = Me.Pb(1)
        Return New Ponto2D(Math.Min(Math.Min(pA.X, pB.X), Math.Min(P1.X, P2.X)), Math.Min(Math.Min(pA.Y, pB.Y), Math.Min(P1.Y, P2.Y)))
    End Function

    Public Function Valido() As Boolean Implements DesenhaSvg.Valido
        Return (P1.Valido And P2.Valido)
    End Function

    Private _Estilo As String
    Public Property Estilo() As String Implements DesenhaSvg.Estilo
        Get
            Return _Estilo
        End Get
        Set(value As String)
            _Estilo = value
        End Set
    End Property

    Private _Id As String
    Public Property Id() As String Implements DesenhaSvg.Id
        Get
            Return _Id
        End Get
        Set(value As String)
            _Id = value
        End Set
    End Property

    Public Function Svg(start As Ponto2D) As String Implements DesenhaSvg.Svg
        Dim p1a As Ponto2D = Pa(0.1)
        Dim p2a As Ponto2D = Pa(1)
        Dim p3a As Ponto2D = Pa(0.9)

        Dim p1b As Ponto2D = Pb(0.1)
        Dim p2b As Ponto2D = Pb(1)
        Dim p3b As Ponto2D = Pb(0.9)

        ' With Dist 3, P1 (0,0) and P2 (10,0), the extension lines run from y 0.3 to 3, the
        ' dimension line sits at y 2.7, and the label anchors at (5,3).
        Dim pt As Ponto2D = (p2b + p2a) / 2
        ' The angle is converted to degrees and negated because the output Y axis points down, so
        ' the label follows the line on screen.
        Dim ang As Double = -P1.AngleTo(P2) * 180 / Math.PI

        Return "<g id='" & Net.WebUtility.HtmlEncode(Id) & "' style='" & Net.WebUtility.HtmlEncode(Estilo) & "' class='" & Net.WebUtility.HtmlEncode(Me.ClassName) & "'>" &
                "<line x1='" & (p1a.X - start.X) & "' y1='" & (start.Y - p1a.Y) & "' x2='" & (p2a.X - start.X) & "' y2='" & (start.Y - p2a.Y) & "'/>" &
                "<line x1='" & (p1b.X - start.X) & "' y1='" & (start.Y - p1b.Y) & "' x2='" & (p2b.X - start.X) & "' y2='" & (start.Y - p2b.Y) & "'/>" &
                "<line x1='" & (p3a.X - start.X) & "' y1='" & (start.Y - p3a.Y) & "' x2='" & (p3b.X - start.X) & "' y2='" & (start.Y - p3b.Y) & "' marker-end='url(#dimSetaFim)' marker-start='url(#dimSetaIni)'/>" &
                "<text x='" & (pt.X - start.X) & "' y='" & (start.Y - pt.Y) & "' transform='rotate(" & ang & "," & (pt.X - start.X) & "," & (start.Y - pt.Y) & ")'>" & Net.WebUtility.HtmlEncode(Me.Text) & "</text>" &
           "</g>"
    End Function


    Public Property ClassName As String Implements DesenhaSvg.ClassName
End Class
