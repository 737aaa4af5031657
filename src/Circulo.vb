''' <summary>
''' Describes a circle by centre and radius for SVG export: MaxP and MinP are the corners of its
''' bounding box, Valido requires a valid centre and a finite positive radius, and Svg writes one
''' circle element placed relative to a start point.
''' </summary>
Public Class Circulo
    Implements DesenhaSvg
    Public Centro As Ponto2D
    Public Raio As Double

    Public Function MaxP() As Ponto2D Implements DesenhaSvg.MaxP
        Return Centro + New Ponto2D(Raio, Raio)
    End Function

    Public Function MinP() As Ponto2D Implements DesenhaSvg.MinP
        Return Centro - New Ponto2D(Raio, Raio)
    End Function

    Public Function Valido() As Boolean Implements DesenhaSvg.Valido
        Return Centro.Valido AndAlso Not (Double.IsNaN(Raio) OrElse Double.IsInfinity(Raio)) AndAlso Raio > 0
    End Function

    Public Property Estilo As String Implements DesenhaSvg.Estilo

    Public Property Id As String Implements DesenhaSvg.Id

    Public Function Svg(start As Ponto2D) As String Implements DesenhaSvg.Svg
        ' The y coordinate is start.Y minus the centre's Y, which flips the axis; start (0,10)
        ' with centre (3,4) gives cx 3 and cy 6.
        Return "<circle cx='" & (Centro.X - start.X) & "' cy='" & (start.Y - Centro.Y) & "' r='" & Raio & "' id='" & Net.WebUtility.HtmlEncode(Id) & "' style='" & Net.WebUtility.HtmlEncode(Estilo) & "' class='" & Net.WebUtility.HtmlEncode(ClassName) & "'/>"
    End Function

    Public Property ClassName As String Implements DesenhaSvg.ClassName
End Class
