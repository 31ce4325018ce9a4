''' <summary>
''' Groups one equipment's Byte number, communication kind, Porta value and IP string.
''' </summary>
Public Class Tec_Equipamentos

    Public Structure stuEquipamento
        Dim Numero As Byte
        Dim Comunicacao As TiposComunicacao.TipoComunicacao
        Dim Porta As Integer
        Dim IP As String
    End Structure
End Class
