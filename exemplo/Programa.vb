Imports System.Globalization
Imports System.Reflection

''' <summary>
''' The example point of sale. It does the caller's part only: pt-BR for every thread, the
''' settings (exemplo.ini beside the program and Chave=Valor arguments), a plain main window, one
''' job of the TEF library named by the first argument, the results printed, and each returned
''' transaction stored with RetornaInsertUpdate.
''' </summary>
Public Module Programa
    ''' <summary>
    ''' Setting the default cultures covers threads created later, and the current thread, which
    ''' already exists, is set too. With pt-BR every CInt, CDec and CSng below and the ChangeType in
    ''' Configurar read a comma as the decimal mark, so "12,50" is 12.5. The returned value becomes
    ''' the process exit code.
    ''' </summary>
    Public Function Main(ByVal args() As String) As Integer
        Dim lCultura As New CultureInfo("pt-BR")
        CultureInfo.DefaultThreadCurrentCulture = lCultura
        CultureInfo.DefaultThreadCurrentUICulture = lCultura
        Threading.Thread.CurrentThread.CurrentCulture = lCultura
        Threading.Thread.CurrentThread.CurrentUICulture = lCultura
        Return Executar(args, Console.Out)
    End Function

    ''' <summary>Opens the main window, runs the job there and closes. Returns 0, or 1 on an error.</summary>
    Public Function Executar(ByVal args() As String, ByVal bySaida As TextWriter) As Integer
        ' The Shown handler writes this captured local inside the message loop, and it is read
        ' only after Application.Run has returned.
        Dim lRetorno As Integer = 0
        Dim lJanela As New Form With {.Text = "Ponto de venda (exemplo)", .Size = New Size(640, 480), .StartPosition = FormStartPosition.CenterScreen}
        ' The job runs once the window is visible and the message loop is running, on the UI
        ' thread. Any exception is reported and turned into exit code 1 instead of ending the
        ' loop.
        AddHandler lJanela.Shown, Sub()
                                      Try
                                          ExecutarTrabalho(args, bySaida)
                                      Catch ex As Exception
                                          bySaida.WriteLine("Erro: " & ex.ToString())
                                          lRetorno = 1
                                      End Try
                                      ' Output is flushed before Close, because closing the only
                                      ' window ends Application.Run and Executar returns right
                                      ' after.
                                      bySaida.Flush()
                                      lJanela.Close()
                                  End Sub
        Application.Run(lJanela)
        Return lRetorno
    End Function

    ''' <summary>
    ''' File lines come first and Chave=Valor arguments after them, so an argument overrides the
    ''' file: Porta=0 in the file with Porta=9000 given as an argument gives 9000. Keys ignore case.
    ''' Only the first '=' splits, so AdmSenha=a=b gives the value "a=b". Blank lines, lines
    ''' starting with # and lines without '=' are skipped.
    ''' </summary>
    Public Function LerConfiguracao(ByVal args() As String) As Dictionary(Of String, String)
        Dim lConfig As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        Dim lArquivo As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "exemplo.ini")
        Dim lLinhas As New List(Of String)
        If File.Exists(lArquivo) Then lLinhas.AddRange(File.ReadAllLines(lArquivo))
        lLinhas.AddRange(args.Where(Function(a) a.Contains("=")))
        For Each lLinha As String In lLinhas
            If lLinha.Trim() = "" Or lLinha.TrimStart().StartsWith("#") Or Not lLinha.Contains("=") Then Continue For
            Dim lPos As Integer = lLinha.IndexOf("=")
            lConfig(lLinha.Substring(0, lPos).Trim()) = lLinha.Substring(lPos + 1).Trim()
        Next
        Return lConfig
    End Function

    ''' <summary>
    ''' The default is used only when the key is absent. A key present with an empty value returns
    ''' "", not the default.
    ''' </summary>
    Private Function Valor(ByVal byConfig As Dictionary(Of String, String), ByVal byChave As String, Optional ByVal byPadrao As String = "") As String
        If byConfig.ContainsKey(byChave) Then Return byConfig(byChave)
        Return byPadrao
    End Function

    ''' <summary>
    ''' Nothing for the Color structure is its default value, Color.Empty. Any other text is read by
    ''' ColorTranslator.FromHtml, as "#RRGGBB" or a colour name.
    ''' </summary>
    Private Function Cor(ByVal byTexto As String) As Color
        If byTexto = "" Then Return Nothing
        Return ColorTranslator.FromHtml(byTexto)
    End Function

    ''' <summary>Loads every CarregaConfiguracao parameter from the settings, and the PIX parameters.</summary>
    Public Function Configurar(ByVal byTEF As TEF.TEF, ByVal c As Dictionary(Of String, String)) As CentralPix.Net.PixParametros
        ' The arguments are positional, so their order must match CarregaConfiguracao. Numbers use
        ' pt-BR, so SelfCheckoutMensagemTop is written like "1,5". CBool accepts "True", "False"
        ' or a number.
        byTEF.CarregaConfiguracao(CInt(Valor(c, "TEFDedicado", "0")), CInt(Valor(c, "TEFDiscado", "0")), CInt(Valor(c, "TEFBanrisul", "0")), CInt(Valor(c, "TEFSicredi", "0")),
                                  CInt(Valor(c, "SelfCheckout", "0")), CInt(Valor(c, "PerguntarSeUsaTEFComPIX", "0")), CInt(Valor(c, "NaoImprimirCupomAoSelecionarNao", "0")),
                                  Valor(c, "IP"), CInt(Valor(c, "Porta", "0")), Valor(c, "CodigoEmpresa"), Valor(c, "IdentificacaoTerminal"),
                                  CInt(Valor(c, "OperadorCodigo", "0")), Valor(c, "OperadorNome"), CInt(Valor(c, "Terminal", "0")), CInt(Valor(c, "Filial", "0")),
                                  CSng(Valor(c, "SelfCheckoutMensagemTop", "0")), Valor(c, "CNPJAutomacao"), Valor(c, "CNPJLoja"), Valor(c, "NomeLoja"),
                                  Valor(c, "AdmUsuario"), Valor(c, "AdmSenha"), CBool(Valor(c, "TemSmartPOS", "False")),
                                  Cor(Valor(c, "SmartPDVCor")), Cor(Valor(c, "SmartPDVCorItens")), CBool(Valor(c, "AbrirTecladoVirtual", "False")),
                                  CInt(Valor(c, "PerguntarSeUsaTEFComCartao", "0")), Valor(c, "Impressora"))
        ' The point of sale's own setting for the PIX QR code on the TEF screen.
        If c.ContainsKey("PixQRCodeTela") Then SaveSetting("Dranolix", "SmartPDV", "PixQRCodeTela", c("PixQRCodeTela"))
        ' Pix.<Propriedade> keys fill the PIX parameters, property by name.
        Dim lPix As CentralPix.Net.PixParametros = Nothing
        ' A key such as Pix.Chave sets the property named after the 4-character prefix, matched
        ' ignoring case. The name must be a public instance property, and the text is converted to
        ' that property's type with the current culture.
        For Each lChave As String In c.Keys.Where(Function(k) k.StartsWith("Pix.", StringComparison.OrdinalIgnoreCase))
            If lPix Is Nothing Then lPix = New CentralPix.Net.PixParametros
            Dim lPropriedade As PropertyInfo = lPix.GetType().GetProperty(lChave.Substring(4), BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.IgnoreCase)
            lPropriedade.SetValue(lPix, Convert.ChangeType(c(lChave), lPropriedade.PropertyType, CultureInfo.CurrentCulture))
        Next
        ' The PIX parameters are built even when PixNaCondicao isn't "1". They are then dropped,
        ' so the TEF never receives them and Condicoes attaches none to PIX conditions.
        If Valor(c, "PixNaCondicao", "0") <> "1" Then Return Nothing
        If lPix IsNot Nothing Then byTEF.CarregaConfiguracaoPixParametros(lPix)
        Return lPix
    End Function

    ''' <summary>IDX/VALOR[/TIPOCARTAO[/PARCELAS[/NOME]]] for each entry, each with a numeric Controle.</summary>
    Public Function Condicoes(ByVal byEntradas As IEnumerable(Of String), ByVal byPix As CentralPix.Net.PixParametros) As TEF.TEFCondicaoPgto()
        Dim lLista As New List(Of TEF.TEFCondicaoPgto)
        ' The time of day as HHmmssfff, times 10. At 14:05:09.123 it is 1405091230, and the
        ' conditions get Controle 1405091231, 1405091232 and so on. Long is needed because
        ' 235959999 × 10 exceeds the Int32 range.
        Dim lBase As Long = CLng(Now.ToString("HHmmssfff")) * 10
        For Each lEntrada As String In byEntradas
            ' "1/150,00/2/3" gives form 1, value 150 (comma decimal), card type 2, 3 instalments
            ' and the name "CARTÃO". "10/25,00" gives a PIX condition carrying byPix. Codigo is
            ' the 1-based position of the entry.
            Dim p() As String = lEntrada.Split("/"c)
            Dim lCondicao As New TEF.TEFCondicaoPgto
            lCondicao.Controle = CStr(lBase + lLista.Count + 1)
            lCondicao.IndiceFormaPgto = CInt(p(0))
            lCondicao.Valor = CDec(p(1))
            If p.Length > 2 Then lCondicao.TipoCartao = CInt(p(2))
            If p.Length > 3 Then lCondicao.QuantidadeParcelas = CInt(p(3))
            lCondicao.Nome = If(p.Length > 4, p(4), If(lCondicao.IndiceFormaPgto = 10, "PIX", "CARTÃO"))
            lCondicao.Codigo = lLista.Count + 1
            If lCondicao.IndiceFormaPgto = 10 Then lCondicao.PixParametros = byPix
            lLista.Add(lCondicao)
        Next
        Return lLista.ToArray()
    End Function

    ''' <summary>
    ''' The shop rows are written before the TEF object is created, so they are already there when
    ''' the TEF reads them. Arguments without '=' are the job and its operands.
    ''' </summary>
    Public Sub ExecutarTrabalho(ByVal args() As String, ByVal bySaida As TextWriter)
        Dim lConfig As Dictionary(Of String, String) = LerConfiguracao(args)
        GravarCadastros(lConfig)
        Dim lArgs As List(Of String) = args.Where(Function(a) Not a.Contains("=")).ToList()
        Dim lTEF As New TEF.TEF
        Dim lPix As CentralPix.Net.PixParametros = Configurar(lTEF, lConfig)
        ' The first non-setting argument, lower-cased, chooses the job. With none, the job is "",
        ' which reaches Case Else.
        Dim lTrabalho As String = If(lArgs.Count > 0, lArgs(0).ToLower(), "")
        Dim lResultado As Object
        Select Case lTrabalho
            Case "venda"
                Dim lCondicoes() As TEF.TEFCondicaoPgto = Condicoes(lArgs.Skip(1), lPix)
                ' Cupom defaults to "1". The result is compared late-bound with DialogResult.OK:
                ' OK concludes the operation and anything else aborts it.
                lResultado = lTEF.EfetuaOperacao(lCondicoes, Valor(lConfig, "Cupom", "1"))
                If lResultado = DialogResult.OK Then
                    lTEF.ConcluirOperacao()
                Else
                    lTEF.Abortar()
                End If
            Case "cancelar"
                ' Value and second operand are required and the last two are optional. A missing
                ' required operand throws, and Executar reports it as exit code 1.
                lResultado = lTEF.Cancelar(CDec(lArgs(1)), lArgs(2), If(lArgs.Count > 3, lArgs(3), ""), If(lArgs.Count > 4, lArgs(4), ""))
            Case "menu"
                lTEF.Menu()
                lResultado = "Menu fechado"
            Case "titulo"
                Dim lCondicoes() As TEF.TEFCondicaoPgto = Nothing
                ' With PIX configured, the title value also becomes one PIX condition ("10/" plus
                ' the value); without it, Nothing is passed.
                If lPix IsNot Nothing Then lCondicoes = Condicoes({"10/" & lArgs(1)}, lPix)
                lResultado = lTEF.PagamentoTitulo(CDec(lArgs(1)), lArgs(2), lCondicoes)
            Case "pinpad"
                lResultado = lTEF.ObtemDadoPinpad(If(lArgs.Count > 1, lArgs(1), ""))
            Case Else
                ' Reached with no job as well. GravarCadastros has already run by then.
                Throw New ArgumentException("Trabalho desconhecido: use venda, cancelar, menu, titulo ou pinpad.")
        End Select
        bySaida.WriteLine("Resultado: " & lResultado.ToString())
        bySaida.WriteLine("Bloquear: " & lTEF.Bloquear())
        bySaida.WriteLine("AlterouConfiguracoes: " & lTEF.AlterouConfiguracoes)
        bySaida.WriteLine("IP: " & lTEF.IP)
        bySaida.WriteLine("CodigoEmpresa: " & lTEF.CodigoEmpresa)
        bySaida.WriteLine("IdentificacaoTerminal: " & lTEF.IdentificacaoTerminal)
        ' A Nothing result becomes an empty array, so the loop and Gravar's Length check both
        ' work.
        Dim lDados() As TEF.TEFDadosTransacao = lTEF.DadosTransacaoRetorna(True)
        If lDados Is Nothing Then lDados = {}
        For i As Integer = 0 To lDados.Length - 1
            ' Only public fields are listed; properties aren't printed.
            For Each lCampo As FieldInfo In GetType(TEF.TEFDadosTransacao).GetFields()
                bySaida.WriteLine("Transacao[" & i & "]." & lCampo.Name & " = " & CStr(lCampo.GetValue(lDados(i))))
            Next
        Next
        ' The ControleTransacao setting, or "" when it is absent, goes to every stored statement.
        Gravar(lDados, Valor(lConfig, "ControleTransacao"), bySaida)
    End Sub

    ''' <summary>
    ''' The shop's rows that the TEF reads: Dado.<Chave>=valor (ConfigRelatorio) and
    ''' Operador.<Codigo>=Nome;Senha;Inativo (Operador).
    ''' </summary>
    Public Sub GravarCadastros(ByVal c As Dictionary(Of String, String))
        ' With no Dado. or Operador. keys, no database connection is attempted.
        Dim lChaves As List(Of String) = c.Keys.Where(Function(k) k.StartsWith("Dado.", StringComparison.OrdinalIgnoreCase) Or k.StartsWith("Operador.", StringComparison.OrdinalIgnoreCase)).ToList()
        If lChaves.Count = 0 Then Exit Sub
        Dim lCommander As New CentralCompumate.Net.Commander
        Dim lConexao As New CentralCompumate.Net.Connection
        ' If the connection can't be loaded or opened, nothing is written and no message is
        ' printed.
        If Not lCommander.CarregarConexao("") OrElse Not lCommander.ConectarBase(lConexao, "GERAL", "", 0, False) Then Exit Sub
        For Each lChave As String In lChaves
            ' Everything after the first dot, so Dado.A.B stores the key "A.B".
            Dim lNome As String = lChave.Substring(lChave.IndexOf(".") + 1)
            If lChave.StartsWith("Dado.", StringComparison.OrdinalIgnoreCase) Then
                ' DELETE then INSERT makes each key replace any earlier row with the same Chave or
                ' Codigo.
                lConexao.Execute("DELETE FROM ConfigRelatorio WHERE Chave = @C", New Dictionary(Of String, Object) From {{"@C", lNome}})
                lConexao.Execute("INSERT INTO ConfigRelatorio (Chave, Dado) VALUES (@C, @D)", New Dictionary(Of String, Object) From {{"@C", lNome}, {"@D", c(lChave)}})
            Else
                ' "Operador.7=CAIXA;123;0" gives Codigo 7, Nome CAIXA, Senha 123, Inativo 0. The
                ' operator code and the third part must be integers.
                Dim p() As String = c(lChave).Split(";"c)
                lConexao.Execute("DELETE FROM Operador WHERE Codigo = @C", New Dictionary(Of String, Object) From {{"@C", CInt(lNome)}})
                lConexao.Execute("INSERT INTO Operador (Codigo, Nome, Senha, Inativo) VALUES (@C, @N, @S, @I)", New Dictionary(Of String, Object) From {{"@C", CInt(lNome)}, {"@N", p(0)}, {"@S", p(1)}, {"@I", CInt(p(2))}})
            End If
        Next
    End Sub

    ''' <summary>
    ''' Stores each transaction as a point of sale does: the statement that RetornaInsertUpdate
    ''' builds, with a new Controle bound to @Controle. ControleTransacao names the stored row that a
    ''' cancellation updates.
    ''' </summary>
    Public Sub Gravar(ByVal byDados() As TEF.TEFDadosTransacao, ByVal byControleTransacao As String, ByVal bySaida As TextWriter)
        ' Nothing to store, so no connection is opened.
        If byDados.Length = 0 Then Exit Sub
        Dim lCommander As New CentralCompumate.Net.Commander
        Dim lConexao As New CentralCompumate.Net.Connection
        If Not lCommander.CarregarConexao("") OrElse Not lCommander.ConectarBase(lConexao, "GERAL", "", 0, False) Then
            bySaida.WriteLine("Banco de dados indisponível: nada gravado.")
            Exit Sub
        End If
        For Each lDado As TEF.TEFDadosTransacao In byDados
            ' An empty statement is skipped. Each stored statement gets its own new GUID bound to
            ' @Controle, and it is printed together with the SQL.
            Dim lSql As String = lDado.RetornaInsertUpdate(byControleTransacao)
            If lSql = "" Then Continue For
            Dim lControle As String = Guid.NewGuid().ToString()
            lConexao.Execute(lSql, New Dictionary(Of String, Object) From {{"@Controle", lControle}})
            bySaida.WriteLine("Gravado: Controle=" & lControle & " " & lSql)
        Next
    End Sub
End Module
