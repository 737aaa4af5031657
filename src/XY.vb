' Wraps a Ponto2D in objects that a property grid can expand and edit. The abstract base xyut
' holds the point, converts back to Ponto2D, subtracts two wrappers and formats the point as
' "X;Y". XY exposes X and Y as settable properties, each of which replaces the stored Ponto2D with
' a new one.
Imports System.ComponentModel

<TypeConverter(GetType(ExpandableObjectConverter))>
Public MustInherit Class xyut
    Protected _pt As Ponto2D

    Public Shared Narrowing Operator CType(p As xyut) As Ponto2D
        Return p._pt
    End Operator

    Public Overrides Function ToString() As String
        Dim numCasas = 3
        Try
            ' Decimal places come from the CasasDecimais attribute on the X property. If that
            ' property or attribute is missing, the failure is caught and 3 is kept.
            numCasas = DirectCast(TypeDescriptor.GetProperties(Me).Item("X").Attributes(GetType(CasasDecimais)), CasasDecimais).Num
        Catch
        End Try

        Dim ci = GERAL.getCulture()
        ' The "{0:N}" formats below use this digit count. For example, 3 places gives 1234.5 as
        ' 1,234.500 in an English culture.
        ci.NumberFormat.NumberDecimalDigits = numCasas
        Return String.Format(ci, "{0:N}", _pt.X) & ";" & String.Format(ci, "{0:N}", _pt.Y)
    End Function

    Public Shared Operator -(a As xyut, b As xyut)
        ' Returns the difference of the wrapped points; Transforma.Ang uses it for RotLocal −
        ' RefLocal.
        Return a._pt - b._pt
    End Operator
End Class

Public NotInheritable Class XY : Inherits xyut
    <TypeConverter(GetType(GalrivioNumConvert))>
    <CasasDecimais(3)>
    Public Property X As Double
        Get
            Return _pt.X
        End Get
        Set(value As Double)
            _pt = New Ponto2D(value, _pt.Y)
        End Set
    End Property

    <TypeConverter(GetType(GalrivioNumConvert))>
    <CasasDecimais(3)>
    Public Property Y As Double
        Get
            Return _pt.Y
        End Get
        Set(value As Double)
            _pt = New Ponto2D(_pt.X, value)
        End Set
    End Property

    Public Sub New(x As Double, y As Double)
        _pt = New Ponto2D(x, y)
    End Sub
End Class
