<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmComunicacao
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.grpEquipamento = New System.Windows.Forms.GroupBox()
        Me.lblNumero = New System.Windows.Forms.Label()
        Me.nudNumero = New System.Windows.Forms.NumericUpDown()
        Me.lblComunicacao = New System.Windows.Forms.Label()
        Me.cboComunicacao = New System.Windows.Forms.ComboBox()
        Me.lblPorta = New System.Windows.Forms.Label()
        Me.nudPorta = New System.Windows.Forms.NumericUpDown()
        Me.lblIP = New System.Windows.Forms.Label()
        Me.txtIP = New System.Windows.Forms.TextBox()
        Me.btnConectar = New System.Windows.Forms.Button()
        Me.btnParar = New System.Windows.Forms.Button()
        Me.grpComandos = New System.Windows.Forms.GroupBox()
        Me.btnDataHora = New System.Windows.Forms.Button()
        Me.btnBloqueia = New System.Windows.Forms.Button()
        Me.btnRegistrosOff = New System.Windows.Forms.Button()
        Me.nudTempoRele = New System.Windows.Forms.NumericUpDown()
        Me.btnRele = New System.Windows.Forms.Button()
        Me.txtLinha1 = New System.Windows.Forms.TextBox()
        Me.txtLinha2 = New System.Windows.Forms.TextBox()
        Me.btnMensagem = New System.Windows.Forms.Button()
        Me.btnConfiguracoes = New System.Windows.Forms.Button()
        Me.grpConfiguracoes = New System.Windows.Forms.GroupBox()
        Me.chkTeclado = New System.Windows.Forms.CheckBox()
        Me.cboSentidoTeclado = New System.Windows.Forms.ComboBox()
        Me.chkBarras = New System.Windows.Forms.CheckBox()
        Me.cboSentidoBarras = New System.Windows.Forms.ComboBox()
        Me.chkProximidade = New System.Windows.Forms.CheckBox()
        Me.cboSentidoProximidade = New System.Windows.Forms.ComboBox()
        Me.chkBiometrico = New System.Windows.Forms.CheckBox()
        Me.cboSentidoBiometrico = New System.Windows.Forms.ComboBox()
        Me.lblGiroEntrada = New System.Windows.Forms.Label()
        Me.cboGiroEntrada = New System.Windows.Forms.ComboBox()
        Me.lblCodigoBarras = New System.Windows.Forms.Label()
        Me.cboCodigoBarras = New System.Windows.Forms.ComboBox()
        Me.lblDigitos = New System.Windows.Forms.Label()
        Me.nudDigitos = New System.Windows.Forms.NumericUpDown()
        Me.lblSenha = New System.Windows.Forms.Label()
        Me.txtSenha = New System.Windows.Forms.TextBox()
        Me.lblTempoSemConexao = New System.Windows.Forms.Label()
        Me.nudTempoSemConexao = New System.Windows.Forms.NumericUpDown()
        Me.chkUrna = New System.Windows.Forms.CheckBox()
        Me.chkBloqueiaSemConexao = New System.Windows.Forms.CheckBox()
        Me.chkBloqueiaMemoriaCheia = New System.Windows.Forms.CheckBox()
        Me.lstEventos = New System.Windows.Forms.ListBox()
        Me.grpEquipamento.SuspendLayout()
        Me.grpComandos.SuspendLayout()
        Me.grpConfiguracoes.SuspendLayout()
        Me.SuspendLayout()
        '
        'grpEquipamento
        '
        Me.grpEquipamento.Controls.Add(Me.lblNumero)
        Me.grpEquipamento.Controls.Add(Me.nudNumero)
        Me.grpEquipamento.Controls.Add(Me.lblComunicacao)
        Me.grpEquipamento.Controls.Add(Me.cboComunicacao)
        Me.grpEquipamento.Controls.Add(Me.lblPorta)
        Me.grpEquipamento.Controls.Add(Me.nudPorta)
        Me.grpEquipamento.Controls.Add(Me.lblIP)
        Me.grpEquipamento.Controls.Add(Me.txtIP)
        Me.grpEquipamento.Controls.Add(Me.btnConectar)
        Me.grpEquipamento.Controls.Add(Me.btnParar)
        Me.grpEquipamento.Location = New System.Drawing.Point(12, 12)
        Me.grpEquipamento.Name = "grpEquipamento"
        Me.grpEquipamento.Size = New System.Drawing.Size(600, 75)
        Me.grpEquipamento.Text = "Equipamento"
        '
        'lblNumero
        '
        Me.lblNumero.AutoSize = True
        Me.lblNumero.Location = New System.Drawing.Point(10, 22)
        Me.lblNumero.Name = "lblNumero"
        Me.lblNumero.Text = "Número"
        '
        'nudNumero
        '
        Me.nudNumero.Maximum = New Decimal(New Integer() {99, 0, 0, 0})
        Me.nudNumero.Value = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudNumero.Location = New System.Drawing.Point(10, 42)
        Me.nudNumero.Name = "nudNumero"
        Me.nudNumero.Size = New System.Drawing.Size(60, 20)
        '
        'lblComunicacao
        '
        Me.lblComunicacao.AutoSize = True
        Me.lblComunicacao.Location = New System.Drawing.Point(80, 22)
        Me.lblComunicacao.Name = "lblComunicacao"
        Me.lblComunicacao.Text = "Comunicação"
        '
        'cboComunicacao
        '
        Me.cboComunicacao.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboComunicacao.Location = New System.Drawing.Point(80, 41)
        Me.cboComunicacao.Name = "cboComunicacao"
        Me.cboComunicacao.Size = New System.Drawing.Size(100, 21)
        '
        'lblPorta
        '
        Me.lblPorta.AutoSize = True
        Me.lblPorta.Location = New System.Drawing.Point(190, 22)
        Me.lblPorta.Name = "lblPorta"
        Me.lblPorta.Text = "Porta (COMn)"
        '
        'nudPorta
        '
        Me.nudPorta.Maximum = New Decimal(New Integer() {255, 0, 0, 0})
        Me.nudPorta.Value = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudPorta.Location = New System.Drawing.Point(190, 42)
        Me.nudPorta.Name = "nudPorta"
        Me.nudPorta.Size = New System.Drawing.Size(60, 20)
        '
        'lblIP
        '
        Me.lblIP.AutoSize = True
        Me.lblIP.Location = New System.Drawing.Point(275, 22)
        Me.lblIP.Name = "lblIP"
        Me.lblIP.Text = "IP"
        '
        'txtIP
        '
        Me.txtIP.Location = New System.Drawing.Point(275, 42)
        Me.txtIP.Name = "txtIP"
        Me.txtIP.Size = New System.Drawing.Size(115, 20)
        Me.txtIP.Text = "127.0.0.1"
        '
        'btnConectar
        '
        Me.btnConectar.Location = New System.Drawing.Point(400, 40)
        Me.btnConectar.Name = "btnConectar"
        Me.btnConectar.Size = New System.Drawing.Size(90, 25)
        Me.btnConectar.Text = "Conectar"
        '
        'btnParar
        '
        Me.btnParar.Enabled = False
        Me.btnParar.Location = New System.Drawing.Point(500, 40)
        Me.btnParar.Name = "btnParar"
        Me.btnParar.Size = New System.Drawing.Size(90, 25)
        Me.btnParar.Text = "Parar"
        '
        'grpComandos
        '
        Me.grpComandos.Controls.Add(Me.btnDataHora)
        Me.grpComandos.Controls.Add(Me.btnBloqueia)
        Me.grpComandos.Controls.Add(Me.btnRegistrosOff)
        Me.grpComandos.Controls.Add(Me.nudTempoRele)
        Me.grpComandos.Controls.Add(Me.btnRele)
        Me.grpComandos.Controls.Add(Me.txtLinha1)
        Me.grpComandos.Controls.Add(Me.txtLinha2)
        Me.grpComandos.Controls.Add(Me.btnMensagem)
        Me.grpComandos.Controls.Add(Me.btnConfiguracoes)
        Me.grpComandos.Enabled = False
        Me.grpComandos.Location = New System.Drawing.Point(12, 93)
        Me.grpComandos.Name = "grpComandos"
        Me.grpComandos.Size = New System.Drawing.Size(600, 115)
        Me.grpComandos.Text = "Comandos"
        '
        'btnDataHora
        '
        Me.btnDataHora.Location = New System.Drawing.Point(10, 20)
        Me.btnDataHora.Name = "btnDataHora"
        Me.btnDataHora.Size = New System.Drawing.Size(110, 25)
        Me.btnDataHora.Text = "Data/Hora"
        '
        'btnBloqueia
        '
        Me.btnBloqueia.Location = New System.Drawing.Point(130, 20)
        Me.btnBloqueia.Name = "btnBloqueia"
        Me.btnBloqueia.Size = New System.Drawing.Size(110, 25)
        Me.btnBloqueia.Text = "Bloqueia Giro"
        '
        'btnRegistrosOff
        '
        Me.btnRegistrosOff.Location = New System.Drawing.Point(250, 20)
        Me.btnRegistrosOff.Name = "btnRegistrosOff"
        Me.btnRegistrosOff.Size = New System.Drawing.Size(110, 25)
        Me.btnRegistrosOff.Text = "Registros Off"
        '
        'nudTempoRele
        '
        Me.nudTempoRele.Maximum = New Decimal(New Integer() {99, 0, 0, 0})
        Me.nudTempoRele.Value = New Decimal(New Integer() {3, 0, 0, 0})
        Me.nudTempoRele.Location = New System.Drawing.Point(400, 22)
        Me.nudTempoRele.Name = "nudTempoRele"
        Me.nudTempoRele.Size = New System.Drawing.Size(50, 20)
        '
        'btnRele
        '
        Me.btnRele.Location = New System.Drawing.Point(460, 20)
        Me.btnRele.Name = "btnRele"
        Me.btnRele.Size = New System.Drawing.Size(130, 25)
        Me.btnRele.Text = "Relé Auxiliar"
        '
        'txtLinha1
        '
        Me.txtLinha1.Location = New System.Drawing.Point(10, 52)
        Me.txtLinha1.Name = "txtLinha1"
        Me.txtLinha1.Size = New System.Drawing.Size(170, 20)
        '
        'txtLinha2
        '
        Me.txtLinha2.Location = New System.Drawing.Point(190, 52)
        Me.txtLinha2.Name = "txtLinha2"
        Me.txtLinha2.Size = New System.Drawing.Size(170, 20)
        '
        'btnMensagem
        '
        Me.btnMensagem.Location = New System.Drawing.Point(370, 50)
        Me.btnMensagem.Name = "btnMensagem"
        Me.btnMensagem.Size = New System.Drawing.Size(110, 25)
        Me.btnMensagem.Text = "Mensagem"
        '
        'btnConfiguracoes
        '
        Me.btnConfiguracoes.Location = New System.Drawing.Point(10, 82)
        Me.btnConfiguracoes.Name = "btnConfiguracoes"
        Me.btnConfiguracoes.Size = New System.Drawing.Size(200, 25)
        Me.btnConfiguracoes.Text = "Enviar Configurações"
        '
        'grpConfiguracoes
        '
        Me.grpConfiguracoes.Controls.Add(Me.chkTeclado)
        Me.grpConfiguracoes.Controls.Add(Me.cboSentidoTeclado)
        Me.grpConfiguracoes.Controls.Add(Me.chkBarras)
        Me.grpConfiguracoes.Controls.Add(Me.cboSentidoBarras)
        Me.grpConfiguracoes.Controls.Add(Me.chkProximidade)
        Me.grpConfiguracoes.Controls.Add(Me.cboSentidoProximidade)
        Me.grpConfiguracoes.Controls.Add(Me.chkBiometrico)
        Me.grpConfiguracoes.Controls.Add(Me.cboSentidoBiometrico)
        Me.grpConfiguracoes.Controls.Add(Me.lblGiroEntrada)
        Me.grpConfiguracoes.Controls.Add(Me.cboGiroEntrada)
        Me.grpConfiguracoes.Controls.Add(Me.lblCodigoBarras)
        Me.grpConfiguracoes.Controls.Add(Me.cboCodigoBarras)
        Me.grpConfiguracoes.Controls.Add(Me.lblDigitos)
        Me.grpConfiguracoes.Controls.Add(Me.nudDigitos)
        Me.grpConfiguracoes.Controls.Add(Me.lblSenha)
        Me.grpConfiguracoes.Controls.Add(Me.txtSenha)
        Me.grpConfiguracoes.Controls.Add(Me.lblTempoSemConexao)
        Me.grpConfiguracoes.Controls.Add(Me.nudTempoSemConexao)
        Me.grpConfiguracoes.Controls.Add(Me.chkUrna)
        Me.grpConfiguracoes.Controls.Add(Me.chkBloqueiaSemConexao)
        Me.grpConfiguracoes.Controls.Add(Me.chkBloqueiaMemoriaCheia)
        Me.grpConfiguracoes.Location = New System.Drawing.Point(12, 214)
        Me.grpConfiguracoes.Name = "grpConfiguracoes"
        Me.grpConfiguracoes.Size = New System.Drawing.Size(600, 190)
        Me.grpConfiguracoes.Text = "Configurações"
        '
        'chkTeclado
        '
        Me.chkTeclado.Location = New System.Drawing.Point(10, 20)
        Me.chkTeclado.Name = "chkTeclado"
        Me.chkTeclado.Size = New System.Drawing.Size(100, 24)
        Me.chkTeclado.Text = "Teclado"
        '
        'cboSentidoTeclado
        '
        Me.cboSentidoTeclado.Location = New System.Drawing.Point(110, 20)
        Me.cboSentidoTeclado.Name = "cboSentidoTeclado"
        Me.cboSentidoTeclado.Size = New System.Drawing.Size(150, 21)
        '
        'chkBarras
        '
        Me.chkBarras.Location = New System.Drawing.Point(300, 20)
        Me.chkBarras.Name = "chkBarras"
        Me.chkBarras.Size = New System.Drawing.Size(100, 24)
        Me.chkBarras.Text = "Barras"
        '
        'cboSentidoBarras
        '
        Me.cboSentidoBarras.Location = New System.Drawing.Point(400, 20)
        Me.cboSentidoBarras.Name = "cboSentidoBarras"
        Me.cboSentidoBarras.Size = New System.Drawing.Size(150, 21)
        '
        'chkProximidade
        '
        Me.chkProximidade.Location = New System.Drawing.Point(10, 48)
        Me.chkProximidade.Name = "chkProximidade"
        Me.chkProximidade.Size = New System.Drawing.Size(100, 24)
        Me.chkProximidade.Text = "Proximidade"
        '
        'cboSentidoProximidade
        '
        Me.cboSentidoProximidade.Location = New System.Drawing.Point(110, 48)
        Me.cboSentidoProximidade.Name = "cboSentidoProximidade"
        Me.cboSentidoProximidade.Size = New System.Drawing.Size(150, 21)
        '
        'chkBiometrico
        '
        Me.chkBiometrico.Location = New System.Drawing.Point(300, 48)
        Me.chkBiometrico.Name = "chkBiometrico"
        Me.chkBiometrico.Size = New System.Drawing.Size(100, 24)
        Me.chkBiometrico.Text = "Biométrico"
        '
        'cboSentidoBiometrico
        '
        Me.cboSentidoBiometrico.Location = New System.Drawing.Point(400, 48)
        Me.cboSentidoBiometrico.Name = "cboSentidoBiometrico"
        Me.cboSentidoBiometrico.Size = New System.Drawing.Size(150, 21)
        '
        'lblGiroEntrada
        '
        Me.lblGiroEntrada.AutoSize = True
        Me.lblGiroEntrada.Location = New System.Drawing.Point(10, 79)
        Me.lblGiroEntrada.Name = "lblGiroEntrada"
        Me.lblGiroEntrada.Text = "Giro de entrada"
        '
        'cboGiroEntrada
        '
        Me.cboGiroEntrada.Location = New System.Drawing.Point(110, 76)
        Me.cboGiroEntrada.Name = "cboGiroEntrada"
        Me.cboGiroEntrada.Size = New System.Drawing.Size(150, 21)
        '
        'lblCodigoBarras
        '
        Me.lblCodigoBarras.AutoSize = True
        Me.lblCodigoBarras.Location = New System.Drawing.Point(300, 79)
        Me.lblCodigoBarras.Name = "lblCodigoBarras"
        Me.lblCodigoBarras.Text = "Código de barras"
        '
        'cboCodigoBarras
        '
        Me.cboCodigoBarras.Location = New System.Drawing.Point(400, 76)
        Me.cboCodigoBarras.Name = "cboCodigoBarras"
        Me.cboCodigoBarras.Size = New System.Drawing.Size(150, 21)
        '
        'lblDigitos
        '
        Me.lblDigitos.AutoSize = True
        Me.lblDigitos.Location = New System.Drawing.Point(10, 107)
        Me.lblDigitos.Name = "lblDigitos"
        Me.lblDigitos.Text = "Dígitos"
        '
        'nudDigitos
        '
        Me.nudDigitos.Value = New Decimal(New Integer() {8, 0, 0, 0})
        Me.nudDigitos.Location = New System.Drawing.Point(110, 104)
        Me.nudDigitos.Name = "nudDigitos"
        Me.nudDigitos.Size = New System.Drawing.Size(60, 20)
        '
        'lblSenha
        '
        Me.lblSenha.AutoSize = True
        Me.lblSenha.Location = New System.Drawing.Point(300, 107)
        Me.lblSenha.Name = "lblSenha"
        Me.lblSenha.Text = "Senha"
        '
        'txtSenha
        '
        Me.txtSenha.Location = New System.Drawing.Point(400, 104)
        Me.txtSenha.Name = "txtSenha"
        Me.txtSenha.Size = New System.Drawing.Size(100, 20)
        '
        'lblTempoSemConexao
        '
        Me.lblTempoSemConexao.AutoSize = True
        Me.lblTempoSemConexao.Location = New System.Drawing.Point(10, 135)
        Me.lblTempoSemConexao.Name = "lblTempoSemConexao"
        Me.lblTempoSemConexao.Text = "Tempo sem conexão"
        '
        'nudTempoSemConexao
        '
        Me.nudTempoSemConexao.Value = New Decimal(New Integer() {5, 0, 0, 0})
        Me.nudTempoSemConexao.Location = New System.Drawing.Point(130, 132)
        Me.nudTempoSemConexao.Name = "nudTempoSemConexao"
        Me.nudTempoSemConexao.Size = New System.Drawing.Size(60, 20)
        '
        'chkUrna
        '
        Me.chkUrna.Location = New System.Drawing.Point(300, 132)
        Me.chkUrna.Name = "chkUrna"
        Me.chkUrna.Size = New System.Drawing.Size(200, 24)
        Me.chkUrna.Text = "Usar urna"
        '
        'chkBloqueiaSemConexao
        '
        Me.chkBloqueiaSemConexao.Location = New System.Drawing.Point(10, 160)
        Me.chkBloqueiaSemConexao.Name = "chkBloqueiaSemConexao"
        Me.chkBloqueiaSemConexao.Size = New System.Drawing.Size(280, 24)
        Me.chkBloqueiaSemConexao.Text = "Bloquear braço sem conexão"
        '
        'chkBloqueiaMemoriaCheia
        '
        Me.chkBloqueiaMemoriaCheia.Location = New System.Drawing.Point(300, 160)
        Me.chkBloqueiaMemoriaCheia.Name = "chkBloqueiaMemoriaCheia"
        Me.chkBloqueiaMemoriaCheia.Size = New System.Drawing.Size(280, 24)
        Me.chkBloqueiaMemoriaCheia.Text = "Bloquear braço com memória cheia"
        '
        'lstEventos
        '
        Me.lstEventos.Location = New System.Drawing.Point(12, 410)
        Me.lstEventos.Name = "lstEventos"
        Me.lstEventos.Size = New System.Drawing.Size(600, 134)
        '
        'frmComunicacao
        '
        Me.ClientSize = New System.Drawing.Size(624, 556)
        Me.Controls.Add(Me.grpEquipamento)
        Me.Controls.Add(Me.grpComandos)
        Me.Controls.Add(Me.grpConfiguracoes)
        Me.Controls.Add(Me.lstEventos)
        Me.Name = "frmComunicacao"
        Me.Text = "Comunicação com a catraca"
        Me.grpEquipamento.ResumeLayout(False)
        Me.grpEquipamento.PerformLayout()
        Me.grpComandos.ResumeLayout(False)
        Me.grpComandos.PerformLayout()
        Me.grpConfiguracoes.ResumeLayout(False)
        Me.grpConfiguracoes.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents grpEquipamento As System.Windows.Forms.GroupBox
    Friend WithEvents lblNumero As System.Windows.Forms.Label
    Friend WithEvents nudNumero As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblComunicacao As System.Windows.Forms.Label
    Friend WithEvents cboComunicacao As System.Windows.Forms.ComboBox
    Friend WithEvents lblPorta As System.Windows.Forms.Label
    Friend WithEvents nudPorta As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblIP As System.Windows.Forms.Label
    Friend WithEvents txtIP As System.Windows.Forms.TextBox
    Friend WithEvents btnConectar As System.Windows.Forms.Button
    Friend WithEvents btnParar As System.Windows.Forms.Button
    Friend WithEvents grpComandos As System.Windows.Forms.GroupBox
    Friend WithEvents btnDataHora As System.Windows.Forms.Button
    Friend WithEvents btnBloqueia As System.Windows.Forms.Button
    Friend WithEvents btnRegistrosOff As System.Windows.Forms.Button
    Friend WithEvents nudTempoRele As System.Windows.Forms.NumericUpDown
    Friend WithEvents btnRele As System.Windows.Forms.Button
    Friend WithEvents txtLinha1 As System.Windows.Forms.TextBox
    Friend WithEvents txtLinha2 As System.Windows.Forms.TextBox
    Friend WithEvents btnMensagem As System.Windows.Forms.Button
    Friend WithEvents btnConfiguracoes As System.Windows.Forms.Button
    Friend WithEvents grpConfiguracoes As System.Windows.Forms.GroupBox
    Friend WithEvents chkTeclado As System.Windows.Forms.CheckBox
    Friend WithEvents cboSentidoTeclado As System.Windows.Forms.ComboBox
    Friend WithEvents chkBarras As System.Windows.Forms.CheckBox
    Friend WithEvents cboSentidoBarras As System.Windows.Forms.ComboBox
    Friend WithEvents chkProximidade As System.Windows.Forms.CheckBox
    Friend WithEvents cboSentidoProximidade As System.Windows.Forms.ComboBox
    Friend WithEvents chkBiometrico As System.Windows.Forms.CheckBox
    Friend WithEvents cboSentidoBiometrico As System.Windows.Forms.ComboBox
    Friend WithEvents lblGiroEntrada As System.Windows.Forms.Label
    Friend WithEvents cboGiroEntrada As System.Windows.Forms.ComboBox
    Friend WithEvents lblCodigoBarras As System.Windows.Forms.Label
    Friend WithEvents cboCodigoBarras As System.Windows.Forms.ComboBox
    Friend WithEvents lblDigitos As System.Windows.Forms.Label
    Friend WithEvents nudDigitos As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblSenha As System.Windows.Forms.Label
    Friend WithEvents txtSenha As System.Windows.Forms.TextBox
    Friend WithEvents lblTempoSemConexao As System.Windows.Forms.Label
    Friend WithEvents nudTempoSemConexao As System.Windows.Forms.NumericUpDown
    Friend WithEvents chkUrna As System.Windows.Forms.CheckBox
    Friend WithEvents chkBloqueiaSemConexao As System.Windows.Forms.CheckBox
    Friend WithEvents chkBloqueiaMemoriaCheia As System.Windows.Forms.CheckBox
    Friend WithEvents lstEventos As System.Windows.Forms.ListBox
End Class
