' Plain data holder for one payment condition: amount, payment-form index, card type, installment
' count, financing type and Pix parameters, with no logic.
Imports CentralPix.Net


Public Class TEFCondicaoPgto
    Public Property Controle As String
    Public Property Codigo As Integer
    Public Property Nome As String
    Public Property Valor As Decimal
    Public Property IndiceFormaPgto As Integer
    Public Property TipoCartao As Integer
    Public Property QuantidadeParcelas As Integer
    Public Property PixParametros As PixParametros
    Public Property TipoFinanciamento As Integer
End Class
