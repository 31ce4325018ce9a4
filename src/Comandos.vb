Public Class Comandos
    ''' <summary>
    ''' Resultado de um comando enviado ao servidor
    ''' </summary>
    Public Enum ResultadoComando
        ''' <summary>
        ''' Ok is 0, so an unassigned ResultadoComando reads as Ok rather than SemResposta.
        ''' </summary>
        Ok
        SemResposta
    End Enum

    ''' <summary>
    ''' Values are explicit and skip 8, 11 and 12. Renumbering a member changes its integer value
    ''' wherever it is stored or compared. All values fit in a Byte, the type of
    ''' Dados_Acesso.Comando.
    ''' </summary>
    Public Enum tComandoEnvia

        ''' <summary>
        ''' Retorno do servidor solicitado o comando, indicando que o horário foi acertado
        ''' </summary>
        DataHora = 1

        ''' <summary>
        ''' Retorno do servidor solicitado o comando, indicando que o acesso foi liberado
        ''' </summary>
        Liberado = 2

        ''' <summary>
        ''' Retorno do servidor solicitado o comando, indicando que o acesso foi bloqueado
        ''' </summary>
        Bloqueado = 3

        ''' <summary>
        ''' Retorno do servidor solicitado o comando, indicando que o acesso não foi liberado pois não está cadatrado
        ''' </summary>
        NaoCadastrado = 4

        ''' <summary>
        ''' Envia mensagem do servidor para o terminal
        ''' </summary>
        MensagemVirada = 5

        ''' <summary>
        ''' Dispara o relé auxiliar
        ''' </summary>
        ReleAuxiliar = 6

        ''' <summary>
        ''' Envio dos parâmetros da tabela
        ''' </summary>
        TabelaParametros = 7

        ''' <summary>
        ''' Libera ou Bloqueia o acesso com base em informações enviada pelo servidor
        ''' </summary>
        AcessoOnline = 9

        ''' <summary>
        ''' Confirmação do acesso pelo sistema.
        ''' </summary>
        ConfirmacaoAcesso = 10

        ''' <summary>
        ''' Retorno do servidor solicitado o comando, indicando que os comandos foram enviados.
        ''' </summary>
        ColetaDados = 13

    End Enum

End Class
