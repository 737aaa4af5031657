' Supplies attributes and type converters for properties shown in a property grid. The three
' attributes keep a key and resolve their display name, description or category by passing that
' key through h when the text is read. Rad2DegConvert shows a value stored in radians as degrees.
' GalrivioNumConvert formats and parses doubles with a decimal count taken from a CasasDecimais
' attribute on the same property.
Imports System.ComponentModel

Public NotInheritable Class SRDescriptionAttribute
    Inherits DescriptionAttribute
    Private _key As String
    Public Sub New(nome As String)
        _key = nome
    End Sub
    Public Overrides ReadOnly Property Description As String
        Get
            ' The description is looked up first under the key with "Desc" appended; if h hands
            ' that string back unchanged, the bare key is used instead.
            Dim k = _key & "Desc"
            Dim d = h(k)
            Return If(k = d, h(_key), d)
        End Get
    End Property
End Class
Public NotInheritable Class SrDisplayName
    Inherits DisplayNameAttribute
    Private _key As String
    Public Sub New(nome As String)
        _key = nome
    End Sub
    Public Overrides ReadOnly Property DisplayName As String
        Get
            Return h(_key)
        End Get
    End Property
    Public ReadOnly Property Key As String
        Get
            Return _key
        End Get
    End Property
End Class
Public NotInheritable Class SRCat
    Inherits CategoryAttribute
    ''' <summary>
    ''' Keeps the raw key, since Category reports the text returned by GetLocalizedString rather
    ''' than the name given here.
    ''' </summary>
    Public ReadOnly CKey As String
    Public Sub New(nome As String)
        MyBase.New(nome)
        CKey = nome
    End Sub
    Protected Overrides Function GetLocalizedString(value As String) As String
        ' The base class calls this with the constructor's name when Category is first read.
        Return h(value)
    End Function
End Class
Public NotInheritable Class Rad2DegConvert
    Inherits DoubleConverter
    Public Sub New()
        MyBase.new()
    End Sub
    Public Overrides Function CanConvertTo(context As ITypeDescriptorContext, t As Type) As Boolean
        Return True
    End Function
    Public Overrides Function CanConvertFrom(context As ITypeDescriptorContext, sourceType As Type) As Boolean
        Return True
    End Function
    ''' <summary>
    ''' Turns a degree entry into radians, e.g. "90" becomes about 1.5708; any text that fails to
    ''' parse becomes 0.
    ''' </summary>
    Public Overloads Overrides Function ConvertFrom(context As ITypeDescriptorContext, culture As Globalization.CultureInfo, value As Object) As Object
        Try
            Return (Double.Parse(value) * Math.PI / 180)
        Catch
            Return 0.0
        End Try
    End Function
    Public Overloads Overrides Function ConvertTo(context As ITypeDescriptorContext, culture As Globalization.CultureInfo, value As Object, destinationType As Type) As Object
        ' Shows the stored radians as degrees, e.g. Math.PI / 2 shows as about 90.
        Return (value * 180 / Math.PI).ToString
    End Function
End Class
''' <summary>
''' Sets how many decimals GalrivioNumConvert shows for the property that carries it.
''' </summary>
Public NotInheritable Class CasasDecimais
    Inherits Attribute
    Public ReadOnly Num As Integer
    Public Sub New(valor As Integer)
        Num = valor
    End Sub
End Class

Public NotInheritable Class GalrivioNumConvert
    Inherits DoubleConverter

    Public Sub New()
        MyBase.new()
    End Sub

    Public Overrides Function CanConvertTo(context As ITypeDescriptorContext, destType As Type) As Boolean
        Return True
    End Function

    Public Overrides Function CanConvertFrom(context As ITypeDescriptorContext, sourceType As Type) As Boolean
        Return True
    End Function

    Public Overrides Function ConvertTo(context As ITypeDescriptorContext, culture As System.Globalization.CultureInfo, value As Object, destinationType As System.Type) As Object
        ' The culture argument is replaced by getCulture(), and the decimal count comes from the
        ' property's CasasDecimais, so with Num = 2 the "N" format shows 1234.5 as 1234.50 plus
        ' that culture's group separator.
        culture = getCulture()
        If context IsNot Nothing Then
            Dim cas = DirectCast(context.PropertyDescriptor.Attributes(GetType(CasasDecimais)), CasasDecimais)
            culture.NumberFormat.NumberDecimalDigits = cas.Num
        End If
        Return String.Format(culture, "{0:N}", value)
    End Function

    Public Overrides Function ConvertFrom(context As ITypeDescriptorContext, culture As System.Globalization.CultureInfo, value As Object) As Object
        culture = getCulture()
        If context IsNot Nothing Then
            Dim cas = DirectCast(context.PropertyDescriptor.Attributes(GetType(CasasDecimais)), CasasDecimais)
            culture.NumberFormat.NumberDecimalDigits = cas.Num
        End If
        ' Parses with the same culture ConvertTo formats with, so the separators shown in the grid
        ' are read back.
        Return Double.Parse(value, culture)
    End Function
End Class
