' Implements a TCP client for one device, identified by an IP and a number, and keeps one socket
' and one NetworkStream that the listening loop and the send routine share. Comunica_Catraca
' blocks in a read loop until Close sets a flag. A '$' byte makes the loop send "$" and then a
' "NN;13;" request, and a message ended by CR or a zero byte is raised as Dados_Recebidos.
' Envia_Comando pads and sends a command, then polls for the reply and raises the matching event.
' Both routines spin on FazConexao until a connection exists, and they pump Windows Forms messages
' while they wait.
Option Explicit On

Imports System.Net.Sockets
Imports System.Text
Imports System.Threading
Imports System.IO

Class clsTCP
    Dim meu_socket As Socket
    Dim stream As NetworkStream
    Dim _fechar As Boolean = False
    ''' <summary>
    ''' The constructor does not change this port, so every connection uses it, and Numero_porta
    ''' reports it.
    ''' </summary>
    Dim _porta_equip As Integer = 2051
    Dim _comando_executar As String = ""
    Dim _ip As String
    Dim _equipamento As Byte
    ''' <summary>
    ''' Holds the command as the caller passed it, before padding, so the reply can be matched
    ''' against its first five characters.
    ''' </summary>
    Dim _strComando_enviado As String
    Public Event Comando_Processado(Result As Comandos.ResultadoComando, Dados_Acesso As String)
    Public Event Dados_Recebidos(Dados As String)
    Public Event RecebeRegistrosOff(Dados As String)
    Public Event Erro_Ocorrido(Descricao As String)

    Public ReadOnly Property IP As String
        Get
            Return _ip
        End Get
    End Property

    Public ReadOnly Property Numero_porta As Integer
        Get
            Return _porta_equip
        End Get
    End Property


    Public ReadOnly Property Numero_Equipamento As Byte
        Get
            Return _equipamento
        End Get
    End Property

    ''' <summary>
    ''' Sends one ASCII command and collects the reply until a terminator byte arrives or no more
    ''' data turns up. For example, "05;13;" has 6 characters, so it is padded with '0' to 45 and
    ''' then gets CR, giving 46 bytes, while "$" is sent as it is.
    ''' </summary>
    Public Sub Envia_Comando(Dados As String)
        Threading.Thread.Sleep(150)
        _strComando_enviado = Dados

        Dim strRetorno As String = ""

        If Dados.Length > 4 And Dados.Length < 45 Then
            Dados = Dados.PadRight(45, "0"c) & vbCr
        End If
        Application.DoEvents()
        ' Retries without any limit until FazConexao reports a live socket.
        While FazConexao() = False
        End While
        If True Then
            meu_socket.Send(System.Text.Encoding.ASCII.GetBytes(Dados))
            ' VB array bounds are inclusive, so the buffer holds ReceiveBufferSize + 1 bytes.
            Dim dadosRecebidos(meu_socket.ReceiveBufferSize) As Byte
            Dim vezes As Integer = 0
            ' Polls at most 51 times at 50 ms each, about 2.5 s. If nothing arrives, the read loop
            ' below is skipped and no event is raised.
            While Not stream.DataAvailable
                If vezes > 50 Then
                    Exit While
                Else
                    vezes += 1
                    Threading.Thread.Sleep(50)
                    Application.DoEvents()
                End If
            End While
            vezes = 0
            While stream.DataAvailable
                Array.Clear(dadosRecebidos, 0, dadosRecebidos.Length)
                stream.Read(dadosRecebidos, 0, dadosRecebidos.Length)
                For i = 0 To dadosRecebidos.Length - 1
                    ' Zero bytes are skipped, so the cleared tail of the buffer after the bytes
                    ' actually read adds nothing.
                    If dadosRecebidos(i) <> Nothing Then
                        strRetorno = strRetorno & Chr(dadosRecebidos(i))
                        ' A terminator ends all reading at once, and any bytes after it in the
                        ' buffer are dropped.
                        If dadosRecebidos(i) = &H24 Or dadosRecebidos(i) = &HAA Then
                            Exit While
                        End If
                    End If
                Next
                Threading.Thread.Sleep(150)
                If stream.DataAvailable = False Then
                    Threading.Thread.Sleep(150)
                End If
            End While

            ' Characters 3 to 4 of the sent data pick the event. For "05;13;..." they are "13", so
            ' the reply goes to RecebeRegistrosOff. Any other reply is reported only when its
            ' first five characters equal those of the command.
            If strRetorno.Length > 4 AndAlso Dados.Length > 4 Then
                If Dados.Substring(3, 2) = "13" Then
                    RaiseEvent RecebeRegistrosOff(strRetorno)
                ElseIf _strComando_enviado.Substring(0, 5) = strRetorno.Substring(0, 5) Then
                    RaiseEvent Comando_Processado(Comandos.ResultadoComando.Ok, strRetorno)
                End If
            End If

        Else
            RaiseEvent Erro_Ocorrido("Sem permissão de envio para o destino.")
        End If

    End Sub

    Sub New(Ip As String, Equipamento As Byte)
        _ip = Ip
        _equipamento = Equipamento
    End Sub

    ''' <summary>
    ''' Only sets the flag. The listening loop notices it within about 10 ms while idle and then
    ''' closes the socket.
    ''' </summary>
    Public Sub Close()
        _fechar = True
    End Sub
    ''' <summary>
    ''' Blocks the caller until Close is called, rebuilding the message from each incoming chunk.
    ''' </summary>
    Public Sub Comunica_Catraca()

