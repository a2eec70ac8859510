Imports Exemplo

''' <summary>The jobs that pass through no terminal, and what every sale hands back.</summary>
Public Class GeralTests
    <Fact>
    Public Sub VendaSemTEFConfiguradoTerminaOKSemTela()
        ' With TEFDedicado=0 no script is needed: the sale ends OK and prints no transaction.
        Dim lSaida As String = Operador.Exemplo("venda", "8/10,00/2", "TEFDedicado=0")
        Assert.Contains("Resultado: OK", lSaida)
        Assert.DoesNotContain("Transacao[", lSaida)
    End Sub

    <Theory>
    <InlineData("0", "Ignore")>
    <InlineData("1", "Abort")>
    Public Sub VendaComSmartPOSRespondePelaConfiguracaoDeImpressao(ByVal byNaoImprimir As String, ByVal byEsperado As String)
        ' Without a terminal, the smart-POS setting decides the result:
        ' NaoImprimirCupomAoSelecionarNao 0 gives Ignore, 1 gives Abort.
        Dim lSaida As String = Operador.Exemplo("venda", "8/10,00/2", "TEFDedicado=0", "TemSmartPOS=True", "NaoImprimirCupomAoSelecionarNao=" & byNaoImprimir)
        Assert.Contains("Resultado: " & byEsperado, lSaida)
    End Sub

    <Fact>
    Public Sub DadosTransacaoRetornaSoApagaQuandoPedido()
        Dim lTEF As New Global.TEF.TEF
        Programa.Configurar(lTEF, Programa.LerConfiguracao({"TEFDedicado=1"}))
        ' Building the conditions and running the operation go through NaTela because they may
        ' open forms, which must live on the one window thread.
        Dim lCondicoes() As Global.TEF.TEFCondicaoPgto = Operador.NaTela(Function() Programa.Condicoes({"8/12,50/2"}, Nothing))
        Assert.Equal(DialogResult.OK, Operador.NaTela(Function() lTEF.EfetuaOperacao(lCondicoes, "1")))
        Operador.NaTela(Function()
                            lTEF.ConcluirOperacao()
                            Return True
                        End Function)
        ' False only reads; True reads and clears, so the third call finds Nothing.
        Assert.Equal(12.5D, Assert.Single(lTEF.DadosTransacaoRetorna(False)).pbValor)
        Assert.Single(lTEF.DadosTransacaoRetorna(True))
        Assert.Null(lTEF.DadosTransacaoRetorna(False))
        Assert.False(lTEF.Bloquear())
    End Sub
End Class
