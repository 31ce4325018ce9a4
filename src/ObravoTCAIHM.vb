Imports System.Threading
Imports Tec_Equipamentos
Imports Comandos
Imports TecAcesso
Imports TecTiposMensagens
Imports Extensoes_WinForm.AppExtensions
Imports Obravo
Imports System.IO
Imports Equipamentos.Classes
Imports System.Net
Imports System.Net.Sockets
Imports System.Text

Public Class ObravoTCAIHM

    ''' <summary>
    ''' Serial transport. WithEvents routes its Comando_Processado, Dados_Recebidos,
    ''' RecebeRegistrosOff and Erro_Ocorrido events to the handlers below; it is only written to
    ''' when ModoComunicacao is Serial.
    ''' </summary>
    Private WithEvents objPortaCOM As New ComSerial
    ''' <summary>
    ''' TCP transport; it stays Nothing until Inicia_Comunicacao runs for TcpIP equipment, and its
    ''' events share the same handlers as the serial port.
    ''' </summary>
    Private WithEvents objTCP As clsTCP
    Private WithEvents objSender As New ESSender
    ''' <summary>
    ''' Outgoing socket to the local service. Conecta_no_Servico replaces it whenever it is
    ''' disconnected or polls readable.
    ''' </summary>
    Dim snd As Socket = New Socket(AddressFamily.InterNetwork, SocketType.Stream, ProtocolType.IP)
    ''' <summary>
    ''' Wraps the current snd and is rebuilt by Conecta_no_Servico; ProcessaAcesso writes access
    ''' requests through it.
    ''' </summary>
    Dim stream As NetworkStream
    ''' <summary>
    ''' Listener on loopback port 3109 where the service connects back with the access decision;
    ''' ProcessaAcesso starts and stops it around each request.
    ''' </summary>
    Dim sndREC As New TcpListener(IPAddress.Loopback, 3109)
    ''' <summary>
    ''' Set by Inicia_Comunicacao; every property and command builder reads the number and mode from
    ''' it.
    ''' </summary>
    Private _Equip As stuEquipamento
    Public Event Erro_Ocorrido(ByVal Descricao As String)
    Public Event Reconectando(Equipamento As Byte)
    Public Event Conectou(ByVal Equipamento As Byte)

    Public ReadOnly Property IP As String
        Get
            Return Me._Equip.IP
        End Get
    End Property

    Private _resposta_acesso() As String = {}
    Public WriteOnly Property Resposta_Acesso As String()
        Set(ByVal value As String())
            Me._resposta_acesso = value
        End Set
    End Property
    Public ReadOnly Property ModoComunicacao As Obravo.TiposComunicacao.TipoComunicacao
        Get
            Return Me._Equip.Comunicacao
        End Get
    End Property

    Public ReadOnly Property Porta As Integer
        Get
            Return Me._Equip.Porta
        End Get
    End Property

    Private _parametros As TiposParametros.tParametros
    Private _dado_enviado As String
    ''' <summary>
    ''' Stays True until ComandoProcessado first sees an answered command; while it is True,
    ''' Reconecta_Equipamento does not raise the connection-lost error.
    ''' </summary>
    Private _primeira_conexao As Boolean = True
    ''' <summary>
    ''' Direction letter of the latest access request, reused as the direction of the release
    ''' command.
    ''' </summary>
    Private _sentido_liberar As String
    ''' <summary>
    ''' Parâmetros de configuração do equipamento
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Parametros_Configuracao() As TiposParametros.tParametros
        Get
            Return Me._parametros
        End Get
        Set(ByVal value As TiposParametros.tParametros)
            Me._parametros = value
        End Set
    End Property

    Public ReadOnly Property Numero_Equipamento As Byte
        Get
            Return Me._Equip.Numero
        End Get
    End Property

    Public ReadOnly Property Dados_Equipamento As stuEquipamento
        Get
            Return _Equip
        End Get
    End Property

    ''' <summary>
    ''' Result of the latest ComandoProcessado call; Dados_Recebidos reads it after dispatch to
    ''' choose between reporting Ok and SemResposta.
    ''' </summary>
    Private _ultimo_comando As ResultadoComando

    ''' <summary>
    ''' Último comando transmitido para o equipamento
    ''' </summary>
    Public ReadOnly Property Resposta_Ultimo_Comando As ResultadoComando
        Get
            Return _ultimo_comando
        End Get
    End Property


    Public Sub Enviar_Rele_Auxiliar(ByVal Tempo As Byte)

        ' Command 06 with a two-digit time, e.g. equipment 3 and Tempo 5 give "03;06;05;" before
        ' Envia_Dados_Catraca pads it.
        Envia_Dados_Catraca(Me._Equip.Numero.ToString("00") & ";06;" & Tempo.ToString("00") & ";")

    End Sub

    Public Sub Bloqueia_Giro(ByVal Equipamento As Byte)

        ' Uses the deny command 03 with a fixed time of 05 and a fixed message; the number comes
        ' from the parameter, not from _Equip.
        Dim mensagem = Cfg_Mensagens("      Tempo     ", "     Esgotou    ")

        'Bloqueia Braço
        Me._dado_enviado = Equipamento.ToString("00") & ";03;05;" & mensagem.Linha1 & ";" & mensagem.Linha2 & ";00"
        Envia_Dados_Catraca(_dado_enviado)
    End Sub

    ''' <summary>
    ''' Envia o comando para o equipamento destravar um giro
    ''' </summary>
    ''' <param name="Linha1"></param>
    ''' <param name="Linha2"></param>
    ''' <param name="sentido"></param>
    ''' <param name="tempo"></param>
    ''' <remarks></remarks>
    Private Sub Enviar_Liberado(ByVal Linha1 As String, ByVal Linha2 As String, ByVal sentido As String, _
                                             ByVal tempo As Byte)
        Dim mensagem = Cfg_Mensagens(Linha1, Linha2)

        ' Release layout is number;02;direction;time;line1;line2; with both lines normalized by
        ' Cfg_Mensagens.
        _dado_enviado = Me._Equip.Numero.ToString("00") & ";02;" & sentido & ";" & tempo.ToString("00") & ";" & mensagem.Linha1 & ";" & mensagem.Linha2 & ";"
        Envia_Dados_Catraca(_dado_enviado)
    End Sub

    ''' <summary>
    ''' Envia um comando para o equipamento informando o acesso negado
    ''' </summary>
    ''' <param name="Linha1">Linha 1 para exibir no display</param>
    ''' <param name="Linha2">Linha 2 no display</param>
    ''' <param name="tempo">Tempo  para exibir a mensagem no display. [Prazo de Acesso na cadeira do WinConfig]</param>
    ''' <remarks></remarks>
    Private Sub Enviar_Negado(ByVal Linha1 As String, ByVal Linha2 As String, ByVal tempo As Byte)
        Dim mensagem = Cfg_Mensagens(Linha1, Linha2)

        ' Deny layout is number;03;time;line1;line2;00, the same shape Bloqueia_Giro sends.
        Me._dado_enviado = Me._Equip.Numero.ToString("00") & ";03;" & tempo.ToString("00") & ";" & mensagem.Linha1 & ";" & mensagem.Linha2 & ";00"
        Envia_Dados_Catraca(_dado_enviado)
    End Sub

    ''' <summary>
    ''' Replaces each accented letter with the unaccented letter at the same position in xLetrasSub,
    ''' since both strings have 45 characters in matching order. Other characters pass unchanged, so
    ''' "Ação" becomes "Acao". Empty input becomes 16 spaces.
    ''' </summary>
    Public Function Retira_Caracteres_Nao_Suportados(ByVal strAFiltrar As String) As String
        If strAFiltrar = "" Then
            strAFiltrar = StrDup(16, " ")
        End If
        Dim xLetras As String = "äáàãâÄÁÀÃÂéèêëËÉÈÊíìïÍÌÎÏóòôõöÓÒÔÕÖúùûüÚÙÛÜçÇ"
        Dim xLetrasSub As String = "aaaaaAAAAAeeeeEEEEiiiIIIIoooooOOOOOuuuuUUUUcC"
        Dim xPosicao As Integer
        Dim strRetorno As String = ""
        Dim caracter As String

        For i As Integer = 0 To strAFiltrar.Length - 1
            caracter = strAFiltrar.Substring(i, 1)
            ' InStr is 1-based and returns 0 when the character is absent, hence the test against
            ' 0 and the minus one below.
            xPosicao = InStr(xLetras, caracter)
            If xPosicao <> 0 Then
                strRetorno = strRetorno & xLetrasSub.Substring(xPosicao - 1, 1)
            Else
                strRetorno = strRetorno & caracter
            End If
        Next
        Return strRetorno
    End Function

    Private Function Cfg_Mensagens(ByVal Linha1 As String, ByVal Linha2 As String) As TecTiposMensagens.Display

        ' Shorter lines are padded to 16 characters, while longer ones are kept whole, since
        ' PadRight never truncates.
        Linha1 = Retira_Caracteres_Nao_Suportados(Linha1).PadRight(16, " ")
        Linha2 = Retira_Caracteres_Nao_Suportados(Linha2).PadRight(16, " ")
        ' Assigning to the function name sets the value the function returns.
        Cfg_Mensagens.Linha1 = Linha1
        Cfg_Mensagens.Linha2 = Linha2
    End Function

    ''' <summary>
    ''' Exibe uma mensagem fixa no equipamento.
    ''' </summary>
    ''' <param name="Linha1"></param>
    ''' <param name="Linha2"></param>
    ''' <remarks></remarks>
    Public Sub Mensagem_Virada(ByVal Linha1 As String, ByVal Linha2 As String)
        Dim mensagem = Cfg_Mensagens(Linha1, Linha2)
        ' Command 05 with sub-code 03 shows the two lines as a fixed message.
        Me.Envia_Dados_Catraca(_Equip.Numero.ToString("00") & ";05;03;" & mensagem.Linha1 & ";" & mensagem.Linha2 & ";")
    End Sub

    Public Sub Enviar_Data_Hora()
        'MANDAR ENVIAR DATA/HORA PARA O EQUIPAMENTO 
        Dim sEnviar As String

        ' Layout is day;month;two-digit year;hour;minute;00 seconds;weekday. Substring(2) keeps
        ' the last two digits of the year. DayOfWeek counts Sunday as 0, so adding 1 sends Sunday
        ' as "01" and Wednesday as "04".
        sEnviar = _Equip.Numero.ToString("00") & ";01;" & Now.Day.ToString("00") & ";" & Now.Month.ToString("00") _
                        & ";" & Now.Year.ToString.Substring(2) & ";" & Now.Hour.ToString("00") & ";" & Now.Minute.ToString("00") _
                        & ";00;" & (Now.DayOfWeek + 1).ToString("00") & ";"
        Envia_Dados_Catraca(sEnviar)

    End Sub

    Private Sub Envia_Dados_Catraca(ByVal strEnviar As String)

        ' Strings longer than 4 characters are trimmed, padded with '0' to 45 and ended with CR;
        ' e.g. "03;13;" gains 39 zeros and a CR. Strings already over 45 are not cut.
        If strEnviar.Length > 4 Then
            strEnviar = Trim(strEnviar).PadRight(45, "0") & vbCr
        End If

        ' Recorded before sending, whichever transport is used.
        Me._dado_enviado = strEnviar
        ' Every mode other than Serial goes through objTCP.
        If Me.ModoComunicacao = TiposComunicacao.TipoComunicacao.Serial Then
            objPortaCOM.Envia_Comando(strEnviar)
        Else
            objTCP.Envia_Comando(strEnviar)
        End If

    End Sub

    ''' <summary>
    ''' Handles both transports' Comando_Processado and is also called directly by Dados_Recebidos.
    ''' SemResposta triggers the reconnect sequence; any other result ends the first-connection
    ''' state and raises Conectou.
    ''' </summary>
    Private Sub ComandoProcessado(ByVal Result As ResultadoComando, ByVal Dados_Comando As String) Handles objPortaCOM.Comando_Processado, objTCP.Comando_Processado
        Me._ultimo_comando = Result

        If Result = ResultadoComando.SemResposta Then
            RaiseEvent Reconectando(_Equip.Numero)

            Reconecta_Equipamento()

            ' Lets pending window messages run while this handler is still inside the reconnect
            ' sequence.
            Application.DoEvents()

        Else
            _primeira_conexao = False
            ' "G;x" is the form Dados_Recebidos builds for a confirmed turn, so index 2 is the
            ' direction; e.g. "G;E" on equipment 1 sends "TECIHM GIROU;E;01" to the service.
            If Dados_Comando.Length > 0 AndAlso Dados_Comando.Substring(0, 1) = "G" Then

                Dim sAcesso As String = "TECIHM GIROU;" & Dados_Comando.Substring(2, 1) & ";" & Me._Equip.Numero.ToString("00")

                ' Connects first when no access request has yet, or the service closed the connection.
                Conecta_no_Servico()
                Me.snd.Send(Encoding.ASCII.GetBytes(sAcesso))

            End If

            RaiseEvent Conectou(_Equip.Numero)

        End If


    End Sub
    Private Delegate Sub dlgReconecta(ByVal equipamento As Byte)
    ''' <summary>
    ''' Raises Conectou with the first two characters whenever they parse as a byte. On serial, a
    ''' buffer containing "$" runs reconnect, an offline-record request and another reconnect, with
    ''' pauses between them. Otherwise the buffer is dispatched on its command code, and any parse
    ''' failure, including buffers too short for Substring, is logged by the Catch.
    ''' </summary>
    Private Sub Dados_Recebidos(ByVal sBuffer As String) Handles objPortaCOM.Dados_Recebidos, objTCP.Dados_Recebidos

        If sBuffer.Length > 1 Then
            If Byte.TryParse(sBuffer.Substring(0, 2), Nothing) Then
                RaiseEvent Conectou(Byte.Parse(sBuffer.Substring(0, 2)))
            End If
        End If

        If _Equip.Comunicacao = TiposComunicacao.TipoComunicacao.Serial AndAlso sBuffer.Contains("$") Then

            ' -------------------- USAR NO EQUIP VELHO... -----------------------
            Reconecta_Equipamento()
            Thread.Sleep(150)
            Verifica_Registros_Off(Me._Equip.Numero)

            Thread.Sleep(200)

            Reconecta_Equipamento()

        Else

            Try
                ' Characters 3–4 hold the command code, e.g. "01;XX;..." with XX compared against
                ' the tComandoEnvia values.
                Select Case CInt(sBuffer.Substring(3, 2))
                    Case tComandoEnvia.ColetaDados
                        Recebe_Registros_Off(sBuffer)
                        Reconecta_Equipamento()

                    Case tComandoEnvia.AcessoOnline   'Acesso
                        ProcessaAcesso(sBuffer)

                    ' Character 6 "G" means the arm turned and character 8 is the direction; any
                    ' other value blocks the arm and reports "X".
                    Case tComandoEnvia.ConfirmacaoAcesso
                        If sBuffer.Substring(6, 1) = "G" Then
                            ComandoProcessado(ResultadoComando.Ok, "G;" & sBuffer.Substring(8, 1))
                        Else
                            Bloqueia_Giro(Me._Equip.Numero)
                            ComandoProcessado(ResultadoComando.Ok, "X")
                        End If

                End Select

                ' Reports once more with the whole buffer, so Conectou is raised again on Ok. If
                ' the last stored result was SemResposta, the reconnect sequence runs instead.
                If Me._ultimo_comando = ResultadoComando.Ok Then
                    ComandoProcessado(ResultadoComando.Ok, sBuffer)
                Else
                    ComandoProcessado(ResultadoComando.SemResposta, sBuffer)
                End If
            Catch ex As Exception
                My.Application.Grava_Log_Erro(ex)
            End Try

        End If

    End Sub

    ''' <summary>
    ''' Parses fixed positions: 0–1 terminal, 3–4 command, 6 channel digit, 9–24 a 16-character
    ''' badge, 26 direction, 28–29 day, 31–32 month, 34–35 year, 37–38 hour and 40–41 minute.
    ''' Buffers longer than 47 are rejected. Parse errors here sit outside the Try below, so they
    ''' reach the Catch in Dados_Recebidos.
    ''' </summary>
    Private Sub ProcessaAcesso(ByVal sAcesso As String)
        If sAcesso.Length > 47 Then
            RaiseEvent Erro_Ocorrido("Recebidos dados excedentes: " & sAcesso)
            Exit Sub
        End If

        Dim acesso As Dados_Acesso

        acesso.Numero_Terminal = Byte.Parse(sAcesso.Substring(0, 2))
        acesso.Comando = Byte.Parse(sAcesso.Substring(3, 2))

        ' A channel digit outside 0–3 leaves Canal_Acesso at its default, and a non-digit throws.
        Select Case Integer.Parse(sAcesso.Substring(6, 1))
            Case 0
                acesso.Canal_Acesso = TiposParametros.tCanal_Acesso.Teclado
            Case 1
                acesso.Canal_Acesso = TiposParametros.tCanal_Acesso.Barras
            Case 2
                acesso.Canal_Acesso = TiposParametros.tCanal_Acesso.Proximidade
            Case 3
                acesso.Canal_Acesso = TiposParametros.tCanal_Acesso.Biometria
        End Select

        acesso.Cracha = sAcesso.Substring(9, 16)
        acesso.Sentido = sAcesso.Substring(26, 1)
        acesso.Dia = sAcesso.Substring(28, 2)
        acesso.Mes = sAcesso.Substring(31, 2)
        acesso.Ano = sAcesso.Substring(34, 2)
        acesso.Hora = Byte.Parse(sAcesso.Substring(37, 2))
        acesso.Minuto = Byte.Parse(sAcesso.Substring(40, 2))
        acesso.Segundo = 0

        _sentido_liberar = acesso.Sentido

        If acesso.Comando = tComandoEnvia.AcessoOnline Then
            'Requisição de acesso!!
            Dim dataAcesso As Date = Now

            ''Aqui solicitar acesso ao Servico
            Dim sEACESSO As String
            Dim nSentido As Byte
            ' Only "E" maps to 1; every other direction is sent as 2.
            If acesso.Sentido = "E" Then
                nSentido = 1
            Else
                nSentido = 2
            End If
            Dim eACESSO As Byte()

            Dim objServidor As TcpClient
            Dim sR As String
            Dim resp As String()
            Dim pResposta() As Byte
            Dim networkStream As NetworkStream

            Try
                ' The listener starts before the request is written, so the service's callback to
                ' port 3109 can be accepted.
                sndREC.Start()

                ' Loops with no delay until the service accepts, blocking this handler meanwhile.
                If Not snd.Connected OrElse snd.Poll(0, SelectMode.SelectRead) Then
                    Do Until Conecta_no_Servico()

                    Loop
                End If
                ' Request is "TECIHM;nn;badge;dd/mm/yy;h:m;dir". Hora and Minuto are bytes joined
                ' without a format, so 9:05 is sent as "9:5".
                sEACESSO = "TECIHM;" & acesso.Numero_Terminal.ToString("00") & ";" & _
                       acesso.Cracha & ";" & acesso.Dia & "/" & acesso.Mes & "/" & acesso.Ano & _
                       ";" & acesso.Hora & ":" & acesso.Minuto & ";" & nSentido
                eACESSO = Encoding.ASCII.GetBytes(sEACESSO)
                stream.Write(eACESSO, 0, eACESSO.Length)

                ' Blocks until the service connects back, then does a single Read of up to
                ' ReceiveBufferSize bytes. The array is one byte larger because VB array bounds
                ' are inclusive, and unused bytes decode as NUL characters in sR.
                objServidor = sndREC.AcceptTcpClient
                networkStream = objServidor.GetStream

                pResposta = New Byte(objServidor.ReceiveBufferSize) {}

                networkStream.Read(pResposta, 0, objServidor.ReceiveBufferSize)
                sR = System.Text.Encoding.ASCII.GetString(pResposta)

                networkStream.Close()
                networkStream.Dispose()
                networkStream = Nothing

                objServidor.Close()
                objServidor = Nothing

                sndREC.Stop()


                ' Only a reply containing CR is acted on. After splitting on ';', field 1 "1"
                ' releases and anything else denies, fields 2 and 3 are the display lines, field 0
                ' is ignored, and the time is fixed at 5. Fewer than four fields throw into the
                ' Catch.
                If sR.Contains(vbCr) Then
                    resp = sR.Split(";"c)


                    If resp(1) = "1" Then
                        'Envia liberado para o Equipamento
                        Enviar_Liberado(resp(2), resp(3), Me._sentido_liberar, 5)
                    Else
                        'Envia negado para o Equipamento
                        Enviar_Negado(resp(2), resp(3), 5)
                    End If
                End If

                GC.Collect()

            Catch ex As Exception
                If objServidor IsNot Nothing Then objServidor.Close()
                sndREC.Stop()
                RaiseEvent Erro_Ocorrido("Erro ao solicitar um acesso ao Serviço Online.")
                Exit Sub
            End Try


        End If

    End Sub
    ''' <summary>
    ''' Connects at most once per call, on a new socket, and returns False on any exception. The
    ''' service writes nothing on this connection, so a socket that polls readable was closed by it.
    ''' Callers retry in a loop with no delay, blocking until the service accepts.
    ''' </summary>
    Private Function Conecta_no_Servico() As Boolean
        Try
            If snd.Connected AndAlso Not snd.Poll(0, SelectMode.SelectRead) Then
                Return True
            Else
                snd.Close()
                ' A closed Socket cannot reconnect, so each attempt uses a new one.
                snd = New Socket(AddressFamily.InterNetwork, SocketType.Stream, ProtocolType.IP)
                snd.Connect("127.0.0.1", 3103)
                ' Rebuilt so ProcessaAcesso always writes on the current socket.
                stream = New NetworkStream(snd)
                Return snd.Connected
            End If
        Catch ex As Exception
            Return False
        End Try
    End Function


    ''' <summary>
    ''' Builds command 07 from the settings, mapping each reader's direction to E, S or I; only
    ''' Barras also allows C for Controlado. Flags and enums are sent as their integer values. It
    ''' goes straight to the transport, so there is no 45-character padding or CR, and _dado_enviado
    ''' is left unchanged.
    ''' </summary>
    Public Sub Envia_Configuracoes(ByVal stuConfig As TiposParametros.tParametros)
        'Definição dos sentidos do Teclado e Sensores
        Dim Comando As String = String.Empty
        Dim strSentidoTeclado As String = String.Empty
        Dim strSentidoSensorProximidade As String = String.Empty
        Dim strSentidoSensorBiometria As String = String.Empty
        Dim strSentidoBarras As String = String.Empty
        ' The turn direction is "E" unless the settings choose Direita_Para_Esquerda, which sends
        ' "D".
        Dim strSentidoGirador As String = "E"

        Select Case stuConfig.Sentido_Teclado
            Case TiposParametros.tSentido.Entrada
                strSentidoTeclado = "E"
            Case TiposParametros.tSentido.Saida
                strSentidoTeclado = "S"
            Case Else
                strSentidoTeclado = "I"
        End Select

        Select Case stuConfig.Sentido_Proximidade
            Case TiposParametros.tSentido.Entrada
                strSentidoSensorProximidade = "E"
            Case TiposParametros.tSentido.Saida
                strSentidoSensorProximidade = "S"
            Case Else
                strSentidoSensorProximidade = "I"
        End Select

        Select Case stuConfig.Sentido_Biometrico
            Case TiposParametros.tSentido.Entrada
                strSentidoSensorBiometria = "E"
            Case TiposParametros.tSentido.Saida
                strSentidoSensorBiometria = "S"
            Case Else
                strSentidoSensorBiometria = "I"
        End Select

        Select Case stuConfig.Sentido_Barras
            Case TiposParametros.tSentido.Entrada
                strSentidoBarras = "E"
            Case TiposParametros.tSentido.Saida
                strSentidoBarras = "S"
            Case TiposParametros.tSentido.Controlado
                strSentidoBarras = "C"
            Case Else
                strSentidoBarras = "I"
        End Select

        If stuConfig.Sentido_Giro_Entrada = TiposParametros.tSentido_Giro_Entrada.Direita_Para_Esquerda Then
            strSentidoGirador = "D"
        End If
        'FIM DA Definição dos sentidos do Teclado e Sensores
        Comando = Me._Equip.Numero.ToString("00") & ";07;" & CInt(stuConfig.Leitor_Teclado) & ";" & strSentidoTeclado & _
                  ";" & CInt(stuConfig.Leitor_Barras) & ";" & strSentidoBarras & ";" & CInt(stuConfig.Leitor_Proximidade) & _
                  ";" & strSentidoSensorProximidade & ";" & CInt(stuConfig.Leitor_Biometrico) & ";" & _
                  strSentidoSensorBiometria & ";" & strSentidoGirador & ";" & CInt(stuConfig.Padrao_Codigo_Barras) & ";" & _
                  stuConfig.Quantidade_Digitos.ToString("00") & ";" & stuConfig.Senha_Equipamento & ";" & CInt(stuConfig.Bloquear_Braco_Quando_Conexao_Inoperante) & ";" & _
                  CInt(stuConfig.Bloquear_Braco_Quando_Memoria_Cheia) & ";" & stuConfig.Tempo_Acesso_Sem_Conexao.ToString("00") & ";" & CInt(stuConfig.Usar_Urna)


        If Me._Equip.Comunicacao = TiposComunicacao.TipoComunicacao.Serial Then

            objPortaCOM.Envia_Comando(Comando)
        Else

            objTCP.Envia_Comando(Comando)

        End If

        ' Pauses 200 ms after sending before returning to the caller.
        System.Threading.Thread.Sleep(200)

    End Sub

    Private Sub objPortaCOM_Erro_Ocorrido(ByVal Descricao As String) Handles objPortaCOM.Erro_Ocorrido, objTCP.Erro_Ocorrido
        RaiseEvent Erro_Ocorrido(Descricao)

    End Sub

    ''' <summary>
    ''' Raises Reconectando and, once a command has been answered, an error. It then sends "$" plus
    ''' CR directly to the transport, skipping the padding, waits 200 ms before and 700 ms after,
    ''' and resends the date and time.
    ''' </summary>
    Private Sub Reconecta_Equipamento()
        Dim sEnviar As String

        'Update do evento.. 07/01/2014
        RaiseEvent Reconectando(_Equip.Numero)


        If Me._primeira_conexao = False Then
            RaiseEvent Erro_Ocorrido("Queda de comunicação com o equipamento: " & Me._Equip.Numero.ToString())
        End If

        sEnviar = "$" & Chr(13)
        Thread.Sleep(200)

        If Me._Equip.Comunicacao = TiposComunicacao.TipoComunicacao.Serial Then
            objPortaCOM.Envia_Comando(sEnviar)
        Else
            objTCP.Envia_Comando(sEnviar)
        End If

        Thread.Sleep(700)

        Enviar_Data_Hora()
    End Sub

    ''' <summary>
    ''' Takes the equipment and opens its communication. Over TcpIP this does not return while
    ''' connected, so callers run it on a thread of its own.
    ''' </summary>
    Public Sub Inicia_Comunicacao(ByVal Equipamento As stuEquipamento)
        ' Stored before the transport starts, because the event handlers read the number and mode
        ' from _Equip.
        Me._Equip = Equipamento
        If Equipamento.Comunicacao = TiposComunicacao.TipoComunicacao.TcpIP Then
            objTCP = New clsTCP(Equipamento.IP, Equipamento.Numero)
            objTCP.Comunica_Catraca()
        Else
            objPortaCOM.Numero_porta = Equipamento.Porta
            objPortaCOM.Numero_Equipamento = Equipamento.Numero
            objPortaCOM.Abre_Porta()
        End If
    End Sub

    Public Sub Parar_Comunicacao()
        ' Closes whichever transport the stored mode selected, so it expects Inicia_Comunicacao to
        ' have run.
        If Me._Equip.Comunicacao = TiposComunicacao.TipoComunicacao.TcpIP Then
            objTCP.Close()


        Else
            objPortaCOM.Close()
        End If
    End Sub
    Public Sub Verifica_Registros_Off(ByVal Equipamento As Byte)
        ' Command 13 asks for offline records, which come back through RecebeRegistrosOff or the
        ' ColetaDados branch.
        Envia_Dados_Catraca(Equipamento.ToString("00") & ";13;")
    End Sub
    ''' <summary>
    ''' Handles both transports' RecebeRegistrosOff and is also called from the ColetaDados branch.
    ''' Buffers under 30 characters only trigger a reconnect. Each record is a 30-character block:
    ''' badge 0–15, day 16–17, month 18–19, year 20–21, hour 22–23, minute 24–25, channel 28 and
    ''' direction 29.
    ''' </summary>
    Private Sub Recebe_Registros_Off(ByVal Registros As String) Handles objPortaCOM.RecebeRegistrosOff, objTCP.RecebeRegistrosOff
        Try


            If Registros.Length < 30 Then
                Me.Reconecta_Equipamento()
                Exit Sub
            End If

            Dim reqOFF() As String = {}
            Dim inicioOff As Byte
            inicioOff = Registros.LastIndexOf(";"c)
            Dim item As Integer = 0
            Dim acesso As Dados_Acesso() = {}

            ' Blocks start after the last ';' and end before the last 'ª'. With ';' at 5 and 'ª'
            ' at 66, i runs 5 and 35, reading characters 6–35 and 36–65. With no 'ª' the bound is
            ' -3 and nothing is read.
            For i As Integer = inicioOff To Registros.LastIndexOf("ª"c) - 2 Step 30

                ' Grows both arrays by one element per record, keeping earlier entries.
                ReDim Preserve reqOFF(reqOFF.Length), acesso(acesso.Length)

                reqOFF(item) = Registros.Substring(i + 1, 30)
                With acesso(item)
                    .Numero_Terminal = Me._Equip.Numero
                    .Cracha = reqOFF(item).Substring(0, 16)
                    .Dia = reqOFF(item).Substring(16, 2)
                    .Mes = reqOFF(item).Substring(18, 2)
                    .Ano = reqOFF(item).Substring(20, 2)
                    .Hora = Byte.Parse(reqOFF(item).Substring(22, 2))
                    .Minuto = Byte.Parse(reqOFF(item).Substring(24, 2))
                    .Segundo = 0
                    .Canal_Acesso = reqOFF(item).Substring(28, 1)
                    .Sentido = reqOFF(item).Substring(29, 1)
                End With
                item += 1
            Next
            Dim s As String = ""

            ' Writes next to the startup folder's parent when the startup path ends in "TcaIHM",
            ' and in the startup folder otherwise; lines are appended.
            If Application.StartupPath.EndsWith("TcaIHM") Then
                s = "\..\"
            Else
                s = "\"
            End If
            Using arquivo As New StreamWriter(Application.StartupPath & s & "registros.txt", True)
                For i As Integer = 0 To acesso.Length - 1
                    With acesso(i)
                        ' Line format: date, time with seconds 00, direction, badge left-padded with
                        ' zeros to 20, terminal, -1.
                        arquivo.WriteLine(CDate(.Dia & "/" & .Mes & "/" & CInt(.Ano)).ToString("dd/MM/yyyy") & " " & .Hora.ToString("00") & ":" & .Minuto.ToString("00") & ":00 " & .Sentido & " " & .Cracha.PadLeft(20, "0") & " " & .Numero_Terminal.ToString("00") & " -1")

                    End With
                Next
            End Using

            Thread.Sleep(200)
            ' Errors while notifying the service are ignored, so the reconnect below still runs
            ' after the file has been written.
            Try
                Dim sEnviar As String
                sEnviar = "TECIHM IMPORTARREGISTROS"

                ' Retries with no delay until the service accepts, then sends the import request
                ' on the fresh socket.
                Do Until Conecta_no_Servico()

                Loop
                Dim Resposta As Byte()
                Resposta = Encoding.ASCII.GetBytes(sEnviar)
                snd.Send(Resposta)
            Catch ex As Exception

            End Try

            ' Reconnects the device, which also resends the date and time.
            Reconecta_Equipamento()
        Catch ex As Exception
            My.Application.Grava_Log_Erro(ex)
        End Try


    End Sub
End Class
