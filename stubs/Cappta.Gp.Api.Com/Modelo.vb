' Stand-in for the model types of the Cappta payment client (Cappta.Gp.Api.Com.Model): the
' requests TEFCappta fills and the iteration results it reads. Only the members TEFCappta uses.
Namespace Cappta.Gp.Api.Com.Model

    Public Interface IConfiguracoes
        Property ExibirInterface As Boolean
    End Interface

    Public Class Configuracoes
        Implements IConfiguracoes
        Public Property ExibirInterface As Boolean Implements IConfiguracoes.ExibirInterface
    End Class

    Public Interface IDetalhesCredito
        Property QuantidadeParcelas As Integer
        ''' <summary>1 parcelamento pela administradora, 2 pela loja.</summary>
        Property TipoParcelamento As Integer
        Property TransacaoParcelada As Boolean
    End Interface

    Public Class DetalhesCredito
        Implements IDetalhesCredito
        Public Property QuantidadeParcelas As Integer Implements IDetalhesCredito.QuantidadeParcelas
        Public Property TipoParcelamento As Integer Implements IDetalhesCredito.TipoParcelamento
        Public Property TransacaoParcelada As Boolean Implements IDetalhesCredito.TransacaoParcelada
    End Class

    Public Interface IDetalhesCrediario
        Property QuantidadeParcelas As Integer
    End Interface

    Public Class DetalhesCrediario
        Implements IDetalhesCrediario
        Public Property QuantidadeParcelas As Integer Implements IDetalhesCrediario.QuantidadeParcelas
    End Class

    Public Interface IRequisicaoInformacaoPinpad
        ''' <summary>1 CPF, 2 telefone celular, 3 senha.</summary>
        Property TipoInformacaoPinpad As Integer
    End Interface

    Public Class RequisicaoInformacaoPinpad
        Implements IRequisicaoInformacaoPinpad
        Public Property TipoInformacaoPinpad As Integer Implements IRequisicaoInformacaoPinpad.TipoInformacaoPinpad
    End Class

    ''' <summary>Um passo devolvido por ClienteCappta.IterarOperacaoTef.</summary>
    Public Interface IIteracaoTef
    End Interface

    Public Interface IMensagem
        Inherits IIteracaoTef
        Property Descricao As String
    End Interface

    Public Class Mensagem
        Implements IMensagem
        Public Property Descricao As String Implements IMensagem.Descricao
    End Class

    Public Interface IRequisicaoParametro
        Inherits IIteracaoTef
        Property Mensagem As String
    End Interface

    Public Class RequisicaoParametro
        Implements IRequisicaoParametro
        Public Property Mensagem As String Implements IRequisicaoParametro.Mensagem
    End Class

    Public Class TransacaoPendente
        Public Property NumeroControle As String
        Public Property NomeBandeiraCartao As String
        Public Property NomeAdquirente As String
        Public Property Valor As Double
        Public Property DataHoraAutorizacao As DateTime
    End Class

    Public Interface IRespostaTransacaoPendente
        Inherits IIteracaoTef
        Property ListaTransacoesPendentes As List(Of TransacaoPendente)
    End Interface

    Public Class RespostaTransacaoPendente
        Implements IRespostaTransacaoPendente
        Public Property ListaTransacoesPendentes As New List(Of TransacaoPendente) Implements IRespostaTransacaoPendente.ListaTransacoesPendentes
    End Class

    Public Interface IRespostaOperacaoAprovada
        Inherits IIteracaoTef
        Property NsuAdquirente As String
        Property NsuTef As Integer
        Property CodigoAutorizacaoAdquirente As String
        Property CodigoBandeiraCartao As Integer
        Property NomeBandeiraCartao As String
        Property QuantidadeParcelas As Integer
        Property DataHoraAutorizacao As DateTime
        Property CupomCliente As String
        Property CupomLojista As String
        Property NumeroAfiliacao As String
        Property NumeroControle As String
        Property NomeAdquirente As String
    End Interface

    Public Class RespostaOperacaoAprovada
        Implements IRespostaOperacaoAprovada
        Public Property NsuAdquirente As String Implements IRespostaOperacaoAprovada.NsuAdquirente
        Public Property NsuTef As Integer Implements IRespostaOperacaoAprovada.NsuTef
        Public Property CodigoAutorizacaoAdquirente As String Implements IRespostaOperacaoAprovada.CodigoAutorizacaoAdquirente
        Public Property CodigoBandeiraCartao As Integer Implements IRespostaOperacaoAprovada.CodigoBandeiraCartao
        Public Property NomeBandeiraCartao As String Implements IRespostaOperacaoAprovada.NomeBandeiraCartao
        Public Property QuantidadeParcelas As Integer Implements IRespostaOperacaoAprovada.QuantidadeParcelas
        Public Property DataHoraAutorizacao As DateTime Implements IRespostaOperacaoAprovada.DataHoraAutorizacao
        Public Property CupomCliente As String Implements IRespostaOperacaoAprovada.CupomCliente
        Public Property CupomLojista As String Implements IRespostaOperacaoAprovada.CupomLojista
        Public Property NumeroAfiliacao As String Implements IRespostaOperacaoAprovada.NumeroAfiliacao
        Public Property NumeroControle As String Implements IRespostaOperacaoAprovada.NumeroControle
        Public Property NomeAdquirente As String Implements IRespostaOperacaoAprovada.NomeAdquirente
    End Class

    Public Interface IRespostaOperacaoRecusada
        Inherits IIteracaoTef
        Property CodigoMotivo As Integer
        Property Motivo As String
    End Interface

    Public Class RespostaOperacaoRecusada
        Implements IRespostaOperacaoRecusada
        Public Property CodigoMotivo As Integer Implements IRespostaOperacaoRecusada.CodigoMotivo
        Public Property Motivo As String Implements IRespostaOperacaoRecusada.Motivo
    End Class

End Namespace
