Public Class AcessoTests

    ''' <summary>
    ''' Traced through the first test, the badge reaches the service without its ?, the date
    ''' 16;12;26 as 16/12/26, the time 08;07 as 8:7 and the direction E as 1.
    ''' </summary>
    Private Const Liberado As String = "02;09;2;?0000000000001234;E;16;12;26;08;07"

    <Fact>
    Public Sub Acesso_Liberado_e_Negado()
        Using tela = Abre_Tela()
            Envia_da_Catraca(Liberado)
            Assert.StartsWith("Acesso: TECIHM;02;0000000000001234;16/12/26;8:7;1 ->", Informado())
            ' The release answer repeats the direction E and pads both service lines to 16
            ' characters.
            Assert.Equal("02;02;E;05;Acesso liberado ;Bem-vindo       ;", Recebido())
            Envia_da_Catraca("02;09;2;?0000000000009999;S;16;12;26;08;07")
            ' Badge 9999 is not among the allowed badges, and the denied answer is a message frame
            ' with no direction, ending in 00.
            Assert.Equal("02;03;05;Acesso negado   ;Nao cadastrado  ;00", Recebido())
            ' In parts, the second shorter than the first.
            Envia_da_Catraca(Liberado.Substring(0, 20), Liberado.Substring(20, 12), Liberado.Substring(32))
            Assert.Equal("02;02;E;05;Acesso liberado ;Bem-vindo       ;", Recebido())
        End Using
    End Sub

    <Fact>
    Public Sub Acesso_Depois_que_o_Servico_Fecha_a_Conexao()
        Using tela = Abre_Tela()
            Envia_da_Catraca(Liberado)
            Informado()
            Recebido()
            ' The release answer can only come from the service, so the next request must still
            ' reach it after this.
            Servico.Fecha_Conexoes()
            Envia_da_Catraca(Liberado)
            Assert.Equal("02;02;E;05;Acesso liberado ;Bem-vindo       ;", Recebido())
        End Using
    End Sub

    <Fact>
    Public Sub Giro_Informa_o_Servico_e_Sem_Giro_Bloqueia()
        Using tela = Abre_Tela()
            Envia_da_Catraca(Liberado)
            Informado()
            Recebido()
            Envia_da_Catraca("02;10;G;1")
            Assert.Equal("Giro: TECIHM GIROU;1;02", Informado())
            Envia_da_Catraca("02;10;T;1")
            Assert.Equal("02;03;05;      Tempo     ;     Esgotou    ;00", Recebido())
        End Using
    End Sub

    <Fact>
    Public Sub Registros_Off_Vao_Para_o_Arquivo_e_o_Servico()
        File.WriteAllLines(ArquivoCatraca, {"0000000000001234161226093000" & "2E", "0000000000005678161226174500" & "1S"})
        File.Delete(Registros)
        Using tela = Abre_Tela()
            Envia_da_Catraca("$")
            Assert.Equal("$", Recebido())
            ' The turnstile answers the $ probe.
            Envia_da_Catraca("02;00;")
            Assert.Equal("02;13;" & StrDup(39, "0"), Recebido())
            Assert.Equal("Importado: 16/12/2026 09:30:00 E 00000000000000001234 02 -1", Informado())
            Assert.Equal("Importado: 16/12/2026 17:45:00 S 00000000000000005678 02 -1", Informado())
            Assert.Equal(2, File.ReadAllLines(Registros).Length)
            ' After the import the program probes with $ again and then sends its date and time.
            Assert.Equal("$", Recebido())
            Assert.StartsWith("02;01;", Recebido())
        End Using
    End Sub

    <Fact>
    Public Sub Quadro_de_Acesso_Excedente_e_Recusado()
        Using tela = Abre_Tela()
            Envia_da_Catraca(Liberado & ";000000")
            Evento(tela, "Erro: Recebidos dados excedentes: " & Liberado)
        End Using
    End Sub

    <Fact>
    Public Sub Registros_Off_Sem_Registro_So_Reconecta()
        File.WriteAllText(ArquivoCatraca, "")
        File.Delete(Registros)
        Using tela = Abre_Tela()
            tela.btnRegistrosOff.PerformClick()
            Assert.Equal("02;13;" & StrDup(39, "0"), Recebido())
            Assert.Equal("$", Recebido())
            Assert.StartsWith("02;01;", Recebido())
            Espera_Silencio()
            ' Five quiet seconds show there is no late write, so an import with no records creates
            ' no registros.txt.
            Assert.False(File.Exists(Registros))
        End Using
    End Sub

End Class
