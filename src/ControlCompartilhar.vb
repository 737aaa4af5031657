' A strip of share buttons. Each button builds a Facebook, Twitter or LinkedIn share link from
' Url, escapes every value with Uri.EscapeDataString, and opens the link through Help.ShowHelp,
' while btGalrivio opens SERVER. The control stays hidden unless Url is non-empty and TemInternet
' is true, a check made both when Url is set and on Load.
Imports System.ComponentModel
Imports System.Windows.Forms

Public Class ControlCompartilhar
    Private _url As String
    Private _Descrição As String
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()
        ' The icon is converted, scaled into a new Bitmap the size of the button, then disposed,
        ' so the button keeps only the copy.
        Using icone = My.Resources.cyretia.ToBitmap
            btGalrivio.Image = New Bitmap(icone, btGalrivio.Size)
        End Using

    End Sub

    Public Property Url As String
        Get
            Return _url
        End Get
        Set(value As String)
            _url = value
            ' And does not short-circuit, so TemInternet is evaluated even for an empty Url; a
            ' Nothing value compares equal to "" and hides the control.
            Me.Visible = ((value <> "") And TemInternet)
        End Set
    End Property

    <Localizable(True)>
    Public Property Descrição As String
        Get
            Return _Descrição
        End Get
        Set(value As String)
            _Descrição = value
        End Set
    End Property

    ''' <summary>
    ''' Share text falls back from Descrição to the containing form's caption, then to a fixed
    ''' phrase when the control is on no form.
    ''' </summary>
    Private Function getDesc() As String
        If Descrição <> "" Then Return Descrição
        If FindForm Is Nothing Then Return "The best plugins for AutoCAD!!"
        Return FindForm.Text
    End Function

    Private Sub btFace_Click() Handles btFace.Click
        Help.ShowHelp(Nothing, "http://www.facebook.com/sharer/sharer.php?u=" & Uri.EscapeDataString(Url))
    End Sub

    Private Sub btTwitter_Click() Handles btTwitter.Click
        Help.ShowHelp(Nothing, "http://twitter.com/intent/tweet/?text=" & Uri.EscapeDataString(getDesc()) & "&url=" & Uri.EscapeDataString(Url) & "&via=example_user")
    End Sub

    Private Sub btLinkedin_Click() Handles btLinkedin.Click
        Help.ShowHelp(Nothing, "http://www.linkedin.com/shareArticle?mini=true&url=" & Uri.EscapeDataString(Url) & "&title=" & Uri.EscapeDataString(getDesc()) & "&summary=" & Uri.EscapeDataString(getDesc()) & "&source=" & Uri.EscapeDataString(Url))
    End Sub

    Private Sub ControlCompartilhar_Load() Handles MyBase.Load
        Me.Visible = ((Url <> "") And TemInternet)
    End Sub

    Private Sub btGalrivio_Click() Handles btGalrivio.Click
        Help.ShowHelp(Nothing, SERVER)
    End Sub
End Class
