''' <summary>
''' Groups two display text lines, Linha1 and Linha2, into one value.
''' </summary>
Public Class TecTiposMensagens
    Structure Display
        Dim Linha1 As String
        Dim Linha2 As String
    End Structure
End Class
