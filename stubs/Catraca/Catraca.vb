' Stand-in for the turnstile (catraca), a device that is not rebuilt here. It listens on port 2051
' and takes a new connection whenever the program connects again, prints every command it
' receives and answers it with its first six characters and CR; NN;13; is answered with the
' records of the file named on the command line (one 30-character record a line), each sent on its
' own after a pause, ended by byte 0xAA. Each line typed on its standard input goes to the program
' as a frame ended by CR, a lone $ as it is.
' Use: Catraca.exe <records file> [address, 127.0.0.1 by default]
Public Class Catraca
    Public Event Conectou(ByVal Endereco As String)
    Public Event Recebeu(ByVal Comando As String)

    Private ReadOnly ouvinte As TcpListener
    Private ReadOnly arquivoRegistros As String
    Private conexao As NetworkStream

    Public Sub New(ByVal Endereco As String, ByVal ArquivoRegistros As String)
        ouvinte = New TcpListener(IPAddress.Parse(Endereco), 2051)
        Me.arquivoRegistros = ArquivoRegistros
    End Sub

    Public Sub Inicia()
        ouvinte.Start()
        Dim t As New Thread(AddressOf Aceita)
        t.IsBackground = True
        t.Start()
    End Sub

    Private Sub Aceita()
        Do
            Dim cliente As TcpClient = ouvinte.AcceptTcpClient()
            RaiseEvent Conectou(cliente.Client.RemoteEndPoint.ToString())
            Dim fluxo As NetworkStream = cliente.GetStream()
            conexao = fluxo
            Dim t As New Thread(Sub() Atende(fluxo))
            t.IsBackground = True
            t.Start()
        Loop
    End Sub

    Private Sub Atende(ByVal fluxo As NetworkStream)
        Dim dados(4095) As Byte
        Try
            Do
                Dim lidos As Integer = fluxo.Read(dados, 0, dados.Length)
                If lidos = 0 Then Exit Do
                ' A frame ends with CR; the configuration command may come without one.
                For Each comando As String In Encoding.ASCII.GetString(dados, 0, lidos).Split(vbCr)
                    If comando = "" Then Continue For
                    RaiseEvent Recebeu(comando)
                    ' The $ probe is no command and gets no answer.
                    If comando.Length < 6 Then Continue For
                    Dim resposta As New List(Of Byte)(Encoding.ASCII.GetBytes(comando.Substring(0, 6)))
                    If comando.Substring(3, 3) = "13;" Then
                        For Each registro As String In File.ReadAllLines(arquivoRegistros)
                            resposta.AddRange(Encoding.ASCII.GetBytes(registro))
                            fluxo.Write(resposta.ToArray(), 0, resposta.Count)
                            resposta.Clear()
                            Thread.Sleep(200)
                        Next
                        resposta.Add(&HAA)
                    Else
                        resposta.Add(13)
                    End If
                    fluxo.Write(resposta.ToArray(), 0, resposta.Count)
                Next
            Loop
        Catch ex As IOException
            ' The program closed the connection.
        End Try
    End Sub

    ''' <summary>
    ''' Sends Quadro and CR; a lone $, or a part of a frame (Parte), goes as it is.
    ''' </summary>
    Public Sub Envia(ByVal Quadro As String, Optional ByVal Parte As Boolean = False)
        If Quadro <> "$" AndAlso Not Parte Then Quadro &= vbCr
        conexao.Write(Encoding.ASCII.GetBytes(Quadro), 0, Quadro.Length)
    End Sub

    Public Shared Sub Main(ByVal Args As String())
        Dim catraca As New Catraca(If(Args.Length > 1, Args(1), "127.0.0.1"), Args(0))
        AddHandler catraca.Conectou, Sub(endereco) Console.WriteLine("Conexão de " & endereco)
        AddHandler catraca.Recebeu, Sub(comando) Console.WriteLine("Recebido: " & comando)
        catraca.Inicia()
        Console.WriteLine("Catraca na porta 2051; digite um quadro para enviar.")
        Dim linha As String = Console.ReadLine()
        Do Until linha Is Nothing
            catraca.Envia(linha)
            linha = Console.ReadLine()
        Loop
        Thread.Sleep(Timeout.Infinite)
    End Sub
End Class
