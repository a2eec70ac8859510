Imports System.Text.RegularExpressions

''' <summary>
''' Cappta (TEFDedicado=2) on the ClienteCappta stand-in: its jobs and the F8 settings
''' job, then the rules under them. What the terminal confirmed, undid or cancelled is
''' read from its journal (TEF_CAPPTA_DIARIO, a new file for each test).
''' </summary>
Public Class CapptaTests
    Implements IDisposable

    ''' <summary>
    ''' Settings put ahead of each test's own arguments. TEFDedicado=2 selects this terminal route,
    ''' and IP carries the authentication key, so a test that passes "IP=" empties the key. Concat
    ''' builds a new array each time and leaves this shared one unchanged.
    ''' </summary>
    Private Shared ReadOnly fConfig() As String = {"TEFDedicado=2", "CodigoEmpresa=11222333000181", "IdentificacaoTerminal=7", "IP=CHAVE-PDV-7"}
    ''' <summary>
    ''' A new GUID for each test instance gives every test its own journal. The file only exists
    ''' once the terminal has recorded a payment, so File.Exists being False shows the terminal was
    ''' never reached.
    ''' </summary>
    Private ReadOnly fDiario As String = Path.Combine(Path.GetTempPath(), "cappta-" & Guid.NewGuid().ToString("N") & ".diario")

    ''' <summary>
    ''' The environment is shared by the whole process, so the journal path and the administrative
    ''' password are set here, before any test body calls the code that reads them. The password is
    ''' the one the cancel tests type to succeed.
    ''' </summary>
    Public Sub New()
        Operador.Cultura()
        Environment.SetEnvironmentVariable("TEF_CAPPTA_DIARIO", fDiario)
        Environment.SetEnvironmentVariable("TEF_CAPPTA_SENHA", "4321")
    End Sub

    ''' <summary>
    ''' Every variable is reset, including TEF_PINPAD, which only the pinpad theory sets, so a later
    ''' test never inherits it. File.Delete does not throw when the journal was never created.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        File.Delete(fDiario)
        Environment.SetEnvironmentVariable("TEF_CAPPTA_DIARIO", Nothing)
        Environment.SetEnvironmentVariable("TEF_CAPPTA_SENHA", Nothing)
        Environment.SetEnvironmentVariable("TEF_PINPAD", Nothing)
    End Sub

    ''' <summary>The example with Cappta settings; the arguments given win over them.</summary>
    Private Shared Function Cappta(ParamArray byArgs() As String) As String
        ' The given arguments come after the settings. For example, Cappta("venda", "8/10,00/2",
        ' "IP=") passes the four settings, then "venda", the entry, and a second IP with no key.
        Return Operador.Exemplo(fConfig.Concat(byArgs).ToArray())
    End Function

    ''' <summary>The state the terminal holds for a payment: A open, C confirmed, D undone, X cancelled.</summary>
    Private Function Estado(byControle As String) As String
        ' Each journal line is split on tabs: field 0 is the control number and field 2 the state
        ' letter. First throws when no line has that control, which fails the test.
        Return File.ReadAllLines(fDiario).Select(Function(l) l.Split(ControlChars.Tab)).First(Function(c) c(0) = byControle)(2)
    End Function

    ''' <summary>A sale of one debit entry; returns its control number at the terminal.</summary>
    Private Function VendaDebito(byValor As String) As String
        ' The entry is split on "/": the amount comes second, and the third field picks the
        ' modality (2 gives DEBITO in these tests, 3 CREDITO). For example, VendaDebito("20,00")
        ' sends "8/20,00/2".
        Dim lSaida As String = Cappta("venda", "8/" & byValor & "/2")
        Assert.Contains("Resultado: OK", lSaida)
        ' Index 0 is the first transaction of the output. Its control number is what the cancel
        ' and reprint tests pass back to the terminal.
        Return Dado(lSaida, 0, "pbNumeroControle")
    End Function

    ''' <summary>
    ''' FindString returns the first item starting with byOpcao, so "04" selects the option whose
    ''' text begins with 04. F3 then confirms it. The title predicate makes sure the action only
    ''' runs on the menu that asks that question.
    ''' </summary>
    Private Shared Sub Menu(byTitulo As String, byOpcao As String)
        Operador.Agir(Of frmTEFMenu)(Sub(f)
                                         f.Combo1.SelectedIndex = f.Combo1.FindString(byOpcao)
                                         Operador.Tecla(f, Keys.F3)
                                     End Sub, Function(f) f.lblTitulo.Text.Contains(byTitulo))
    End Sub

    ''' <summary>Types the text and confirms (F3), or presses Esc when the text is Nothing.</summary>
    Private Shared Sub Campo(byTitulo As String, byTexto As String)
        ' Nothing means Esc, so a test can refuse a field, as the crediário CPF and empty-password
        ' cases do. Otherwise the text goes straight into txtCampo, and F3 accepts it.
        Operador.Agir(Of frmTEFLeCampo)(Sub(f)
                                            If byTexto Is Nothing Then
                                                Operador.Tecla(f, Keys.Escape)
                                            Else
                                                f.txtCampo.Text = byTexto
                                                Operador.Tecla(f, Keys.F3)
                                            End If
                                        End Sub, Function(f) f.lblTitulo.Text.Contains(byTitulo))
    End Sub

    '---------------------------------------------------------------- jobs

    <Fact>
    Public Sub VendaDebitoAprovadaConfirmadaComNSUBandeiraEComprovantes()
        ' A plain debit on 12,50 covers the whole path: approval, NSU, brand mapping, receipts,
        ' storage and confirmation.
        Dim lSaida As String = Cappta("venda", "8/12,50/2")
        Assert.Contains("Resultado: OK", lSaida)
        Assert.Equal("DEBITO", Dado(lSaida, 0, "pbNomeModalidade"))
        ' The NFC-e authorization number must be the NSU itself, which is why it is compared to
        ' it.
        Assert.NotEqual("0", Dado(lSaida, 0, "pbNSU"))
        Assert.Equal(Dado(lSaida, 0, "pbNSU"), Dado(lSaida, 0, "pbNumeroAutorizacaoNFCe"))
        ' 12,50 is an ELO card at the terminal (code 79), which the NFC-e knows as 06.
        Assert.Equal("ELO", Dado(lSaida, 0, "pbNomeBandeira"))
        Assert.Equal("06", Dado(lSaida, 0, "pbBandeiraNFCe"))
        ' "Gravado:" below shows the example stored the entry, and state C at the end shows the
        ' terminal confirmed it.
        Assert.Equal("1", Dado(lSaida, 0, "pbConfirmar"))
        Assert.Contains("VALOR R$ 12,50", lSaida)
        Assert.Contains("VIA CLIENTE", lSaida)
        Assert.Contains("VIA LOJISTA", lSaida)
        Assert.Contains("Gravado:", lSaida)
        Assert.Equal("C", Estado(Dado(lSaida, 0, "pbNumeroControle")))
    End Sub

    ''' <summary>
    ''' The fifth field names the credit condition. It is matched regardless of case (row 2 is
    ''' lowercase and still gives ADMINISTRADORA), "CREDITO" alone gives LOJA, and a single
    ''' installment is sent as unparcelled.
    ''' </summary>
    <Theory>
    <InlineData("8/100,00/3/3/CREDITO ADMINISTRADORA", " ADMINISTRADORA")>
    <InlineData("8/100,00/3/3/credito administradora", " ADMINISTRADORA")>
    <InlineData("8/100,00/3/3/CREDITO", " LOJA")>
    <InlineData("8/100,00/3/1/CREDITO ADMINISTRADORA", Nothing)>
    Public Sub CreditoParceladoPeloNomeDaCondicao(byEntrada As String, byParcelamento As String)
        Dim lSaida As String = Cappta("venda", byEntrada)
        Assert.Contains("Resultado: OK", lSaida)
        Assert.Equal("CREDITO", Dado(lSaida, 0, "pbNomeModalidade"))
        ' One installment goes as a payment not parceled.
        If byParcelamento Is Nothing Then
            Assert.DoesNotContain("PARCELAS", lSaida)
        Else
            ' 100,00 split into 3 installments is 33,333…, shown as 33,33, followed by who
            ' finances them.
            Assert.Contains("3 PARCELAS DE R$ 33,33" & byParcelamento, lSaida)
        End If
    End Sub

    <Fact>
    Public Sub CrediarioPeloMenuDeModalidadePedeOCPF()
        ' The operator script is set up before the call that opens the screens, and Operador.Fim
        ' is called after it. The screens are answered in the order written: option 04, then the
        ' CPF.
        Dim lOperador = Operador.Roteiro(Sub()
                                             Menu("Selecione a forma de pagamento", "04")
                                             Campo("CPF", "123.456.789-09")
                                         End Sub)
        ' The fourth field is 4 (crediário) and the fifth is 2 installments. The CPF is typed with
        ' its punctuation, but the receipt shows only its digits, as the last assertion checks.
        Dim lSaida As String = Cappta("venda", "8/60,00/4/2")
        Operador.Fim(lOperador)
        Assert.Contains("Resultado: OK", lSaida)
        Assert.Equal("CREDITO", Dado(lSaida, 0, "pbNomeModalidade"))
        Assert.Equal("2", Dado(lSaida, 0, "pbNumeroParcelas"))
        Assert.Contains("LOJISTA - CREDIARIO", lSaida)
        Assert.Contains("CPF 12345678909", lSaida)
    End Sub

    <Fact>
    Public Sub TipoCartaoZeroPedeAModalidade()
        ' With card type 0 in the entry the modality is not known, so the payment menu appears.
        ' Option 03 turns the payment into CREDITO.
        Dim lOperador = Operador.Roteiro(Sub() Menu("Selecione a forma de pagamento", "03"))
        Dim lSaida As String = Cappta("venda", "8/25,00/0")
        Operador.Fim(lOperador)
        Assert.Contains("Resultado: OK", lSaida)
        Assert.Equal("CREDITO", Dado(lSaida, 0, "pbNomeModalidade"))
    End Sub

    <Fact>
    Public Sub MultiCartoesIniciaUmaVezEConfirmaTodosEPixNaoPassaPeloTerminal()
        ' Without the multi-card session the terminal refuses a second open payment (code 9), and
        ' a second start of the session is refused the same way.
        Dim lSaida As String = Cappta("venda", "8/20,00/2", "10/5,00", "8/30,00/3")
        ' Only the two card entries come back as transactions: there is no Transacao[2], so the
        ' 10/5,00 entry is not listed as one.
        Assert.Contains("Resultado: OK", lSaida)
        Assert.Equal("DEBITO", Dado(lSaida, 0, "pbNomeModalidade"))
        Assert.Equal("CREDITO", Dado(lSaida, 1, "pbNomeModalidade"))
        Assert.DoesNotContain("Transacao[2]", lSaida)
        ' Two journal lines means only the two cards reached the terminal, and both end confirmed.
        Assert.Equal(2, File.ReadAllLines(fDiario).Length)
        Assert.Equal("C", Estado(Dado(lSaida, 0, "pbNumeroControle")))
        Assert.Equal("C", Estado(Dado(lSaida, 1, "pbNumeroControle")))
    End Sub

    <Fact>
    Public Sub RecusaMostraCodigoEMotivoEAbortaAVenda()
        ' Twenty installments get code 6 from the terminal. The code and reason are shown in a
        ' message confirmed with F3, and the sale ends as Ignore without blocking and with no
        ' transaction.
        Dim lOperador = Operador.Roteiro(Sub()
                                             Mensagem("6 - Quantidade de parcelas não permitida", Keys.F3)
                                             NaoTentaNemVincula()
                                         End Sub)
        Dim lSaida As String = Cappta("venda", "8/100,00/3/20")
        Operador.Fim(lOperador)
        Assert.Contains("Resultado: Ignore", lSaida)
        Assert.Contains("Bloquear: False", lSaida)
        Assert.DoesNotContain("Transacao[", lSaida)
    End Sub

    <Fact>
    Public Sub CancelarPorControlePedeASenhaAdministrativa()
        ' The cancellation needs an approved, confirmed debit first, and the control number it
        ' receives identifies it.
        Dim lControle As String = VendaDebito("20,00")
        Dim lOperador = Operador.Roteiro(Sub() Campo("senha administrativa", "4321"))
        ' The arguments are the amount, the modality and the control to cancel. The cancellation
        ' is itself a new payment: it gets origin 999999999 and its own control, confirmed C,
        ' while the original moves to X.
        Dim lSaida As String = Cappta("cancelar", "20,00", "DEBITO", lControle)
        Operador.Fim(lOperador)
        Assert.Contains("Resultado: True", lSaida)
        Assert.Equal(lControle, Dado(lSaida, 0, "pbNumeroControleCancelamento"))
        Assert.Equal("999999999", Dado(lSaida, 0, "pbControleOrigem"))
        Assert.Contains("CANCELAMENTO DE PAGAMENTO", lSaida)
        Assert.Equal("X", Estado(lControle))
        Assert.Equal("C", Estado(Dado(lSaida, 0, "pbNumeroControle")))
    End Sub

    <Fact>
    Public Sub MenuF6CancelaPedindoSenhaEControle()
        ' From the management menu, F6 asks for the password and then the control to cancel. No
        ' amount or modality is passed on the command line.
        Dim lControle As String = VendaDebito("15,00")
        Dim lOperador = Operador.Roteiro(Sub()
                                             MenuGerencial(Keys.F6)
                                             Campo("senha administrativa", "4321")
                                             Campo("cancelado", lControle)
                                         End Sub)
        Dim lSaida As String = Cappta("menu")
        Operador.Fim(lOperador)
        Assert.Equal(lControle, Dado(lSaida, 0, "pbNumeroControleCancelamento"))
        Assert.Equal("X", Estado(lControle))
    End Sub

    <Theory>
    <InlineData("01", False, "2")>
    <InlineData("02", True, "3")>
    Public Sub MenuF7ReimprimeUltimoOuDadoNaViaEscolhida(byTipo As String, byDado As Boolean, byVia As String)
        ' Two sales, so "last" and "a given one" point at different controls. Option 01 reprints
        ' the last (lUltimo), and 02 asks for a control and gets lPrimeiro.
        Dim lPrimeiro As String = VendaDebito("11,00")
        Dim lUltimo As String = VendaDebito("22,00")
        Dim lOperador = Operador.Roteiro(Sub()
                                             MenuGerencial(Keys.F7)
                                             Menu("Reimprimir", byTipo)
                                             Menu("Vias", byVia)
                                             If byDado Then Campo("reimpresso", lPrimeiro)
                                         End Sub)
        Dim lSaida As String = Cappta("menu")
        Operador.Fim(lOperador)
        Assert.Equal(If(byDado, lPrimeiro, lUltimo), Dado(lSaida, 0, "pbNumeroControle"))
        Assert.Contains("*** REIMPRESSAO ***", lSaida)
        ' Via 2 is the customer's copy alone, 3 the merchant's alone.
        Assert.Equal(byVia = "3", Dado(lSaida, 0, "pbPrimeiraVia") = "")
        Assert.Equal(byVia = "2", Dado(lSaida, 0, "pbSegundaVia") = "")
    End Sub

    <Theory>
    <InlineData(True)>
    <InlineData(False)>
    Public Sub MenuF8AlteraAsConfiguracoesOuEscDeixaComoEstavam(bySalva As Boolean)
        ' The settings form is recognised by its label, which names the IP field as the
        ' authentication key. F3 or Esc is sent to txtIP after all three boxes are filled, so Esc
        ' has to discard typed values, not just leave them untouched.
        Dim lOperador = Operador.Roteiro(Sub()
                                             MenuGerencial(Keys.F8)
                                             Operador.Agir(Of frmConfiguracoes)(Sub(f)
                                                                                    f.txtIP.Text = "NOVA-CHAVE"
                                                                                    f.txtCodigoEmpresa.Text = "44555666000172"
                                                                                    f.txtIdentificacaoTerminal.Text = "9"
                                                                                    Operador.Tecla(f.txtIP, If(bySalva, Keys.F3, Keys.Escape))
                                                                                End Sub, Function(f) f.lblIP.Text = "Chave Autenticação:")
                                         End Sub)
        Dim lSaida As String = Cappta("menu")
        Operador.Fim(lOperador)
        ' With Esc the output still shows the values from fConfig, and AlterouConfiguracoes
        ' reports False.
        Assert.Contains("AlterouConfiguracoes: " & bySalva, lSaida)
        Assert.Contains(If(bySalva, "IP: NOVA-CHAVE", "IP: CHAVE-PDV-7"), lSaida)
        Assert.Contains(If(bySalva, "CodigoEmpresa: 44555666000172", "CodigoEmpresa: 11222333000181"), lSaida)
        Assert.Contains(If(bySalva, "IdentificacaoTerminal: 9", "IdentificacaoTerminal: 7"), lSaida)
    End Sub

    <Fact>
    Public Sub PagamentoTituloComCartao()
        ' The bill payment first asks whether it is by card (F3 says yes), then option 02 of the
        ' payment menu makes it a debit. Like a cancellation, it carries origin 999999999.
        Dim lOperador = Operador.Roteiro(Sub()
                                             Mensagem("CARTÃO?", Keys.F3)
                                             Menu("Selecione a forma de pagamento", "02")
                                         End Sub)
        Dim lSaida As String = Cappta("titulo", "50,00", "CARTAO")
        Operador.Fim(lOperador)
        Assert.Contains("Resultado: True", lSaida)
        Assert.Equal("DEBITO", Dado(lSaida, 0, "pbNomeModalidade"))
        Assert.Equal("999999999", Dado(lSaida, 0, "pbControleOrigem"))
        Assert.Equal("C", Estado(Dado(lSaida, 0, "pbNumeroControle")))
    End Sub

    <Theory>
    <InlineData("123.456.789-09", "CPF", "12345678909")>
    <InlineData("4321", "SENHA", "4321")>
    <InlineData("4321", "CNPJ", "4321")>
    <InlineData("4321", "CPF", "")>
    Public Sub ObtemDadoPinpadPedeCPFOuSenha(byPinpad As String, byTipo As String, byEsperado As String)
        ' TEF_PINPAD is what the pinpad returns. For a CPF only the digits are kept, and a
        ' four-digit answer is not a CPF, so it yields "". SENHA and CNPJ return the typed text
        ' unchanged.
        Environment.SetEnvironmentVariable("TEF_PINPAD", byPinpad)
        ' The group takes the rest of the "Resultado:" line, and TrimEnd drops a trailing carriage
        ' return or space.
        Assert.Equal(byEsperado, Regex.Match(Cappta("pinpad", byTipo), "Resultado: (.*)").Groups(1).Value.TrimEnd())
    End Sub

    '---------------------------------------------------------------- rules and error paths

    <Fact>
    Public Sub RecusaNoSegundoCartaoDesfazOPrimeiro()
        ' The first card is open when the second is refused. The refusal undoes it, so the journal
        ' holds exactly one line, in state D; Single throws if the second card had reached the
        ' terminal.
        Dim lOperador = Operador.Roteiro(Sub()
                                             Mensagem("6 - Quantidade de parcelas", Keys.F3)
                                             NaoTentaNemVincula()
                                         End Sub)
        Dim lSaida As String = Cappta("venda", "8/20,00/2", "8/100,00/3/20")
        Operador.Fim(lOperador)
        Assert.Contains("Resultado: Ignore", lSaida)
        Assert.Equal("D", File.ReadAllLines(fDiario).Single().Split(ControlChars.Tab)(2))
    End Sub

    <Fact>
    Public Sub SemChaveAutenticacaoNaoIniciaOPagamento()
        ' The key the PDV authenticates with is the IP setting.
        Dim lOperador = Operador.Roteiro(Sub()
                                             ' "IP=" after the settings empties the key, and the
                                             ' terminal answers code 1 before any payment is
                                             ' opened, so no journal is created.
                                             Mensagem("1 - Não autenticado", Keys.F3)
                                             NaoTentaNemVincula()
                                         End Sub)
        Dim lSaida As String = Cappta("venda", "8/10,00/2", "IP=")
        Operador.Fim(lOperador)
        Assert.Contains("Resultado: Ignore", lSaida)
        Assert.False(File.Exists(fDiario))
    End Sub

    <Fact>
    Public Sub EscNoCPFDoCrediarioRecusaComCodigo4()
        ' Esc on the crediário CPF field cancels at the operator's request, which the terminal
        ' reports as code 4.
        Dim lOperador = Operador.Roteiro(Sub()
                                             Menu("Selecione a forma de pagamento", "04")
                                             Campo("CPF", Nothing)
                                             Mensagem("4 - Operação cancelada pelo operador", Keys.F3)
                                             NaoTentaNemVincula()
                                         End Sub)
        Dim lSaida As String = Cappta("venda", "8/60,00/4/2")
        Operador.Fim(lOperador)
        Assert.Contains("Resultado: Ignore", lSaida)
        Assert.Contains("Bloquear: False", lSaida)
    End Sub

    <Fact>
    Public Sub EscNoMenuDeModalidadeNaoChegaAoTerminal()
        Dim lOperador = Operador.Roteiro(Sub()
                                             ' Esc on the modality menu (card type 0 in the entry)
                                             ' ends the sale before the terminal is called, so no
                                             ' journal is created.
                                             Operador.Agir(Of frmTEFMenu)(Sub(f) Operador.Tecla(f, Keys.Escape))
                                             NaoTentaNemVincula()
                                         End Sub)
        Dim lSaida As String = Cappta("venda", "8/10,00/0")
        Operador.Fim(lOperador)
        Assert.Contains("Resultado: Ignore", lSaida)
        Assert.False(File.Exists(fDiario))
    End Sub

    <Theory>
    <InlineData("")>
    <InlineData(Nothing)>
    Public Sub MenuF6SemSenhaTerminaSemChamarOTerminal(bySenha As String)
        Dim lControle As String = VendaDebito("15,00")
        ' An empty or refused password stops before the terminal is reached. Esc on "tentar
        ' novamente" declines a retry, and the last message is confirmed, so the sale stays C and
        ' no transaction is output.
        Dim lOperador = Operador.Roteiro(Sub()
                                             MenuGerencial(Keys.F6)
                                             Campo("senha administrativa", bySenha)
                                             Mensagem("NÃO REALIZADO, tentar novamente", Keys.Escape)
                                             Mensagem("não foi efetuada", Keys.F3)
                                         End Sub)
        Dim lSaida As String = Cappta("menu")
        Operador.Fim(lOperador)
        Assert.DoesNotContain("Transacao[", lSaida)
        Assert.Equal("C", Estado(lControle))
    End Sub

    <Fact>
    Public Sub SenhaAdministrativaErradaRecusaOCancelamento()
        Dim lControle As String = VendaDebito("15,00")
        ' A wrong password reaches the terminal, which refuses with code 1. The same retry and
        ' failure messages follow, and the result is False with the original still confirmed.
        Dim lOperador = Operador.Roteiro(Sub()
                                             Campo("senha administrativa", "9999")
                                             Mensagem("1 - Senha administrativa inválida", Keys.F3)
                                             Mensagem("NÃO REALIZADO, tentar novamente", Keys.Escape)
                                             Mensagem("não foi efetuada", Keys.F3)
                                         End Sub)
        Dim lSaida As String = Cappta("cancelar", "15,00", "DEBITO", lControle)
        Operador.Fim(lOperador)
        Assert.Contains("Resultado: False", lSaida)
        Assert.Equal("C", Estado(lControle))
    End Sub
End Class
