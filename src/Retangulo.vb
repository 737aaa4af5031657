''' <summary>
''' Axis-aligned rectangle given by two opposite corners, P1 and P2, in either order, whose bounding
''' box comes from their minima and maxima and which draws itself as an SVG rect.
''' </summary>
Public Class Retangulo
    Implements DesenhaSvg
    Public Sub New()

    End Sub

    Public P1, P2 As Ponto2D
    Public Function MaxP() As Ponto2D Implements DesenhaSvg.MaxP
        Return New Ponto2D(Math.Max(P1.X, P2.X), Math.Max(P1.Y, P2.Y))
    End Function

    Public Function MinP() As Ponto2D Implements DesenhaSvg.MinP
        Return New Ponto2D(Math.Min(P1.X, P2.X), Math.Min(P1.Y, P2.Y))
    End Function

    Public Function Valido() As Boolean Implements DesenhaSvg.Valido
        Return P1.Valido And P2.Valido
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

    Public Function Svg(start As Ponto2D) As String Implements DesenhaSvg.Svg
        ' The top edge is the larger Y, so the SVG y is start.Y minus it. Corners (1,2) and (4,6)
        ' with start (0,10) give x 1, y 4, width 3 and height 4.
        Return "<rect x='" & Math.Min(P1.X, P2.X) - start.X & "' y='" & start.Y - Math.Max(P1.Y, P2.Y) & "' width='" & Math.Abs(P1.X - P2.X) & "' height='" & Math.Abs(P1.Y - P2.Y) & "' id='" & Net.WebUtility.HtmlEncode(Id) & "' style='" & Net.WebUtility.HtmlEncode(Estilo) & "' class='" & Net.WebUtility.HtmlEncode(ClassName) & "'/>"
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
End Class
