Imports System.Text.RegularExpressions
Imports System.Threading

''' <summary>The SiTef jobs (on the CliSiTef stand-in) and the rules under them.</summary>
Public Class SiTefTests
    ''' <summary>
    ''' A typed bill line used as input by the F8 test; its expected value is 150,75.
    ''' </summary>
    Private Const LinhaBoleto As String = "34191234546789012345767890123457412340000015075"
    ''' <summary>
    ''' A cheque CMC7 used by the F8 test; the value is typed separately.
    ''' </summary>
    Private Const CMC7 As String = "237123420010000015700123456782"

    Public Sub New()
        ' The constructor runs for every test, so each test starts with 300 here, even when an
        ' earlier test raised the variable to 1500, 4000 or 30000.
        Environment.SetEnvironmentVariable("SITEF_ESPERA", "300")
    End Sub

    ''' <summary>Runs the job (on the tests' window thread), failing instead of hanging.</summary>
    Private Shared Sub Limite(byAcao As Action)
        ' Each call starts a new thread for the job.
        Dim lThread As New Thread(Sub() byAcao())
        lThread.Start()
        ' Join waits up to 120000 ms, two minutes; it returns False on timeout, which fails the
        ' test with this message instead of blocking the run.
        Assert.True(lThread.Join(120000), "O trabalho não terminou.")
    End Sub

    ''' <summary>The example with its settings (TEFDedicado=1, IP 127.0.0.1).</summary>
    Private Shared Function Exemplo(ParamArray args() As String) As String
        Dim lSaida As String = Nothing
        ' The lambda writes lSaida and Limite joins the thread first, so lSaida is set by the time
        ' it is returned.
        Limite(Sub() lSaida = Operador.Exemplo(args))
        Return lSaida
    End Function

    Private Shared Function Campo(byTexto As String, byValor As String) As frmTEFLeCampo
        ' Acts only on the frmTEFLeCampo whose title contains byTexto. It types the value, clicks
        ' Confirmar, and hands back the form that Agir returns.
        Return Operador.Agir(Of frmTEFLeCampo)(Sub(f)
                                                    f.txtCampo.Text = byValor
                                                    f.cmdConfirmar.PerformClick()
                                                End Sub, Function(f) f.lblTitulo.Text.Contains(byTexto))
    End Function

    Private Shared Sub Menu(byIndice As Integer, Optional byTitulo As String = "")
        ' With the default empty title the condition holds for any frmTEFMenu, because
        ' String.Contains("") is always True.
        Operador.Agir(Of frmTEFMenu)(Sub(f)
                                         f.Combo1.SelectedIndex = byIndice
                                         f.cmdConfirmar.PerformClick()
                                     End Sub, Function(f) f.lblTitulo.Text.Contains(byTitulo))
    End Sub

    Private Shared Function Valor(bySaida As String, byCampo As String, Optional byIndice As Integer = 0) As String
        ' The pattern captures the rest of the matching output line. "." stops at a line feed but
        ' keeps a carriage return, hence the TrimEnd. For example, "Transacao[0].pbValor = 45,90"
        ' followed by CR LF gives 45,90. When the line is missing, the result is an empty string.
        Return Regex.Match(bySaida, "Transacao\[" & byIndice & "\]\." & byCampo & " = (.*)").Groups(1).Value.TrimEnd(ChrW(13))
    End Function

    Private Shared Function Arquivo(byPrefixo As String, byControle As String) As Boolean
        ' For example, Arquivo("tra.", lBase & "1") looks for tra.<control> in the TefDedicado
        ' folder under the test's base directory.
        Return File.Exists(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "TefDedicado", byPrefixo & byControle))
    End Function

    ''' <summary>
    ''' Two card entries through the public class as the example calls it: debit, then credit whose
    ''' field 505 is answered from QuantidadeParcelas with no screen; the tra./cf. files stay until
    ''' ConcluirOperacao confirms both.
    ''' </summary>
    <Fact>
    Public Sub VendaDebitoECreditoParceladoConfirmaAsDuas()
        Dim lTEF As New TEF
        Global.Exemplo.Programa.Configurar(lTEF, Global.Exemplo.Programa.LerConfiguracao({}))
        ' The time down to milliseconds keeps the two controls of this run apart from files that
        ' earlier runs left.
        Dim lBase As String = Now.ToString("HHmmssfff")
        ' Index 8 for both entries: 12,50 with TipoCartao 2 and 300,00 with TipoCartao 3 in three
        ' installments. The assertions below expect these to come back as debit and as
        ' three-installment credit.
        Dim lCondicoes() As TEFCondicaoPgto = {
            New TEFCondicaoPgto With {.Controle = lBase & "1", .IndiceFormaPgto = 8, .Valor = 12.5D, .TipoCartao = 2, .Nome = "CARTÃO"},
            New TEFCondicaoPgto With {.Controle = lBase & "2", .IndiceFormaPgto = 8, .Valor = 300D, .TipoCartao = 3, .QuantidadeParcelas = 3, .Nome = "CARTÃO"}}
        Dim lTelaParcelas As Boolean = False
        ' Waits up to 15 seconds for any field screen. If one shows, it is flagged and cancelled.
        ' A TimeoutException is the expected outcome, since the installment count must be answered
        ' without a screen.
        Dim lVigia = Operador.Roteiro(Sub()
                                          Try
                                              Operador.Agir(Of frmTEFLeCampo)(Sub(f)
                                                                                  lTelaParcelas = True
                                                                                  f.cmdCancelar.PerformClick()
                                                                              End Sub, bySegundos:=15)
                                          Catch ex As TimeoutException
                                          End Try
                                      End Sub)
        Dim lResultado As DialogResult
        ' EfetuaOperacao runs through Operador.NaTela inside Limite, so a stuck dialog fails the
        ' test after two minutes.
        Limite(Sub() lResultado = Operador.NaTela(Function() lTEF.EfetuaOperacao(lCondicoes, "77")))
        Assert.Equal(DialogResult.OK, lResultado)
        Operador.Fim(lVigia)
        Assert.False(lTelaParcelas)
        ' Before ConcluirOperacao, the files for both entries must still be there: tra. and cf.
        ' for the first, and tra. for the second.
        Assert.True(Arquivo("tra.", lBase & "1") And Arquivo("cf.", lBase & "1") And Arquivo("tra.", lBase & "2"))
        ' The lambda returns True only because NaTela takes a Function.
        Limite(Sub() Operador.NaTela(Function()
                                         lTEF.ConcluirOperacao()
                                         Return True
                                     End Function))
        ' After ConcluirOperacao, none of the four files may remain.
        Assert.False(Arquivo("tra.", lBase & "1") Or Arquivo("cf.", lBase & "1") Or Arquivo("tra.", lBase & "2") Or Arquivo("cf.", lBase & "2"))
        Dim lDados() As TEFDadosTransacao = lTEF.DadosTransacaoRetorna(True)
        Assert.Equal(2, lDados.Length)
        Assert.Equal("DEBITO A VISTA", lDados(0).pbNomeModalidade)
        Assert.Equal("CREDITO PARCELADO 3X", lDados(1).pbNomeModalidade)
        Assert.Equal("3", lDados(1).pbNumeroParcelas)
        Assert.Equal(300D, lDados(1).pbValor)
        ' Each card entry must get its own NSU.
        Assert.NotEqual(lDados(0).pbNSU, lDados(1).pbNSU)
        For Each lDado In lDados
            Assert.Equal(CByte(1), lDado.pbConfirmar)
            Assert.Equal(Today, lDado.pbDataHoraTransacao.Date)
            Assert.Matches("^\d{9}$", lDado.pbNSUAutorizador)
            Assert.Matches("^\d{14}$", lDado.pbCNPJCredenciadoraNFCe)
            ' The flag code must be 01, 02 or 07.
            Assert.Matches("^0[127]$", lDado.pbBandeiraNFCe)
            Assert.Equal(6, lDado.pbBin.Length)
            Assert.Equal(4, lDado.pbUltimos4Digitos.Length)
            Assert.Contains("VIA CLIENTE", lDado.pbPrimeiraVia)
            Assert.Contains("VIA ESTABELECIMENTO", lDado.pbSegundaVia)
            ' The customer receipt must show the card's last four digits.
            Assert.Contains(lDado.pbUltimos4Digitos, lDado.pbPrimeiraVia)
            Assert.Contains("INSERT INTO TEFTransacao", lDado.RetornaInsertUpdate())
        Next
    End Sub

    <Fact>
    Public Sub VendaGenericaPerguntaAModalidadeNoMenu()
        ' Menu option 1 under the title with forma de pagamento, then one installment typed on the
        ' field.
        Dim lOperador = Operador.Roteiro(Sub()
                                             Menu(1, "forma de pagamento")
                                             Campo("parcelas", "1")
                                         End Sub)
        ' The third part of the entry is 0, and in this run that leads to the modality menu.
        Dim lSaida As String = Exemplo("venda", "8/30,00/0")
        Operador.Fim(lOperador)
        Assert.Contains("Resultado: OK", lSaida)
        Assert.Equal("CREDITO A VISTA", Valor(lSaida, "pbNomeModalidade"))
        Assert.Equal("1", Valor(lSaida, "pbNumeroParcelas"))
    End Sub

    ''' <summary>Anterior on a field goes back to the menu (pbContinua 1), where debit is then chosen.</summary>
    <Fact>
    Public Sub AnteriorVoltaAoMenu()
        Dim lOperador = Operador.Roteiro(Sub()
                                             ' Option 1 leads to a field; Anterior there must
                                             ' bring the menu back, where option 0 is then taken.
                                             Menu(1)
                                             Operador.Agir(Of frmTEFLeCampo)(Sub(f) f.cmdAnterior.PerformClick())
                                             Menu(0)
                                         End Sub)
        Dim lSaida As String = Exemplo("venda", "8/31,00/0")
        Operador.Fim(lOperador)
        ' The option chosen after going back, not the first one, decides the modality.
        Assert.Equal("DEBITO A VISTA", Valor(lSaida, "pbNomeModalidade"))
    End Sub

    ''' <summary>Esc while the second card is awaited: -1 ends it with -2, No to retrying aborts the first.</summary>
    <Fact>
    Public Sub EscNoSegundoCartaoAbortaAVenda()
        ' A longer wait so the card prompt stays on screen long enough for Esc.
        Environment.SetEnvironmentVariable("SITEF_ESPERA", "4000")
        Dim lOperador = Operador.Roteiro(Sub()
                                             ' The condition picks the prompt for the second
                                             ' entry: message value 20 together with the
                                             ' insert-card text.
                                             Operador.Agir(Of frmTEF)(Sub(f) Operador.Tecla(f, Keys.Escape),
                                                                      Function(f) Geral.glTEFMensagemValor = 20D AndAlso f.lblMensagem.Text = "Insira ou passe o cartao na leitora")
                                             ' F3 dismisses the cancel notice, then Escape
                                             ' declines the retry and the vincular question.
                                             Mensagem("cancelada pelo operador", Keys.F3)
                                             Mensagem("CARTÃO NÃO REALIZADA, tentar novamente?", Keys.Escape)
                                             Mensagem("Deseja vincular", Keys.Escape)
                                         End Sub)
        ' Two debit entries, 10,00 and 20,00.
        Dim lSaida As String = Exemplo("venda", "8/10,00/2", "8/20,00/2")
        Operador.Fim(lOperador)
        Assert.Contains("Resultado: Ignore", lSaida)
        ' The first entry, already approved, comes back marked ABORTADO with its receipt emptied,
        ' and no second entry is written.
        Assert.Equal("ABORTADO", Valor(lSaida, "pbNumeroControle"))
        Assert.Equal("", Valor(lSaida, "pbPrimeiraVia"))
        Assert.DoesNotContain("Transacao[1]", lSaida)
    End Sub

    <Fact>
    Public Sub VendaPixMostraQRCodeNaTelaENoMonitor()
        ' SaveSetting stores the flag in the VB registry area for this application and section.
        ' The Finally deletes it so other tests do not see it.
        SaveSetting("Dranolix", "SmartPDV", "PixQRCodeTela", "True")
        Try
            Dim lQRCode As String = ""
            ' The QR text is read when the customer monitor form holds picQRCode.
            Dim lOperador = Operador.Roteiro(Sub() Operador.Agir(Of frmTEFMonitorCliente)(Sub(f) lQRCode = Geral.glTEFPixQRCode,
                                                                                           Function(f) f.Controls.ContainsKey("picQRCode")))
            Dim lSaida As String = Exemplo("venda", "10/25,00", "AbrirTecladoVirtual=True")
            Operador.Fim(lOperador)
            Assert.Contains("Resultado: OK", lSaida)
            ' The text must open with 000201, the BR Code format indicator, hold the amount tag
            ' 540525.00, and close with the 6304 CRC tag and four hex digits.
            Assert.Matches("^000201.*540525\.00.*6304[0-9A-F]{4}$", lQRCode)
            Assert.Equal("CARTEIRA DIGITAL PIX", Valor(lSaida, "pbNomeModalidade"))
        Finally
            DeleteSetting("Dranolix", "SmartPDV", "PixQRCodeTela")
        End Try
    End Sub

    <Fact>
    Public Sub EscNoQRCodePixCancela()
        ' 30000 keeps the QR screen up until Esc is pressed.
        Environment.SetEnvironmentVariable("SITEF_ESPERA", "30000")
        SaveSetting("Dranolix", "SmartPDV", "PixQRCodeTela", "True")
        Try
            Dim lOperador = Operador.Roteiro(Sub()
                                                 ' Esc is pressed only once the QR image is on the
                                                 ' frmTEF.
                                                 Operador.Agir(Of frmTEF)(Sub(f) Operador.Tecla(f, Keys.Escape), Function(f) f.Controls.ContainsKey("picQRCode"))
                                                 Mensagem("cancelada pelo operador", Keys.F3)
                                                 Mensagem("PIX NÃO REALIZADA", Keys.Escape)
                                                 Mensagem("Deseja vincular", Keys.Escape)
                                             End Sub)
            Dim lSaida As String = Exemplo("venda", "10/25,00")
            Operador.Fim(lOperador)
            ' Cancelling the QR leaves the sale as Ignore with no transaction lines.
            Assert.Contains("Resultado: Ignore", lSaida)
            Assert.DoesNotContain("Transacao[", lSaida)
        Finally
            DeleteSetting("Dranolix", "SmartPDV", "PixQRCodeTela")
        End Try
    End Sub

    ''' <summary>Self-checkout: the terminal's password text is shown to the customer as "DIGITE A SENHA".</summary>
    <Fact>
    Public Sub AutoAtendimentoMostraAnimacaoDaSenha()
        Environment.SetEnvironmentVariable("SITEF_ESPERA", "1500")
        ' The script only waits until the label reads DIGITE A SENHA and presses nothing.
        Dim lOperador = Operador.Roteiro(Sub() Operador.Esperar(Of frmTEF)(Function(f) f.lblMensagem.Text = "DIGITE A SENHA"))
        Dim lSaida As String = Exemplo("venda", "8/15,00/0", "SelfCheckout=1")
        Operador.Fim(lOperador)
        Assert.Equal("DEBITO A VISTA", Valor(lSaida, "pbNomeModalidade"))
    End Sub

    <Fact>
    Public Sub PerguntaCartaoEEscolhaDoTEF()
        Dim lOperador = Operador.Roteiro(Sub()
                                             ' F3 accepts the question that
                                             ' PerguntarSeUsaTEFComCartao=1 brings up.
                                             Mensagem("Realizar Operação TEF com CARTÃO?", Keys.F3)
                                             Operador.Agir(Of frmTEFTipo)(Sub(f)
                                                                              ' With TEFDiscado=1 the chooser lists the TEFs, and
                                                                              ' 3-SiTef is picked and confirmed with F3.
                                                                              f.lstTEF.SelectedItem = "3-SiTef"
                                                                              Operador.Tecla(f, Keys.F3)
                                                                          End Sub)
                                         End Sub)
        Dim lSaida As String = Exemplo("venda", "8/16,00/2", "PerguntarSeUsaTEFComCartao=1", "TEFDiscado=1")
        Operador.Fim(lOperador)
        Assert.Contains("Resultado: OK", lSaida)
        Assert.Equal("DEBITO A VISTA", Valor(lSaida, "pbNomeModalidade"))
    End Sub

    ''' <summary>Cancelling the chooser is no choice: the entry is not tried with the dial-up TEF (option 2).</summary>
    <Fact>
    Public Sub EscolhaDoTEFCanceladaNaoEscolheODiscado()
        Dim lOperador = Operador.Roteiro(Sub()
                                             ' Escape on the chooser; the next message must say no
                                             ' card operator was chosen rather than go on with the
                                             ' dial-up TEF.
                                             Operador.Agir(Of frmTEFTipo)(Sub(f) Operador.Tecla(f, Keys.Escape))
                                             Mensagem("Nenhuma operadora de cartão foi selecionada", Keys.F3)
                                             Mensagem("vincular", Keys.Escape)
                                         End Sub)
        Dim lSaida As String = Exemplo("venda", "8/16,00/2", "TEFDiscado=1")
        Operador.Fim(lOperador)
        ' With no TEF chosen the sale ends as Ignore.
        Assert.Contains("Resultado: Ignore", lSaida)
    End Sub

    ''' <summary>
    ''' F6: an empty amount is asked again; 12.000,00 without its document is refused, and the cancel
    ''' after it charges nothing, neither that amount nor the one an earlier receipt left.
    ''' </summary>
    <Fact>
    Public Sub MenuRecebimentoSemValorOuDocumentoCanceladoNaoCobra()
        ' An amount set as if left by an earlier receipt; the assertions require that it is not
        ' charged either.
        Geral.glTEFValorRecebimento = 150D
        Dim lMensagens As New List(Of String)
        Dim lOperador = Operador.Roteiro(Sub()
                                             MenuGerencial(Keys.F6)
                                             For Each lValor As String In {"", "12.000,00"}
                                                 Operador.Agir(Of frmTEFRecebimentoValor)(Sub(f)
                                                                                              f.txtValor.Text = lValor
                                                                                              ' F3 is posted through BeginInvoke so the action
                                                                                              ' returns before the key handler shows its message
                                                                                              ' box, which Operador.Caixa then reads.
                                                                                              f.BeginInvoke(Sub() Operador.Tecla(f, Keys.F3))
                                                                                          End Sub)
                                                 lMensagens.Add(Operador.Caixa())
                                             Next
                                             ' After the two refusals, Escape cancels the receipt
                                             ' form.
                                             Operador.Agir(Of frmTEFRecebimentoValor)(Sub(f) Operador.Tecla(f, Keys.Escape))
                                         End Sub)
        Dim lSaida As String = Exemplo("menu")
        Operador.Fim(lOperador)
        ' Both messages, in order: empty amount first, then 12.000,00 without a document.
        Assert.Equal({"Informe o valor.", "Para valores acima de R$10.000,00, obrigatório informar documento."}, lMensagens)
        Assert.DoesNotContain("Transacao[", lSaida)
    End Sub

    ''' <summary>F6: 12.000,00 by debit, with the document it needs.</summary>
    <Fact>
    Public Sub MenuRecebimentoComDocumento()
        Dim lOperador = Operador.Roteiro(Sub()
                                             MenuGerencial(Keys.F6)
                                             Operador.Agir(Of frmTEFRecebimentoValor)(Sub(f)
                                                                                          f.txtValor.Text = "12.000,00"
                                                                                          ' Debit is chosen by the combo text, and the
                                                                                          ' document the large amount needs is typed.
                                                                                          f.cmbCondicaoPgto.Text = "CARTÃO DÉBITO"
                                                                                          f.txtDocumento.Text = "52998224725"
                                                                                          Operador.Tecla(f, Keys.F3)
                                                                                      End Sub)
                                         End Sub)
        Dim lSaida As String = Exemplo("menu")
        Operador.Fim(lOperador)
        Assert.Equal("DEBITO A VISTA", Valor(lSaida, "pbNomeModalidade"))
        ' The typed 12.000,00 comes out as 12000,00, without the thousands separator.
        Assert.Equal("12000,00", Valor(lSaida, "pbValor"))
        Assert.Equal("52998224725", Valor(lSaida, "pbDocumentoCliente"))
    End Sub

    ''' <summary>F7: the day's summary, a long text, comes in frmTEFmsg.</summary>
    <Fact>
    Public Sub MenuAdministrativoMostraResumo()
        Dim lTexto As String = ""
        Dim lOperador = Operador.Roteiro(Sub()
                                             MenuGerencial(Keys.F7)
                                             ' Option 2 of the menu titled Selecione a funcao
                                             ' brings up the summary; Enter closes the message
                                             ' form after its text is read.
                                             Menu(2, "Selecione a funcao")
                                             Operador.Agir(Of frmTEFmsg)(Sub(f)
                                                                             lTexto = f.text1.Text
                                                                             Operador.Tecla(f, Keys.Enter)
                                                                         End Sub)
                                         End Sub)
        Dim lSaida As String = Exemplo("menu")
        Operador.Fim(lOperador)
        Assert.Contains("Resultado: Menu fechado", lSaida)
        ' The summary heading must carry today's date in dd/MM/yyyy followed by CR LF.
        Assert.Contains("RESUMO DE VENDAS " & Today.ToString("dd/MM/yyyy") & vbCrLf, lTexto)
        ' A cancellations line with a count and an amount in reais.
        Assert.Matches("CANCELAMENTOS +\d+  R\$ [\d.]+,\d\d", lTexto)
    End Sub

    ''' <summary>F8: a bill by its typed line (value read from it) and a cheque by its CMC7 (value typed).</summary>
    <Theory>
    <InlineData(0, LinhaBoleto, "", "PAGAMENTO DE CONTA", "150,75")>
    <InlineData(1, CMC7, "150,00", "DEPOSITO EM CHEQUE", "150")>
    Public Sub MenuCorrespondenteBancario(byOpcao As Integer, byCodigo As String, byValorDigitado As String, byModalidade As String, byValor As String)
        Dim lOperador = Operador.Roteiro(Sub()
                                             MenuGerencial(Keys.F8)
                                             ' Option 0 is the bill and option 1 the cheque,
                                             ' matching the two data rows.
                                             Menu(byOpcao)
                                             Operador.Agir(Of frmTEFLeCampoCheque)(Sub(f)
                                                                                       f.txtCampo.Text = byCodigo
                                                                                       f.cmdConfirmar.PerformClick()
                                                                                   End Sub)
                                             ' Only the cheque row types a value; the bill row has
                                             ' none typed.
                                             If byValorDigitado <> "" Then Campo("Valor", byValorDigitado)
                                             Mensagem("Confirma", Keys.F3)
                                         End Sub)
        Dim lSaida As String = Exemplo("menu")
        Operador.Fim(lOperador)
        Assert.Equal(byModalidade, Valor(lSaida, "pbNomeModalidade"))
        ' The expected strings differ in form: 150,75 for the bill, but 150 for the cheque typed
        ' as 150,00.
        Assert.Equal(byValor, Valor(lSaida, "pbValor"))
    End Sub

    ''' <summary>F9: the top-up value comes in field 591 (cents) and 599 marks the control 999999998.</summary>
    <Fact>
    Public Sub MenuRecargaCelular()
        Dim lOperador = Operador.Roteiro(Sub()
                                             MenuGerencial(Keys.F9)
                                             ' Option 3 under the title with operadora, the phone
                                             ' number, then option 1 of the value menu, confirmed
                                             ' with F3.
                                             Menu(3, "operadora")
                                             Campo("celular", "11987654321")
                                             Menu(1, "Valor da recarga")
                                             Mensagem("Confirma recarga VIVO de R$ 20,00", Keys.F3)
                                         End Sub)
        Dim lSaida As String = Exemplo("menu")
        Operador.Fim(lOperador)
        Assert.Equal("RECARGA CELULAR VIVO", Valor(lSaida, "pbNomeModalidade"))
        ' A R$ 20,00 top-up comes out in pbValor as 20.
        Assert.Equal("20", Valor(lSaida, "pbValor"))
        Assert.Equal("999999998", Valor(lSaida, "pbControleOrigem"))
    End Sub

    ''' <summary>A sale, then Cancelar with the returned modality name, typing date and NSU.</summary>
    Private Shared Function VendaECancela(byEntrada As String, byValor As String) As String
        Dim lVenda As String = Exemplo("venda", byEntrada)
        ' The NSU of the sale is typed later on the NSU field of the cancel.
        Dim lNSU As String = Valor(lVenda, "pbNSU")
        Dim lOperador = Operador.Roteiro(Sub()
                                             ' Supervisor field, then today's date as ddMMyyyy,
                                             ' then the sale's NSU.
                                             Campo("supervisor", "1234")
                                             Campo("Data", Today.ToString("ddMMyyyy"))
                                             Campo("NSU", lNSU)
                                         End Sub)
        ' The modality name the sale returned is passed to cancelar, together with the amount.
        Dim lSaida As String = Exemplo("cancelar", byValor, Valor(lVenda, "pbNomeModalidade"))
        Operador.Fim(lOperador)
        Return lSaida
    End Function

    ''' <summary>The modality name picks 210 or 123; the stand-in refuses a cancel of another kind.</summary>
    <Theory>
    <InlineData("8/40,00/3/2", "40,00", "CANCELAMENTO CREDITO PARCELADO 2X")>
    <InlineData("10/42,00", "42,00", "CANCELAMENTO CARTEIRA DIGITAL PIX")>
    Public Sub CancelarPelaModalidade(byEntrada As String, byValor As String, byModalidade As String)
        Dim lSaida As String = VendaECancela(byEntrada, byValor)
        Assert.Contains("Resultado: True", lSaida)
        Assert.Equal(byModalidade, Valor(lSaida, "pbNomeModalidade"))
        ' The cancel must return a nine-digit authorizer NSU.
        Assert.Matches("^\d{9}$", Valor(lSaida, "pbNSUAutorizadorCancelamento"))
    End Sub

    ''' <summary>Debit (211); cancelling it again is denied, and No to retrying ends with False.</summary>
    <Fact>
    Public Sub CancelarDebitoDuasVezesNegaASegunda()
        Dim lVenda As String = Exemplo("venda", "8/41,00/2")
        Dim lNSU As String = Valor(lVenda, "pbNSU")
        ' Runs one cancel of the same debit sale. With byNegada the script also steps through the
        ' denial messages: two notices, Escape on the not-done question, then F3 on the last
        ' notice.
        Dim lCancela = Function(byNegada As Boolean)
                           Dim lOperador = Operador.Roteiro(Sub()
                                                                Campo("supervisor", "1234")
                                                                Campo("Data", Today.ToString("ddMMyyyy"))
                                                                Campo("NSU", lNSU)
                                                                If byNegada Then
                                                                    Mensagem("Transacao ja cancelada", Keys.F3)
                                                                    Mensagem("Negada pelo autorizador.", Keys.F3)
                                                                    Mensagem("Cancelamento  do TEF NÃO REALIZADO", Keys.Escape)
                                                                    Mensagem("Transação não foi efetuada.", Keys.F3)
                                                                End If
                                                            End Sub)
                           Dim lSaida As String = Exemplo("cancelar", "41,00", "DEBITO A VISTA")
                           Operador.Fim(lOperador)
                           Return lSaida
                       End Function
        ' The first cancel needs no answers beyond the three fields.
        Dim lPrimeiro As String = lCancela(False)
        Assert.Contains("Resultado: True", lPrimeiro)
        Assert.Equal("CANCELAMENTO DEBITO A VISTA", Valor(lPrimeiro, "pbNomeModalidade"))
        ' Cancelling the same NSU again must end False.
        Assert.Contains("Resultado: False", lCancela(True))
    End Sub

    <Fact>
    Public Sub TituloCartaoEPixSemTEF()
        Dim lOperador = Operador.Roteiro(Sub()
                                             ' F3 accepts card TEF for the bill, and option 0 is
                                             ' taken in the menu that follows.
                                             Mensagem("Realizar Operação TEF com CARTÃO?", Keys.F3)
                                             Menu(0)
                                         End Sub)
        Dim lSaida As String = Exemplo("titulo", "50,00", "CARTAO")
        Operador.Fim(lOperador)
        Assert.Contains("Resultado: True", lSaida)
        Assert.Equal("50,00", Valor(lSaida, "pbValor"))
        lOperador = Operador.Roteiro(Sub()
                                         ' Escape declines PIX TEF, and F3 then settles the bill
                                         ' without it.
                                         Mensagem("Realizar Operação TEF com PIX?", Keys.Escape)
                                         Mensagem("Deseja liquidar o titulo sem realizar a operação com TEF?", Keys.F3)
                                     End Sub)
        lSaida = Exemplo("titulo", "30,00", "PIX", "PerguntarSeUsaTEFComPIX=1")
        Operador.Fim(lOperador)
        Assert.Contains("Resultado: True", lSaida)
        ' A bill settled without TEF writes no transaction lines.
        Assert.DoesNotContain("Transacao[", lSaida)
    End Sub

    ''' <summary>Function 789: the digits typed on the pinpad (TEF_PINPAD), checked as CPF or CNPJ.</summary>
    <Theory>
    <InlineData("CPF", "529.982.247-25", "52998224725")>
    <InlineData("CNPJ", "11.222.333/0001-81", "11222333000181")>
    <InlineData("", "11222333000181", "11222333000181")>
    <InlineData("CNPJ", "52998224725", "")>
    Public Sub ObtemDadoPinpad(byTipo As String, byDigitado As String, byEsperado As String)
        ' The digits typed on the pinpad come from TEF_PINPAD; the Finally clears it for the other
        ' tests.
        Environment.SetEnvironmentVariable("TEF_PINPAD", byDigitado)
        Try
            ' Only the row with no type is asked the document question, answered with option 1.
            Dim lOperador = Operador.Roteiro(Sub() If byTipo = "" Then Menu(1, "Informar documento?"))
            Dim lSaida As String = Exemplo("pinpad", byTipo)
            Operador.Fim(lOperador)
            ' The result is followed by the newline, so an empty expectation matches only an empty
            ' result. The CPF digits under CNPJ must give nothing.
            Assert.Contains("Resultado: " & byEsperado & Environment.NewLine, lSaida)
        Finally
            Environment.SetEnvironmentVariable("TEF_PINPAD", Nothing)
        End Try
    End Sub

    ''' <summary>A setting the client library refuses shows its message; the sale is then not done.</summary>
    <Theory>
    <InlineData("IP=10.0.0", "Endereço IP inválido ou não resolvido")>
    <InlineData("CodigoEmpresa=LOJA-1", "Código da loja inválido")>
    <InlineData("IdentificacaoTerminal=T1", "Código de terminal invalido")>
    Public Sub ConfiguracaoRecusada(byAjuste As String, byMensagem As String)
        Dim lOperador = Operador.Roteiro(Sub()
                                             ' The library's message first, then the
                                             ' not-initialized notice, then the retry and vincular
                                             ' questions declined with Escape.
                                             Mensagem(byMensagem, Keys.F3)
                                             Mensagem("Módulo não Inicializado.", Keys.F3)
                                             Mensagem("NÃO REALIZADA, tentar novamente?", Keys.Escape)
                                             Mensagem("Deseja vincular", Keys.Escape)
                                         End Sub)
        Dim lSaida As String = Exemplo("venda", "8/10,00/2", byAjuste)
        Operador.Fim(lOperador)
        Assert.Contains("Resultado: Ignore", lSaida)
        Assert.DoesNotContain("Transacao[", lSaida)
    End Sub
End Class
