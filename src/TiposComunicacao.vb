''' <summary>
''' Names the two link kinds, Serial and TcpIP, used by Tec_Equipamentos.
''' </summary>
Public Class TiposComunicacao
    Public Enum TipoComunicacao
        Serial
        TcpIP
    End Enum
End Class
