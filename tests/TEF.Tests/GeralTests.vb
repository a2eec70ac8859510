''' <summary>The jobs that pass through no terminal: no TEF configured and SmartPOS.</summary>
Public Class GeralTests
    <Fact>
    Public Sub VendaSemTEFConfiguradoTerminaOKSemTela()
        Dim lSaida As String = Operador.Exemplo("venda", "8/10,00/2", "TEFDedicado=0")
        Assert.Contains("Resultado: OK", lSaida)
        Assert.DoesNotContain("Transacao[", lSaida)
    End Sub

    <Theory>
    <InlineData("0", "Ignore")>
    <InlineData("1", "Abort")>
    Public Sub VendaComSmartPOSRespondePelaConfiguracaoDeImpressao(ByVal byNaoImprimir As String, ByVal byEsperado As String)
        Dim lSaida As String = Operador.Exemplo("venda", "8/10,00/2", "TEFDedicado=0", "TemSmartPOS=True", "NaoImprimirCupomAoSelecionarNao=" & byNaoImprimir)
        Assert.Contains("Resultado: " & byEsperado, lSaida)
    End Sub
End Class
