Public Class ComunicacaoTests

    <Fact>
    Public Sub Conectar_Alcanca_a_Catraca_por_TCP()
        Using tela = Abre_Tela()
            Assert.True(tela.grpComandos.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub Data_Hora()
        Using tela = Abre_Tela()
            tela.btnDataHora.PerformClick()
            ' Expected frame: day, month, year and hour of now, any two-digit minute since it may
            ' turn meanwhile, seconds 00, weekday as 0 and 1 for Sunday up to 7 for Saturday, then
            ' 18 zeros.
            Assert.Matches("^02;01;" & Now.ToString("dd;MM;yy;HH") & ";\d\d;00;0" & (Now.DayOfWeek + 1) & ";0{18}$", Recebido())
        End Using
    End Sub

    <Fact>
    Public Sub Mensagem_Fixa_Sem_Acentos()
        Using tela = Abre_Tela()
            tela.txtLinha1.Text = "Atenção"
            tela.txtLinha2.Text = "Olá"
            tela.btnMensagem.PerformClick()
            ' Accents are dropped and each line is padded with spaces to 16, so Atencao gets 9
            ' spaces.
            Assert.Equal("02;05;03;Atencao         ;Ola             ;00", Recebido())
        End Using
    End Sub

    <Fact>
    Public Sub Rele_Auxiliar()
        Using tela = Abre_Tela()
            tela.nudTempoRele.Value = 7
            tela.btnRele.PerformClick()
            ' Seven seconds go as 07, then zeros bring the frame to 45 characters, as with the
            ' 02;13 request.
            Assert.Equal("02;06;07;" & StrDup(36, "0"), Recebido())
        End Using
    End Sub

    <Fact>
    Public Sub Bloqueia_Giro()
        Using tela = Abre_Tela()
            tela.btnBloqueia.PerformClick()
            Assert.Equal("02;03;05;      Tempo     ;     Esgotou    ;00", Recebido())
        End Using
    End Sub

    <Fact>
    Public Sub Configuracoes()
        Using tela = Abre_Tela()
            tela.chkTeclado.Checked = True
            tela.chkBarras.Checked = True
            tela.cboSentidoBarras.SelectedItem = TiposParametros.tSentido.Controlado
            tela.cboSentidoProximidade.SelectedItem = TiposParametros.tSentido.Saida
            tela.chkBiometrico.Checked = True
            tela.cboSentidoBiometrico.SelectedItem = TiposParametros.tSentido.Irrelevante
            tela.cboGiroEntrada.SelectedItem = TiposParametros.tSentido_Giro_Entrada.Direita_Para_Esquerda
            tela.cboCodigoBarras.SelectedItem = TiposParametros.tCodigo_Barras.padrao_2_de_5
            tela.nudDigitos.Value = 12
            tela.txtSenha.Text = "4321"
            tela.chkBloqueiaSemConexao.Checked = True
            tela.nudTempoSemConexao.Value = 9
            tela.chkUrna.Checked = True
            tela.btnConfiguracoes.PerformClick()
            Assert.Equal("02;07;1;E;1;C;0;S;1;I;D;1;12;4321;1;0;09;1000", Recebido())
        End Using
    End Sub

    <Fact>
    Public Sub Porta_Serial_Inexistente_Mostra_Erro()
        Using tela = Abre_Tela(TiposComunicacao.TipoComunicacao.Serial)
            ' Abre_Tela waits for no connection on serial, and COM250 does not exist, so an error
            ' must reach the list.
            Evento(tela, "Erro: ")
        End Using
    End Sub

    <Fact>
    Public Sub Retira_Caracteres_Nao_Suportados()
        Dim catraca As New ObravoTCAIHM
        Assert.Equal(StrDup(16, " "), catraca.Retira_Caracteres_Nao_Suportados(""))
        ' Accented letters become plain ones; other characters stay, and text longer than 16 is
        ' not cut.
        Assert.Equal("aAeEiIoOuUcC Nao; 1", catraca.Retira_Caracteres_Nao_Suportados("ãÁêËíÏõÖúÜçÇ Não; 1"))
    End Sub

    <Fact>
    Public Sub Quadro_Longo_Vai_Sem_Completar()
        Using tela = Abre_Tela()
            tela.txtLinha1.Text = "Linha de vinte letra"
            tela.btnMensagem.PerformClick()
            ' A 20-letter line is sent whole, the empty second line becomes 16 spaces, and the
            ' frame then ends at that line's semicolon, without the 00 of the 16-letter case.
            Assert.Equal("02;05;03;Linha de vinte letra;" & StrDup(16, " ") & ";", Recebido())
        End Using
    End Sub

End Class
