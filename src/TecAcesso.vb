Public Class TecAcesso
    ''' <summary>
    ''' Estrutura com informações do acesso que será enviado ao servidor.
    ''' </summary>
    Public Structure Dados_Acesso
        ''' <summary>
        ''' Byte fields hold only 0 to 255; a new Dados_Acesso has Nothing strings and zero bytes.
        ''' </summary>
        Dim Numero_Terminal As Byte
        Dim Comando As Byte
        Dim Canal_Acesso As TiposParametros.tCanal_Acesso
        Dim Cracha As String
        Dim Sentido As String
        Dim Dia As String
        Dim Mes As String
        Dim Ano As String
        Dim Hora As Byte
        Dim Minuto As Byte
        Dim Segundo As Byte
    End Structure

End Class
