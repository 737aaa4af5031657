' Stand-in for the IE interop assembly (Microsoft.mshtml), which can't be had here: only the
' document and element members that Preview4.GetHtml calls.
Namespace Global.mshtml

    Public Interface IHTMLElement
        ReadOnly Property parentElement As IHTMLElement
        Property innerHTML As String
    End Interface

    Public Interface IHTMLDocument2
        ReadOnly Property body As IHTMLElement
    End Interface

End Namespace
