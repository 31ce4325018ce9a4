' Stand-in for the online access service, another program that can't be had here. It listens on
' 127.0.0.1:3103 and serves every connection that the program makes. An access request
' (TECIHM;NN;badge;DD/MM/YY;h:m;1|2) is released when the badge is one of those on the command
' line, compared as numbers, and denied otherwise: the answer goes back over a connection to
' 127.0.0.1:3109 as TECIHM;1|0;<line 1>;<line 2>; and CR. It prints each turn it is told of, and
' on TECIHM IMPORTARREGISTROS the records of registros.txt that it has not imported yet.
' Use: Servico.exe <registros.txt> [allowed badge ...]
Public Class Servico
    Public Event Informou(ByVal Texto As String)

    Private ReadOnly ouvinte As New TcpListener(IPAddress.Loopback, 3103)
    Private ReadOnly arquivoRegistros As String
    Private ReadOnly liberados As String()
    Private importados As Integer
    Private ReadOnly conexoes As New List(Of Socket)

    Public Sub New(ByVal ArquivoRegistros As String, ByVal Liberados As String())
        Me.arquivoRegistros = ArquivoRegistros
        Me.liberados = Liberados.Select(Function(cracha) Numero(cracha)).ToArray()
    End Sub

    ''' <summary>
    ''' Leading zeros and spaces dropped, so badges compare as numbers.
    ''' </summary>
    Private Shared Function Numero(ByVal Cracha As String) As String
        Return Cracha.Trim().TrimStart("0"c)
    End Function

    Public Sub Inicia()
        ouvinte.Start()
        Dim t As New Thread(AddressOf Aceita)
        t.IsBackground = True
        t.Start()
    End Sub

    Private Sub Aceita()
        Do
            Dim cliente As TcpClient = ouvinte.AcceptTcpClient()
            conexoes.Add(cliente.Client)
            Dim fluxo As NetworkStream = cliente.GetStream()
            Dim t As New Thread(Sub() Atende(fluxo))
            t.IsBackground = True
            t.Start()
        Loop
    End Sub

    ''' <summary>
    ''' Closes the program's connections, as the service does when it restarts.
    ''' </summary>
    Public Sub Fecha_Conexoes()
        For Each conexao As Socket In conexoes.ToArray()
            conexao.Shutdown(SocketShutdown.Both)
        Next
        conexoes.Clear()
    End Sub

    Private Sub Atende(ByVal fluxo As NetworkStream)
        Dim dados(4095) As Byte
        Try
            Do
                Dim lidos As Integer = fluxo.Read(dados, 0, dados.Length)
                If lidos = 0 Then Exit Do
                ' The program writes its messages with no separator; each starts with TECIHM.
                For Each mensagem As String In Encoding.ASCII.GetString(dados, 0, lidos).Split({"TECIHM"}, StringSplitOptions.RemoveEmptyEntries)
                    Trata("TECIHM" & mensagem)
                Next
            Loop
        Catch ex As IOException
            ' The program closed the connection.
        End Try
    End Sub

    Private Sub Trata(ByVal Mensagem As String)
        If Mensagem.StartsWith("TECIHM GIROU;") Then
            RaiseEvent Informou("Giro: " & Mensagem)
        ElseIf Mensagem = "TECIHM IMPORTARREGISTROS" Then
            Dim registros As String() = File.ReadAllLines(arquivoRegistros)
            ' A file that shrank was made anew, so all of it is new.
            If importados > registros.Length Then importados = 0
            For i As Integer = importados To registros.Length - 1
                RaiseEvent Informou("Importado: " & registros(i))
            Next
            importados = registros.Length
        Else
            Dim campos As String() = Mensagem.Split(";"c)
            Dim resposta As String
            If liberados.Contains(Numero(campos(2))) Then
                resposta = "TECIHM;1;Acesso liberado;Bem-vindo;" & vbCr
            Else
                resposta = "TECIHM;0;Acesso negado;Nao cadastrado;" & vbCr
            End If
            RaiseEvent Informou("Acesso: " & Mensagem & " -> " & resposta.Trim())
            Using cliente As New TcpClient("127.0.0.1", 3109)
                cliente.GetStream().Write(Encoding.ASCII.GetBytes(resposta), 0, resposta.Length)
            End Using
        End If
    End Sub

    Public Shared Sub Main(ByVal Args As String())
        Dim servico As New Servico(Args(0), Args.Skip(1).ToArray())
        AddHandler servico.Informou, Sub(texto) Console.WriteLine(texto)
        servico.Inicia()
        Console.WriteLine("Serviço online em 127.0.0.1:3103")
        Thread.Sleep(Timeout.Infinite)
    End Sub
End Class
