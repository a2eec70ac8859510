Imports System.Threading

''' <summary>
''' Charges one PIX payment through the PIX service (CentralPix.Net) when the payment condition
''' carries PixParametros. It is kept in fTEFs like TEFSiTef, TEFCappta and TEFElgin and answers
''' the same late-bound members: CondicaoPgto, DadosTransacao, FinalizaTransacao and
''' ConfirmarTransacao.
''' </summary>
Public Class CentralPix
    Private fTEFOrigem As TEF
    Private fDadosTransacao As New TEFDadosTransacao
    Private fCondicaoPgto As TEFCondicaoPgto
    Private fServico As Global.CentralPix.Net.PixServico
    Private fCobranca As Global.CentralPix.Net.PixCobranca
    Private fTEFDataFiscal As String
    Private fTEFHorario As String
    ''' <summary>
    ''' Filial, terminal and operator are copied once from the TEF origin, like the other
    ''' providers.
    ''' </summary>
    Sub New(byTEFOrigem As TEF)
        fTEFOrigem = byTEFOrigem
        fDadosTransacao.pbFilial = fTEFOrigem.Filial
        fDadosTransacao.pbTerminal = fTEFOrigem.Terminal
        fDadosTransacao.pbOperadorCodigo = fTEFOrigem.OperadorCodigo
    End Sub
    Function CondicaoPgto() As TEFCondicaoPgto
        Return fCondicaoPgto
    End Function
    Function DadosTransacao() As TEFDadosTransacao
        Return fDadosTransacao
    End Function
    ''' <summary>
    ''' Creates a charge for the condition's value, shows its QR code and waits until the service
    ''' reports it paid. Esc (glTEFESC) removes the charge and returns False. Each call creates
    ''' a new charge, so the caller's retry loop can call it again.
    ''' </summary>
    Function Registrar(byCondicaoPgto As TEFCondicaoPgto) As Boolean
        fCondicaoPgto = byCondicaoPgto
        fDadosTransacao.pbControleOrigem = fCondicaoPgto.Controle
        fCondicaoPgto.Valor = Format(fCondicaoPgto.Valor, "0.00")
        fDadosTransacao.pbValor = fCondicaoPgto.Valor
        fTEFDataFiscal = Format(Today, "yyyyMMdd")
        fTEFHorario = Format(TimeOfDay, "HHmmss")
        glTEFESC = 0
        glTEFBloquear = True
        Try
            fServico = New Global.CentralPix.Net.PixServico(fCondicaoPgto.PixParametros)
            fCobranca = fServico.CriarCobranca(fCondicaoPgto.Valor, "F" & fTEFOrigem.Filial & "T" & fTEFOrigem.Terminal & "C" & fCondicaoPgto.Controle)
            If fTEFOrigem.SelfCheckout Then
                TEFSetaMensagem("Realize a leitura do QR Code utilizando o Smartphone", True, fCobranca.CopiaECola, "PIX R$ " & Format(fCondicaoPgto.Valor, "###,###,##0.00"))
            Else
                TEFSetaMensagem("Solicite a leitura do QR Code na tela utilizando o Smartphone", True, fCobranca.CopiaECola, "PIX R$ " & Format(fCondicaoPgto.Valor, "###,###,##0.00"))
            End If
            Do
                fCobranca = fServico.ConsultarCobranca(fCobranca.TxId)
                If fCobranca.Status <> Global.CentralPix.Net.PixStatus.Ativa Then Exit Do
                ' A charge paid in the meantime isn't removed; the next pass reads its state.
                If glTEFESC = Keys.Escape Then
                    glTEFESC = 0
                    fServico.CancelarCobranca(fCobranca.TxId)
                Else
                    Thread.Sleep(300)
                End If
            Loop
        Catch ex As Exception
            glCommander.GravarLog("CentralPix.Registrar: " & ex.Message, True, "", "")
            LimpaQRCode()
            glTEFBloquear = False
            MsgBoxNovo("PIX: " & ex.Message, "TEF", frmMensagem.TipoMensagem.MensagemOk, 1)
            Return False
        End Try
        LimpaQRCode()
        If fCobranca.Status <> Global.CentralPix.Net.PixStatus.Concluida Then
            glTEFBloquear = False
            Return False
        End If

        fDadosTransacao.pbNSU = fCobranca.NSU
        fDadosTransacao.pbNSUAutorizador = fCobranca.Autorizacao
        fDadosTransacao.pbNumeroAutorizacaoNFCe = fCobranca.Autorizacao
        fDadosTransacao.pbNumeroControle = fCobranca.TxId
        fDadosTransacao.pbNumeroLogico = fCobranca.EndToEndId
        fDadosTransacao.pbDataHoraTransacao = fCobranca.Pagamento
        fDadosTransacao.pbCodigoModalidade = "PIX"
        fDadosTransacao.pbNomeModalidade = "PIX"
        fDadosTransacao.pbNomeInstituicao = "PIX"
        fDadosTransacao.pbPrimeiraVia = Comprovante("VIA CLIENTE")
        fDadosTransacao.pbSegundaVia = Comprovante("VIA ESTABELECIMENTO")
        fTEFOrigem.GravaArquivo(fCondicaoPgto.Controle, fTEFDataFiscal, fTEFHorario)
        fTEFOrigem.DadosTransacaoAdiciona(fDadosTransacao)
        glTEFBloquear = False
        Return True
    End Function
    ''' <summary>
    ''' An empty message with an empty QR code hides the QR code. The screen's timer must pick it
    ''' up before the next message, or that message would leave the QR code in place.
    ''' </summary>
    Private Sub LimpaQRCode()
        TEFSetaMensagem("", True, "", "")
        For x As Integer = 1 To 20
            If Not glTEFMudouMensagem Then Exit For
            Thread.Sleep(100)
        Next
    End Sub
    Private Function Comprovante(byVia As String) As String
        Return "COMPROVANTE PIX - " & byVia & vbCrLf &
            fCondicaoPgto.PixParametros.NomeRecebedor & vbCrLf &
            "CHAVE: " & fCondicaoPgto.PixParametros.Chave & vbCrLf &
            "VALOR: R$ " & Format(fCobranca.Valor, "###,###,##0.00") & vbCrLf &
            "DATA: " & Format(fCobranca.Pagamento, "dd/MM/yyyy HH:mm:ss") & vbCrLf &
            "TXID: " & fCobranca.TxId & vbCrLf &
            "E2E: " & fCobranca.EndToEndId & vbCrLf &
            "AUTORIZACAO: " & fCobranca.Autorizacao
    End Function
    ''' <summary>
    ''' Only flags the data for confirmation, like the other providers. A transaction without an
    ''' NSU is never flagged.
    ''' </summary>
    Sub ConfirmarTransacao()
        If fDadosTransacao.pbNSU = 0 Then Exit Sub
        fDadosTransacao.pbConfirmar = 1
    End Sub
    ''' <summary>
    ''' 1 keeps the payment. 0 gives a paid charge back through the service; then, as with SiTef,
    ''' the control moves to the cancel fields, becomes "ABORTADO" and both vias are cleared.
    ''' </summary>
    Sub FinalizaTransacao(byConfirmar As Integer, byUltimaTransacao As Boolean)
        glCommander.GravarLog("CentralPix.FinalizaTransacao - byConfirmar:" & byConfirmar, True, "", "")
        If byConfirmar <> 0 Or fCobranca Is Nothing Then Exit Sub
        If fCobranca.Status <> Global.CentralPix.Net.PixStatus.Concluida Then Exit Sub
        If Not fServico.DevolverCobranca(fCobranca.TxId) Then
            MsgBoxNovo("Não foi possível devolver o PIX " & fCobranca.TxId, "TEF", frmMensagem.TipoMensagem.MensagemOk, 1)
            Exit Sub
        End If
        fDadosTransacao.pbNSUAutorizadorCancelamento = fDadosTransacao.pbNSUAutorizador
        fDadosTransacao.pbNumeroControleCancelamento = fDadosTransacao.pbNumeroControle
        fDadosTransacao.pbNumeroControle = "ABORTADO"
        fDadosTransacao.pbPrimeiraVia = ""
        fDadosTransacao.pbSegundaVia = ""
    End Sub
End Class
