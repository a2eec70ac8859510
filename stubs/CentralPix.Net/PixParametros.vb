' Stand-in for the PIX service client library (CentralPix.Net): what a PIX charge needs. The
' real service is a bank's server; see PixServico.vb for the stand-in of that server.
Namespace CentralPix.Net
    Public Class PixParametros
        ''' <summary>PIX key of the receiver (e-mail, CPF/CNPJ, phone or random key).</summary>
        Public Property Chave As String = ""
        ''' <summary>Receiver name, at most 25 characters in the BR Code.</summary>
        Public Property NomeRecebedor As String = ""
        ''' <summary>Receiver city, at most 15 characters in the BR Code.</summary>
        Public Property Cidade As String = ""
        ''' <summary>Stand-in setting: seconds the customer takes to pay a charge.</summary>
        Public Property SegundosParaPagar As Integer = 5
        ''' <summary>Stand-in setting: folder of the service's NSU counter file (default: temp).</summary>
        Public Property Pasta As String = ""
    End Class
End Namespace
