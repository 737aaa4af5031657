' Lets a client program and a helper process it starts exchange text messages through values of
' the registry key returned by Galrivio2Key. GetNewClient starts the helper with a command line of
' StartCommand, the client's process id and a channel, joined by Separator, and the helper reads
' them back through GetNewServer. Each side then writes to the other's value name built from that
' channel. Send waits until the previous message has been consumed, then writes a tick-stamped
' one. The receiver polls its own value, deletes it and queues the message for a polling loop
' (Looping, GetSyncResponse) or a Windows Forms timer (TimerTick), and a remote process that has
' exited counts as a disconnect.
Imports System
Imports System.Diagnostics
Imports System.Windows.Forms
Imports Microsoft.Win32
Imports Microsoft.VisualBasic.FileIO
Imports System.Linq

Public NotInheritable Class CyretiaIO

    Public Shared Function GetNewClient(executavel As String) As CyretiaIO

        ' The channel is the current tick count, so each client gets its own pair of value names;
        ' serverId starts at 0 and the constructor replaces it with the started helper's id.
        Return New CyretiaIO(CyretiaIOMode.Client, Process.GetCurrentProcess().Id, 0, executavel, Now.Ticks)

    End Function

    Public Shared Function GetNewServer() As CyretiaIO

        ' Expects the command line built in the constructor: element 0 is StartCommand, element 1
        ' the client's process id and element 2 the channel; a missing element or a non-numeric id
        ' throws here.
        Dim partes As String() = Command().Split(CChar(Separator))
        Dim clientId As Integer = CInt(partes(1))
        Dim serverId As Integer = Process.GetCurrentProcess().Id
        Dim canal As String = partes(2)

        Return New CyretiaIO(CyretiaIOMode.Server, clientId, serverId, "", canal)

    End Function

    Public Overrides Function ToString() As String

        Dim remoteId As Integer = If(_mode = CyretiaIOMode.Client, _serverId, _clientId)


        Return _mode.ToString() & " " & Process.GetProcessById(remoteId).ProcessName & " " & CStr(remoteId)

    End Function

    Public Sub Send(ParamArray dados As Object())

        Dim destino As String = If(_mode = CyretiaIOMode.Client, _server, _client)

        ' Blocks while the previous message is still in the destination value, because only the
        ' receiver's DeleteLastMsg empties it. If the remote process is gone, it returns without
        ' writing.
        Do

            If IsDisconect() Then Return

            Dim recebe As String = GetMsgFromRegistry(destino)

            If recebe = "" Then Exit Do

            Espera()

        Loop

        Using New MyCultureOverride("en")

            ' The tick prefix makes repeated sends of the same data distinct messages. Example:
            ' Send("Run", 5) writes the ticks, Run and 5 joined by Separator.
            Dim msg As String = Now.Ticks _
                                & Separator _
                                & String.Join(Separator, Array.ConvertAll(dados, Function(d) d.ToString()))

            Galrivio2Key().SetValue(destino, msg)

        End Using

    End Sub


    Public Function IsDisconect() As Boolean

        Dim remoteId As Integer = If(_mode = CyretiaIOMode.Client, _serverId, _clientId)

        ' 0 means no remote id is known, which is treated as still connected.
        If remoteId = 0 Then Return False

        Try

            If Process.GetProcessById(remoteId).HasExited Then

                Return True

            End If

        Catch

            ' GetProcessById throws when no process has that id, and that counts as a
            ' disconnect. Mono may instead still return the ended process, with HasExited set.
            Return True

        End Try

        Return False

    End Function

    Public Delegate Sub CyretiaIODelegate(dados As String())

    Public ReadOnly _clientId As Integer
    Private ReadOnly _serverId As Integer
    Private ReadOnly _client As String
    Private ReadOnly _server As String
    Private ReadOnly _mode As CyretiaIOMode
    ''' <summary>
    ''' Raw messages, oldest first. _loopMsgList is filled only while DoLooping runs, and
    ''' _tickMsgList only while a timer exists.
    ''' </summary>
    Private ReadOnly _loopMsgList As New List(Of String)
    Private ReadOnly _tickMsgList As New List(Of String)

    Private _isLooping As Boolean = False
    Private _timer As Timer = Nothing

    Public Shared ReadOnly Ok As String = "CyretiaIO_OK"
    Public Shared ReadOnly Cancel As String = "CyretiaIO_Cancel"
    Public Shared ReadOnly StartCommand As String = "CyretiaIO_Start"
    Public Shared ReadOnly Disconected As String = "CyretiaIO_Disconnected"
    ''' <summary>
    ''' Character 1 separates the fields of both command lines and messages, so a field that
    ''' contains it is split apart.
    ''' </summary>
    Public Shared ReadOnly Separator As String = ChrW(1)


    Public Shared Function GetCommand() As String()

        Return Command().Split(CChar(Separator))

    End Function

    Public Function Looping(palavraSaida As String(), callBack As CyretiaIODelegate) As String()

        Return DoLooping(palavraSaida, False, callBack)

    End Function

    Public Sub StopTimer()

        _loopMsgList.Clear()
        If _timer IsNot Nothing Then

            _timer.Stop()

            _timer.Dispose()
            _timer = Nothing
            Desconectar()

        End If

    End Sub

    Private Sub GetMessage()

        Dim key As String = If(_mode = CyretiaIOMode.Client, _client, _server)

        ' When the remote has exited, a stamped Disconected message is queued in place of a
        ' registry read.
        Dim msg As String = If(IsDisconect(), Now.Ticks & Separator & Disconected, GetMsgFromRegistry(key))

        ' Deleting the value is what lets the other side's Send write its next message. A missing
        ' value makes DeleteValue throw, which DeleteLastMsg ignores.
        DeleteLastMsg(key)

        If msg <> "" Then

            If _timer IsNot Nothing Then

                If _tickMsgList.Count = 0 OrElse
                        (_tickMsgList.Count > 0 AndAlso _tickMsgList.Last() <> msg) Then

                    _tickMsgList.Add(msg)

                End If

            End If

            If _isLooping Then

                If _loopMsgList.Count = 0 OrElse
                        (_loopMsgList.Count > 0 AndAlso _loopMsgList.Last() <> msg) Then

                    _loopMsgList.Add(msg)

                End If

            End If

        End If

    End Sub

    ''' <summary>
    ''' Takes the oldest message, splits it on Separator, trims each field and drops the leading
    ''' tick stamp. Example: ticks, " Run ", "5" gives {"Run", "5"}.
    ''' </summary>
    Private Function GetFirstMessage(lista As List(Of String)) As String()

        Dim recebe As String

        ' A gone remote takes precedence over queued messages, which are discarded.
        If IsDisconect() Then

            lista.Clear()
            Return {Disconected}

        ElseIf lista.Count = 0 Then

            ' {""} means nothing was received, so callers can always read element 0.
            Return {""}

        Else

            recebe = lista.First()
            lista.Remove(recebe)


            Dim partes As New List(Of String)(Array.ConvertAll(recebe.Split(CChar(Separator)), Function(a) a.Trim))
            partes.RemoveAt(0)

            Return partes.ToArray()

        End If

    End Function

    Public Sub TimerTick(callBack As CyretiaIODelegate)

        ' A Windows Forms timer raises Tick on the UI thread, so this polling needs a running
        ' message loop.
        _timer = New Timer() With {
            .Interval = 100
            }
        AddHandler _timer.Tick,
            Sub()
                GetMessage()

                Dim recebe As String() = GetFirstMessage(_tickMsgList)

                ' StopTimer runs first, so the callback receives the Disconected array after the
                ' timer is gone and, in client mode, after the helper has been killed.
                If recebe(0) = Disconected Then

                    StopTimer()

                End If

                If recebe(0) <> "" Then callBack(recebe)

            End Sub
        _timer.Start()

    End Sub

    Public Function GetSyncResponse(ParamArray dados As Object()) As String()

        Send(dados)
        ' forceSair makes DoLooping return the first non-empty message received after this Send as
        ' the reply.
        Return DoLooping({}, True, Nothing)


    End Function

    Private Function DoLooping(palavraSaida As String(), forceSair As Boolean, callBack As CyretiaIODelegate) As String()

        Try
            _isLooping = True


            Dim recebe As String()
            Do
                GetMessage()

                recebe = GetFirstMessage(_loopMsgList)

                ' An empty string in palavraSaida ends the loop on the first poll that finds
                ' nothing.
                If {Disconected}.Contains(recebe(0)) OrElse
                    palavraSaida.Contains(recebe(0)) Then Exit Do

                If recebe(0) <> "" Then

                    If forceSair Then
                        Exit Do
                    Else
                        If callBack IsNot Nothing Then callBack(recebe)

                    End If

                End If

                Espera()

            Loop
            _isLooping = False

            ' The callback also gets the message that ended the loop. In client mode, Desconectar
            ' then ends the helper, so any finished loop closes the connection.
            If callBack IsNot Nothing Then callBack(recebe)
            Desconectar()

            Return recebe
        Catch
            ' Errors come back as an array of "error" followed by the error text.
            Return {"error", Err().Description}
        End Try


    End Function

    Private Sub New(mode As CyretiaIOMode, clientId As Integer, serverId As Integer, executavel As String, canal As String)

        _clientId = clientId
        _serverId = serverId
        ' The client reads _client and writes _server, and the server does the reverse.
        _client = "_client_" & canal
        _server = "_server_" & canal
        _mode = mode

        If mode = CyretiaIOMode.Client Then

            Dim exe As New Process()
            exe.StartInfo.FileName = executavel
            exe.StartInfo.UseShellExecute = False
            exe.StartInfo.RedirectStandardInput = True
            exe.StartInfo.RedirectStandardOutput = True
            exe.StartInfo.Arguments = StartCommand _
                                      & Separator _
                                      & clientId _
                                      & Separator _
                                      & canal
            exe.Start()

            ' Replaces the 0 passed in, so that IsDisconect, Send and Desconectar target the
            ' helper.
            _serverId = exe.Id

        End If


    End Sub

    Private Function GetMsgFromRegistry(key As String) As String

        Try

            ' A missing value yields the "" default, and a read error is also reported as "".
            Return CStr(Galrivio2Key.GetValue(key, ""))

        Catch

        End Try

        Return ""


    End Function

    Private Sub DeleteLastMsg(key As String)

        Try

            Galrivio2Key.DeleteValue(key)

        Catch

        End Try


    End Sub

    Private Sub Espera()

        Threading.Thread.Sleep(100)
        ' DoEvents keeps the window responsive while the loops poll on its thread.
        Application.DoEvents()

    End Sub

    Private Sub Desconectar()

        Try

            ' Only a client ends its helper. In a helper, _serverId holds its own id.
            If _mode = CyretiaIOMode.Client Then Process.GetProcessById(_serverId).Kill()

        Catch

        End Try
        Finalize()


    End Sub

End Class
