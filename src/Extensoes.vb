' Extension helpers for XML settings nodes, colors and reflected properties. GetNode, GetAttribute
' and GetChildNodeById with a tipo create whatever is missing, so lookups can grow the document,
' while GetVal only reads and falls back to a default.
Imports System.Runtime.CompilerServices
Imports System.Xml
Imports System.Reflection

Public Module Extensoes

    <Extension()>
    Public Function GetNode(ByVal node As XmlNode, ByVal var As String) As XmlNode
        ' The node(var) indexer returns the first child element with that name, so appending an
        ' empty one makes repeated calls return the same element.
        If node(var) Is Nothing Then
            node.AppendChild(node.OwnerDocument.CreateElement(var))
        End If
        Return node(var)
    End Function

    <Extension()>
    Public Function GetChildNodeById(ByVal node As XmlNode, ByVal id As String, Optional ByVal tipo As String = "") As XmlNode
        If node Is Nothing Then Return Nothing
        For Each n As XmlNode In node.ChildNodes
            ' Only elements are scanned; comments and text have no attributes. GetAttribute adds
            ' an empty id attribute to each scanned element that lacks one, so a search also
            ' changes the document.
            If TypeOf n Is XmlElement AndAlso n.GetAttribute("id").Value = id Then
                Return n
            End If
        Next
        ' With a tipo, a missing id creates a new element, e.g. id "a1" and tipo "layer" appends
        ' <layer id="a1"/> and returns it; without a tipo the result is Nothing.
        If tipo <> "" Then

            Dim nnode As XmlNode
            nnode = node.AppendChild(node.OwnerDocument.CreateElement(tipo))
            nnode.GetAttribute("id").Value = id
            Return nnode
        End If
        Return Nothing
    End Function

    <Extension()>
    Public Function GetVal(ByVal node As XmlNode, ByVal var As String, def As String) As String
        If node(var) Is Nothing Then
            Return def
        Else
            Return node(var).InnerText
        End If
    End Function

    <Extension()>
    Public Function ConvertToRGBstr(ByVal value As Color) As String
        ' Alpha is dropped, e.g. R=255, G=16, B=0 gives "#FF1000".
        Return String.Format("#{0:X2}{1:X2}{2:X2}", value.R, value.G, value.B)
    End Function

    <Extension()>
    Function GetAttribute(ByVal no As XmlNode, ByVal att As String) As XmlAttribute
        ' A missing attribute is appended empty so callers can assign .Value straight away.
        If no.Attributes(att) Is Nothing Then
            Return no.Attributes.Append(no.OwnerDocument.CreateAttribute(att))
        Else
            Return no.Attributes(att)
        End If
    End Function

    <Extension()> _
    Public Sub SetValue2(ByVal p As PropertyInfo, ByVal o As Object, ByVal valor As String)
        ' CDbl, CBool and CInt parse with the current culture, and any conversion or setter
        ' failure is swallowed, leaving the property as it was.
        Try
            If p.PropertyType Is GetType(Double) Then
                p.SetValue(o, CDbl(valor), Nothing)
            ElseIf p.PropertyType Is GetType(Boolean) Then
                p.SetValue(o, CBool(valor), Nothing)
            ElseIf p.PropertyType Is GetType(Integer) Or p.PropertyType.IsEnum Then
                p.SetValue(o, CInt(valor), Nothing)
            Else
                p.SetValue(o, valor, Nothing)
            End If
        Catch
        End Try
    End Sub

End Module
