Option Strict On
Option Explicit On


Namespace My.Resources

    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "17.0.0.0"), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Friend Class MsgResources

        Private Shared resourceMan As Global.System.Resources.ResourceManager

        Private Shared resourceCulture As Global.System.Globalization.CultureInfo

        Friend Sub New()
            MyBase.New()
        End Sub

        '''<summary>
        '''  Returns the cached ResourceManager instance used by this class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("cyretia.Utils5.MsgResources", GetType(MsgResources).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property

        '''<summary>
        '''  Overrides the current thread's CurrentUICulture property for all
        '''  resource lookups using this strongly typed resource class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Friend Shared Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set(ByVal value As Global.System.Globalization.CultureInfo)
                resourceCulture = value
            End Set
        End Property

        Friend Shared ReadOnly Property Ang() As String
            Get
                Return ResourceManager.GetString("Ang", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property AtualizeCyretia() As String
            Get
                Return ResourceManager.GetString("AtualizeCyretia", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property CliqueArraste() As String
            Get
                Return ResourceManager.GetString("CliqueArraste", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property CliqueMapa() As String
            Get
                Return ResourceManager.GetString("CliqueMapa", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property DadosNaoSalvos() As String
            Get
                Return ResourceManager.GetString("DadosNaoSalvos", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Desatualizado() As String
            Get
                Return ResourceManager.GetString("Desatualizado", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property DesatualizadoTit() As String
            Get
                Return ResourceManager.GetString("DesatualizadoTit", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Desenv() As String
            Get
                Return ResourceManager.GetString("Desenv", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Desmarca() As String
            Get
                Return ResourceManager.GetString("Desmarca", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property EmailInvTit() As String
            Get
                Return ResourceManager.GetString("EmailInvTit", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Erro() As String
            Get
                Return ResourceManager.GetString("Erro", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property EscapeKeyPress() As String
            Get
                Return ResourceManager.GetString("EscapeKeyPress", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Executavel() As String
            Get
                Return ResourceManager.GetString("Executavel", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Fuso() As String
            Get
                Return ResourceManager.GetString("Fuso", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Hemisferio() As String
            Get
                Return ResourceManager.GetString("Hemisferio", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property MarcaTodos() As String
            Get
                Return ResourceManager.GetString("MarcaTodos", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property MsgParSalvo() As String
            Get
                Return ResourceManager.GetString("MsgParSalvo", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Nao() As String
            Get
                Return ResourceManager.GetString("Nao", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property NaoConectado() As String
            Get
                Return ResourceManager.GetString("NaoConectado", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property navCancel() As String
            Get
                Return ResourceManager.GetString("navCancel", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Progid() As String
            Get
                Return ResourceManager.GetString("Progid", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property RefLocal() As String
            Get
                Return ResourceManager.GetString("RefLocal", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property RefUtm() As String
            Get
                Return ResourceManager.GetString("RefUtm", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property RotLocal() As String
            Get
                Return ResourceManager.GetString("RotLocal", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property RotUtm() As String
            Get
                Return ResourceManager.GetString("RotUtm", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SemiEixoMaior() As String
            Get
                Return ResourceManager.GetString("SemiEixoMaior", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SemInternet() As String
            Get
                Return ResourceManager.GetString("SemInternet", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Sim() As String
            Get
                Return ResourceManager.GetString("Sim", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Transforma() As String
            Get
                Return ResourceManager.GetString("Transforma", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property UseRot() As String
            Get
                Return ResourceManager.GetString("UseRot", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Versao() As String
            Get
                Return ResourceManager.GetString("Versao", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
