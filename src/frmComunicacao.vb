''' <summary>
''' Lets an operator run one turnstile link: loading fills the choice lists from enums, Connect
''' builds an equipment record from the controls and starts a new ObravoTCAIHM's communication on a
''' background thread, and each command button then forwards to that object. The command handlers
''' all use objCatraca, which only Connect sets; Connect enables grpComandos and btnParar, and Stop
''' disables them again. Conectou, Reconectando and Erro_Ocorrido from the object all end in
''' Registra_Evento, which writes them to lstEventos on the UI thread.
''' </summary>
Public Class frmComunicacao

    ''' <summary>
    ''' WithEvents makes the Handles clauses below follow whatever object the field holds, so after
    ''' a second Connect only the newest object's events are logged.
    ''' </summary>
    Private WithEvents objCatraca As ObravoTCAIHM

    Private Sub frmComunicacao_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Preenche_Opcoes(cboComunicacao, GetType(TiposComunicacao.TipoComunicacao))
        Preenche_Opcoes(cboSentidoTeclado, GetType(TiposParametros.tSentido))
        Preenche_Opcoes(cboSentidoBarras, GetType(TiposParametros.tSentido))
        Preenche_Opcoes(cboSentidoProximidade, GetType(TiposParametros.tSentido))
        Preenche_Opcoes(cboSentidoBiometrico, GetType(TiposParametros.tSentido))
        Preenche_Opcoes(cboGiroEntrada, GetType(TiposParametros.tSentido_Giro_Entrada))
        Preenche_Opcoes(cboCodigoBarras, GetType(TiposParametros.tCodigo_Barras))
    End Sub

    Private Sub Preenche_Opcoes(ByVal Lista As ComboBox, ByVal Tipo As Type)
        ' GetValues returns the boxed enum values sorted by underlying value, so SelectedItem
        ' later holds a value of that enum type; an enum with no members would make the
        ' SelectedIndex line throw.
        For Each valor In [Enum].GetValues(Tipo)
            Lista.Items.Add(valor)
        Next
        Lista.SelectedIndex = 0
    End Sub

    Private Sub btnConectar_Click(sender As Object, e As EventArgs) Handles btnConectar.Click
        Dim equipamento As stuEquipamento
        equipamento.Numero = nudNumero.Value
        equipamento.Comunicacao = cboComunicacao.SelectedItem
        equipamento.Porta = nudPorta.Value
        equipamento.IP = txtIP.Text

        Dim catraca As New ObravoTCAIHM
        objCatraca = catraca
        ' Comunica_Catraca does not return while connected, so the start runs on a thread of its own.
        Dim comunicacao As New Threading.Thread(Sub() catraca.Inicia_Comunicacao(equipamento))
        ' A background thread does not keep the process running once the window has closed.
        comunicacao.IsBackground = True
        comunicacao.Start()
        ' Commands are enabled as soon as the thread starts, without waiting for Conectou.
        grpComandos.Enabled = True
        btnParar.Enabled = True
    End Sub

    Private Sub btnParar_Click(sender As Object, e As EventArgs) Handles btnParar.Click
        objCatraca.Parar_Comunicacao()
        grpComandos.Enabled = False
        btnParar.Enabled = False
    End Sub

    Private Sub btnDataHora_Click(sender As Object, e As EventArgs) Handles btnDataHora.Click
        objCatraca.Enviar_Data_Hora()
    End Sub

    Private Sub btnMensagem_Click(sender As Object, e As EventArgs) Handles btnMensagem.Click
        objCatraca.Mensagem_Virada(txtLinha1.Text, txtLinha2.Text)
    End Sub

    Private Sub btnRele_Click(sender As Object, e As EventArgs) Handles btnRele.Click
        objCatraca.Enviar_Rele_Auxiliar(nudTempoRele.Value)
    End Sub

    Private Sub btnBloqueia_Click(sender As Object, e As EventArgs) Handles btnBloqueia.Click
        ' The equipment number comes from the connected object, not from nudNumero, so editing the
        ' number after connecting does not change which equipment this command targets.
        objCatraca.Bloqueia_Giro(objCatraca.Numero_Equipamento)
    End Sub

    Private Sub btnRegistrosOff_Click(sender As Object, e As EventArgs) Handles btnRegistrosOff.Click
        objCatraca.Verifica_Registros_Off(objCatraca.Numero_Equipamento)
    End Sub

    Private Sub btnConfiguracoes_Click(sender As Object, e As EventArgs) Handles btnConfiguracoes.Click
        Dim parametros As TiposParametros.tParametros
        parametros.Leitor_Teclado = Habilita(chkTeclado)
        parametros.Sentido_Teclado = cboSentidoTeclado.SelectedItem
        parametros.Leitor_Barras = Habilita(chkBarras)
        parametros.Sentido_Barras = cboSentidoBarras.SelectedItem
        parametros.Leitor_Proximidade = Habilita(chkProximidade)
        parametros.Sentido_Proximidade = cboSentidoProximidade.SelectedItem
        parametros.Leitor_Biometrico = Habilita(chkBiometrico)
        parametros.Sentido_Biometrico = cboSentidoBiometrico.SelectedItem
        parametros.Sentido_Giro_Entrada = cboGiroEntrada.SelectedItem
        parametros.Padrao_Codigo_Barras = cboCodigoBarras.SelectedItem
        parametros.Quantidade_Digitos = nudDigitos.Value
        parametros.Senha_Equipamento = txtSenha.Text
        parametros.Bloquear_Braco_Quando_Conexao_Inoperante = Habilita(chkBloqueiaSemConexao)
        parametros.Bloquear_Braco_Quando_Memoria_Cheia = Habilita(chkBloqueiaMemoriaCheia)
        parametros.Tempo_Acesso_Sem_Conexao = nudTempoSemConexao.Value
        parametros.Usar_Urna = Habilita(chkUrna)
        ' With the settings of the Configuracoes test this sends
        ' 02;07;1;E;1;C;0;S;1;I;D;1;12;4321;1;0;09;1000, so an unchecked reader still sends its
        ' direction, here S after the proximity 0.
        objCatraca.Envia_Configuracoes(parametros)
    End Sub

    Private Function Habilita(ByVal Opcao As CheckBox) As TiposParametros.tHabilita
        If Opcao.Checked Then Return TiposParametros.tHabilita.Habilitado
        Return TiposParametros.tHabilita.Desabilitado
    End Function

    ''' <summary>
    ''' The Byte is concatenated as decimal, so equipment 2 logs "Conectou: equipamento 2".
    ''' </summary>
    Private Sub objCatraca_Conectou(ByVal Equipamento As Byte) Handles objCatraca.Conectou
        Registra_Evento("Conectou: equipamento " & Equipamento)
    End Sub

    Private Sub objCatraca_Reconectando(ByVal Equipamento As Byte) Handles objCatraca.Reconectando
        Registra_Evento("Reconectando: equipamento " & Equipamento)
    End Sub

    Private Sub objCatraca_Erro_Ocorrido(ByVal Descricao As String) Handles objCatraca.Erro_Ocorrido
        Registra_Evento("Erro: " & Descricao)
    End Sub

    ''' <summary>
    ''' The events come from the communication thread, so the list is changed on the UI thread,
    ''' newest first.
    ''' </summary>
    Private Sub Registra_Evento(ByVal Texto As String)
        ' BeginInvoke posts the change and returns without waiting, so the communication thread is
        ' not held by the UI; it needs the window's handle to exist.
        BeginInvoke(New Action(Sub() lstEventos.Items.Insert(0, Now.ToString("HH:mm:ss") & " " & Texto)))
    End Sub

End Class
