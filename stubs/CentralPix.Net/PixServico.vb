' Stand-in for the PIX service (a bank's server reached through CentralPix.Net). No network:
' charges live in this process's memory, the NSU counter in a small file (centralpix.nsu in
' PixParametros.Pasta, or the temp folder). A charge is paid once PixParametros.SegundosParaPagar
' seconds have passed since it was created, as if the customer had paid with the phone.
Imports System.IO
Imports System.Text

Namespace CentralPix.Net
    Public Enum PixStatus
        Ativa
        Concluida
        RemovidaPeloRecebedor
        Devolvida
    End Enum

    Public Class PixCobranca
        Public Property TxId As String
        Public Property Valor As Decimal
        Public Property CopiaECola As String
        Public Property Status As PixStatus
        Public Property Criacao As DateTime
        Public Property Pagamento As DateTime
        Public Property EndToEndId As String = ""
        Public Property NSU As Long
        Public Property Autorizacao As String = ""
        Public Property DevolucaoId As String = ""
        Friend SegundosParaPagar As Integer
    End Class

    Public Class PixServico
        Private Shared fCobrancas As New Dictionary(Of String, PixCobranca)
        Private Shared fTrava As New Object
        Private fParametros As PixParametros

        Public Sub New(byParametros As PixParametros)
            fParametros = byParametros
        End Sub

        ''' <summary>
        ''' Creates a charge for byValor. The txid is byIdentificador (letters and digits only)
        ''' followed by the service's counter, at most 25 characters.
        ''' </summary>
        Public Function CriarCobranca(byValor As Decimal, byIdentificador As String) As PixCobranca
            If fParametros Is Nothing OrElse Trim(fParametros.Chave) = "" Then Throw New ArgumentException("Chave PIX não informada.")
            If Trim(fParametros.NomeRecebedor) = "" Or Trim(fParametros.Cidade) = "" Then Throw New ArgumentException("Nome e cidade do recebedor não informados.")
            If byValor <= 0 Then Throw New ArgumentException("Valor da cobrança inválido.")
            Dim lSeq As Long = ProximoNumero()
            Dim lId As String = New String((byIdentificador & "").Where(Function(c) Char.IsLetterOrDigit(c) And AscW(c) < 128).ToArray())
            Dim lSufixo As String = lSeq.ToString("000000")
            Dim lTxId As String = Left(lId, 25 - lSufixo.Length) & lSufixo
            Dim lCobranca As New PixCobranca With {.TxId = lTxId, .Valor = Math.Round(byValor, 2), .Status = PixStatus.Ativa,
                .Criacao = Now, .SegundosParaPagar = fParametros.SegundosParaPagar}
            lCobranca.CopiaECola = MontaBRCode(fParametros.Chave, fParametros.NomeRecebedor, fParametros.Cidade, lCobranca.Valor, lTxId)
            SyncLock fTrava
                fCobrancas(lTxId) = lCobranca
            End SyncLock
            Return lCobranca
        End Function

        ''' <summary>
        ''' The state of a charge. An open charge becomes paid once its seconds to pay have passed;
        ''' the payment gets the next NSU, an end-to-end id and an authorization code.
        ''' </summary>
        Public Function ConsultarCobranca(byTxId As String) As PixCobranca
            Dim lCobranca As PixCobranca = Busca(byTxId)
            SyncLock fTrava
                If lCobranca.Status = PixStatus.Ativa AndAlso (Now - lCobranca.Criacao).TotalSeconds >= lCobranca.SegundosParaPagar Then
                    lCobranca.NSU = ProximoNumero()
                    lCobranca.Pagamento = Now
                    lCobranca.EndToEndId = "E99999999" & Format(Now, "yyyyMMddHHmm") & Right(lCobranca.TxId, 5) & lCobranca.NSU.ToString("000000")
                    lCobranca.Autorizacao = ((lCobranca.NSU * 7919 + Crc16(lCobranca.TxId)) Mod 1000000).ToString("000000")
                    lCobranca.Status = PixStatus.Concluida
                End If
            End SyncLock
            Return lCobranca
        End Function

        ''' <summary>Removes an open charge. A charge already paid is not removed (False).</summary>
        Public Function CancelarCobranca(byTxId As String) As Boolean
            Dim lCobranca As PixCobranca = ConsultarCobranca(byTxId)
            SyncLock fTrava
                If lCobranca.Status <> PixStatus.Ativa Then Return False
                lCobranca.Status = PixStatus.RemovidaPeloRecebedor
            End SyncLock
            Return True
        End Function

        ''' <summary>Gives a paid charge back to the payer. Only a paid charge can be given back.</summary>
        Public Function DevolverCobranca(byTxId As String) As Boolean
            Dim lCobranca As PixCobranca = ConsultarCobranca(byTxId)
            SyncLock fTrava
                If lCobranca.Status <> PixStatus.Concluida Then Return False
                lCobranca.DevolucaoId = "D" & lCobranca.NSU.ToString("000000") & ProximoNumero().ToString("000000")
                lCobranca.Status = PixStatus.Devolvida
            End SyncLock
            Return True
        End Function

        Private Function Busca(byTxId As String) As PixCobranca
            SyncLock fTrava
                If Not fCobrancas.ContainsKey(byTxId & "") Then Throw New ArgumentException("Cobrança PIX não encontrada: " & byTxId)
                Return fCobrancas(byTxId)
            End SyncLock
        End Function

        Private Function ProximoNumero() As Long
            Dim lPasta As String = fParametros.Pasta
            If Trim(lPasta) = "" Then lPasta = Path.GetTempPath()
            Dim lArquivo As String = Path.Combine(lPasta, "centralpix.nsu")
            SyncLock fTrava
                Dim lNumero As Long = 0
                If File.Exists(lArquivo) Then Long.TryParse(Trim(File.ReadAllText(lArquivo)), lNumero)
                lNumero += 1
                Directory.CreateDirectory(lPasta)
                File.WriteAllText(lArquivo, lNumero.ToString())
                Return lNumero
            End SyncLock
        End Function

        ''' <summary>
        ''' The EMV BR Code ("copia e cola") of a PIX charge: each field is ID, two-digit length and
        ''' value; it ends with field 63, the CRC16-CCITT of everything before its value.
        ''' </summary>
        Public Shared Function MontaBRCode(byChave As String, byNome As String, byCidade As String, byValor As Decimal, byTxId As String) As String
            Dim lConta As String = Campo("00", "br.gov.bcb.pix") & Campo("01", Trim(byChave))
            Dim lTexto As String = Campo("00", "01") & Campo("01", "12") & Campo("26", lConta) & Campo("52", "0000") & Campo("53", "986") &
                Campo("54", byValor.ToString("0.00", Globalization.CultureInfo.InvariantCulture)) & Campo("58", "BR") &
                Campo("59", Left(SemAcento(byNome), 25)) & Campo("60", Left(SemAcento(byCidade), 15)) & Campo("62", Campo("05", byTxId)) & "6304"
            Return lTexto & Crc16(lTexto).ToString("X4")
        End Function

        Private Shared Function Campo(byId As String, byValor As String) As String
            Return byId & byValor.Length.ToString("00") & byValor
        End Function

        Private Shared Function SemAcento(byTexto As String) As String
            Dim lTexto As String = Trim(byTexto).Normalize(NormalizationForm.FormD)
            Return New String(lTexto.Where(Function(c) AscW(c) < 128).ToArray()).ToUpperInvariant()
        End Function

        ''' <summary>CRC16-CCITT (polynomial 1021, start FFFF) of the text's bytes.</summary>
        Public Shared Function Crc16(byTexto As String) As Integer
            Dim lCrc As Integer = &HFFFF
            For Each lByte As Byte In Encoding.UTF8.GetBytes(byTexto)
                lCrc = lCrc Xor (CInt(lByte) << 8)
                For i As Integer = 1 To 8
                    If (lCrc And &H8000) <> 0 Then
                        lCrc = ((lCrc << 1) Xor &H1021) And &HFFFF
                    Else
                        lCrc = (lCrc << 1) And &HFFFF
                    End If
                Next
            Next
            Return lCrc
        End Function
    End Class
End Namespace
