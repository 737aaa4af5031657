''' <summary>
''' Ponto2D
''' Membros da Estrutura Ponto que definem um ponto quando X e Y, r2>0 arco, r2=0 segmento
''' </summary>
''' <remarks></remarks>
Public Structure Ponto2D
    Implements DesenhaSvg

    ''' <summary>
    ''' Fields are public and mutable; the operators and transforms below build new points from X
    ''' and Y only, so Bulge, R2 and L come back as 0.
    ''' </summary>
    Public X As Double
    Public Y As Double

    Public R2 As Double, L As Double, Bulge As Double
    Private _Estilo As String, _Id As String
    ''' <summary>
    ''' Order matters: a zero Bulge means a straight segment even when R2 is non-zero. Arc versus
    ''' spiral is decided only after that.
    ''' </summary>
    Public Function Tipo() As TipoCurva
        If GERAL.Equal(Bulge, 0, 8) Then Return TipoCurva.Reta
        If GERAL.Equal(R2, 0, 8) Then Return TipoCurva.Arco
        Return TipoCurva.Espiral
    End Function
    Public Function isNull() As Boolean
        ' A NaN in either coordinate makes the point null; infinities are not null here and are
        ' rejected only by Valido.
        Return Double.IsNaN(X) Or Double.IsNaN(Y)
    End Function
    Public Shared Function Nulo() As Ponto2D
        Return New Ponto2D(Double.NaN, Double.NaN)
    End Function
    ''' <summary>
    ''' Starting values for running min/max bound searches; Valido reports them as invalid.
    ''' </summary>
    Public Shared Function MaxPoint() As Ponto2D
        Return New Ponto2D(Double.PositiveInfinity, Double.PositiveInfinity)
    End Function
    Public Shared Function MinPoint() As Ponto2D
        Return New Ponto2D(Double.NegativeInfinity, Double.NegativeInfinity)
    End Function

    Public Overrides Function ToString() As String
        ' "N3" follows the current culture, so separators vary and large values get thousands
        ' grouping.
        Return X.ToString("N3") + " ; " + Y.ToString("N3")
    End Function


    ''' <summary>
    ''' Define um ponto com coordenadas X Y e bulge que é uma adaptação de tg(angulo) do arco que define o segmento ou arco relativo ao próximo ponto da polyline
    ''' Os pontos são ordenados como começo e bulge fica relativo ao próximo ponto no sentido antihorário. Se o bulge é positivo ELE É o raio R do arco, mas com sinal invertido
    ''' que é positivo no sentido da ordem da poliline, mas aqui, é o negativo, ou seja, no sentido anti-horario 
    ''' </summary>
    ''' <param name="x"></param>
    ''' <param name="y"></param>
    ''' <remarks></remarks>
    Public Sub New(x As Double, y As Double)
        Me.X = x
        Me.Y = y
        Me.Bulge = 0
        Me.R2 = 0
    End Sub

    Public Sub New(x As Double, y As Double, bulge As Double)
        Me.X = x
        Me.Y = y
        Me.Bulge = bulge
        Me.R2 = 0
    End Sub

    Public Sub New(x As Double, y As Double, r1ComSinal As Double, r2Positivo As Double, L As Double)
        Me.X = x
        Me.Y = y
        Me.Bulge = r1ComSinal
        Me.R2 = r2Positivo
        Me.L = L
    End Sub

    ''' <summary>
    ''' Returns NaN if either point is null.
    ''' </summary>
    Public Function DistanceTo(pt As Ponto2D) As Double
        Return ((Me.X - pt.X) ^ 2 + (Me.Y - pt.Y) ^ 2) ^ 0.5
    End Function


    Public Shared Operator -(a As Ponto2D, b As Ponto2D) As Ponto2D
        Return New Ponto2D(a.X - b.X, a.Y - b.Y)
    End Operator

    Public Shared Operator +(a As Ponto2D, b As Ponto2D) As Ponto2D
        Return New Ponto2D(a.X + b.X, a.Y + b.Y)
    End Operator

    Public Shared Operator *(a As Ponto2D, r As Double) As Ponto2D
        Return New Ponto2D(a.X * r, a.Y * r)
    End Operator

    Public Shared Operator /(a As Ponto2D, r As Double) As Ponto2D
        Return New Ponto2D(a.X / r, a.Y / r)
    End Operator

    Public Function ProdInterno(b As Ponto2D) As Double
        Return Me.X * b.X + Me.Y * b.Y
    End Function

    Public Function Norma() As Double
        Return (X ^ 2 + Y ^ 2) ^ 0.5
    End Function

    Public Function GetAngle() As Double
        Return Math.Atan2(Y, X)
    End Function

    Public Function AngleTo(p As Ponto2D) As Double
        Return (p - Me).GetAngle()
    End Function

    Public Function Equal(b As Ponto2D) As Boolean
        ' Two points count as equal when their distance is within GERAL.PRECISAO.
        Return GERAL.Equal(Me.DistanceTo(b), 0, GERAL.PRECISAO)
    End Function

    ''' <summary>
    ''' Unit vector turned 90 degrees anticlockwise, e.g. (3,4) gives (-0.8,0.6). A zero vector
    ''' gives (0,1), since Atan2(0,0) is 0.
    ''' </summary>
    Public Function Perpendicular() As Ponto2D
        Dim ang As Double = Me.GetAngle() + Math.PI / 2
        Return New Ponto2D(Math.Cos(ang), Math.Sin(ang))
    End Function

    Public Function Polar(ang As Double, dist As Double) As Ponto2D
        Return New Ponto2D(Me.X + Math.Cos(ang) * dist, Me.Y + Math.Sin(ang) * dist)
    End Function

    Public Function Desloca(origem As Ponto2D, destino As Ponto2D) As Ponto2D
        Return Me + destino - origem
    End Function

    ''' <summary>
    ''' Anticlockwise rotation by rad about center, e.g. (1,0) about the origin by pi/2 gives (0,1).
    ''' </summary>
    Public Function Rotaciona(center As Ponto2D, rad As Double) As Ponto2D
        Dim angCos As Double = Math.Cos(rad)
        Dim angSin As Double = Math.Sin(rad)

        Dim p As Ponto2D = Me - center
        Return New Ponto2D(p.ProdInterno(New Ponto2D(angCos, -angSin)), p.ProdInterno(New Ponto2D(angSin, angCos))) + center
    End Function

    Public Function Escala(center As Ponto2D, esc As Double) As Ponto2D
        Return (Me - center) * esc + center
    End Function

    Public Function MaxP() As Ponto2D Implements DesenhaSvg.MaxP
        Return Me
    End Function

    Public Function MinP() As Ponto2D Implements DesenhaSvg.MinP
        Return Me
    End Function

    Public Function Valido() As Boolean Implements DesenhaSvg.Valido
        Return Not (Me.isNull Or Double.IsInfinity(Me.X) Or Double.IsInfinity(Me.Y))
    End Function

    Public Property Estilo() As String Implements DesenhaSvg.Estilo
        Get
            Return _Estilo
        End Get
        Set(value As String)
            _Estilo = value
        End Set
    End Property

    Public Property Id() As String Implements DesenhaSvg.Id
        Get
            Return _Id
        End Get
        Set(value As String)
            _Id = value
        End Set
    End Property

    ''' <summary>
    ''' start is the SVG origin. Y is flipped because SVG y grows downward, so a point above start
    ''' gets a negative cy.
    ''' </summary>
    Public Function Svg(start As Ponto2D) As String Implements DesenhaSvg.Svg
        Return "<circle cx='" & (Me.X - start.X) & "' cy='" & (start.Y - Me.Y) & "' r='1' id='" & Net.WebUtility.HtmlEncode(Id) & "' style='" & Net.WebUtility.HtmlEncode(Estilo) & "' class='" & Net.WebUtility.HtmlEncode(ClassName) & "'/>"
    End Function

    Public Property ClassName As String Implements DesenhaSvg.ClassName

End Structure
