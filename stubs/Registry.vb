' Stand-in for Microsoft.Win32.Registry and RegistryKey on builds that are not Windows: Mono's
' registry keeps a per-process copy, so a value one process writes never reaches another.
' Here every key is a folder under ~/.cyretia-registry and every value a file in it, read and
' written on each call, so two processes see each other's values at once. Only the members the
' program calls are here.
Imports System.IO

Namespace Global.Microsoft.Win32

    Public NotInheritable Class Registry
        Public Shared ReadOnly CurrentUser As New RegistryKey(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), ".cyretia-registry", "HKEY_CURRENT_USER"))
    End Class

    Public NotInheritable Class RegistryKey

        Private ReadOnly _pasta As String

        Friend Sub New(pasta As String)
            _pasta = pasta
        End Sub

        Private Function SubPasta(name As String) As String
            Return Path.Combine(_pasta, Path.Combine(name.Split({"\"c}, StringSplitOptions.RemoveEmptyEntries)))
        End Function

        Private Function Arquivo(name As String) As String
            Return Path.Combine(_pasta, Uri.EscapeDataString("@" & name) & ".val")
        End Function

        Public Function CreateSubKey(name As String) As RegistryKey
            Directory.CreateDirectory(SubPasta(name))
            Return New RegistryKey(SubPasta(name))
        End Function

        Public Function CreateSubKey(name As String, check As RegistryKeyPermissionCheck) As RegistryKey
            Return CreateSubKey(name)
        End Function

        ''' <summary>A missing key gives Nothing, as on Windows.</summary>
        Public Function OpenSubKey(name As String, Optional writable As Boolean = False) As RegistryKey
            Return If(Directory.Exists(SubPasta(name)), New RegistryKey(SubPasta(name)), Nothing)
        End Function

        ''' <summary>A file holds the value kind on its first line and the data after it.</summary>
        Public Function GetValue(name As String, Optional defaultValue As Object = Nothing) As Object
            Dim texto As String
            Try
                texto = File.ReadAllText(Arquivo(name))
            Catch
                Return defaultValue
            End Try
            Dim i = texto.IndexOf(vbLf)
            Dim dado = texto.Substring(i + 1)
            Return If(texto.Substring(0, i) = "DWord", CObj(Integer.Parse(dado, Globalization.CultureInfo.InvariantCulture)), dado)
        End Function

        ''' <summary>An Integer is kept as a DWord; any other value as its ToString text.</summary>
        Public Sub SetValue(name As String, value As Object, Optional kind As RegistryValueKind = RegistryValueKind.Unknown)
            Dim tipo = If(TypeOf value Is Integer AndAlso kind <> RegistryValueKind.String, "DWord", "String")
            Directory.CreateDirectory(_pasta)
            ' Written whole under another name, then moved in, so a reader never sees half a value.
            Dim temp = Path.Combine(_pasta, Guid.NewGuid().ToString("N") & ".tmp")
            File.WriteAllText(temp, tipo & vbLf & value.ToString())
            If File.Exists(Arquivo(name)) Then
                File.Replace(temp, Arquivo(name), Nothing)
            Else
                File.Move(temp, Arquivo(name))
            End If
        End Sub

        ''' <summary>Deleting a missing value throws, as on Windows.</summary>
        Public Sub DeleteValue(name As String)
            If Not File.Exists(Arquivo(name)) Then Throw New ArgumentException("No value exists with that name.")
            File.Delete(Arquivo(name))
        End Sub

        Public Function GetValueNames() As String()
            If Not Directory.Exists(_pasta) Then Return {}
            Return Directory.GetFiles(_pasta, "*.val").Select(Function(f) Uri.UnescapeDataString(Path.GetFileNameWithoutExtension(f)).Substring(1)).ToArray()
        End Function

        Public Function GetSubKeyNames() As String()
            If Not Directory.Exists(_pasta) Then Return {}
            Return Directory.GetDirectories(_pasta).Select(Function(d) Path.GetFileName(d)).ToArray()
        End Function

        Public ReadOnly Property ValueCount As Integer
            Get
                Return GetValueNames().Length
            End Get
        End Property
    End Class

End Namespace
