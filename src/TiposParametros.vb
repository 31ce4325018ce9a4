''' <summary>
''' Defines the enumerations that tParametros combines: a Habilitado/Desabilitado switch and a
''' tSentido per reader kind, plus Sentido_Giro_Entrada, the bar-code pattern and equipment
''' settings. tCanal_Acesso is also the type of TecAcesso.Dados_Acesso.Canal_Acesso.
''' </summary>
Public Class TiposParametros
    Public Enum tSentido_Giro_Entrada
        Esquerda_para_direita
        Direita_Para_Esquerda
    End Enum

    Public Enum tHabilita
        Desabilitado
        Habilitado
    End Enum

    Public Enum tSentido
        Entrada
        Saida
        Irrelevante
        Controlado
    End Enum



    ''' <summary>
    ''' Values start at 1, so a zero-initialized Canal_Acesso field matches none of the four names.
    ''' </summary>
    Public Enum tCanal_Acesso
        Teclado = 1
        Barras = 2
        Proximidade = 3
        Biometria = 4
    End Enum

    Public Enum tCodigo_Barras
        padrao_3_de_10
        padrao_2_de_5
    End Enum

    Public Structure tParametros
        Dim Leitor_Teclado As tHabilita
        Dim Sentido_Teclado As tSentido
        Dim Leitor_Barras As tHabilita
        Dim Sentido_Barras As tSentido
        Dim Leitor_Proximidade As tHabilita
        Dim Sentido_Proximidade As tSentido
        Dim Leitor_Biometrico As tHabilita
        Dim Sentido_Biometrico As tSentido
        Dim Sentido_Giro_Entrada As tSentido_Giro_Entrada
        Dim Padrao_Codigo_Barras As tCodigo_Barras
        ''' <summary>
        ''' This field and Tempo_Acesso_Sem_Conexao are Bytes, so they only hold 0 to 255.
        ''' </summary>
        Dim Quantidade_Digitos As Byte
        Dim Senha_Equipamento As String
        Dim Bloquear_Braco_Quando_Conexao_Inoperante As tHabilita
        Dim Bloquear_Braco_Quando_Memoria_Cheia As tHabilita
        Dim Tempo_Acesso_Sem_Conexao As Byte
        Dim Usar_Urna As tHabilita
    End Structure

End Class
