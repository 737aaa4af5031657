' Module-wide helpers and the program entry point. Settings come from an INI file beside the
' assembly and from a per-user registry key. Other helpers look up localized messages, read disk
' serials through WMI, store text as gzip and Base64, patch property-grid attributes by
' reflection, and build bindable lists of drawing objects. Field initializers run in declaration
' order before the shared constructor body, which starts two WMI watchers that call
' Licence3.ResetSerial whenever a USB hub appears or disappears. The GetCyretiaConfig overloads
' all go through the string overload, and SetCyretiaConfig writes under an "en" culture override.
' Main either shows a local dialog or becomes a CyretiaIO server, depending on the command
' returned by CyretiaIO.GetCommand.
Imports Microsoft.VisualBasic
Imports System
Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.Data
Imports System.IO
Imports System.IO.Compression
Imports System.Net.NetworkInformation
Imports System.Windows.Forms
Imports Microsoft.Win32
Imports System.Reflection
Imports System.Net
Imports System.Management
Imports System.Linq
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Globalization
Imports System.Runtime.InteropServices
Imports System.Security.Permissions
Imports System.Text

Public Module GERAL
    ''' <summary>
    ''' Folder of the executing assembly; the INI file and the help files are resolved against it.
    ''' </summary>
    Public ReadOnly PASTA As String = (New FileInfo(System.Reflection.Assembly.GetExecutingAssembly.Location)).DirectoryName
    Const CYRETIA_REGISTRY_KEY As String = "Cyretia"
    ''' <summary>
    ''' Module fields initialize in declaration order: GALRIVIO2INIFILE needs PASTA and LANG needs
    ''' GALRIVIO2INIFILE, so these lines must keep this order.
    ''' </summary>
    ReadOnly GALRIVIO2INIFILE As String = Path.Combine(PASTA, "CYRETIA.INI")
    ''' <summary>
    ''' Read once from section GERAL, key LANGUAGE, with an empty default. It is later passed to New
    ''' CultureInfo in h and getCulture, so a name that is not a valid culture makes those
    ''' constructors throw.
    ''' </summary>
    Public ReadOnly LANG As String = INIFILES.GPPS(GALRIVIO2INIFILE, "GERAL", "LANGUAGE", "")

    ''' <summary>
    ''' CreateSubKey creates the section, and the Cyretia key, when missing, so even a read leaves
    ''' an empty key behind. Any failure returns defaultValue.
    ''' </summary>
    Function GetCyretiaConfig(section As String, key As String, defaultValue As String) As String
        Try
            ' GetValue returns defaultValue when the value is absent, and CStr turns whatever type
            ' was stored, such as a DWORD written from an Integer by SetCyretiaConfig, into text.
            Return CStr(Galrivio2Key.CreateSubKey(section).GetValue(key, defaultValue))
        Catch
        End Try
        Return defaultValue
    End Function

    ''' <summary>
    ''' Goes through the string overload with the default as text, so a stored "12" gives 12, while
    ''' stored text that CInt cannot parse, such as "abc", falls back to defaultValue.
    ''' </summary>
    Function GetCyretiaConfig(section As String, key As String, defaultValue As Integer) As Integer
        Try
            Return CInt(GetCyretiaConfig(section, key, defaultValue.ToString()))
        Catch
            Return defaultValue
        End Try
    End Function

    ''' <summary>
    ''' Has no Try, so stored text that CBool cannot read throws to the caller. "True" and "False",
    ''' which is what a Boolean written through SetCyretiaConfig is stored as, convert back
    ''' correctly.
    ''' </summary>
    Function GetCyretiaConfig(section As String, key As String, defaultValue As Boolean) As Boolean
        Return CBool(GetCyretiaConfig(section, key, defaultValue.ToString()))
    End Function

    ''' <summary>
    ''' Parses under the same "en" override that SetCyretiaConfig writes with, so a value saved as
    ''' 1.5 reads back as 1.5 whatever the user's decimal separator.
    ''' </summary>
    Public Function GetCyretiaConfig(section As String, key As String, defaultValue As Double) As Double
        Using (New MyCultureOverride("en"))
            ' CStr(defaultValue) also runs inside the override, so the default passes through the
            ' same "en" text form before CDbl parses it back.
            Return CDbl(GetCyretiaConfig(section, key, CStr(defaultValue)))
        End Using
    End Function

    ''' <summary>
    ''' Seeds the registry section REFERENCIAL from the INI section of the same name, but only while
    ''' the registry section holds no values. After the first copy, later calls leave registry edits
    ''' alone.
    ''' </summary>
    Friend Sub LoadReferencesFromIniFileIfEmpty()
        If Galrivio2Key.CreateSubKey("REFERENCIAL").ValueCount = 0 Then
            For Each k As String In INIFILES.IniGetKeys(GALRIVIO2INIFILE, "REFERENCIAL", True)
                Try
                    ' Key "0" is never copied. A key whose copy throws is skipped and the loop
                    ' continues with the rest.
                    If k <> "0" Then
                        SetCyretiaConfig("REFERENCIAL", k, INIFILES.GPPS(GALRIVIO2INIFILE, "REFERENCIAL", k, ""))
                    End If
                Catch
                End Try
            Next
        End If
    End Sub


    ''' <summary>
    ''' RegistryKey.SetValue picks the registry kind from valor's runtime type: an Integer becomes a
    ''' DWORD, a String stays a string, and other types such as Double or Boolean are stored as
    ''' their text. The "en" override keeps that text in the form the Double reader parses.
    ''' </summary>
    Sub SetCyretiaConfig(section As String, key As String, valor As Object)
        Using (New MyCultureOverride("en"))
            Galrivio2Key.CreateSubKey(section).SetValue(key, valor)
        End Using

    End Sub

    Function GetCyretiaClientIO() As CyretiaIO
        ' Each call builds a new client bound to this assembly's location; callers do not share
        ' one.
        Return CyretiaIO.GetNewClient(System.Reflection.Assembly.GetExecutingAssembly.Location)
    End Function

    <System.Runtime.CompilerServices.Extension>
    Function h(msg As String) As String
        Dim hm As String = My.Resources.MsgResources.ResourceManager.GetString(msg, New CultureInfo(LANG))
        If hm = "" Then
            Return msg
        Else
            Return hm
        End If
    End Function

    ''' <summary>
    ''' Default number of decimal places; public and writable, so any caller can change it for the
    ''' whole process.
    ''' </summary>
    Public PRECISAO As Integer = 8
    ''' <summary>
    ''' Starts as True and is cleared by the shared constructor only after both USB watchers have
    ''' started; it stays True if WMI setup throws.
    ''' </summary>
    Public ReadOnly ForcaResetSerial As Boolean = True

    Public Const MinLatitude As Double = -85.05112878
    Public Const MaxLatitude As Double = 85.05112878
    Public Const MinLongitude As Double = -180
    Public Const MaxLongitude As Double = 180

    ''' <summary>
    ''' Shared constructor, run once before the first use of the module, after every field
    ''' initializer above, including those declared below it, such as SERVER.
    ''' </summary>
    Sub New()
        Try
            Dim w2 As New ManagementEventWatcher()
            ' EventArrived fires on a WMI worker thread, not the UI thread, so ResetSerial runs
            ' there.
            AddHandler w2.EventArrived, New EventArrivedEventHandler(Sub(ByVal send As Object, ByVal args As EventArrivedEventArgs)
                                                                         Licence3.ResetSerial()
                                                                     End Sub)
            ' WITHIN 2 makes WMI poll for new Win32_USBHub instances every 2 seconds, so a plug-in
            ' is seen up to about 2 seconds late.
            w2.Query = New WqlEventQuery("SELECT * FROM __InstanceCreationEvent WITHIN 2 WHERE TargetInstance ISA 'Win32_USBHub'")
            w2.Start()
            Dim w1 As New ManagementEventWatcher()
            AddHandler w1.EventArrived, New EventArrivedEventHandler(Sub(ByVal send As Object, ByVal args As EventArrivedEventArgs)
                                                                         Licence3.ResetSerial()
                                                                     End Sub)
            ' The same query for deleted instances covers unplugging.
            w1.Query = New WqlEventQuery("SELECT * FROM __InstanceDeletionEvent WITHIN 2 WHERE TargetInstance ISA 'Win32_USBHub'")
            w1.Start()
            ' Reached only when both watchers started without throwing.
            ForcaResetSerial = False
        Catch
            ForcaResetSerial = True
        End Try
    End Sub

    Public Imgs As New System.Windows.Forms.ImageList
    ''' <summary>
    ''' Read from section GERAL, key SERVER, with a built-in default. GALRIVIO2INIFILE is declared
    ''' above, so it is already set when this initializer runs.
    ''' </summary>
    Public ReadOnly SERVER As String = INIFILES.GPPS(GALRIVIO2INIFILE, "GERAL", "SERVER", "https://cyretia.example/")

    ''' <summary>
    ''' Opens HKCU\Cyretia for read-write on its subtree, creating it if needed; every call returns
    ''' a new RegistryKey.
    ''' </summary>
    Function Galrivio2Key() As RegistryKey
        Return Registry.CurrentUser.CreateSubKey(CYRETIA_REGISTRY_KEY, RegistryKeyPermissionCheck.ReadWriteSubTree)
    End Function

    ''' <summary>
    ''' Walks from the logical disk to its partitions, then to their physical drives, and rescans
    ''' every Win32_DiskDrive instance to find the one with the same DeviceID. The first match
    ''' returns; no match or any WMI error returns "".
    ''' </summary>
    Public Function GetDriveSerialNumber(DriveLetter As String) As String
        ' "C:\", "C:" and "C" all reduce to "C" before ":" is added back for the WMI path.
        DriveLetter = DriveLetter.TrimEnd("\"c).TrimEnd(":"c)
        Try
            Dim mo As New ManagementObject("Win32_LogicalDisk.DeviceID='" & DriveLetter & ":'")
            For Each moPart As ManagementObject In mo.GetRelated("Win32_DiskPartition")
                For Each moDrive As ManagementObject In moPart.GetRelated("Win32_DiskDrive")
                    Dim s As String
                    Dim mc As New ManagementClass("Win32_DiskDrive")
                    For Each moPnP As ManagementObject In mc.GetInstances()
                        If moPnP("DeviceID").ToString = moDrive("DeviceID").ToString Then
                            s = moPnP("PnPDeviceID").ToString
                            Try
                                ' Non-USBSTOR drives return SerialNumber with spaces turned into
                                ' underscores. If SerialNumber is Nothing, ToString throws, and
                                ' the catch falls through to the PnP id split below.
                                If Not s.StartsWith("USBSTOR") Then Return moPnP("SerialNumber").ToString.Trim().Replace(" ", "_")
                            Catch
                            End Try
                            ' Splits on both "\" and "&" and takes the next-to-last piece. For
                            ' example, USBSTOR\DISK&VEN_X&PROD_Y\ABC123&0 gives ABC123.
                            Dim serie As String() = s.Split("\&".ToCharArray)
                            Return serie(serie.Length - 2).Trim().Replace(" ", "_")
                        End If
                    Next
                Next
            Next
        Catch
        End Try
        Return ""
    End Function

    ''' <summary>
    ''' Only resolves a host name through DNS; no connection is opened. Any resolution failure
    ''' returns False.
    ''' </summary>
    Public Function TemInternet() As Boolean
        Try
            System.Net.Dns.GetHostEntry("www.google.com")
            Return True
        Catch
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Both parameters are ByRef Object, so arguments of other types are converted to Object on the
    ''' way in and back to their own type on the way out.
    ''' </summary>
    Public Sub Swap(ByRef a As Object, ByRef b As Object)
        Dim temp As Object = a
        a = b
        b = temp
    End Sub

    Public Sub ProcessEscape(lang As String, currHnwd As IntPtr)

        ' A result of exactly -32768, the high bit alone, means Escape is down now. The
        ' foreground-window check ignores Escape pressed while another window is active.
        ' Long-running loops call this, and the thrown exception carries the localized
        ' "Interrompido" text out to their handler.
        If GetAsyncKeyState(Keys.Escape) = -32768 AndAlso GetForegroundWindow() = currHnwd Then
            Throw New System.Exception(My.Resources.MsgResources.ResourceManager.GetString("Interrompido", New CultureInfo(lang)))
        End If
    End Sub

    <DllImport("user32.dll")> _
    Public Function GetForegroundWindow() As IntPtr
    End Function

    <DllImport("user32.dll", CharSet:=CharSet.Auto)> _
    Private Function GetAsyncKeyState(k As System.Int32) As Short
    End Function

    ''' <summary>
    ''' Redraws the image at its own size with nearest-neighbour interpolation into a new 32-bit
    ''' ARGB Bitmap, which the caller owns. Nothing in gives Nothing out.
    ''' </summary>
    Public Function GetNearestNeighbor(ByVal img As Image) As Image

        If img Is Nothing Then
            Return Nothing
        End If

        Dim Bitmap As New Bitmap(img.Width, img.Height)
        Using g As Graphics = Graphics.FromImage(Bitmap)
            g.InterpolationMode = InterpolationMode.NearestNeighbor
            g.DrawImage(img, New Rectangle(Point.Empty, New Size(img.Width, img.Height
                                                             )))
        End Using
        Return Bitmap
    End Function

    ''' <summary>
    ''' For lang "en" this gives CYRETIAen.chm in PASTA.
    ''' </summary>
    Public Function Galrivio2HelpFile(lang As String) As String
        Return Path.Combine(PASTA, "CYRETIA" & lang & ".chm")
    End Function

    ''' <summary>
    ''' Shows a stop box with the localized "AtualizeCyretia" text and this assembly's path, linked
    ''' to the matching topic in the help file for lang.
    ''' </summary>
    Sub Atualize(lang As String)
        MyMessageBox.Show(lang, "Cyretia.Utils", My.Resources.MsgResources.ResourceManager.GetString("AtualizeCyretia", New CultureInfo(lang)) & vbCrLf &
                          Assembly.GetExecutingAssembly.Location, MessageBoxIcon.Stop, MessageBoxButtons.OK, Galrivio2HelpFile(lang), "AtualizeCyretia.html", CheckState.Nao)
    End Sub

    ''' <summary>
    ''' Writes str through a StreamWriter (UTF-8) into gzip in memory and returns the bytes as
    ''' Base64. ToArray comes after the inner Using blocks because only disposing the writer and
    ''' GZipStream flushes the gzip trailer. MemoryStream.ToArray still works after GZipStream has
    ''' closed it.
    ''' </summary>
    Public Function CompressString(str As String) As String
        Using outStream = New MemoryStream()
            Using tinyStream = New GZipStream(outStream, CompressionMode.Compress)
                Using mStream = New StreamWriter(tinyStream)
                    mStream.Write(str)
                End Using
            End Using
            Return Convert.ToBase64String(outStream.ToArray())
        End Using
    End Function

    ''' <summary>
    ''' Inverse of CompressString, so DecompressToString(CompressString("abc")) gives "abc". Text
    ''' that is not Base64 throws FormatException, and Base64 that is not gzip throws
    ''' InvalidDataException, both to the caller.
    ''' </summary>
    Public Function DecompressToString(str As String) As String
        Using inStream = New MemoryStream(Convert.FromBase64String(str))
            Using bigStream = New GZipStream(inStream, CompressionMode.Decompress)
                Using bigStreamOut = New StreamReader(bigStream)
                    Return bigStreamOut.ReadToEnd()
                End Using
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Writes the same gzip text format to a file, replacing any existing one. Errors are shown in
    ''' a message box with the file name and are not rethrown.
    ''' </summary>
    Public Sub Compress(str As String, arquivo As String)
        Try
            Using writer As New FileStream(arquivo, FileMode.Create, FileAccess.Write)
                Using tinyStream = New GZipStream(writer, CompressionMode.Compress)
                    Using mStream = New StreamWriter(tinyStream)
                        mStream.Write(str)
                    End Using
                End Using
            End Using
        Catch
            MyMessageBox.Show(GERAL.LANG, "Error Saving File", arquivo & vbCrLf & Err.Description,
                        MessageBoxIcon.Stop, MessageBoxButtons.OK, Nothing, Nothing, CheckState.Nao)
        End Try
    End Sub

    ''' <summary>
    ''' ret is assigned only after ReadToEnd completes, so a missing, locked or non-gzip file shows
    ''' a message box and returns "".
    ''' </summary>
    Public Function Decompress(arquivo As String) As String
        Dim ret As String = ""
        Try
            Using writer As New FileStream(arquivo, FileMode.Open, FileAccess.Read)
                Using tinyStream = New GZipStream(writer, CompressionMode.Decompress)
                    Using mStream = New StreamReader(tinyStream)
                        ret = mStream.ReadToEnd()
                    End Using
                End Using
            End Using
        Catch
            MyMessageBox.Show(GERAL.LANG, "Error Open File", Err.Description,
                        MessageBoxIcon.Stop, MessageBoxButtons.OK, Nothing, Nothing, CheckState.Nao)
        End Try
        Return ret
    End Function

    ''' <summary>
    ''' Flips the private isReadOnly field of the ReadOnlyAttribute instance that TypeDescriptor
    ''' holds for the property. The change applies to every object of type t shown in a property
    ''' grid, not to one instance.
    ''' </summary>
    Sub SetReadOnly(t As Type, propName As String, valor As Boolean)

        Dim descriptor As PropertyDescriptor =
            TypeDescriptor.GetProperties(t)(propName)
        ' The property must carry a ReadOnlyAttribute; otherwise readOnlyAttribute is Nothing and
        ' the next lines throw NullReferenceException. An unknown propName already fails here.
        Dim readOnlyAttribute As ReadOnlyAttribute =
                         DirectCast(descriptor.Attributes(GetType(ReadOnlyAttribute)), ReadOnlyAttribute)

        Dim isReadOnly As FieldInfo =
                        readOnlyAttribute.[GetType]().GetField("isReadOnly",
                        BindingFlags.Instance Or BindingFlags.NonPublic)

        isReadOnly.SetValue(readOnlyAttribute, valor)
    End Sub

    ''' <summary>
    ''' A property with no BrowsableAttribute counts as browsable. An unknown propName leaves
    ''' descriptor Nothing and throws.
    ''' </summary>
    Public Function IsBrowSable(ByVal t As Type, ByVal propName As String) As Boolean
        Dim descriptor As PropertyDescriptor = TypeDescriptor.GetProperties(t)(propName)
        Dim BrowsableAttribute As BrowsableAttribute = CType(descriptor.Attributes(GetType(BrowsableAttribute)), BrowsableAttribute)
        Return If(BrowsableAttribute Is Nothing, True, BrowsableAttribute.Browsable)
    End Function

    Public Function IsReadonly(t As Type, propName As String) As Boolean
        ' A property that is read-only by itself, for example one with no setter, is read-only
        ' whatever its attribute says.
        If TypeDescriptor.GetProperties(t)(propName).IsReadOnly Then Return True
        Dim descriptor As PropertyDescriptor =
         TypeDescriptor.GetProperties(t)(propName)
        Dim readOnlyAttribute As ReadOnlyAttribute =
                         CType(descriptor.Attributes(GetType(ReadOnlyAttribute)), ReadOnlyAttribute)
        ' With no ReadOnlyAttribute the property counts as writable.
        Return If(readOnlyAttribute Is Nothing, False, readOnlyAttribute.IsReadOnly)
    End Function

    ''' <summary>
    ''' Same reflection approach as SetReadOnly, applied to the private "browsable" field, so it
    ''' also affects every object of type t and needs the attribute to be declared.
    ''' </summary>
    Public Sub SetBrowsable(ByVal t As Type, ByVal pName As String, ByVal valor As Boolean)
        Dim descriptor As PropertyDescriptor =
            TypeDescriptor.GetProperties(t)(pName)
        Dim BrowsableAttribute As BrowsableAttribute =
                         CType(descriptor.Attributes(GetType(BrowsableAttribute)), BrowsableAttribute)

        Dim browsable As FieldInfo =
                        BrowsableAttribute.[GetType]().GetField("browsable",
                        BindingFlags.Instance Or BindingFlags.NonPublic)

        browsable.SetValue(BrowsableAttribute, valor)
    End Sub

    ''' <summary>
    ''' Returns the member's Description attribute text if it has one, otherwise its name. A value
    ''' that matches no named member makes GetName return Nothing, and GetField then throws.
    ''' </summary>
    Public Function TransEnum(value As [Enum]) As String

        Dim FieldInfo As FieldInfo = value.GetType().GetField([Enum].GetName(value.GetType(), value))

        Dim DescriptionAttribute As DescriptionAttribute = _
            CType(Attribute.GetCustomAttribute(FieldInfo, GetType(DescriptionAttribute)), DescriptionAttribute)

        Return If(DescriptionAttribute IsNot Nothing,
                  DescriptionAttribute.Description, value.ToString())

    End Function


    ''' <summary>
    ''' Creates a button copying only a few visual settings of bt and appends it at the end of bt's
    ''' current strip. Text, image and handlers are left for the caller to set on the returned
    ''' button. bt must be on a strip, or GetCurrentParent returns Nothing and Add throws.
    ''' </summary>
    Public Function AddToolStripButton(bt As ToolStripButton) As ToolStripButton
        Dim b As New ToolStripButton With {
            .BackColor = bt.BackColor,
            .Margin = bt.Margin,
            .DisplayStyle = ToolStripItemDisplayStyle.ImageAndText,
            .ImageTransparentColor = Color.White,
            .ImageScaling = ToolStripItemImageScaling.None,
            .RightToLeft = bt.RightToLeft,
            .RightToLeftAutoMirrorImage = bt.RightToLeftAutoMirrorImage
        }
        bt.GetCurrentParent.Items.Add(b)
        Return b
    End Function


    ''' <summary>
    ''' Uses Or, not OrElse, so Equal is evaluated even when a &gt; b; the result is the same.
    ''' </summary>
    Public Function GreatEqual(a As Double, b As Double, precisao As Integer) As Boolean
        Return a > b Or Equal(a, b, precisao)
    End Function

    Public Function LessEqual(a As Double, b As Double, precisao As Integer) As Boolean
        Return a < b Or Equal(a, b, precisao)
    End Function

    ''' <summary>
    ''' Compares values rounded to precisao places, not a difference within a tolerance. At 8
    ''' places, 1.0000000004 and 1.0 both round to 1.0 and count as equal. Two values 2E-12 apart
    ''' can still fall on either side of a rounding boundary and compare unequal.
    ''' </summary>
    Public Function Equal(a As Double, b As Double, precisao As Integer) As Boolean
        Return Math.Round(a, precisao) = Math.Round(b, precisao)
    End Function


    ''' <summary>
    ''' Builds a two-column table for binding: column nome holds the text, column valor holds a
    ''' galrivioObjectId wrapping the object. collec is late-bound and must be enumerable at run
    ''' time.
    ''' </summary>
    Public Function getDataTable(helper As CyreTiaHelper, collec As Object) As DataTable
        Dim dt As New DataTable
        dt.Columns.Add(New DataColumn("nome", GetType(String)))
        dt.Columns.Add(New DataColumn("valor", GetType(galrivioObjectId)))
        For Each o As Object In collec
            Dim nome As String = helper.GetNameOfObject(o)
            ' Objects whose name contains "*" or "|" get no row.
            If nome.Contains("*") Or nome.Contains("|") Then Continue For
            Dim r As DataRow = dt.NewRow
            r("nome") = nome
            r("valor") = New galrivioObjectId(o, nome)
            dt.Rows.Add(r)
        Next
        Return dt
    End Function
    ''' <summary>
    ''' Maps each listed ObjTipo to a resource image. TinSurface and GridSurface share one image,
    ''' and any type not listed returns Nothing.
    ''' </summary>
    Public Function GetImage(tipo As ObjTipo) As Image
        Select Case tipo
            Case ObjTipo.Layer
                Return My.Resources.lampada
            Case ObjTipo.SampleLineLabelStyle
                Return My.Resources.labelstyle
            Case ObjTipo.Profile
                Return My.Resources.profiles
            Case ObjTipo.Corridor
                Return My.Resources.corridor
            Case ObjTipo.Assembly
                Return My.Resources._assembly
            Case ObjTipo.SampleLineGroup
                Return My.Resources.samplelines
            Case ObjTipo.TinSurface
                Return My.Resources.surface
            Case ObjTipo.PointGroup
                Return My.Resources.point
            Case ObjTipo.SectionStyle
                Return My.Resources.sectionstyle
            Case ObjTipo.SampleLineStyle
                Return My.Resources.samplelinestyle
            Case ObjTipo.SurfaceStyle
                Return My.Resources.surfacestyle
            Case ObjTipo.CodeSetStyle
                Return My.Resources.codesetstyle
            Case ObjTipo.CorridorSurface
                Return My.Resources.corridorsurface
            Case ObjTipo.Grading
                Return My.Resources.grading
            Case ObjTipo.GridSurface
                Return My.Resources.surface
            Case ObjTipo.PipeNetwork
                Return My.Resources.pipenetwork
            Case ObjTipo.Alignment
                Return My.Resources.alignments
            Case ObjTipo.FeatureLine
                Return My.Resources.featureline
            Case ObjTipo.ProfileView
                Return My.Resources.profileview
        End Select
        Return Nothing
    End Function
    ''' <summary>
    ''' Adds one ItemObj per element of collec, in enumeration order. When incluiNul is set, one
    ''' more entry built from Nothing goes at the end.
    ''' </summary>
    Public Function Collec2SortableListOf(helper As CyreTiaHelper, collec As Object, tipo As ObjTipo, incluiNul As Boolean) As SortableBindingList(Of ItemObj)
        Dim ret = New SortableBindingList(Of ItemObj)
        For Each o_ In collec
            addNew(helper, ret, o_, tipo)
        Next
        If incluiNul Then addNew(helper, ret, Nothing, tipo)
        Return ret
    End Function
    Private Sub addNew(helper As CyreTiaHelper, lista As SortableBindingList(Of ItemObj), aid As Object, tipo As ObjTipo)
        ' The item comes from lista.AddNew and is filled in afterwards. The property name
        ' "ObjectId" is the key under which tipo is recorded in ObjTipos.
        Dim o As ItemObj = lista.AddNew()
        With o
            .ObjectId = New galrivioObjectId(aid, helper.GetNameOfObject(aid))
            .Nome = .ObjectId.Nome
            .Descricao = helper.GetDescrOfObject(aid)
            .ObjTipos("ObjectId") = tipo
        End With
    End Sub


    ''' <summary>
    ''' The culture built from LANG in the first block is replaced by the second block whenever that
    ''' block succeeds. The result is then a culture with "," as decimal separator, "." as group
    ''' separator and 3 decimal digits. If the second block throws, the first result is kept.
    ''' </summary>
    Function getCulture() As CultureInfo
        Dim culture As CultureInfo
        Try
            culture = New System.Globalization.CultureInfo(LANG)

        Catch
            culture = New System.Globalization.CultureInfo("")
        End Try
        Try
            culture = New System.Globalization.CultureInfo("")
            culture.NumberFormat.NumberDecimalSeparator = ","
            culture.NumberFormat.NumberGroupSeparator = "."
            culture.NumberFormat.NumberDecimalDigits = 3
        Catch
        End Try
        Return culture
    End Function

    ''' <summary>
    ''' Scales img to a largura-by-largura square, widens the left padding by largura, and paints
    ''' the cell into the area right of the icon. It then draws the icon at the left edge,
    ''' vertically centred. Setting Handled stops the grid's default painting, which would otherwise
    ''' paint over the icon.
    ''' </summary>
    Public Sub PaintIconOnCell(e As System.Windows.Forms.DataGridViewCellPaintingEventArgs, img As Bitmap, largura As Integer)
        Try
            If img IsNot Nothing Then
                Using imgg As New Bitmap(img, New Drawing.Size(largura, largura))
                    ' The division yields a Double, rounded to even on assignment: a cell 22 high
                    ' with a 16-pixel icon gives 3, and 23 high gives 3.5, rounded to 4.
                    Dim topPosition As Integer = (e.CellBounds.Height - largura) / 2

                    e.CellStyle.Padding = New Padding(e.CellStyle.Padding.Left + largura, e.CellStyle.Padding.Top, e.CellStyle.Padding.Right, e.CellStyle.Padding.Bottom)
                    e.Paint(New Rectangle(e.CellBounds.Left + largura, e.CellBounds.Top, e.CellBounds.Width - largura, e.CellBounds.Height), DataGridViewPaintParts.All)
                    e.Graphics.DrawImage(imgg,
                                  e.CellBounds.Left,
                                  e.CellBounds.Top + topPosition,
                                  largura, largura)

                    e.Handled = True
                End Using
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Returns f if it opens with no sharing. Otherwise it tries name(1).ext, name(2).ext and so
    ''' on, e.g. C:\p\a.dwg becomes C:\p\a(1).dwg. OpenOrCreate means the returned file exists on
    ''' disk afterwards. Only a candidate that exists is passed over; one that can't be created,
    ''' such as one in a missing folder, throws to the caller.
    ''' </summary>
    Public Function GetFileNameIfOpen(f As String) As String
        Dim number As Integer = 1
        Dim fif As New FileInfo(f)
        Dim nome_hora As String = Path.Combine(fif.DirectoryName, Path.GetFileNameWithoutExtension(fif.Name))
        While True
            Try
                ' The stream is closed by the Using as the function returns, so the name goes back
                ' to the caller without the file being held open.
                Using archive As FileStream = File.Open(f, FileMode.OpenOrCreate, FileAccess.ReadWrite, FileShare.None)
                    Return f
                End Using
            Catch When File.Exists(f)
                ' Candidates are always built from the original base name and a rising counter, so
                ' the sequence is a(1), a(2), a(3) rather than a(1)(1).
                f = nome_hora & "(" & number & ")" & fif.Extension
                number += 1
            End Try
        End While
    End Function

    Function ValidaNome(nome As String) As String
        ' In VB, "" = Nothing is True, so both Nothing and an empty string return "" here, not
        ' "_nenhum".
        If nome = Nothing Then Return ""
        ' "*><\/:;\",|=`?"
        nome = nome.Replace("*", "_asterisco_").Replace(">", "_maior_").Replace("<", "_menor_").Replace("/", "_barra_").Replace("\", "_barrainv_").Replace(Chr(34), "_aspadupla_").Replace(":", "_doispt_").Replace(";", "_ptvirg_").Replace("|", "_pipe_").Replace("=", "_igual_").Replace("`", "_acento_").Replace("#", "_cerquilha_").Replace(",", "_virgula_").Replace("?", "_interroga_").Replace(vbNewLine, "_quebralinha_").Replace(vbLf, "_quebralinha_").Trim
        ' Input made only of spaces trims to empty and becomes "_nenhum". For example, "a/b"
        ' becomes "a_barra_b". vbNewLine is replaced before vbLf, so CR LF becomes one
        ' "_quebralinha_" and leaves no stray CR.
        If nome = "" Then
            Return "_nenhum"
        ElseIf nome.Count > 118 Then
            Return Mid(nome, 1, 118) & "..."
        Else
            Return nome
        End If
    End Function
    Sub LoadMenu(ByVal FileName As String, ByVal menuGroup As Object, ByVal menuBar As Object, ByVal productkey As String)
        Dim FIF As New FileInfo(FileName)
        Dim FOLDER As String = FIF.DirectoryName
        ' NAME is the file name without its extension, e.g. "menu" for "menu.cuix".
        Dim NAME As String = FIF.Name.Remove(FIF.Name.Length - FIF.Extension.Length, FIF.Extension.Length)
        ' Reads RoamableRootFolder from the HKCU subkey named by productkey. A missing subkey
        ' makes OpenSubKey return Nothing, and this line throws to the caller.
        Dim SUPPORTFOLDER As String = Registry.CurrentUser.OpenSubKey(productkey, False).GetValue("RoamableRootFolder")

        ' Try to remove an existing cui file in the support folder
        Dim MenuGroupName As Object
        ' Unloads both NAME and CYRETIA_NAME and deletes their compiled menu files beside FileName
        ' and in the support folder before loading again. File.Delete ignores a missing file but
        ' throws for a locked one, and that throw is not caught here.
        For Each sPrefix As String In {"", "CYRETIA_"}
            Try
                ' menuGroup and menuBar are late-bound Objects, so these member calls are resolved
                ' at run time; an unload failure is ignored.
                If Not menuGroup.Item(sPrefix & NAME) Is Nothing Then
                    menuGroup.Item(sPrefix & NAME).Unload()
                End If
            Catch

            End Try
            For Each ext As String In {".mnr", "en.mnr", "_light.mnr", "en_light.mnr"}
                File.Delete(Path.Combine(FOLDER, sPrefix & NAME & ext))
                If SUPPORTFOLDER <> "" Then
                    File.Delete(Path.Combine(SUPPORTFOLDER, sPrefix & NAME & ext))
                    ' The same .cuix path is deleted on each pass over the extensions; after the
                    ' first pass there is nothing left to delete.
                    File.Delete(Path.Combine(SUPPORTFOLDER, sPrefix & NAME & ".cuix"))
                End If
            Next
        Next
        ' Loading runs only when FileName exists. If Load throws, MenuGroupName stays Nothing, and
        ' the two steps below throw inside their own Try blocks and do nothing.
        If FIF.Exists Then
            MenuGroupName = Nothing
            Try
                MenuGroupName = menuGroup.Load(FileName)
            Catch
            End Try

            Try
                ' Inserting at index menuBar.Count puts the group's first menu at the end of the
                ' menu bar.
                MenuGroupName.Menus.InsertMenuInMenuBar(MenuGroupName.Menus.Item(0).Name, menuBar.Count)
            Catch
            End Try

            Try
                MenuGroupName.Toolbars.Item(0).Visible = True
            Catch
            End Try
        End If
    End Sub

    ''' <summary>
    ''' True only if a TCP connection to port 80 on a public host succeeds. Connect blocks until it
    ''' succeeds or the system times out, and the Using closes the client either way.
    ''' </summary>
    Public Function FireWallIsOpen() As Boolean
        Using client = New System.Net.Sockets.TcpClient()
            Try
                client.Connect("www.example.com", 80)
                Return True
            Catch
                Return False
            End Try
        End Using
    End Function

    ''' <summary>
    ''' STAThread is needed for the Windows Forms dialogs shown below.
    ''' </summary>
    <STAThread>
    Public Sub Main()

        Try
            Dim command As String() = CyretiaIO.GetCommand()
            If command(0) = "" Then
                ' ver picks the branch that runs; with 1, FormReg2 is shown as a modal dialog.
                Dim ver As Integer = 1
                Select Case ver
                    Case 1
                        Using f As New FormReg2()
                            f.ShowDialog()
                        End Using
                    Case 2

                        Dim licc As New Licence3("", "F:/temp/C3DRENESG4_2018.dll", "C3DRENESG4", "C3DRENESG4", 9310, "Civil3D", "23.1", "demo_", My.Resources.alignments)
                        MsgBox("valida=" & licc.Valida())
                    Case 3
                        Dim i As CyretiaIO = GetCyretiaClientIO()
                        Dim dados As String() = i.GetSyncResponse("refereceeditor", LANG)
                        MsgBox("clicou " & Join(dados, " , "))
                    Case 4
                        Dim i As CyretiaIO = GetCyretiaClientIO()
                        Dim dados As String() = i.GetSyncResponse("navigate", LANG, Galrivio2HelpFile(LANG), "registro.html", "proceq.php")
                        If dados(0) = CyretiaIO.Cancel Then
                            MsgBox("cancel")
                            Exit Sub
                        End If
                        MsgBox(Text.Encoding.Default.GetString(Convert.FromBase64String(dados(1))))
                    Case 5
                        Dim form As New Form
                        Dim but As New Button With {.Dock = DockStyle.Top}
                        Dim textbox As New TextBox With {
                            .Dock = DockStyle.Fill,
                            .Multiline = True
                        }
                        form.Controls.Add(textbox)
                        form.Controls.Add(but)
                        Dim i As CyretiaIO = CyretiaIO.GetNewClient("f:/temp/galrivio2cad.exe")
                        AddHandler but.Click, Sub(ByVal sender As Object, ByVal e As System.EventArgs)
                                                  i.Send("streetview")
                                                  i.TimerTick(Sub(dado As String())
                                                                  If dado(0) = "start" Then
                                                                      i.Send("updatemap", -25, -49, 90, 1.0)
                                                                  ElseIf dado(0) = CyretiaIO.Cancel Then
                                                                      i.StopTimer()
                                                                  End If
                                                                  textbox.Text = Join(dado, " ") & vbCrLf & textbox.Text
                                                              End Sub)
                                              End Sub
                        form.ShowDialog()
                    Case 6
                        Dim i As CyretiaIO
                        Do
                            i = CyretiaIO.GetNewClient("f:/temp/galrivio2cad.exe")

                            Dim txt = InputBox("Informe Lat,Lon", "Informe coordenadas", "-25,-49")
                            If txt = "" Then Exit Sub
                            Dim dados As String() = i.GetSyncResponse("geocodeaddress", txt & "&language=pt-BR")
                            MsgBox(dados(0))
                        Loop

                    Case 7

                        Dim i As CyretiaIO = CyretiaIO.GetNewClient("f:/temp/galrivio2cad.exe")
                        Dim dados As String() = i.GetSyncResponse("importgmmap", 650500, 7196500, False, 650000, 7196000, 651000, 7197000, True)
                        If dados(0) = CyretiaIO.Ok Then
                            i = CyretiaIO.GetNewClient("f:/temp/galrivio2cad.exe")
                            dados = i.GetSyncResponse("downloadimage", 650000, 7196000, True, "f:/teste.jpg")
                            If dados(0) = CyretiaIO.Ok Then
                                MsgBox("imagem=" & dados(1))
                            Else
                                MsgBox("cancel imagem " & String.Join(" ", dados))
                            End If
                        Else
                            MsgBox("cancel import")
                        End If
                    Case 8

                        Dim i As CyretiaIO = CyretiaIO.GetNewClient("f:/temp/galrivio2cad.exe")
                        Dim dados As String() = i.GetSyncResponse("importgmpts", 650000, 7196000, 650500, 7196500, True)
                        MsgBox(Join(dados, "|"))

                    Case 9

                        Dim Imgcliente As CyretiaIO = CyretiaIO.GetNewClient("f:/temp/ImgGPSEditor.exe")
                        Imgcliente.Send("geotagimage")
                        Dim dados As String() = Imgcliente.Looping(New String() {CyretiaIO.Ok, CyretiaIO.Cancel},
                                                                   Sub(msg As String())
                                                                       If msg(0) = "getpoint" Then
                                                                           Dim s As String = InputBox("informa x,y", "informe as coordenadas")
                                                                           If s = "" Then
                                                                               Imgcliente.Send("cancelpoint")
                                                                               Exit Sub
                                                                           End If
                                                                           Imgcliente.Send("setpoint", s.Split(","c)(0), s.Split(","c)(1))
                                                                       End If
                                                                   End Sub)
                        MsgBox("Imgcliente=" & dados(0))
                    Case 10

                        Dim s As String = ""
                        Dim pnpDevices As New Dictionary(Of String, String)

                        For Each win32_pnpEntityobject As ManagementObject In New ManagementClass("Win32_DiskDrive").GetInstances()
                            Dim pnpId As String = win32_pnpEntityobject("PnPDeviceID").ToString()
                            Dim deviceId As String = win32_pnpEntityobject("DeviceID").ToString()
                            Try
                                If Not pnpId.StartsWith("USBSTOR") Then
                                    pnpDevices(deviceId) = win32_pnpEntityobject("SerialNumber").ToString.Trim.Replace(" ", "_")
                                    Continue For
                                End If
                            Catch
                            End Try
                            Dim serie As String() = pnpId.Split("\&".ToCharArray)
                            pnpDevices(deviceId) = serie(serie.Length - 2).Trim.Replace(" ", "_")
                        Next

                        For Each logical_disk As ManagementObject In New ManagementObjectSearcher("SELECT * FROM Win32_LogicalDisk").Get()
                            For Each partition As ManagementObject In logical_disk.GetRelated("Win32_DiskPartition")
                                For Each physical_disk As ManagementObject In partition.GetRelated("Win32_DiskDrive")
                                    Dim deviceid As String = physical_disk("DeviceID").ToString
                                    s &= logical_disk("Name").ToString.Trim(":"c).ToUpper & " = " & If(pnpDevices.ContainsKey(deviceid), pnpDevices(deviceid), "") & vbCrLf

                                Next
                            Next
                        Next
                        MsgBox(s)
                    Case 11
                        Dim r As New RefEditor
                        r.ShowDialog()

                    Case Else

                End Select
            ElseIf command(0) = CyretiaIO.StartCommand Then
                ' With the start command, the process becomes a server and handles the messages
                ' passed to the callback.
                Dim io As CyretiaIO = CyretiaIO.GetNewServer

                ' Each message's first element names the request. Disconected is ignored, and
                ' names not listed fall through without action.
                io.Looping(New String() {}, Sub(msg As String())
                                                Select Case msg(0)
                                                    Case CyretiaIO.Disconected

                                                    Case "refereceeditor"
                                                        Try
                                                            ' msg(1), when present, is the language for the
                                                            ' editor; otherwise LANG is used. The reply is Ok or
                                                            ' Cancel from the dialog result, and an error is
                                                            ' shown in a box instead of ending the loop.
                                                            Using r As New RefEditor(If(msg.Count > 1, msg(1), GERAL.LANG))
                                                                io.Send(If(r.ShowDialog() = DialogResult.OK, CyretiaIO.Ok, CyretiaIO.Cancel))
                                                            End Using
                                                        Catch
                                                            MsgBox("refereceeditor: " & Err.Description)
                                                        End Try

                                                    Case "navigate"
                                                        ' FormReg2 gets the whole message and the server, so
                                                        ' it can use both while it is being built; it is
                                                        ' disposed as soon as the Using ends.
                                                        Using ex As New FormReg2(msg, io)

                                                        End Using
                                                End Select
                                            End Sub)

            End If

        Catch
            ' Any exception from reading the command or setting up the server ends here as one
            ' message box.
            MsgBox("CYRETIA: " & Err.Description)
        End Try
    End Sub
    ''' <summary>
    ''' Appends a timestamped line and swallows any error. Milliseconds are padded to three digits:
    ''' 7 becomes ".007" and 45 becomes ".045". The "en" override fixes the date format.
    ''' </summary>
    Sub logme(S As String)
        Try
            Using sw As New StreamWriter("f:/log.txt", True)
                Dim dt As Date = Now
                Dim ms As Integer = dt.Millisecond
                Using (New MyCultureOverride("en"))
                    sw.WriteLine(dt.ToString & "." & If(ms < 10, "00", If(ms < 100, "0", "")) & ms & vbTab & S)
                End Using
            End Using
        Catch
        End Try
    End Sub
End Module
