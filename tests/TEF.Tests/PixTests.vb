Imports System.Text.RegularExpressions
Imports CentralPix.Net

''' <summary>PIX through the PIX service (CentralPix): its jobs and the rules under them.</summary>
Public Class PixTests
    ''' <summary>
    ''' Settings added after every job's own arguments by Args. They turn PIX on for the condition,
    ''' give the key, receiver name and city, and make the temporary folder Pix.Pasta.
    ''' CobrancaRecusadaMostraMotivoENaoAborta adds an empty Pix.Chave after these and expects the
    ''' key to be reported missing, so the later entry is the one that takes effect.
    ''' </summary>
    Private Shared ReadOnly fPix As String() = {"PixNaCondicao=1", "Pix.Chave=loja@exemplo.com.br", "Pix.NomeRecebedor=LOJA EXEMPLO",
                                                 "Pix.Cidade=Joinville", "Pix.Pasta=" & Path.GetTempPath()}

    ''' <summary>
    ''' xUnit builds a new instance of the class for each test case, so Operador.Cultura runs before
    ''' every test here.
    ''' </summary>
    Public Sub New()
        Operador.Cultura()
    End Sub

    ''' <summary>
    ''' The job's arguments come first and the PIX settings after them. For example, Args("venda",
    ''' "10/25,00") gives venda, 10/25,00, then the five entries of fPix.
    ''' </summary>
    Private Shared Function Args(ParamArray byArgs() As String) As String()
        Return byArgs.Concat(fPix).ToArray()
    End Function

    ''' <summary>
    ''' Passed to Operador.Agir as its condition, so the action runs only on a frmTEF that already
    ''' holds a control named picQRCode, that is, once the QR code is on screen.
    ''' </summary>
    Private Shared Function MostraQRCode(byForm As frmTEF) As Boolean
        Return byForm.Controls.ContainsKey("picQRCode")
    End Function

    ''' <summary>The txid of a BR Code: field 05 inside field 62.</summary>
    Private Shared Function TxId(byQRCode As String) As String
        ' The length digits are matched but not used. The pattern takes the word characters after
        ' 62nn05nn up to a final 6304 and four hex digits at the very end. For a code ending
        ' 62070503ABC6304ABCD it returns ABC.
        Return Regex.Match(byQRCode, "62\d\d05\d\d(\w+)6304[0-9A-F]{4}$").Groups(1).Value
    End Function

    ''' <summary>A TEF loaded from the example's settings, as the example loads it.</summary>
    Private Shared Function NovoTEF(ByRef byPix As PixParametros, ParamArray byArgs() As String) As TEF
        Dim lTEF As New TEF
        ' LerConfiguracao reads the same argument list the example takes, and Configurar applies
        ' it to lTEF. The PixParametros it returns go out through byPix, so the test can query the
        ' charges with the same service settings.
        byPix = Global.Exemplo.Programa.Configurar(lTEF, Global.Exemplo.Programa.LerConfiguracao(Args(byArgs)))
        Return lTEF
    End Function

    ''' <summary>
    ''' The same sale flow is run under TEFDedicado 1 and 3.
    ''' </summary>
    <Theory>
    <InlineData("1")>
    <InlineData("3")>
    Public Sub VendaPixMostraQRCodeRecebeEConfirma(byTEFDedicado As String)
        Dim lQRCode As String = ""
        ' The script only copies the global QR text once the QR form shows. No key is pressed, yet
        ' the sale is still expected to end OK.
        Dim lOperador = Operador.Roteiro(Sub() Operador.Agir(Of frmTEF)(Sub(f) lQRCode = Geral.glTEFPixQRCode, AddressOf MostraQRCode))
        Dim lSaida As String = Operador.Exemplo(Args("venda", "10/25,00", "TEFDedicado=" & byTEFDedicado, "Pix.SegundosParaPagar=5"))
        Operador.Fim(lOperador)
        Assert.Contains("Resultado: OK", lSaida)
        ' Tag 54 of the BR Code carries the amount: 54, length 05, then 25.00, which comes from
        ' the 25,00 in the entry 10/25,00.
        Assert.Contains("540525.00", lQRCode)
        Assert.Contains("Transacao[0].pbNomeModalidade = PIX", lSaida)
        ' The control number recorded for the sale must be the txid inside the QR code, which ties
        ' the transaction to the charge.
        Assert.Contains("Transacao[0].pbNumeroControle = " & TxId(lQRCode), lSaida)
        Assert.Contains("Transacao[0].pbConfirmar = 1", lSaida)
        Assert.Contains("INSERT INTO TEFTransacao", lSaida)
    End Sub

    <Theory>
    <InlineData("EPSON TM-T20", "EPSON TM-T20.txt")>
    <InlineData("", "Visualizacao.txt")>
    Public Sub TeclaIImprimeOQRCode(byImpressora As String, byArquivo As String)
        ' Each case gets a fresh folder. The Guid format N gives 32 hex digits with no hyphens, so
        ' one case never reads the file another case wrote.
        Dim lPasta As String = Path.Combine(Path.GetTempPath(), "pix-impressao-" & Guid.NewGuid().ToString("N"))
        ' The variable is process-wide, so the Finally below clears it and later tests do not
        ' print into this folder.
        Environment.SetEnvironmentVariable("CENTRALNFE_PASTA", lPasta)
        Try
            Dim lQRCode As String = ""
            Dim lOperador = Operador.Roteiro(Sub() Operador.Agir(Of frmTEF)(Sub(f)
                                                                                 lQRCode = Geral.glTEFPixQRCode
                                                                                 Operador.Tecla(f, Keys.I)
                                                                             End Sub, AddressOf MostraQRCode))
            Operador.Exemplo(Args("venda", "10/25,00", "TEFDedicado=1", "Pix.SegundosParaPagar=2", "Impressora=" & byImpressora))
            Operador.Fim(lOperador)
            ' The file is named after the printer, or Visualizacao.txt when Impressora is empty,
            ' as the two data rows expect.
            Dim lTexto As String = File.ReadAllText(Path.Combine(lPasta, byArquivo))
            Assert.Contains("P I X     R$ 25,00", lTexto)
            ' The print must hold the QRCODE 175 marker followed by the very text that was shown
            ' on screen.
            Assert.Contains("[QRCODE 175] " & lQRCode, lTexto)
        Finally
            Environment.SetEnvironmentVariable("CENTRALNFE_PASTA", Nothing)
        End Try
    End Sub

    ''' <summary>Menu F6 with PIX under Elgin: charged as SiTef, and Elgin is put back.</summary>
    <Fact>
    Public Sub MenuRecebimentoPixComParametrosCarregados()
        Dim lPix As PixParametros = Nothing
        ' TEFDedicado=3 with a one-second payment window; the last assertion requires the TEF type
        ' to be Elgin again afterwards.
        Dim lTEF As TEF = NovoTEF(lPix, "TEFDedicado=3", "Pix.SegundosParaPagar=1")
        Dim lOperador = Operador.Roteiro(Sub()
                                             ' F6 runs the whole receipt inside the key handler: posted, so the operator goes on.
                                             Operador.MenuGerencial(Keys.F6)
                                             ' On the receipt form the script sets the amount to
                                             ' 15,00, chooses PIX, and confirms with F3.
                                             Operador.Agir(Of frmTEFRecebimentoValor)(Sub(f)
                                                                                          f.txtValor.Text = "15,00"
                                                                                          f.cmbCondicaoPgto.SelectedItem = "PIX"
                                                                                          Operador.Tecla(f, Keys.F3)
                                                                                      End Sub)
                                         End Sub)
        ' Menu runs on the test's thread while the posted script drives the forms.
        lTEF.Menu()
        Operador.Fim(lOperador)
        ' The single entry must carry control origin 999999999, the PIX modality and the 15,00
        ' typed on the form.
        Dim lDados() As TEFDadosTransacao = lTEF.DadosTransacaoRetorna(True)
        Assert.Equal("999999999", lDados(0).pbControleOrigem)
        Assert.Equal("PIX", lDados(0).pbNomeModalidade)
        Assert.Equal(15D, lDados(0).pbValor)
        Assert.Equal(TEF.TEFTipo.TEFElgin, lTEF.TEFTipoGetSet)
    End Sub

    <Fact>
    Public Sub PagamentoTituloPixPeloServico()
        ' A bill of 45,90 paid by PIX under TEFDedicado 1; the output must show the same control
        ' origin as the F6 receipt.
        Dim lSaida As String = Operador.Exemplo(Args("titulo", "45,90", "PIX", "TEFDedicado=1", "Pix.SegundosParaPagar=1"))
        Assert.Contains("Resultado: True", lSaida)
        Assert.Contains("Transacao[0].pbControleOrigem = 999999999", lSaida)
        Assert.Contains("Transacao[0].pbValor = 45,90", lSaida)
        Assert.Contains("Transacao[0].pbNomeModalidade = PIX", lSaida)
    End Sub

    ''' <summary>
    ''' Under Elgin the charge runs as SiTef. Esc removes the charge; Yes tries again with a new
    ''' charge; No aborts the sale, and Elgin is put back.
    ''' </summary>
    <Fact>
    Public Sub EscCancelaACobrancaSimTentaDeNovoNaoAbortaEElginVolta()
        Dim lPix As PixParametros = Nothing
        ' 600 seconds to pay, against 1 to 5 in the tests that expect a paid charge; here each
        ' attempt is ended by Esc.
        Dim lTEF As TEF = NovoTEF(lPix, "TEFDedicado=3", "Pix.SegundosParaPagar=600")
        Dim lQRCodes As New List(Of String)
        Dim lTipoDurante As TEF.TEFTipo
        ' Used for both attempts. It records the QR shown and the TEF type at that moment, then
        ' presses Esc, so lQRCodes ends with two entries.
        Dim lEsc As Action(Of frmTEF) = Sub(f)
                                             lQRCodes.Add(Geral.glTEFPixQRCode)
                                             lTipoDurante = lTEF.TEFTipoGetSet
                                             Operador.Tecla(f, Keys.Escape)
                                         End Sub
        Dim lOperador = Operador.Roteiro(Sub()
                                             Operador.Agir(Of frmTEF)(lEsc, AddressOf MostraQRCode)
                                             ' F3 answers Yes to retrying, which must raise a
                                             ' second, new charge.
                                             Operador.Mensagem("PIX NÃO REALIZADA, tentar novamente?", Keys.F3)
                                             Operador.Agir(Of frmTEF)(lEsc, AddressOf MostraQRCode)
                                             ' Escape answers No, and the following question about
                                             ' vincular is declined too.
                                             Operador.Mensagem("PIX NÃO REALIZADA, tentar novamente?", Keys.Escape)
                                             Operador.Mensagem("vincular", Keys.Escape)
                                         End Sub)
        Dim lResultado As DialogResult = lTEF.EfetuaOperacao(Global.Exemplo.Programa.Condicoes({"10/25,00"}, lPix), "1")
        Operador.Fim(lOperador)
        ' A declined retry ends as Ignore, with no transaction data and the TEF not left blocked.
        Assert.Equal(DialogResult.Ignore, lResultado)
        Assert.Null(lTEF.DadosTransacaoRetorna(True))
        Assert.False(lTEF.Bloquear())
        Assert.Equal(TEF.TEFTipo.TEFSiTef, lTipoDurante)
        Assert.Equal(TEF.TEFTipo.TEFElgin, lTEF.TEFTipoGetSet)
        ' Two distinct QR codes show that the retry made a new charge rather than showing the
        ' first one again.
        Assert.Equal(2, lQRCodes.Distinct().Count())
        For Each lQRCode As String In lQRCodes
            ' Each charge, looked up by its txid, must have been removed by the receiver on the
            ' service.
            Assert.Equal(PixStatus.RemovidaPeloRecebedor, New PixServico(lPix).ConsultarCobranca(TxId(lQRCode)).Status)
        Next
    End Sub

    ''' <summary>A bill by PIX under Elgin: the charge cancelled and not tried again gives False, and Elgin is put back.</summary>
    <Fact>
    Public Sub PagamentoTituloPixNaoRealizadoPoeElginDeVolta()
        Dim lPix As PixParametros = Nothing
        Dim lTEF As TEF = NovoTEF(lPix, "TEFDedicado=3", "Pix.SegundosParaPagar=600")
        Dim lOperador = Operador.Roteiro(Sub()
                                             ' Esc on the QR screen, then No to retrying.
                                             Operador.Agir(Of frmTEF)(Sub(f) Operador.Tecla(f, Keys.Escape), AddressOf MostraQRCode)
                                             Operador.Mensagem("PIX NÃO REALIZADA, tentar novamente?", Keys.Escape)
                                         End Sub)
        ' 45,90 is both the bill amount and the single condition 10/45,90.
        Dim lResultado As Boolean = lTEF.PagamentoTitulo(45.9D, "PIX", Global.Exemplo.Programa.Condicoes({"10/45,90"}, lPix))
        Operador.Fim(lOperador)
        Assert.False(lResultado)
        Assert.Equal(TEF.TEFTipo.TEFElgin, lTEF.TEFTipoGetSet)
    End Sub

    ''' <summary>Abortar after a paid PIX gives the charge back and marks the data as undone.</summary>
    <Fact>
    Public Sub AbortarDevolveOPixPago()
        Dim lPix As PixParametros = Nothing
        Dim lTEF As TEF = NovoTEF(lPix, "TEFDedicado=1", "Pix.SegundosParaPagar=1")
        ' One second to pay, and the sale must end OK before Abortar is tried.
        Assert.Equal(DialogResult.OK, lTEF.EfetuaOperacao(Global.Exemplo.Programa.Condicoes({"10/12,34"}, lPix), "1"))
        ' This object is checked again after Abortar, so Abortar is expected to change the very
        ' entry returned here.
        Dim lDados As TEFDadosTransacao = lTEF.DadosTransacaoRetorna(False)(0)
        ' Kept before Abortar, which replaces pbNumeroControle with ABORTADO and moves the txid to
        ' pbNumeroControleCancelamento.
        Dim lTxId As String = lDados.pbNumeroControle
        lTEF.Abortar()
        Assert.Equal(PixStatus.Devolvida, New PixServico(lPix).ConsultarCobranca(lTxId).Status)
        Assert.Equal("ABORTADO", lDados.pbNumeroControle)
        Assert.Equal(lTxId, lDados.pbNumeroControleCancelamento)
        ' Concatenating both receipts and comparing the result with an empty string checks that
        ' both were emptied.
        Assert.Equal("", lDados.pbPrimeiraVia & lDados.pbSegundaVia)
    End Sub

    ''' <summary>A charge the service refuses shows its reason, and No aborts the sale unlocked.</summary>
    <Fact>
    Public Sub CobrancaRecusadaMostraMotivoENaoAborta()
        Dim lOperador = Operador.Roteiro(Sub()
                                             ' The service's reason is shown first, then the
                                             ' not-done question and the vincular question; each
                                             ' is declined with Escape.
                                             Operador.Mensagem("Chave PIX não informada", Keys.Escape)
                                             Operador.Mensagem("NÃO REALIZADA", Keys.Escape)
                                             Operador.Mensagem("vincular", Keys.Escape)
                                         End Sub)
        ' An empty Pix.Chave is put after the fPix entries.
        Dim lSaida As String = Operador.Exemplo(Args("venda", "10/25,00", "TEFDedicado=1").Concat({"Pix.Chave="}).ToArray())
        Operador.Fim(lOperador)
        Assert.Contains("Resultado: Ignore", lSaida)
        Assert.Contains("Bloquear: False", lSaida)
        Assert.DoesNotContain("Transacao[", lSaida)
    End Sub
End Class
