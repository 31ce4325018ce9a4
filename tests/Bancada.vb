Imports System.Collections.Concurrent

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The stand-in turnstile and service of stubs/, started once for all tests since their ports are
''' fixed, and the window connected to them as the operator connects it.
''' </summary>
Public Module Bancada
    Public ReadOnly ArquivoCatraca As String = Path.GetTempFileName()
    Public ReadOnly Registros As String = Path.Combine(Application.StartupPath, "registros.txt")
    Private ReadOnly catraca As New Stubs.Catraca("127.0.0.1", ArquivoCatraca)
    Public ReadOnly Servico As New Stubs.Servico(Registros, {"1234"})
    Private ReadOnly recebidos As New BlockingCollection(Of String)
    Private ReadOnly informados As New BlockingCollection(Of String)

    Sub New()
        AddHandler catraca.Conectou, Sub(endereco) recebidos.Add("conexão")
        AddHandler catraca.Recebeu, AddressOf recebidos.Add
        AddHandler Servico.Informou, AddressOf informados.Add
        catraca.Inicia()
        Servico.Inicia()
    End Sub

    ''' <summary>
    ''' The turnstile sends Quadro after a pause, as a person passing makes one: the program goes
    ''' on reading the answer to its last command for a moment after it came, and takes a frame
    ''' that comes then as part of that answer. A frame given in parts goes one part each 100 ms.
    ''' </summary>
    Public Sub Envia_da_Catraca(ByVal ParamArray Partes As String())
        Threading.Thread.Sleep(1000)
        For i As Integer = 0 To Partes.Length - 2
            catraca.Envia(Partes(i), True)
            Threading.Thread.Sleep(100)
        Next
        catraca.Envia(Partes.Last())
    End Sub

    ''' <summary>
    ''' The next frame that the turnstile received.
    ''' </summary>
    Public Function Recebido() As String
        Dim quadro As String = Nothing
        Assert.True(recebidos.TryTake(quadro, 15000), "A catraca não recebeu nada.")
        Return quadro
    End Function

    ''' <summary>
    ''' The next line that the service printed.
    ''' </summary>
    Public Function Informado() As String
        Dim texto As String = Nothing
        Assert.True(informados.TryTake(texto, 15000), "O serviço não informou nada.")
        Return texto
    End Function

    ''' <summary>
    ''' Waits until the turnstile has received nothing for five seconds.
    ''' </summary>
    Public Sub Espera_Silencio()
        Dim quadro As String = Nothing
        Do While recebidos.TryTake(quadro, 5000)
        Loop
    End Sub

    Public Function Abre_Tela(Optional ByVal Comunicacao As TiposComunicacao.TipoComunicacao = TiposComunicacao.TipoComunicacao.TcpIP) As frmComunicacao
        Dim resto As String = Nothing
        Do While recebidos.TryTake(resto) OrElse informados.TryTake(resto)
        Loop
        Dim tela As New frmComunicacao
        tela.Show()
        tela.nudNumero.Value = 2
        ' No serial port COM250 exists.
        tela.nudPorta.Value = 250
        tela.cboComunicacao.SelectedItem = Comunicacao
        tela.btnConectar.PerformClick()
        If Comunicacao = TiposComunicacao.TipoComunicacao.TcpIP Then Assert.Equal("conexão", Recebido())
        Return tela
    End Function

    ''' <summary>
    ''' The first line of the window's event list that holds Texto, once it shows.
    ''' </summary>
    Public Function Evento(ByVal Tela As frmComunicacao, ByVal Texto As String) As String
        Dim limite As Date = Now.AddSeconds(15)
        Do While Now < limite
            Application.DoEvents()
            For Each linha As String In Tela.lstEventos.Items
                If linha.Contains(Texto) Then Return linha
            Next
            Threading.Thread.Sleep(50)
        Loop
        Assert.Fail("A lista não mostrou " & Texto)
        Return Nothing
    End Function
End Module
