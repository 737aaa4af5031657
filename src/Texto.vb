' Holds one text label at a 2D point and writes it as an SVG text element, as one drawable item of
' the DesenhaSvg contract. Its bounds are only that point, and it counts as valid only with a
' valid point and non-empty text.
Imports System.Windows.Forms
Imports System.Drawing.Drawing2D

Public Class Texto
    Implements DesenhaSvg
	Public Txt as string=""
	Public Ponto as ponto2d

	Public Function MaxP() as Ponto2D Implements DesenhaSvg.MaxP
		Return Ponto
	end Function	
	Public Function MinP() as Ponto2D Implements DesenhaSvg.MinP
		Return Ponto
	End Function	
	Public function Valido() as Boolean Implements DesenhaSvg.Valido
		Return Ponto.Valido() and Txt<>""
	end Function	
    Public Function Svg(start as ponto2d) as string Implements DesenhaSvg.Svg
		' Position is relative to start with Y flipped, because SVG y grows downward. The id,
		' style, class and text are HTML-encoded.
		Return "<text x='" & Ponto.X-Start.X & "' y='" & Start.Y-Ponto.y & "' id='" & Net.WebUtility.HtmlEncode(Id) & "' style='" & Net.WebUtility.HtmlEncode(Estilo) & "' class='" & Net.WebUtility.HtmlEncode(ClassName) & "' >" & Net.WebUtility.HtmlEncode(Txt) & "</text>"
	End Function	
    Private _Estilo As String
    Public Property Estilo As String Implements DesenhaSvg.Estilo
        Get
            Return _Estilo
        End Get
        Set(value As String)
            _Estilo = value
        End Set
    End Property

    Private _Id As String
    Public Property Id As String Implements DesenhaSvg.Id
        Get
            Return _Id
        End Get

        Set(value As String)
            _Id = value
        End Set
    End Property
    Private _ClassName As String
    Public Property ClassName As String Implements DesenhaSvg.ClassName
        Get
            Return _ClassName
        End Get

        Set(value As String)
            _ClassName = value
        End Set
    End Property

End Class