Inicio:
        Try
            While FazConexao() = False
            End While
            Dim Processa As Boolean = False
            While _fechar = False
                ' Waits until data arrives or Close is called.
                While Not stream.DataAvailable AndAlso Not _fechar
                    Application.DoEvents()
                    Thread.Sleep(10)
                End While
                If _fechar Then Exit While
                'Espera Chegada de reposta completa

                Dim dadosRecebidos(meu_socket.ReceiveBufferSize) As Byte
                ' Reset for each burst of data, so a message does not carry over between bursts.
                Dim strRetorno As String = ""

                While stream.DataAvailable
                    Array.Clear(dadosRecebidos, 0, dadosRecebidos.Length)
                    stream.Read(dadosRecebidos, 0, dadosRecebidos.Length)
                    Application.DoEvents()
                    Processa = False
                    For i = 0 To dadosRecebidos.Length - 1
                        ' &H24 is '$' in ASCII. It starts the request sequence, and the device
                        ' number is formatted with two digits, so 5 becomes "05;13;".
                        ' Envia_Comando reads the reply to that request and raises
                        ' RecebeRegistrosOff.
                        If dadosRecebidos(i) = &H24 Then
                            Processa = False
                            Call Envia_Comando("$") ' Envia Início de comando para catraca
                            Threading.Thread.Sleep(150)
                            Application.DoEvents()
                            Envia_Comando(_equipamento.ToString("00") & ";13;") ' Envia Comando para Enviar dados
                            Exit For
                        ElseIf (dadosRecebidos(i) = &HD Or dadosRecebidos(i) = &H0) Then
                            Processa = True
                            Exit For
                        Else
                            strRetorno = strRetorno & Chr(dadosRecebidos(i))
                        End If
                    Next
                    ' Up to four 150 ms waits, about 600 ms in all, give later bytes a chance to
                    ' arrive before the burst is treated as finished.
                    If stream.DataAvailable = False Then
                        Threading.Thread.Sleep(150)
                    End If
                    Application.DoEvents()


                    If stream.DataAvailable = False Then
                        Threading.Thread.Sleep(150)
                    End If
                    Application.DoEvents()
                    If stream.DataAvailable = False Then
                        Threading.Thread.Sleep(150)
                    End If
                    Application.DoEvents()
                    If stream.DataAvailable = False Then
                        Threading.Thread.Sleep(150)
                    End If
                    Application.DoEvents()

                End While

                ' Raised only when the last chunk processed contained a terminator.
                If Processa = True Then
                    RaiseEvent Dados_Recebidos(strRetorno)
                End If
            End While

            meu_socket.Close()
            System.GC.Collect()
        Catch ex As Exception
            ' Any failure is logged and listening starts again from the top.
            My.Application.Grava_Log_Erro(New Exception("ONLINE - Erro ocorrido em tempo de execução." & vbNewLine & ex.Message, ex.InnerException))
            ' Starts again from the top, and FazConexao keeps the socket if it is still connected.
            GoTo Inicio
        End Try

    End Sub

    ''' <summary>
    ''' Creates and connects a new socket when there is none or the current one reports
    ''' disconnected, and returns its Connected state. A socket that is still connected is reused
    ''' and gives True.
    ''' </summary>
    Private Function FazConexao() As Boolean
        Try
            Dim conectou As Boolean = False
            Dim vezes As Integer = 0
            Dim executa As Boolean

            If IsNothing(meu_socket) Then executa = True
            If Not IsNothing(meu_socket) AndAlso meu_socket.Connected = False Then
                executa = True
            End If
            If executa Then
                If Not IsNothing(meu_socket) Then meu_socket.Close()
                meu_socket = New System.Net.Sockets.Socket(System.Net.Sockets.AddressFamily.InterNetwork, System.Net.Sockets.SocketType.Stream, System.Net.Sockets.ProtocolType.IP)
                meu_socket.Connect(_ip, _porta_equip)
                Thread.Sleep(150)
                stream = New NetworkStream(meu_socket)
                conectou = meu_socket.Connected
                FazConexao = conectou
                Exit Function
            End If
            If conectou Then
                If Not IsNothing(meu_socket) AndAlso meu_socket.Connected Then
                    FazConexao = True
                    Exit Function
                End If
            Else
                If meu_socket.Connected Then
                    FazConexao = True
                    Exit Function
                Else
                    FazConexao = False
                    Exit Function
                End If
            End If
        Catch ex As SocketException
            ' A failed connect returns False, so the callers' While loops try again.
            FazConexao = False
        Catch ex As Exception
        End Try
    End Function

End Class
