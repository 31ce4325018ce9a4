''' <summary>
''' Wraps one serial port: it opens COMn at 9600 baud with no parity, writes padded commands, and
''' gathers incoming bytes into sBuffer, which is handed out through Dados_Recebidos. Envia_Comando
''' stores the last command sent, and the receive handler uses that command's length to decide which
''' byte ends a record. Errors from opening and writing are raised as Erro_Ocorrido instead of being
''' thrown. sBuffer persists across DataReceived calls and is cleared only when a record is
''' dispatched.
''' </summary>
Class ComSerial

    Public Event Erro_Ocorrido(ByVal Descricao As String)
    Public Event Dados_Recebidos(ByVal s As String)
    Public Event RecebeRegistrosOff(ByVal Dados As String)
    ''' <summary>
    ''' The early starting date makes the first buffer containing "$" pass the 3-second check in
    ''' Porta_DataReceived.
    ''' </summary>
    Private ultima_vez_conectou As Date = "01/01/01"
    Public Event Comando_Processado(ByVal Result As Comandos.ResultadoComando, ByVal Dados_Acesso As String)

    Private sBuffer As String = ""
    Private _dado_enviado As String = ""

    Dim _equipamento As Byte


    WithEvents Porta As New IO.Ports.SerialPort
    Private _numero_Porta As Integer = 1

    Public Property Numero_porta As Integer
        Get
            Numero_porta = _numero_Porta
        End Get
        Set(ByVal value As Integer)
            _numero_Porta = value
        End Set
    End Property

    Public Property Numero_Equipamento As Byte
        Get
            Numero_Equipamento = _equipamento
        End Get
        Set(ByVal value As Byte)
            _equipamento = value
        End Set
    End Property

    Public ReadOnly Property Aberta As Boolean
        Get
            Aberta = Porta.IsOpen
        End Get
    End Property

    Public Function Abre_Porta() As Boolean
        Try
            If Porta.IsOpen Then Return True
            ' Assigning a new instance to the WithEvents field moves the DataReceived handler to
            ' the new port.
            Porta = New IO.Ports.SerialPort("COM" & _numero_Porta.ToString, 9600, IO.Ports.Parity.None)
            Porta.Open()
        Catch ex As Exception
            RaiseEvent Erro_Ocorrido(ex.Message)
        End Try
        Return Porta.IsOpen
    End Function

    Public Sub Close()
        Porta.Close()
    End Sub

    Public Sub Envia_Comando(ByVal Dados As String)
        Try
            _dado_enviado = Dados
            ' A 5-character command becomes 45 characters padded with "0", plus a carriage return,
            ' for 46 in all. Commands of 4 or fewer characters, or 45 or more, are sent unchanged
            ' with no terminator.
            If Dados.Length > 4 And Dados.Length < 45 Then Dados = Dados.PadRight(45, "0"c) & vbCr
            Porta.Write(Dados)
            RaiseEvent Comando_Processado(Comandos.ResultadoComando.Ok, "")
        Catch ex As Exception
            RaiseEvent Erro_Ocorrido(ex.Message)
        End Try
    End Sub

    Private Sub Porta_DataReceived(ByVal sender As Object, ByVal e As System.IO.Ports.SerialDataReceivedEventArgs) Handles Porta.DataReceived
        Dim i As Integer
        Dim fim As Boolean = False
        While 1 = 1
            i = Porta.ReadByte
            sBuffer &= Convert.ToChar(i)

            ' After a command longer than 4 characters, only byte 170 dispatches the buffer. A
            ' carriage return then stays in the buffer and reading goes on. After shorter
            ' commands, either byte ends the loop.
            If ((i = 13 Or i = 170) And i <> 36) Then
                'Quando encontra final de registro, sai
                fim = True
                If _dado_enviado.Length > 4 Then
                    If i = 170 Then
                        RaiseEvent Dados_Recebidos(sBuffer)
                        sBuffer = ""
                        Exit Sub
                    End If
                Else : Exit While
                End If
            ElseIf i = 36 Then '$
                ' A "$" stops reading at once, and the buffer then goes through the time check
                ' below.
                fim = False
                Exit While
            End If

            System.Windows.Forms.Application.DoEvents()
            ' Waits up to about 11 × 30 ms for more bytes. If none arrive, it returns without
            ' clearing sBuffer, so the next DataReceived call continues the same record.
            For count As Byte = 0 To 10
                If Porta.BytesToRead > 0 Then Exit For
                If fim Then Exit While
                System.Threading.Thread.Sleep(30)
                If count = 10 Then Exit Sub
            Next
        End While

        'se e a primeira linha, podem ser muitas, entao trata totalmente o buffer
        'se nao nao se sabe o tamanho. Nesse caso, recebe linha a linha
        If sBuffer.Contains("$") AndAlso Now.Subtract(ultima_vez_conectou).TotalSeconds > 3 Then
            ' A buffer with "$" that arrives within 3 seconds of the last one is not raised, and
            ' is discarded when sBuffer is cleared.
            ultima_vez_conectou = Now
            RaiseEvent Dados_Recebidos(sBuffer)
        ElseIf Not sBuffer.Contains("$") Then
            RaiseEvent Dados_Recebidos(sBuffer)
        End If

        sBuffer = ""

    End Sub

End Class
