' Decides whether the program may run by checking a fingerprint of this machine against either a
' signed local licence file or a signed answer from an online query. The fingerprint is the disk
' serial of the loader's drive, the machine name, the user name, the terminal session name and the
' drive letter. Valida is the entry point. It first runs ScanRegFile, which deletes
' galrivio/galrivio2 VLX files found through AutoCAD profile settings and reports to the server
' when any existed. It then accepts an offline licence if isOffline passes, otherwise it sends
' getQuery's parameters online. Both paths end in VerifyData, an RSA signature check against an
' embedded public key, and disk serials are cached per drive letter in a shared dictionary that
' ResetSerial empties.
Imports System.Management
Imports System.Net
Imports System.Security.Cryptography
Imports System.Text
Imports System.Xml
Imports System.IO
Imports Microsoft.Win32

Public NotInheritable Class Licence3
    Private ReadOnly Lang As String
    Private ReadOnly PluginLoader As String
    Private ReadOnly Progid As String
    Private ReadOnly Pacid As String
    Private ReadOnly PlatName As String
    Private ReadOnly PlatVer As String
    Private ReadOnly OnlineUserId As String
    Private ReadOnly Imagem As Image
    Private ReadOnly Versao As Integer
    ''' <summary>
    ''' Shared by all instances; maps an upper-case drive letter without its colon to the serial of
    ''' the disk holding it. GetSerial fills it once and ResetSerial empties it.
    ''' </summary>
    Private Shared ReadOnly _listSerial As New Dictionary(Of String, String)


    Public Sub New(lang As String, pluginLoader As String, progid As String, pacid As String, versao As Integer, platName As String, platVer As String, onlineUserId As String, imagem As Image)
        Me.Lang = lang
        Me.PluginLoader = pluginLoader
        Me.Progid = progid
        Me.Pacid = pacid
        Me.Versao = versao
        Me.PlatName = platName
        Me.PlatVer = platVer
        Me.OnlineUserId = onlineUserId
        Me.Imagem = imagem

    End Sub
    ''' <summary>
    ''' Returns True when a local licence verifies, or when the server's status is an accepted value
    ''' and its signature verifies over "status|query". Example: status "demo" with query q must be
    ''' signed over "demo|q". Any exception shows a message and yields False.
    ''' </summary>
    Public Function Valida() As Boolean
        Try
            ScanRegFile()
            ' The offline licence is checked before internet access, so a valid .lic3 file works
            ' without a connection.
            If isOffline() Then Return True
            If Not GERAL.TemInternet() Then Return False
            Dim query = getQuery()
            Dim resp As String()
            ' resp(0) is the outcome code and resp(1) the Base64 body. The body is UTF-8 text
            ' whose first line is the status and whose second line is the signature.
            resp = GERAL.GetCyretiaClientIO.GetSyncResponse({"navigate", Lang, GERAL.Galrivio2HelpFile(Lang), "registro.html", "valida.php?" & query})
            If resp(0) <> CyretiaIO.Ok Then
                Return False
            End If
            ' Splits on line feed only; the Trim on the status removes a trailing carriage return
            ' if the server sends CRLF.
            Dim data = Encoding.UTF8.GetString(Convert.FromBase64String(resp(1))).Split(Chr(10))
            Dim status = data(0).Trim()
            ' "desatualizado" is still accepted below; the dialog only offers to open the
            ' program's page on the server.
            If status = "desatualizado" AndAlso
                MyMessageBox.Show(Lang, GERAL.h("DesatualizadoTit"), GERAL.h("Desatualizado"),
                                      Windows.Forms.MessageBoxIcon.Information, MessageBoxButtons.YesNo, GERAL.Galrivio2HelpFile(Lang), "", CheckState.Nao) = DialogResult.Yes Then
                Windows.Forms.Help.ShowHelp(Nothing, GERAL.SERVER + Progid)
            End If
            ' The signed text includes the exact query sent, including the rnd ticks value, so
            ' each signature is bound to this one request.
            If {"ok", "demo", "resetserial", "comprou", "inicializou", "desatualizado"}.Contains(status) AndAlso data.Count > 1 Then
                Return VerifyData(status & "|" & query, data(1))
            End If

        Catch
            MyMessageBox.Show(Lang, Progid & "->Valida", Err.Description, Windows.Forms.MessageBoxIcon.Hand)
        End Try
        Return False
    End Function
    Public Sub Sobre()
        Using mm As New MyMessageBox(Lang, False)
            mm.Img.Image = New Bitmap(Imagem, 48, 48)
            mm.Message = GERAL.h("Plataforma") & " = " & PlatName & " " & PlatVer & vbCrLf &
                     GERAL.h("Progid") & " = " & Progid & vbCrLf &
                     GERAL.h("Pacid") & " = " & Pacid & vbCrLf &
                     GERAL.h("Versao") & " = " & Versao & vbCrLf &
                     GERAL.h("Executavel") & " = " & PluginLoader
            mm.ShowIcon = True
            mm.HelpFile = Nothing
            mm.Estilo = MessageBoxButtons.OK
            mm.Titulo = GERAL.h("Sobre")
            mm.CheckState = CheckState.Sem
            mm.ShowDialog()
        End Using
    End Sub
    ''' <summary>
    ''' Takes the first character of PluginLoader as the drive letter; an empty path gives "".
    ''' </summary>
    Private Function Drive() As String
        Return Mid(PluginLoader, 1, 1)
    End Function
    ''' <summary>
    ''' Builds the drive-to-serial cache through WMI on first use, or after a reset forced by
    ''' GERAL.ForcaResetSerial. It then returns the serial of the loader's drive, or "" when that
    ''' letter has no entry.
    ''' </summary>
    Private Function GetSerial() As String
        If GERAL.ForcaResetSerial Then
            ResetSerial()
        End If
        Try
            If _listSerial.Count = 0 Then
                For Each hd As ManagementObject In _
           (New ManagementClass("Win32_DiskDrive")).GetInstances()
                    Dim serial As String
                    ' When a disk reports no SerialNumber, the next-to-last piece of PnPDeviceID
                    ' split on backslash and ampersand is used instead: "A\B&C\D" splits into A,
                    ' B, C, D and gives "C". Spaces become underscores in both cases.
                    If hd("SerialNumber") Is Nothing Then
                        Dim arr = hd("PnPDeviceID").ToString.Trim.Split("\&".ToCharArray)
                        serial = arr(arr.Count - 2).Trim.Replace(" ", "_")
                    Else
                        serial = hd("SerialNumber").ToString.Trim.Replace(" ", "_")
                    End If
                    'get the hard drive from the win32_diskdrive
                    Dim drives = "Associators of " &
                 "{Win32_DiskDrive.DeviceID='" & hd.Properties("DeviceID").Value.ToString & "'}" &
                 "where AssocClass=Win32_DiskDriveToDiskPartition"
                    Dim driveCollection As New ManagementObjectSearcher(drives)
                    For Each diskDrive In driveCollection.Get()
                        'get the partition from the drive object 
                        Dim partitions = "Associators of " &
                          "{Win32_DiskPartition.DeviceID='" &
                          diskDrive.Properties("DeviceID").Value.ToString & "'} " &
                          "where AssocClass=Win32_LogicalDiskToPartition"
                        Dim partitionCollection As New ManagementObjectSearcher(partitions)

                        For Each part In partitionCollection.Get()
                            'get the logical drive from the partitionCollection
                            Dim lpart = part.Properties("Name").Value.ToString.Trim(":"c).ToUpper
                            _listSerial.Item(lpart) = serial
                        Next
                    Next

                Next
            End If
        Catch
            ' A WMI failure keeps whatever entries were already added, and later calls will not
            ' rescan while the cache is non-empty.
            MsgBox("GetSerial: " & Err.Description)
        End Try
        If Not _listSerial.ContainsKey(Drive()) Then
            Return ""
        End If
        Return _listSerial.Item(Drive())

    End Function
    Friend Shared Sub ResetSerial()
        _listSerial.Clear()
    End Sub
    ''' <summary>
    ''' Returns False instead of throwing on malformed Base64 or any crypto error. "SHA" selects
    ''' SHA-1, and msg is encoded with the system default code page, so the signer must have hashed
    ''' the same bytes.
    ''' </summary>
    Private Function VerifyData(msg As String, sign As String) As Boolean
        Try
            Dim RSA = New RSACryptoServiceProvider
            Dim key = "<RSAKeyValue><Modulus>xukn02CU/3HM7h0Huo6JFm9ISY6h61C/neFnTWEoR6b52CJwtVMnHF/kqny7mE0hz7Ky7mnzQj2kfzZJlN/qx+DyxspaF5QSiv8pd+3JMWFsPiW55hWQP5hWUss954EIRRp8Wd8HIc9bd8eAF9sxeERcGCjy1vBitvL/hnLOMyc=</Modulus><Exponent>AQAB</Exponent></RSAKeyValue>"
            RSA.FromXmlString(key)
            Return RSA.VerifyData(System.Text.Encoding.Default.GetBytes(msg), "SHA", Convert.FromBase64String(sign))
        Catch
            Return False
        End Try

    End Function
    Private Function Pc() As String
        Return System.Environment.MachineName.Replace(" ", "_")
    End Function
    Private Function PcUser() As String
        Return System.Environment.UserName.Replace(" ", "_")
    End Function
    ''' <summary>
    ''' Returns the terminal session name with spaces as underscores and "#" as "_cerquila_", so
    ''' "RDP-Tcp#3" becomes "RDP-Tcp_cerquila_3". It tries the process environment, then
    ''' WScript.Shell, then Volatile Environment subkeys, and returns "_Erro_" if the outer lookup
    ''' throws.
    ''' </summary>
    Private Function Remote() As String
        Dim sname = Environment.ExpandEnvironmentVariables("%SessionName%")
        Try
            ' ExpandEnvironmentVariables leaves an undefined variable unchanged, so getting back
            ' the literal text means the variable was not found.
            If sname.ToUpper = "%SESSIONNAME%" Then
                sname = CreateObject("WScript.Shell").ExpandEnvironmentStrings("%SessionName%")
            End If
            If sname.ToUpper = "%SESSIONNAME%" Then
                Try
                    Dim key0 As RegistryKey = Registry.CurrentUser.OpenSubKey("Volatile Environment")
                    For Each sKeyName As String In key0.GetSubKeyNames()
                        Dim regkey As RegistryKey = key0.OpenSubKey(sKeyName)
                        sname = regkey.GetValue("SESSIONNAME")
                        ' Stops at the first session subkey that has a non-empty SESSIONNAME.
                        If sname <> "" And sname IsNot Nothing Then Exit For
                    Next
                    key0 = Nothing
                Catch
                End Try
            End If
        Catch
            Return "_Erro_"
        End Try
        Return sname.Replace(" ", "_").Replace("#", "_cerquila_")
    End Function
    ''' <summary>
    ''' The same query string is sent to valida.php by Valida and to morretbn.php by ScanRegFile;
    ''' rnd adds the current tick count so no two queries are identical.
    ''' </summary>
    Private Function getQuery() As String
        Return "serial=" & Uri.EscapeUriString(GetSerial) & "&" &
                                "programa=" & Progid & "&" &
                                "pcuser=" & Uri.EscapeUriString(PcUser) & "&" &
                                "pc=" & Uri.EscapeUriString(Pc) & "&" &
                                "remote=" & Uri.EscapeUriString(Remote) & "&" &
                                "drive=" & Uri.EscapeUriString(Drive) & "&" &
                                "rnd=" & Uri.EscapeUriString(Now.Ticks) & "&" &
                                "plat=" & Uri.EscapeUriString(PlatName) & "&" &
                                "platver=" & Uri.EscapeUriString(PlatVer) & "&" &
                                "versao=" & Uri.EscapeUriString(Versao)
    End Function
    ''' <summary>
    ''' Looks for Progid.lic3, then Pacid.lic3, in the loader's folder. The file is decompressed to
    ''' XML, and each field must match this machine before the signature is checked. A missing node,
    ''' bad date or parse error reaches the empty Catch and returns False.
    ''' </summary>
    Private Function isOffline() As Boolean
        Try
            Dim info As New FileInfo(PluginLoader)
            Dim licenca = Path.Combine(info.DirectoryName, Progid & ".lic3")
            If Not File.Exists(licenca) Then
                licenca = Path.Combine(info.DirectoryName, Pacid & ".lic3")
            End If
            If Not File.Exists(licenca) Then
                Return False
            End If
            Dim xmldoc = New XmlDocument()
            xmldoc.LoadXml(GERAL.Decompress(licenca))
            Dim nodelist = xmldoc.GetNode("xml")
            Dim srv_progid = nodelist.GetNode("progid").InnerText
            ' Accepts a licence issued for either the program id or the package id.
            If srv_progid <> Progid And srv_progid <> Pacid Then
                Return False
            End If
            Dim srv_pc = nodelist.GetNode("pc").InnerText
            ' Empty stored values are rejected, so a licence cannot match merely because a local
            ' value is also empty.
            If srv_pc = "" OrElse Pc() <> srv_pc Then
                Return False
            End If
            Dim srv_pcuser = nodelist.GetNode("pcuser").InnerText
            If srv_pcuser = "" OrElse PcUser() <> srv_pcuser Then
                Return False
            End If
            Dim srv_drive = nodelist.GetNode("drive").InnerText
            If srv_drive = "" OrElse Drive() <> srv_drive Then
                Return False
            End If
            Dim srv_serial = nodelist.GetNode("serial").InnerText
            If srv_serial = "" OrElse GetSerial() <> srv_serial Then
                Return False
            End If
            Dim srv_final = nodelist.GetNode("final").InnerText
            ' Expiry compares local time with "final", parsed using the current culture.
            If Now > Convert.ToDateTime(srv_final) Then Return False
            Dim Srv_permanente = nodelist.GetNode("permanente").InnerText
            Dim Srv_plats = nodelist.GetNode("plats").InnerText
            ' Only permanent licences are limited to the listed platforms, separated by "|". For
            ' example, PlatName "X" with PlatVer "1" must appear as the entry "X 1".
            If Srv_permanente = "yes" AndAlso (Not Srv_plats.Split("|"c).Contains(PlatName & " " & PlatVer)) Then
                Return False
            End If
            Dim srv_sign = nodelist.GetNode("sign").InnerText
            If srv_sign = "" Then Return False
            'Assinatura da licença composta por Progid,Pc,PcUser,Drive,Serial,permanente,Final,Plats
            Dim arqLicData = srv_progid & "|" & srv_pc & "|" & srv_pcuser & "|" & srv_drive & "|" & srv_serial & "|" & Srv_permanente & "|" & srv_final & "|" & Srv_plats
            Return VerifyData(arqLicData, srv_sign)
        Catch
        End Try
        Return False
    End Function
    ''' <summary>
    ''' Writes a fixed value under the AutoCAD user key, then scans every version, release and
    ''' profile below it for galrivio.vlx and galrivio2.vlx. It looks in the Appload Startup list
    ''' and in the AddAppDialog and MainDialog folders, deleting each file it finds. Each lookup has
    ''' its own Try, so a missing key skips only that branch.
    ''' </summary>
    Private Sub ScanRegFile()
        Dim Lixo = False
        Try 'problema com multiplos perfis (__multiacad)
            Registry.CurrentUser.OpenSubKey("Software\Autodesk\AutoCAD", True).SetValue("galrivio2", "OYEDYETOO", RegistryValueKind.String)
        Catch
        End Try
        Try
            For Each v In Registry.CurrentUser.OpenSubKey("Software\Autodesk\AutoCAD").GetSubKeyNames
                For Each r In Registry.CurrentUser.OpenSubKey("Software\Autodesk\AutoCAD\" & v).GetSubKeyNames
                    Try
                        For Each p In Registry.CurrentUser.OpenSubKey("Software\Autodesk\AutoCAD\" & v & "\" & r & "\Profiles").GetSubKeyNames
                            Dim regPath = "Software\Autodesk\AutoCAD\" & v & "\" & r & "\Profiles\" & p & "\Dialogs\Appload"
                            Try
                                Dim regk = Registry.CurrentUser.OpenSubKey(regPath & "\Startup", False)
                                For Each s In regk.GetValueNames
                                    Dim val As String = regk.GetValue(s)
                                    ' Lixo becomes True once any targeted file existed before its
                                    ' deletion.
                                    If val.ToUpper.IndexOf("GALRIVIO2.VLX") > 0 Then Lixo = Lixo Or morreGALRIVIO2(val)
                                    If val.ToUpper.IndexOf("GALRIVIO.VLX") > 0 Then Lixo = Lixo Or morreGALRIVIO2(val)
                                Next
                            Catch
                            End Try
                            For Each d1 In {"AddAppDialog", "MainDialog"}
                                Try
                                    Lixo = Lixo Or morreGALRIVIO2(Path.Combine(Registry.CurrentUser.OpenSubKey(regPath).GetValue(d1), "galrivio2.vlx"))
                                Catch
                                End Try
                                Try
                                    Lixo = Lixo Or morreGALRIVIO2(Path.Combine(Registry.CurrentUser.OpenSubKey(regPath).GetValue(d1), "galrivio.vlx"))
                                Catch
                                End Try
                            Next
                        Next
                    Catch
                    End Try
                Next
            Next
        Catch
        End Try
        If Lixo Then
            Try
                ' The response is read but not used, and failures are ignored.
                Dim request = CType(WebRequest.Create(GERAL.SERVER & "morretbn.php?" & getQuery()), HttpWebRequest)
                Dim resp = New StreamReader(request.GetResponse().GetResponseStream()).ReadToEnd()
            Catch
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Returns whether the file existed before the attempt. It clears read-only attributes and
    ''' deletes through FileInfo, then calls File.Delete again as a fallback, swallowing errors from
    ''' both.
    ''' </summary>
    Private Function morreGALRIVIO2(arquivo As String) As Boolean
        Dim existia = IO.File.Exists(arquivo)
        Try
            Dim f = New IO.FileInfo(arquivo)
            f.Directory.Attributes = f.Directory.Attributes And Not FileAttributes.ReadOnly
            f.Directory.Refresh()
            f.Directory.Attributes = f.Attributes And Not FileAttributes.ReadOnly
            f.Refresh()
            f.Delete()
        Catch
        End Try
        Try
            IO.File.Delete(arquivo)
        Catch
        End Try
        Return existia
    End Function
End Class
