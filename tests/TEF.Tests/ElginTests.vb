''' <summary>
''' Elgin (TEFDedicado=3) on the E1_Tef01 stand-in: its jobs, then the rules under them.
''' What the terminal confirmed or undid is read from its journal (E1_Tef01.jnl) and its pending
''' file (E1_Tef01.pen) beside the library.
''' </summary>
Public Class ElginTests
    ''' <summary>
    ''' Folder where Confirmada and Pendentes look for the journal and the pending file, and where
    ''' the constructor deletes the pending file.
    ''' </summary>
    Private Shared ReadOnly fPasta As String = AppDomain.CurrentDomain.BaseDirectory

    ''' <summary>
    ''' xUnit builds a new instance for each test, so this runs before every test. The pt-BR culture
    ''' makes entries such as "12,5" read with a decimal comma.
    ''' </summary>
    Public Sub New()
        Operador.Cultura()
        ' Every test starts with nothing pending on the terminal, and a quick device.
        File.Delete(Path.Combine(fPasta, "E1_Tef01.pen"))
        ' This is a process-wide environment variable, so a test that changes it (as the
        ' cancel/refusal theory does) keeps its value until the next constructor sets it back to
        ' 150.
        Environment.SetEnvironmentVariable("E1TEF_ESPERA", "150")
    End Sub

    ''' <summary>
    ''' Adds TEFDedicado=3 after the caller's arguments. For example, Elgin("venda", "8/12,5/2")
    ''' runs Exemplo("venda", "8/12,5/2", "TEFDedicado=3") and returns what the job printed.
    ''' </summary>
    Private Shared Function Elgin(ParamArray byArgs() As String) As String
        Return Operador.Exemplo(byArgs.Concat({"TEFDedicado=3"}).ToArray())
    End Function

    ''' <summary>
    ''' Builds a TEF configured the way the example configures one for TEFDedicado=3. Tests use it
    ''' to call EfetuaOperacao, ConcluirOperacao or Menu directly instead of through a job.
    ''' </summary>
    Private Shared Function NovoTEF() As TEF
        Dim lTEF As New TEF
        Global.Exemplo.Programa.Configurar(lTEF, Global.Exemplo.Programa.LerConfiguracao({"TEFDedicado=3"}))
        Return lTEF
    End Function

    Private Shared Function Cartao(byValor As Decimal, byTipoCartao As Integer) As TEFCondicaoPgto
        ' Now.Ticks Mod 1000000000 gives a control of at most nine digits that differs from call
        ' to call. Index 8 is the same first number the card entries such as "8/12,5/2" carry.
        Return New TEFCondicaoPgto With {.Controle = CStr(Now.Ticks Mod 1000000000), .Nome = "CARTAO", .Valor = byValor, .IndiceFormaPgto = 8, .TipoCartao = byTipoCartao}
    End Function

    ''' <summary>
    ''' Searches the whole journal for the exact fragment "nsuTerminal":"&lt;NSU&gt;". The closing
    ''' quote keeps NSU "12" from matching "123". Gives False when no journal exists yet.
    ''' </summary>
    Private Shared Function Confirmada(byNSU As String) As Boolean
        Dim lJornal As String = Path.Combine(fPasta, "E1_Tef01.jnl")
        Return File.Exists(lJornal) AndAlso File.ReadAllText(lJornal).Contains("""nsuTerminal"":""" & byNSU & """")
    End Function

    ''' <summary>
    ''' Counts non-empty lines of the pending file, or 0 when there is no file. Because the
    ''' constructor deletes the file, each test starts at 0.
    ''' </summary>
    Private Shared Function Pendentes() As Integer
        Dim lArquivo As String = Path.Combine(fPasta, "E1_Tef01.pen")
        Return If(File.Exists(lArquivo), File.ReadAllLines(lArquivo).Count(Function(l) l <> ""), 0)
    End Function

    ''' <summary>
    ''' Acts only on the frmTEFMenu whose title equals byTitulo. It selects the option by its text
    ''' and confirms with F3.
    ''' </summary>
    Private Shared Sub Menu(byTitulo As String, byOpcao As String)
        Operador.Agir(Of frmTEFMenu)(Sub(f)
                                         f.Combo1.SelectedItem = byOpcao
                                         Operador.Tecla(f, Keys.F3)
                                     End Sub, Function(f) f.lblTitulo.Text = byTitulo)
    End Sub

    ''' <summary>
    ''' With byTexto left as Nothing, the field keeps whatever the screen put there before F3 is
    ''' pressed. An empty string would instead clear it.
    ''' </summary>
    Private Shared Sub Campo(byTitulo As String, Optional byTexto As String = Nothing)
        Operador.Agir(Of frmTEFLeCampo)(Sub(f)
                                            If byTexto IsNot Nothing Then f.txtCampo.Text = byTexto
                                            Operador.Tecla(f, Keys.F3)
                                        End Sub, Function(f) f.lblTitulo.Text = byTitulo)
    End Sub

    '---------------------------------------------------------------- jobs

    <Fact>
    Public Sub VendaDebitoAprovadaEmCentavosEConfirmada()
        ' The amount "12,5" comes back formatted as "12,50" on the receipt line.
        Dim lSaida As String = Elgin("venda", "8/12,5/2")
        Assert.Contains("Resultado: OK", lSaida)
        Assert.Contains("Transacao[0].pbNomeModalidade = DEBITO A VISTA", lSaida)
        Assert.Contains("VALOR: R$ 12,50", lSaida)
        Assert.Contains("Transacao[0].pbConfirmar = 1", lSaida)
        ' The printed pbNumeroControle is the value the journal records as nsuTerminal.
        Assert.True(Confirmada(Dado(lSaida, 0, "pbNumeroControle")))
        Assert.Contains("INSERT INTO TEFTransacao", lSaida)
    End Sub

    <Fact>
    Public Sub VendaCreditoParceladaRespondidaPelaCondicao()
        Dim lTEF As TEF = NovoTEF()
        Dim lCondicao As TEFCondicaoPgto = Cartao(300D, 3)
        ' The parcel count is expected back unchanged as pbNumeroParcelas ("4").
        lCondicao.QuantidadeParcelas = 4
        lCondicao.TipoFinanciamento = 2
        Assert.Equal(DialogResult.OK, lTEF.EfetuaOperacao({lCondicao}, "1"))
        ' ConcluirOperacao is what confirms: the open-operation test shows that EfetuaOperacao
        ' alone leaves one entry pending.
        lTEF.ConcluirOperacao()
        ' Passing True returns the list and then clears it; GeralTests shows a later call giving
        ' Nothing.
        Dim lDado As TEFDadosTransacao = lTEF.DadosTransacaoRetorna(True)(0)
        Assert.Equal("4", lDado.pbNumeroParcelas)
        Assert.Equal("CREDITO PARCELADO ADMINISTRADORA", lDado.pbNomeModalidade)
        Assert.True(Confirmada(lDado.pbNumeroControle))
    End Sub

    <Fact>
    Public Sub VendaComMenuECampoRespondidosPeloOperador()
        ' Ten days ahead, in dd/MM/yy; the same text must reappear after "PRE-DATADO PARA: ".
        Dim lData As String = Format(Today.AddDays(10), "dd/MM/yy")
        ' The script starts before the job because Elgin blocks until the job ends. The screens
        ' are answered from this background task in the order they appear.
        Dim lOperador = Operador.Roteiro(Sub()
                                             Menu("Tipo de cartao", "Pre-datado")
                                             Campo("Data do pre-datado", lData)
                                         End Sub)
        Dim lSaida As String = Elgin("venda", "8/99,00/0")
        ' Waits for the script, so a screen that never appeared fails the test here as a timeout.
        Operador.Fim(lOperador)
        Assert.Contains("Transacao[0].pbNomeModalidade = DEBITO PRE-DATADO", lSaida)
        Assert.Contains("PRE-DATADO PARA: " & lData, lSaida)
        Assert.True(Confirmada(Dado(lSaida, 0, "pbNumeroControle")))
    End Sub

    ''' <summary>Esc on the TEF screen sends 9; a refusal comes with its reason. Nothing is left.</summary>
    <Theory>
    <InlineData("8/12,50/2", "OPERACAO CANCELADA PELO OPERADOR", True)>
    <InlineData("8/6000,00/3", "TRANSACAO NEGADA - LIMITE INSUFICIENTE", False)>
    Public Sub VendaCanceladaOuRecusadaMostraOMotivo(byEntrada As String, byMotivo As String, byEsc As Boolean)
        ' A longer value than the constructor's 150 for this theory, which needs the TEF screen
        ' open long enough to receive Esc.
        Environment.SetEnvironmentVariable("E1TEF_ESPERA", "1000")
        Dim lOperador = Operador.Roteiro(Sub()
                                             ' Esc goes straight to the TEF screen. In the refusal
                                             ' case the payment-form menu is answered with "A
                                             ' vista" instead, and the 6000,00 amount is then
                                             ' refused.
                                             If byEsc Then Operador.Agir(Of frmTEF)(Sub(f) Operador.Tecla(f, Keys.Escape))
                                             If Not byEsc Then Menu("Forma de Pagamento", "A vista")
                                             ' Both paths end in a message holding the reason;
                                             ' after F3, the retry and link prompts are both
                                             ' declined with Esc.
                                             Mensagem(byMotivo, Keys.F3)
                                             NaoTentaNemVincula()
                                         End Sub)
        Dim lSaida As String = Elgin("venda", byEntrada)
        Operador.Fim(lOperador)
        Assert.Contains("Resultado: Ignore", lSaida)
        Assert.DoesNotContain("Transacao[", lSaida)
        ' A refused or cancelled entry must leave nothing open in the pending file.
        Assert.Equal(0, Pendentes())
    End Sub

    <Fact>
    Public Sub DuasFormasNaVendaAmbasConfirmadas()
        Dim lSaida As String = Elgin("venda", "8/10,00/2", "8/20,00/2")
        Assert.Contains("Resultado: OK", lSaida)
        Assert.True(Confirmada(Dado(lSaida, 0, "pbNumeroControle")))
        Assert.True(Confirmada(Dado(lSaida, 1, "pbNumeroControle")))
        ' Checks the second form's value, formatted "20,00", to show that each entry keeps its own
        ' amount.
        Assert.Equal("20,00", Dado(lSaida, 1, "pbValor"))
    End Sub

    <Fact>
    Public Sub SegundaFormaRecusadaAbortaEDesfazAPrimeira()
        Dim lOperador = Operador.Roteiro(Sub()
                                             ' Only the second entry needs answers, since its
                                             ' 6000,00 is refused; the first goes through
                                             ' untouched.
                                             Mensagem("SALDO INSUFICIENTE", Keys.F3)
                                             NaoTentaNemVincula()
                                         End Sub)
        Dim lSaida As String = Elgin("venda", "8/10,00/2", "8/6000,00/2")
        Operador.Fim(lOperador)
        Assert.Contains("Resultado: Ignore", lSaida)
        ' The first entry was approved, yet it is not in the journal as confirmed and is not
        ' pending either, so it was undone.
        Assert.False(Confirmada(Dado(lSaida, 0, "pbNumeroControle")))
        Assert.Equal(0, Pendentes())
    End Sub

    ''' <summary>A PIX sale under Elgin: its QR code round, then the payment confirmed.</summary>
    <Fact>
    Public Sub VendaPix()
        ' A PIX entry has no card-type part after the amount.
        Dim lSaida As String = Elgin("venda", "10/25,00")
        Assert.Contains("Resultado: OK", lSaida)
        Assert.Contains("Transacao[0].pbNomeModalidade = PIX", lSaida)
        Assert.True(Confirmada(Dado(lSaida, 0, "pbNumeroControle")))
    End Sub

    ''' <summary>A PIX through the PIX service, then a card: the first entry that goes to Elgin opens its session.</summary>
    <Fact>
    Public Sub PixPeloServicoEDepoisCartaoAmbosConfirmados()
        ' PixNaCondicao=1 and the Pix.* settings send the first entry through the PIX service. The
        ' card entry that follows is the first one to reach Elgin. SegundosParaPagar=1 keeps the
        ' wait for payment short.
        Dim lSaida As String = Elgin("venda", "10/20,00", "8/30,00/2", "PixNaCondicao=1", "Pix.Chave=loja@exemplo.com.br",
                                     "Pix.NomeRecebedor=LOJA", "Pix.Cidade=CAMPINAS", "Pix.SegundosParaPagar=1")
        Assert.Contains("Resultado: OK", lSaida)
        ' The PIX entry is checked by its printed fields, not against the terminal journal, since
        ' it never went to the terminal.
        Assert.Equal("PIX", Dado(lSaida, 0, "pbNomeInstituicao"))
        Assert.Equal("1", Dado(lSaida, 0, "pbConfirmar"))
        Assert.True(Confirmada(Dado(lSaida, 1, "pbNumeroControle")))
    End Sub

    <Fact>
    Public Sub OperacaoDeixadaAbertaEDesfeitaNoInicioDaVendaSeguinte()
        Dim lTEF As TEF = NovoTEF()
        ' No ConcluirOperacao follows, so the operation stays open, and the pending file shows one
        ' entry.
        Assert.Equal(DialogResult.OK, lTEF.EfetuaOperacao({Cartao(7D, 2)}, "1"))
        Dim lAberta As String = lTEF.DadosTransacaoRetorna(True)(0).pbNumeroControle
        Assert.Equal(1, Pendentes())
        Dim lSaida As String = Elgin("venda", "8/5,00/2")
        Assert.Contains("Resultado: OK", lSaida)
        ' Starting the next sale undoes the open one: it is never confirmed and the pending count
        ' returns to 0.
        Assert.False(Confirmada(lAberta))
        Assert.True(Confirmada(Dado(lSaida, 0, "pbNumeroControle")))
        Assert.Equal(0, Pendentes())
    End Sub

    <Fact>
    Public Sub MenuF6Recebimento()
        Dim lOperador = Operador.Roteiro(Sub()
                                             ' F6 is fired without waiting, because the key runs
                                             ' the whole receipt operation whose value screen
                                             ' comes next.
                                             MenuGerencial(Keys.F6)
                                             Operador.Agir(Of frmTEFRecebimentoValor)(Sub(f)
                                                                                          f.txtValor.Text = "150,00"
                                                                                          f.cmbCondicaoPgto.SelectedItem = "CARTÃO DÉBITO"
                                                                                          Operador.Tecla(f, Keys.F3)
                                                                                      End Sub)
                                         End Sub)
        Dim lSaida As String = Elgin("menu")
        Operador.Fim(lOperador)
        ' 999999999 is the origin control the receipt (F6) and bill-payment jobs both show.
        Assert.Equal("999999999", Dado(lSaida, 0, "pbControleOrigem"))
        Assert.Equal("DEBITO A VISTA", Dado(lSaida, 0, "pbNomeModalidade"))
        Assert.Contains("VALOR: R$ 150,00", lSaida)
        Assert.True(Confirmada(Dado(lSaida, 0, "pbNumeroControle")))
    End Sub

    ''' <summary>
    ''' F7 (0) and F10 (1) cancel a sale: from the administrative menu, or at once with the NSU
    ''' asked; the NSU typed is kept as the cancelled control. A value with thousands goes as
    ''' "1234.56".
    ''' </summary>
    <Theory>
    <InlineData(Keys.F7)>
    <InlineData(Keys.F10)>
    Public Sub MenuCancelaVendaComNSUValorEDataPedidos(byTecla As Keys)
        ' Makes a real sale first so there is an NSU to cancel; its amount has a thousands part.
        Dim lVenda As String = Dado(Elgin("venda", "8/1234,56/2"), 0, "pbNumeroControle")
        Dim lOperador = Operador.Roteiro(Sub()
                                             MenuGerencial(byTecla)
                                             ' Only F7 passes through the administrative menu; F10
                                             ' goes straight to the NSU field.
                                             If byTecla = Keys.F7 Then Menu("Operacao administrativa", "Administracao Cancelar")
                                             Campo("Informe o NSU da transacao", lVenda)
                                             ' Typed with a thousands point, matching the
                                             ' summary's note that it goes on as "1234.56".
                                             Campo("Informe o valor da transacao", "1.234,56")
                                             ' The date field is confirmed as the screen filled
                                             ' it.
                                             Campo("Informe a data da transacao")
                                         End Sub)
        Dim lSaida As String = Elgin("menu")
        Operador.Fim(lOperador)
        Assert.Equal(lVenda, Dado(lSaida, 0, "pbNumeroControleCancelamento"))
        Assert.Contains("NSU ORIGINAL: " & lVenda, lSaida)
        Assert.True(Confirmada(Dado(lSaida, 0, "pbNumeroControle")))
    End Sub

    <Fact>
    Public Sub MenuF8PendenciasDesfazAsAbertas()
        Dim lTEF As TEF = NovoTEF()
        ' Left open with no ConcluirOperacao, as in the open-operation test.
        lTEF.EfetuaOperacao({Cartao(8D, 2)}, "1")
        Dim lAberta As String = lTEF.DadosTransacaoRetorna(True)(0).pbNumeroControle
        Dim lOperador = Operador.Roteiro(Sub() MenuGerencial(Keys.F8))
        ' A second, new TEF runs the menu, so the pending entry is found from the file, not from
        ' lTEF.
        NovoTEF().Menu()
        Operador.Fim(lOperador)
        Assert.Equal(0, Pendentes())
        Assert.False(Confirmada(lAberta))
    End Sub

    <Fact>
    Public Sub MenuF9ReimprimeOUltimoComprovante()
        Dim lVenda As String = Dado(Elgin("venda", "8/33,00/2"), 0, "pbNumeroControle")
        Dim lOperador = Operador.Roteiro(Sub() MenuGerencial(Keys.F9))
        Dim lSaida As String = Elgin("menu")
        Operador.Fim(lOperador)
        ' The reprint hands back the last sale's control unchanged, with both receipt copies.
        Assert.Equal(lVenda, Dado(lSaida, 0, "pbNumeroControle"))
        Assert.Contains("REIMPRESSAO - VIA CLIENTE", lSaida)
        Assert.Contains("REIMPRESSAO - VIA ESTABELECIMENTO", lSaida)
    End Sub

    ''' <summary>A second cancellation of the same sale is refused, and Cancelar says so.</summary>
    <Fact>
    Public Sub CancelarComNSUValorEData()
        Dim lVenda As String = Dado(Elgin("venda", "8/45,00/2"), 0, "pbNumeroControle")
        ' Arguments are value, card kind, NSU and the sale's date as dd/MM/yyyy. The first
        ' cancellation needs no screen answered.
        Dim lSaida As String = Elgin("cancelar", "45,00", "DEBITO", lVenda, Format(Today, "dd/MM/yyyy"))
        Assert.Contains("Resultado: True", lSaida)
        Assert.Equal(lVenda, Dado(lSaida, 0, "pbNumeroControleCancelamento"))
        ' The repeated cancellation brings up a message that must be acknowledged before Cancelar
        ' returns False.
        Dim lOperador = Operador.Roteiro(Sub() Mensagem("TRANSACAO JA CANCELADA", Keys.F3))
        lSaida = Elgin("cancelar", "45,00", "DEBITO", lVenda, Format(Today, "dd/MM/yyyy"))
        Operador.Fim(lOperador)
        Assert.Contains("Resultado: False", lSaida)
        Assert.DoesNotContain("Transacao[", lSaida)
    End Sub

    <Fact>
    Public Sub PagamentoTituloComCartao()
        Dim lOperador = Operador.Roteiro(Sub()
                                             ' The bill-payment job first asks about the card in a
                                             ' message, then offers the card-type menu.
                                             Mensagem("CARTÃO?", Keys.F3)
                                             Menu("Tipo de cartao", "Debito")
                                         End Sub)
        Dim lSaida As String = Elgin("titulo", "80,00", "CARTAO")
        Operador.Fim(lOperador)
        Assert.Contains("Resultado: True", lSaida)
        Assert.Equal("999999999", Dado(lSaida, 0, "pbControleOrigem"))
        Assert.Equal("80,00", Dado(lSaida, 0, "pbValor"))
        Assert.True(Confirmada(Dado(lSaida, 0, "pbNumeroControle")))
    End Sub

    <Fact>
    Public Sub PagamentoTituloComPix()
        ' The PIX bill payment needs no script; no screen is answered.
        Dim lSaida As String = Elgin("titulo", "30,00", "PIX")
        Assert.Contains("Resultado: True", lSaida)
        Assert.Equal("PIX", Dado(lSaida, 0, "pbNomeModalidade"))
        Assert.True(Confirmada(Dado(lSaida, 0, "pbNumeroControle")))
    End Sub

    <Theory>
    <InlineData("CPF", "529.982.247-25", "52998224725")>
    <InlineData("CNPJ", "11.222.333/0001-81", "11222333000181")>
    <InlineData("TELEFONE", "(47) 99988-7766", "47999887766")>
    Public Sub ObtemDadoPinpadDigitadoNoPinpad(byTipo As String, byDigitado As String, byEsperado As String)
        ' TEF_PINPAD holds the text entered at the pinpad. The result keeps only its digits, for
        ' example "529.982.247-25" becomes "52998224725".
        Environment.SetEnvironmentVariable("TEF_PINPAD", byDigitado)
        ' Removing CR makes the check the same for both line endings. Matching up to LF shows
        ' nothing follows the digits.
        Assert.Contains("Resultado: " & byEsperado & vbLf, Elgin("pinpad", byTipo).Replace(vbCr, ""))
    End Sub

    '---------------------------------------------------------------- rules and error paths

    ''' <summary>A library error (codigo other than 0) is shown, and nothing is returned.</summary>
    <Fact>
    Public Sub ObtemDadoPinpadComDocumentoInvalidoMostraOErro()
        Environment.SetEnvironmentVariable("TEF_PINPAD", "123.456.789-00")
        Dim lOperador = Operador.Roteiro(Sub() Mensagem("CPF digitado no pinpad invalido", Keys.F3))
        Dim lSaida As String = Elgin("pinpad", "CPF")
        Operador.Fim(lOperador)
        ' "Resultado: " followed directly by the line end means an empty result.
        Assert.Contains("Resultado: " & vbLf, lSaida.Replace(vbCr, ""))
    End Sub

    ''' <summary>Self-checkout answers "Forma de Pagamento" with "A vista" by itself.</summary>
    <Fact>
    Public Sub AutoatendimentoRespondeAVistaSemMenu()
        ' No script is started, so the sale must finish with no screen to answer; SelfCheckout=1
        ' answers the payment-form menu itself.
        Dim lSaida As String = Elgin("venda", "8/20,00/3", "SelfCheckout=1")
        Assert.Contains("Resultado: OK", lSaida)
        Assert.Contains("Transacao[0].pbNomeModalidade = CREDITO A VISTA", lSaida)
    End Sub

    ''' <summary>Cancel on a field (not Esc on the TEF screen) also sends 9 and ends the operation.</summary>
    <Fact>
    Public Sub CancelarNoCampoEncerraAOperacao()
        Dim lOperador = Operador.Roteiro(Sub()
                                             MenuGerencial(Keys.F10)
                                             ' Esc on the NSU field of the F10 operation, rather
                                             ' than on the TEF screen.
                                             Operador.Agir(Of frmTEFLeCampo)(Sub(f) Operador.Tecla(f, Keys.Escape))
                                             Mensagem("OPERACAO CANCELADA PELO OPERADOR", Keys.F3)
                                         End Sub)
        Dim lSaida As String = Elgin("menu")
        Operador.Fim(lOperador)
        Assert.DoesNotContain("Transacao[", lSaida)
    End Sub
End Class
