' Runs card payments, reprints and cancellations through one Cappta client object. Each library
' call is wrapped so that a nonzero error code shows a message box and becomes False. A payment
' runs in a fixed order: Comando stores the payment condition, asks for the modality if it is
' missing, authenticates (which also configures), and starts a debit, credit or store-credit
' request. IterarOperacaoTef then polls the library until it reports approval or refusal, and
' copies an approval into the shared transaction record. Reimprimir and CancelarPagamento use the
' same authenticate, start and iterate path. Modal dialogs hand input back through pbBuffer and
' pbContinua, and finished results go back to the TEF origin object.
Imports Cappta.Gp.Api.Com.Model

Public Class TEFCappta

#Region "Classes"
    ''' <summary>
    ''' Library client created with the instance and kept for its whole life. Configuration,
    ''' authentication, every payment start, the iteration loop, confirmation, undo, reprint and
    ''' cancellation all call this same object, so a payment is started and then iterated on one
    ''' client.
    ''' </summary>
    Private fCappta As New Cappta.Gp.Api.Com.ClienteCappta
#End Region

#Region "Atributos"
    ''' <summary>
    ''' Company registration passed as the first argument of AutenticarPdv. It is filled by
    ''' CarregaDados from the origin's CodigoEmpresa.
    ''' </summary>
    Private fCNPJ As String
    ''' <summary>
    ''' Terminal number passed as the second argument of AutenticarPdv. It is loaded from the
    ''' origin's IdentificacaoTerminal.
    ''' </summary>
    Private fPdv As Integer
    ''' <summary>
    ''' Authentication key passed as the third argument of AutenticarPdv. CarregaDados loads it from
    ''' the origin's IP property.
    ''' </summary>
    Private fChaveAutenticacao As String
    ''' <summary>
    ''' Fiscal date captured just before a payment or cancellation request and passed to the
    ''' origin's GravaArquivo. It holds eight digits, year then month then day.
    ''' </summary>
    Private fTEFDataFiscal As String
    ''' <summary>
    ''' Time captured together with fTEFDataFiscal as six digits of 24-hour time; for example
    ''' 14:05:09 becomes "140509".
    ''' </summary>
    Private fTEFHorario As String


    ''' <summary>
    ''' Text returned by the most recent modal dialog. It is read right after ShowDialog as a menu
    ''' choice, a value the library asked for, a password or a control number, so it only means
    ''' something just after a dialog closes.
    ''' </summary>
    Public pbBuffer As String
    ''' <summary>
    ''' Zero means the operator confirmed the last dialog. Any nonzero value is treated as an abort,
    ''' both where it is tested directly as a condition and where it is compared with 0.
    ''' </summary>
    Public pbContinua As Long

    ''' <summary>
    ''' Origin object given to the constructor. It supplies branch, terminal, operator and
    ''' credentials, and it receives the receipt file and every stored transaction record.
    ''' </summary>
    Private fTEFOrigem As TEF
    ''' <summary>
    ''' Transaction record created once per instance and never replaced. Each approval overwrites
    ''' the fields IterarOperacaoTef sets, and fields no step writes keep their values from earlier
    ''' operations of the same instance.
    ''' </summary>
    Private fDadosTransacao As New TEFDadosTransacao
    ''' <summary>
    ''' Condition of the operation in progress. Comando takes it from the caller, while reprint and
    ''' cancellation replace it with a new empty one. IterarOperacaoTef reads its TipoCartao to name
    ''' the modality.
    ''' </summary>
    Private fCondicaoPgto As TEFCondicaoPgto
#End Region

#Region "Construtores"
    ''' <summary>
    ''' Copies branch, terminal and operator code from the origin onto the transaction record, then
    ''' loads the credentials. The origin is read at once, so it must be a live object when the
    ''' class is constructed.
    ''' </summary>
    Sub New(ByVal byTEFOrigem As TEF)
        fTEFOrigem = byTEFOrigem
        fDadosTransacao.pbFilial = fTEFOrigem.Filial
        fDadosTransacao.pbTerminal = fTEFOrigem.Terminal
        fDadosTransacao.pbOperadorCodigo = fTEFOrigem.OperadorCodigo
        CarregaDados()
    End Sub
#End Region

    ''' <summary>
    ''' Returns the condition of the last Comando, reprint or cancellation. It is Nothing until one
    ''' of them has run.
    ''' </summary>
    Public Function CondicaoPgto() As TEFCondicaoPgto
        Return fCondicaoPgto
    End Function

    ''' <summary>
    ''' Returns the record IterarOperacaoTef fills. Callers read the NSU, receipts and brand codes
    ''' from it after Comando or CancelarPagamento returns True.
    ''' </summary>
    Public Function DadosTransacao() As TEFDadosTransacao
        Return fDadosTransacao
    End Function

    ''' <summary>
    ''' Sets pbConfirmar to 1 on the record, but only once an NSU has been recorded. With pbNSU
    ''' still 0 the flag is left as it was. This only marks the record; the library-side
    ''' confirmation is done by FinalizaTransacao.
    ''' </summary>
    Public Sub ConfirmarTransacao()
        If fDadosTransacao.pbNSU = 0 Then
            Exit Sub
        End If

        fDadosTransacao.pbConfirmar = 1
    End Sub

    ''' <summary>
    ''' Called once by the constructor and may be called again to re-read the three credentials from
    ''' the origin. Every later Autenticar uses whatever values this last loaded.
    ''' </summary>
    Public Sub CarregaDados()
        fCNPJ = fTEFOrigem.CodigoEmpresa
        fPdv = fTEFOrigem.IdentificacaoTerminal
        fChaveAutenticacao = fTEFOrigem.IP
    End Sub

    ''' <summary>
    ''' Builds a Configuracoes object with only ExibirInterface set and applies it to the client.
    ''' Any nonzero return gives a generic message, without the code, and False. Autenticar calls it
    ''' with False after each successful authentication.
    ''' </summary>
    Public Function Configurar(Optional ByVal byExibirInterface As Boolean = False) As Boolean
        Dim lConfig As IConfiguracoes = New Configuracoes
        lConfig.ExibirInterface = byExibirInterface

        ' Zero from the library is success; every other value counts as failure.
        Dim lErroCodigo As Integer = fCappta.Configurar(lConfig)

        If lErroCodigo <> 0 Then
            Call MsgBoxNovo("Não foi possível realizar a configuração", "TEF Cappta", frmMensagem.TipoMensagem.MensagemOk, 1)

            Configurar = False
        Else
            Configurar = True
        End If
    End Function

    ''' <summary>
    ''' Authenticates the terminal with the loaded credentials. On success it also runs
    ''' Configurar(False) and ignores its result, so True means only that authentication passed.
    ''' Comando, Reimprimir, CancelarPagamento and RequisicaoInformacaoPinpad each call this before
    ''' starting their operation.
    ''' </summary>
    Public Function Autenticar() As Boolean
        Dim lErroCodigo As Integer = fCappta.AutenticarPdv(fCNPJ, fPdv, fChaveAutenticacao)

        If lErroCodigo <> 0 Then
            ' The message shows the code and its text from PossiveisCodigosDeRetorno. For example,
            ' code 1 shows "1 - Não autenticado/…", and an unlisted code shows the number followed
            ' by " - " and nothing else.
            Call MsgBoxNovo("Não foi possível autenticar com o CapptaGpPlus" & vbCrLf & lErroCodigo & " - " & PossiveisCodigosDeRetorno(lErroCodigo), "TEF Cappta", frmMensagem.TipoMensagem.MensagemOk, 1)

            Autenticar = False
        Else
            Configurar(False)

            Autenticar = True
        End If
    End Function

    ''' <summary>
    ''' Runs one card payment from start to end. It returns True only when the iteration loop ends
    ''' in approval. It returns False when the operator aborts the modality menu, authentication
    ''' fails, the library refuses to start the request, or the operation is refused. Afterwards the
    ''' result is available through DadosTransacao.
    ''' </summary>
    Public Function Comando(ByVal byCondicaoPgto As TEFCondicaoPgto) As Boolean
#Region "Criar variável local"
        ' A Nothing argument is replaced by a new empty condition, so the Controle, Valor and
        ' TipoCartao read below come from that object's defaults.
        If byCondicaoPgto IsNot Nothing Then
            fCondicaoPgto = byCondicaoPgto
        Else
            fCondicaoPgto = New TEFCondicaoPgto
        End If
#End Region

#Region "Atualiza dados da transação antes de iniciar a transação"
        ' The sale's control and amount are written before the request starts, so the record
        ' stored after approval carries them next to the approval data.
        fDadosTransacao.pbControleOrigem = fCondicaoPgto.Controle
        fDadosTransacao.pbValor = fCondicaoPgto.Valor
#End Region

#Region "Pede a modalidade de pagamento caso não tenha o Tipo Cartão - Type: Integer"
        ' Only debit ("2"/"02") and credit ("3"/"03") skip this menu. Any other value, including
        ' store credit "4"/"04", makes the operator pick the modality. The picked value replaces
        ' fCondicaoPgto.TipoCartao.
        If fCondicaoPgto.TipoCartao <> "2" And fCondicaoPgto.TipoCartao <> "02" And fCondicaoPgto.TipoCartao <> "3" And fCondicaoPgto.TipoCartao <> "03" Then
            ' Menu entries use "code:label" form and are separated by semicolons.
            Dim lS As String = "02:Cartão de Débito;03:Cartão de Crédito;04:Crediário"

            ' Split on ";" gives three entries here.
            Dim lListaPagamento() As String = Split(lS, ";")

            Dim lFrm As New frmTEFMenu
            lFrm.Combo1.Items.Clear()

            ' Blank entries are skipped, so an empty segment from an extra separator adds no menu
            ' item.
            For I As Integer = 0 To UBound(lListaPagamento)
                If Trim(lListaPagamento(I)) <> "" Then lFrm.Combo1.Items.Add(lListaPagamento(I))
            Next
            ' The first entry, debit, is preselected.
            lFrm.Combo1.SelectedIndex = 0
            lFrm.lblTitulo.Text = "Selecione a forma de pagamento"
            ' The dialog gets this instance as its origin. After it closes, pbBuffer and
            ' pbContinua are read as its result.
            lFrm.pbFormOrigem = Me
            lFrm.cmdAnterior.Visible = False
            lFrm.ShowDialog()

            ' An abort returns before authentication and before the lock flag is set, so nothing
            ' is sent to the library.
            If pbContinua Then Return False

            ' The menu result replaces the card type that selects the payment branch below.
            fCondicaoPgto.TipoCartao = pbBuffer

        End If


#End Region

#Region "Autentica o Pdv e solicita o login do operador - Realiza a autenticação do ponto de venda no CapptaGpPlus"
        ' Authentication happens only after the modality is known. If it fails, Comando returns
        ' before the date, time and lock flag are touched.
        If Autenticar() = False Then
            Return False
        End If
#End Region

#Region "Salva a data e horário da transação"
        ' Date and time are taken right before the request, so they match the moment the payment
        ' started; GravaArquivo receives both.
        fTEFDataFiscal = Format(Today(), "yyyyMMdd")
        fTEFHorario = Format(TimeOfDay, "HHmmss")
#End Region

#Region "Faz o pedido de pagamento no modelo selecionado - DÉBITO OU CRÉDITO"
        ' Stays True while the payment is being started and iterated. Each failure below clears
        ' it before returning.
        Geral.glTEFBloquear = True

        ' The three type checks are separate Ifs. Each accepts the one-digit or two-digit form,
        ' and at most one can match a given value.
        If fCondicaoPgto.TipoCartao = "2" Or fCondicaoPgto.TipoCartao = "02" Then 'DÉBITO
            If PagamentoDebito(fCondicaoPgto.Valor) = False Then
                Geral.glTEFBloquear = False

                Return False
            End If
        End If

        If fCondicaoPgto.TipoCartao = "3" Or fCondicaoPgto.TipoCartao = "03" Then 'CRÉDITO
            ' Installment type 2 by default. It becomes 1 when the condition name contains
            ' "ADMINISTRADORA" in any letter case, because the name is upper-cased before InStr;
            ' for example "Parcelado administradora" gives 1.
            Dim lTipoParcela As Integer = 2
            If InStr(UCase(fCondicaoPgto.Nome), "ADMINISTRADORA") > 0 Then lTipoParcela = 1

            Dim lParcelada As Boolean = False
            ' Only more than one installment counts as an installment sale. With 1 or 0 the
            ' request is marked non-installment, but the count is still passed as it is.
            If fCondicaoPgto.QuantidadeParcelas > 1 Then lParcelada = True

            ' For example, Valor 300, QuantidadeParcelas 3 and a name containing "Administradora"
            ' call PagamentoCredito(300, True, 1, 3).
            If PagamentoCredito(fCondicaoPgto.Valor, lParcelada, lTipoParcela, fCondicaoPgto.QuantidadeParcelas) = False Then
                Geral.glTEFBloquear = False

                Return False
            End If
        End If

        If fCondicaoPgto.TipoCartao = "4" Or fCondicaoPgto.TipoCartao = "04" Then 'CREDIÁRIO
            ' Store credit passes only the amount and installment count; it has no
            ' installment-type setting.
            If PagamentoCrediario(fCondicaoPgto.Valor, fCondicaoPgto.QuantidadeParcelas) = False Then
                Geral.glTEFBloquear = False

                Return False
            End If
        End If
#End Region

#Region "Envia os dados para o TEF - Vai direcionar a transação ao TEF CAPPTA"
        ' The iteration loop runs after any of the branches above. A refusal returns False and
        ' clears the lock flag, like the start failures.
        If IterarOperacaoTef() = False Then
            Geral.glTEFBloquear = False

            Return False
        End If
#End Region

#Region "Carrega os dados da transação"
        ' The result is stored and the receipt file written only when both the customer and
        ' merchant copies are non-blank. Otherwise Comando still returns True and stores nothing.
        If Trim(fDadosTransacao.pbPrimeiraVia) <> "" And Trim(fDadosTransacao.pbSegundaVia) <> "" Then
            fTEFOrigem.GravaArquivo(fCondicaoPgto.Controle, fTEFDataFiscal, fTEFHorario)
            fTEFOrigem.DadosTransacaoAdiciona(fDadosTransacao)
        End If
#End Region

        ' The lock flag is cleared on the success path too.
        Geral.glTEFBloquear = False

        Return True
    End Function

    ''' <summary>
    ''' Starts a debit request for the amount. True only means the library accepted the start;
    ''' approval or refusal comes later from IterarOperacaoTef. The failure message does not show
    ''' the code.
    ''' </summary>
    Private Function PagamentoDebito(ByVal byValor As Double) As Boolean
        Dim lErroCodigo As Integer = fCappta.PagamentoDebito(byValor)

        If lErroCodigo <> 0 Then
            Call MsgBoxNovo("Não foi possível realizar a operação.", "TEF Cappta", frmMensagem.TipoMensagem.MensagemOk, 1)

            PagamentoDebito = False
        Else
            PagamentoDebito = True
        End If
    End Function

    ''' <summary>
    ''' Defaults are an installment sale, installment type 2 and one installment. Comando always
    ''' passes all three values explicitly.
    ''' </summary>
    Private Function PagamentoCredito(ByVal byValor As Double, Optional ByVal byTransacaoParcelada As Boolean = True, Optional ByVal byTipoParcelamento As Integer = 2, Optional ByVal byQuantidadeParcelas As Integer = 1) As Boolean
        ' The installment details go to the library in a DetalhesCredito object together with the
        ' amount.
        Dim lParcela As IDetalhesCredito = New DetalhesCredito
        lParcela.QuantidadeParcelas = byQuantidadeParcelas
        lParcela.TipoParcelamento = byTipoParcelamento
        lParcela.TransacaoParcelada = byTransacaoParcelada
        Dim lErroCodigo As Integer = fCappta.PagamentoCredito(byValor, lParcela)

        If lErroCodigo <> 0 Then
            Call MsgBoxNovo("Não foi possível realizar a operação.", "TEF Cappta", frmMensagem.TipoMensagem.MensagemOk, 1)

            PagamentoCredito = False
        Else
            PagamentoCredito = True
        End If
    End Function

    ''' <summary>
    ''' Starts a store-credit request with the amount and installment count in a DetalhesCrediario
    ''' object. As with the other starts, True only means the request was accepted.
    ''' </summary>
    Private Function PagamentoCrediario(ByVal byValor As Double, Optional ByVal byQuantidadeParcelas As Integer = 1) As Boolean
        Dim lParcela As IDetalhesCrediario = New DetalhesCrediario
        lParcela.QuantidadeParcelas = byQuantidadeParcelas
        Dim lErroCodigo As Integer = fCappta.PagamentoCrediario(byValor, lParcela)

        If lErroCodigo <> 0 Then
            Call MsgBoxNovo("Não foi possível realizar a operação.", "TEF Cappta", frmMensagem.TipoMensagem.MensagemOk, 1)

            PagamentoCrediario = False
        Else
            PagamentoCrediario = True
        End If
    End Function

    ''' <summary>
    ''' Polls the library one step at a time until a step is an approval or a refusal. Along the way
    ''' it shows messages, asks the operator for requested values and answers pending-transaction
    ''' lists. It returns True only on approval, after filling the transaction record; on refusal it
    ''' shows the reason and returns False.
    ''' </summary>
    Public Function IterarOperacaoTef() As Boolean
        Dim lIteracaoTef As IIteracaoTef

        Do
            ' Each call returns the next step. The type checks below are independent Ifs, so a
            ' step matching none of them is skipped and the loop polls again.
            lIteracaoTef = fCappta.IterarOperacaoTef()

            If TypeOf lIteracaoTef Is IMensagem Then
                Dim lMensagem = DirectCast(lIteracaoTef, IMensagem)

                ' Only the description is shown. The other TEFSetaMensagem arguments are fixed.
                Call TEFSetaMensagem(lMensagem.Descricao, False, "", "")
            End If

            If TypeOf lIteracaoTef Is IRequisicaoParametro Then
                Dim lParametro = DirectCast(lIteracaoTef, IRequisicaoParametro)

                ' A new input form is built for each request, titled with the library's prompt.
                Dim lFrm As New frmTEFLeCampo
                lFrm.lblTitulo.Text = lParametro.Mensagem
                lFrm.pbOrigem = Me
                lFrm.cmdAnterior.Visible = False
                lFrm.ShowDialog()

                ' On confirm, the typed text is sent with action 1. On abort, an empty value is
                ' sent with action 2. The loop goes on either way, and the library's next step
                ' decides how the operation ends.
                If pbContinua = 0 Then
                    fCappta.EnviarParametro(pbBuffer, 1)
                Else
                    fCappta.EnviarParametro("", 2)
                End If
            End If

            If TypeOf lIteracaoTef Is IRespostaTransacaoPendente Then
                Dim lRespostaTransacaoPendente = DirectCast(lIteracaoTef, IRespostaTransacaoPendente)

                ' Pending transactions are only written to the console, five lines each: control
                ' number, brand, acquirer, amount and authorization time.
                For Each lTransacaoPendente In lRespostaTransacaoPendente.ListaTransacoesPendentes
                    Console.WriteLine(lTransacaoPendente.NumeroControle)
                    Console.WriteLine(lTransacaoPendente.NomeBandeiraCartao)
                    Console.WriteLine(lTransacaoPendente.NomeAdquirente)
                    Console.WriteLine(lTransacaoPendente.Valor)
                    Console.WriteLine(lTransacaoPendente.DataHoraAutorizacao)
                Next

                ' One answer of "2" with action 1 is sent for the whole list, not one per item.
                fCappta.EnviarParametro("2", 1)
            End If
        Loop While PagamentoFinalizado(lIteracaoTef) = False

        ' Approval branch: copies the library's response into the shared record.
        If TypeOf lIteracaoTef Is IRespostaOperacaoAprovada Then
            Dim lRespostaOperacaoAprovada = DirectCast(lIteracaoTef, IRespostaOperacaoAprovada)
            ' The acquirer NSU is preferred. When it is empty the TEF NSU is used; for example an
            ' empty acquirer NSU with TEF NSU "123" stores "123".
            If lRespostaOperacaoAprovada.NsuAdquirente <> "" Then
                fDadosTransacao.pbNSU = lRespostaOperacaoAprovada.NsuAdquirente
            Else
                fDadosTransacao.pbNSU = lRespostaOperacaoAprovada.NsuTef
            End If
            ' Field mapping as used by the rest of the program: the acquirer authorization code
            ' goes to pbNSUAutorizador, the affiliation number to pbNumeroLogico and the acquirer
            ' name to pbCodigoAutorizadora.
            fDadosTransacao.pbNSUAutorizador = lRespostaOperacaoAprovada.CodigoAutorizacaoAdquirente
            fDadosTransacao.pbCodigoBandeira = lRespostaOperacaoAprovada.CodigoBandeiraCartao
            fDadosTransacao.pbNomeBandeira = lRespostaOperacaoAprovada.NomeBandeiraCartao
            fDadosTransacao.pbNumeroParcelas = lRespostaOperacaoAprovada.QuantidadeParcelas
            fDadosTransacao.pbDataHoraTransacao = lRespostaOperacaoAprovada.DataHoraAutorizacao
            ' The customer receipt is the first copy and the merchant receipt the second. Comando
            ' and CancelarPagamento store the result only when both are non-blank.
            fDadosTransacao.pbPrimeiraVia = lRespostaOperacaoAprovada.CupomCliente
            fDadosTransacao.pbSegundaVia = lRespostaOperacaoAprovada.CupomLojista
            fDadosTransacao.pbNumeroLogico = lRespostaOperacaoAprovada.NumeroAfiliacao
            fDadosTransacao.pbNumeroControle = lRespostaOperacaoAprovada.NumeroControle
            fDadosTransacao.pbCodigoAutorizadora = lRespostaOperacaoAprovada.NomeAdquirente
            ' Store credit (4) is recorded with the same modality name as credit.
            Select Case fCondicaoPgto.TipoCartao
                ' The card type is compared with numbers here, so "2" and "02" reach the same
                ' Case. A type other than 2, 3 or 4 leaves pbNomeModalidade as it was.
                Case 2
                    fDadosTransacao.pbNomeModalidade = "DEBITO"
                Case 3
                    fDadosTransacao.pbNomeModalidade = "CREDITO"
                Case 4
                    fDadosTransacao.pbNomeModalidade = "CREDITO"
            End Select


#Region "Código de Bandeiras para NFCe (0 a 2 dígitos)"
            ' Converts the library's card-brand code into the two-digit brand code kept for the
            ' NFC-e. Several library codes can share one NFC-e code.
            Select Case lRespostaOperacaoAprovada.CodigoBandeiraCartao
                Case "250" '"VISA"
                    fDadosTransacao.pbBandeiraNFCe = "01"
                Case "125" '"MASTERCARD"
                    fDadosTransacao.pbBandeiraNFCe = "02"
                Case "9" '"AMEX"
                    fDadosTransacao.pbBandeiraNFCe = "03"
                Case "207", "208" '"SOROCRED"
                    fDadosTransacao.pbBandeiraNFCe = "04"
                Case "74" 'Diners
                    fDadosTransacao.pbBandeiraNFCe = "05"
                Case "79", "80", "81", "268", "269" 'Elo
                    fDadosTransacao.pbBandeiraNFCe = "06"
                Case "109" 'Hiper Card
                    fDadosTransacao.pbBandeiraNFCe = "07"
                Case "11", "12", "13" '"AURA"
                    fDadosTransacao.pbBandeiraNFCe = "08"
                Case "39", "40", "41" '"CABAL"
                    fDadosTransacao.pbBandeiraNFCe = "09"
                Case "7", "277", "278", "304", "305" '"ALELO"
                    fDadosTransacao.pbBandeiraNFCe = "10"
                Case "16", "281" '"BANESCARD"
                    fDadosTransacao.pbBandeiraNFCe = "11"
                Case "42" '"CALCARD"
                    fDadosTransacao.pbBandeiraNFCe = "12"
                Case "265" '"CREDZ"
                    fDadosTransacao.pbBandeiraNFCe = "13"
                Case "103", "302", "303" '"GOODCARD"
                    fDadosTransacao.pbBandeiraNFCe = "15"
                Case "106" '"GREENCARD"
                    fDadosTransacao.pbBandeiraNFCe = "16"
                Case "109", "289" '"HIPER"
                    fDadosTransacao.pbBandeiraNFCe = "17"
                Case "123" '"MAIS!"
                    fDadosTransacao.pbBandeiraNFCe = "19"
                Case "169", "298", "299", "300", "301" '"POLICARD"
                    fDadosTransacao.pbBandeiraNFCe = "21"
                Case "202", "203", "259", "267" '"SODEXO"
                    fDadosTransacao.pbBandeiraNFCe = "23"
                Case "239", "296" '"VALECARD"
                    fDadosTransacao.pbBandeiraNFCe = "24"
                Case "247", "263" '"VEROCHEQUE"
                    fDadosTransacao.pbBandeiraNFCe = "25"
                Case "253", "254", "255", "256" '"VR"
                    fDadosTransacao.pbBandeiraNFCe = "26"
                Case "221", "222", "223", "276" '"TICKET"
                    fDadosTransacao.pbBandeiraNFCe = "27"
                ' Any brand code not listed above, including an empty one, is recorded as "99".
                Case Else
                    fDadosTransacao.pbBandeiraNFCe = "99"
            End Select

#End Region

            ' The NFC-e authorization number reuses the NSU chosen above.
            fDadosTransacao.pbNumeroAutorizacaoNFCe = fDadosTransacao.pbNSU

            IterarOperacaoTef = True
        ElseIf TypeOf lIteracaoTef Is IRespostaOperacaoRecusada Then
            ' A refusal shows its reason code and text in one message, then the function returns
            ' False.
            Dim lRespostaOperacaoRecusada As IRespostaOperacaoRecusada = lIteracaoTef

            Call MsgBoxNovo(lRespostaOperacaoRecusada.CodigoMotivo & " - " & lRespostaOperacaoRecusada.Motivo, "TEF Cappta", frmMensagem.TipoMensagem.MensagemOk, 1)

            IterarOperacaoTef = False
        End If
    End Function

    ''' <summary>
    ''' True when the step is an approval or a refusal, the two outcomes that end the loop. No
    ''' return type is declared, so the Boolean comes back as Object and the loop compares it with
    ''' False.
    ''' </summary>
    Public Function PagamentoFinalizado(ByVal iteracaoTef As IIteracaoTef)
        Return TypeOf iteracaoTef Is IRespostaOperacaoAprovada Or TypeOf iteracaoTef Is IRespostaOperacaoRecusada
    End Function

    ''' <summary>
    ''' Confirms pending payments by calling FinalizaTransacao with 1 and True.
    ''' </summary>
    Public Function FinalizaTransacaoSiTefInterativo() As Boolean
        Return Me.FinalizaTransacao(1, True)
    End Function

    ''' <summary>
    ''' A byConfirmar of 0 undoes the pending payments; any other value confirms them. Both paths go
    ''' through the same client that ran the payments, and a nonzero code gives a generic message
    ''' and False.
    ''' </summary>
    Public Function FinalizaTransacao(ByVal byConfirmar As Integer, ByVal byUltimaTransacao As Boolean) As Boolean
        Dim lErroCodigo As Integer

        If byConfirmar = 0 Then
            lErroCodigo = fCappta.DesfazerPagamentos()
        Else
            lErroCodigo = fCappta.ConfirmarPagamentos()
        End If

        If lErroCodigo <> 0 Then
            Call MsgBoxNovo("Não foi possível finalizar o pagamento", "TEF Cappta", frmMensagem.TipoMensagem.MensagemOk, 1)

            FinalizaTransacao = False
        Else
            FinalizaTransacao = True
        End If
    End Function

    ''' <summary>
    ''' Asks for the reprint kind and the copies, authenticates, starts the reprint and runs the
    ''' same iteration loop as a payment. Any abort, blank identifier, unknown choice, library error
    ''' or refusal returns False.
    ''' </summary>
    Public Function Reimprimir() As Boolean
        Dim lTipoReimpressao As String

        ' Reprint kinds as "code:label"; the code is compared with "01" and "02" below.
        Dim lS As String = "01:Último Comprovante;02:Coprovante Específico"
        Dim lReimpressaoPagamento() As String = Split(lS, ";")
        Dim lFrm As New frmTEFMenu
        lFrm.Combo1.Items.Clear()

        For I As Integer = 0 To UBound(lReimpressaoPagamento)
            If Trim(lReimpressaoPagamento(I)) <> "" Then lFrm.Combo1.Items.Add(lReimpressaoPagamento(I))
        Next
        lFrm.Combo1.SelectedIndex = 0
        lFrm.lblTitulo.Text = "Reimprimir"
        lFrm.pbFormOrigem = Me
        lFrm.cmdAnterior.Visible = False
        lFrm.ShowDialog()

        ' An abort here ends before the second menu and before authentication.
        If pbContinua Then Return False

        lTipoReimpressao = pbBuffer

        Dim lTipoVia As String

        ' Copy options: 1 all copies, 2 customer, 3 merchant. The chosen code is later passed as
        ' the copy type.
        Dim lOpcoesVia As String = "1:Todas as vias;2:Via do cliente;3:Via do lojista"
        Dim lReimpressaoVia() As String = Split(lOpcoesVia, ";")
        ' A new menu form is built for the second choice instead of reusing the closed one.
        lFrm = New frmTEFMenu
        lFrm.Combo1.Items.Clear()

        For I As Integer = 0 To UBound(lReimpressaoVia)
            If Trim(lReimpressaoVia(I)) <> "" Then lFrm.Combo1.Items.Add(lReimpressaoVia(I))
        Next
        lFrm.Combo1.SelectedIndex = 0
        lFrm.lblTitulo.Text = "Tipos de Vias para Reimpressão"
        lFrm.pbFormOrigem = Me
        lFrm.cmdAnterior.Visible = False
        lFrm.ShowDialog()

        If pbContinua Then Return False
        lTipoVia = pbBuffer

        ' Authentication runs only after both choices are made, so an abort never reaches the
        ' library.
        If Autenticar() = False Then
            Return False
        End If

        ' Only "01" and "02" start a reprint. Any other text in pbBuffer returns False with
        ' nothing sent.
        Select Case lTipoReimpressao
            Case "01"
                ' The copy choice is a string and is converted to the Integer parameter; "2"
                ' becomes 2.
                If ReimprimirUltimoCupom(lTipoVia) = False Then
                    Return False
                End If
            Case "02"

                ' A specific reprint needs the payment's unique identifier, typed by the operator.
                Dim lFrm2 As New frmTEFLeCampo
                lFrm2.lblTitulo.Text = "CAPPTA CARTÕES" & vbCrLf & "Digite o identificador único do pagamento a ser reimpresso"
                lFrm2.pbOrigem = Me
                lFrm2.cmdAnterior.Visible = False
                lFrm2.ShowDialog()

                ' Both the confirm and a non-blank entry are required. Otherwise the function
                ' returns False before any reprint is requested.
                If pbContinua = 0 And Trim(pbBuffer) <> "" Then
                    If ReimprimirCupom(pbBuffer, lTipoVia) = False Then
                        Reimprimir = False

                        Exit Function
                    End If

                Else
                    Reimprimir = False
                    Exit Function
                End If
            Case Else
                Reimprimir = False
                Exit Function
        End Select

        ' A reprint is finished by the same iteration loop as a payment. Its result is stored when
        ' either copy is non-empty, and no receipt file is written. It has no payment condition of
        ' its own, so it gets an empty one, as a cancellation does.
        fCondicaoPgto = New TEFCondicaoPgto
        If IterarOperacaoTef() = False Then Return False

        If Trim(fDadosTransacao.pbPrimeiraVia) <> "" Or Trim(fDadosTransacao.pbSegundaVia) <> "" Then
            fTEFOrigem.DadosTransacaoAdiciona(fDadosTransacao)
        End If

        Reimprimir = True
    End Function

    ''' <summary>
    ''' Asks the library to reprint the last receipt for the given copy type. Approval and receipts
    ''' come from the iteration loop run afterwards by Reimprimir.
    ''' </summary>
    Private Function ReimprimirUltimoCupom(Optional ByVal byTipoVia As Integer = 1) As Boolean
        Dim lErroCodigo As Integer = fCappta.ReimprimirUltimoCupom(byTipoVia)

        If lErroCodigo <> 0 Then
            Call MsgBoxNovo("Não foi possível realizar a operação.", "TEF Cappta", frmMensagem.TipoMensagem.MensagemOk, 1)

            ReimprimirUltimoCupom = False
        Else
            ReimprimirUltimoCupom = True
        End If
    End Function

    ''' <summary>
    ''' Asks the library to reprint the receipt of the payment with the given control number, for
    ''' the given copy type.
    ''' </summary>
    Private Function ReimprimirCupom(ByVal byNumeroControle As String, Optional ByVal byTipoVia As Integer = 1) As Boolean
        Dim lErroCodigo As Integer = fCappta.ReimprimirCupom(byNumeroControle, byTipoVia)

        If lErroCodigo <> 0 Then
            Call MsgBoxNovo("Não foi possível realizar a operação.", "TEF Cappta", frmMensagem.TipoMensagem.MensagemOk, 1)

            ReimprimirCupom = False
        Else
            ReimprimirCupom = True
        End If
    End Function

    ''' <summary>
    ''' Cancels a payment. An empty password or control number is asked for in a dialog, password
    ''' first. Either prompt aborted or left blank returns False before authentication.
    ''' </summary>
    Public Function CancelarPagamento(ByVal byNumeroControle As String, ByVal bySenhaAdministrativa As String) As Boolean
        If bySenhaAdministrativa = "" Then
            Dim lFrm As New frmTEFLeCampo
            lFrm.lblTitulo.Text = "CAPPTA CARTÕES" & vbCrLf & "Digite a senha administrativa"
            lFrm.pbOrigem = Me
            lFrm.cmdAnterior.Visible = False
            lFrm.ShowDialog()

            If pbContinua = 0 And Trim(pbBuffer) <> "" Then
                bySenhaAdministrativa = pbBuffer
            Else
                CancelarPagamento = False
                Exit Function
            End If
        End If

        If byNumeroControle = "" Then
            Dim lFrm As New frmTEFLeCampo
            lFrm.lblTitulo.Text = "CAPPTA CARTÕES" & vbCrLf & "Digite o identificador único do pagamento a ser cancelado"
            lFrm.pbOrigem = Me
            lFrm.cmdAnterior.Visible = False
            lFrm.ShowDialog()

            If pbContinua = 0 And Trim(pbBuffer) <> "" Then
                byNumeroControle = pbBuffer
            Else
                CancelarPagamento = False
                Exit Function
            End If
        End If

        ' Authentication runs only after both inputs are known.
        If Autenticar() = False Then
            Return False
        End If

        ' Cancellation has no sale condition, so a new empty one is given the fixed control
        ' "999999999". That value goes on the record as the origin control and into GravaArquivo.
        fCondicaoPgto = New TEFCondicaoPgto
        fCondicaoPgto.Controle = "999999999"

        fDadosTransacao.pbControleOrigem = fCondicaoPgto.Controle

        ' Same date and time capture as Comando, taken before the cancellation request.
        fTEFDataFiscal = Format(Today(), "yyyyMMdd")
        fTEFHorario = Format(TimeOfDay, "HHmmss")

        ' The control number of the payment being cancelled is kept on the record, apart from the
        ' NSU the approval writes.
        fDadosTransacao.pbNumeroControleCancelamento = byNumeroControle

        ' Password first, then control number.
        Dim lErroCodigo As Integer = fCappta.CancelarPagamento(bySenhaAdministrativa, byNumeroControle)

        If lErroCodigo <> 0 Then
            ' Unlike the other failure messages, this one includes the numeric code and passes 4
            ' as the last argument.
            Call MsgBoxNovo("Não foi possível iniciar a operação. Código de erro " & lErroCodigo, "TEF Cappta", frmMensagem.TipoMensagem.MensagemOk, 4)

            CancelarPagamento = False
            Exit Function
        End If

        ' The cancellation ends through the same loop as a payment. A refusal returns False.
        If IterarOperacaoTef() = False Then Return False


        ' As in Comando, the result is stored and the file written only when both receipt copies
        ' are non-blank.
        If Trim(fDadosTransacao.pbPrimeiraVia) <> "" And Trim(fDadosTransacao.pbSegundaVia) <> "" Then
            fTEFOrigem.GravaArquivo(fCondicaoPgto.Controle, fTEFDataFiscal, fTEFHorario)
            fTEFOrigem.DadosTransacaoAdiciona(fDadosTransacao)
        End If

        CancelarPagamento = True
    End Function

    ''' <summary>
    ''' Passes the card count straight to the library without authenticating first. A nonzero code
    ''' is shown with the number and gives False.
    ''' </summary>
    Public Function IniciarMultiCartoes(ByVal byQuantidade As Integer) As Boolean
        Dim lErroCodigo As Integer = fCappta.IniciarMultiCartoes(byQuantidade)

        If lErroCodigo <> 0 Then
            Call MsgBoxNovo("Não foi possível iniciar a operação. Código de erro " & lErroCodigo, "TEF Cappta", frmMensagem.TipoMensagem.MensagemOk, 1)

            IniciarMultiCartoes = False
        Else
            IniciarMultiCartoes = True
        End If
    End Function

    ''' <summary>
    ''' Authenticates, then asks the library for one kind of pinpad input and returns the library's
    ''' answer as it is. A failed authentication returns "" without asking.
    ''' </summary>
    Public Function RequisicaoInformacaoPinpad(ByVal byTipoInformacao As RequisicaoInformacaoPinpadTipoInformacao) As String
        If Autenticar() = False Then Return ""

        ' The enum value below is assigned as the requested information type.
        Dim lRequisicao As IRequisicaoInformacaoPinpad = New RequisicaoInformacaoPinpad

        lRequisicao.TipoInformacaoPinpad = byTipoInformacao

        Return fCappta.SolicitarInformacoesPinpad(lRequisicao)
    End Function

    ''' <summary>
    ''' Kinds of data the pinpad can be asked for. The numeric values are passed on through
    ''' TipoInformacaoPinpad.
    ''' </summary>
    Public Enum RequisicaoInformacaoPinpadTipoInformacao
        Cpf = 1
        Telefone_Celular = 2
        Senha = 3
    End Enum

    ''' <summary>
    ''' Returns the message text for library return codes 0 to 10 and 14. Codes 11 to 13 and any
    ''' other value give "", and Autenticar shows that text after the code.
    ''' </summary>
    Public Function PossiveisCodigosDeRetorno(ByVal byCodigo As Integer) As String

        Dim lMensagem As String = ""
        Select Case byCodigo
            Case 0
                lMensagem = "Sucesso"
            Case 1
                lMensagem = "Não autenticado/Alguma das informações fornecidas para autenticação não é válida"
            Case 2
                lMensagem = "CapptaGpPlus está sendo inicializado"
            Case 3
                lMensagem = "Formato da requisição recebida pelo CapptaGpPlus é inválido"
            Case 4
                lMensagem = "Operação cancelada pelo operador"
            Case 5
                lMensagem = "Pagamento não autorizado/pendente/não encontrado"
            Case 6
                lMensagem = "Pagamento ou cancelamento negados pela rede adquirente ou falta de conexão com internet"
            Case 7
                lMensagem = "Erro interno no CapptaGpPlus"
            Case 8
                lMensagem = "Erro na comunicação entre a CappAPI e o CapptaGpPlus"
            Case 9
                lMensagem = "Ocorre quando qualquer operação é realizada sem que se tenha finalizado o último pagamento"
            Case 10
                lMensagem = "Uma reimpressão ou cancelamento foi executada dentro de uma sessão multi-cartões"
            Case 14
                lMensagem = "Valor digitado no pinpad é inválido."
            Case Else

        End Select

        Return lMensagem

    End Function
    ''' <summary>
    ''' Returns the brand name for a trimmed library brand code, for example " 250 " is trimmed to
    ''' "250" before matching. Codes not listed, such as 258 or 264, return "".
    ''' </summary>
    Private Function TabelaBandeira(ByVal byCodigoBandeira As String) As String
        byCodigoBandeira = Trim(byCodigoBandeira)
        Select Case Trim(byCodigoBandeira)
            Case "1" '"ABN"
                Return "ABN"
            Case "2" '"ABRAPETITE"
                Return "ABRAPETITE"
            Case "3" '"ACC-CARD"
                Return "ACC-CARD"
            Case "4" '"ACEITO"
                Return "ACEITO"
            Case "5" '"ACSP"
                Return "ACSP"
            Case "6" '"AGIPLAN"
                Return "AGIPLAN"
            Case "7" '"ALELO"
                Return "ALELO"
            Case "8" '"AMAZONIA CELULAR"
                Return "AMAZONIA CELULAR"
            Case "9" '"AMEX"
                Return "AMEX"
            Case "10" '"ASCARD"
                Return "ASCARD"
            Case "11" '"AURA"
                Return "AURA"
            Case "12" '"AURA BERGAMAIS"
                Return "AURA BERGAMAIS"
            Case "13" '"AURA FNAC"
                Return "AURA FNAC"
            Case "14" '"AVISTA"
                Return "AVISTA"
            Case "15" '"BANCRED"
                Return "BANCRED"
            Case "16" '"BANESCARD"
                Return "BANESCARD"
            Case "17" '"BANESE CARD"
                Return "BANESE CARD"
            Case "18" '"BANESTIK"
                Return "BANESTIK"
            Case "19" '"BANKCARD"
                Return "BANKCARD"
            Case "20" '"BANKTEC"
                Return "BANKTEC"
            Case "21" '"BANPARA"
                Return "BANPARA"
            Case "22" '"BANQUET"
                Return "BANQUET"
            Case "23" '"BANQUET SMART"
                Return "BANQUET SMART"
            Case "24" '"BANRICOMPRAS"
                Return "BANRICOMPRAS"
            Case "25" '"BANRISUL"
                Return "BANRISUL"
            Case "26" '"BANRISUL ALIMENTACAO"
                Return "BANRISUL ALIMENTACAO"
            Case "27" '"BANRISUL COMBUSTIVEL"
                Return "BANRISUL COMBUSTIVEL"
            Case "28" '"BASECARD"
                Return "BASECARD"
            Case "29" '"BEM"
                Return "BEM"
            Case "30" '"BIGCARD"
                Return "BIGCARD"
            Case "31" '"BLACKHAWK"
                Return "BLACKHAWK"
            Case "32" '"BNB CLUBE"
                Return "BNB CLUBE"
            Case "33" '"BNDES"
                Return "BNDES"
            Case "34" '"BONUS"
                Return "BONUS"
            Case "35" '"BRADESCO"
                Return "BRADESCO"
            Case "36" '"BRASILCARD"
                Return "BRASILCARD"
            Case "37" '"BRT FIXA"
                Return "BRT FIXA"
            Case "38" '"BRTELECOM"
                Return "BRTELECOM"
            Case "39" '"CABAL CRED"
                Return "CABAL CRED"
            Case "40" '"CABAL DEB"
                Return "CABAL DEB"
            Case "41" '"CABAL VALE"
                Return "CABAL VALE"
            Case "42" '"CALCARD"
                Return "CALCARD"
            Case "43" '"CARDCO"
                Return "CARDCO"
            Case "44" '"CARTAO BRINQUEDO"
                Return "CARTAO BRINQUEDO"
            Case "45" '"CARTAO MAMAE"
                Return "CARTAO MAMAE"
            Case "46" '"CARTAO NATAL"
                Return "CARTAO NATAL"
            Case "47" '"CB-BANCO DO BRASIL"
                Return "CB-BANCO DO BRASIL"
            Case "48" '"CB-BRADESCO"
                Return "CB-BRADESCO"
            Case "49" '"CB-CITIBANK"
                Return "CB-CITIBANK"
            Case "50" '"CB-HSBC"
                Return "CB-HSBC"
            Case "51" '"CB-UNIBANCO"
                Return "CB-UNIBANCO"
            Case "52" '"CELULAR"
                Return "CELULAR"
            Case "53" '"CHECKCHECK"
                Return "CHECKCHECK"
            Case "54" '"CHEQUE ELETRONICO"
                Return "CHEQUE ELETRONICO"
            Case "55" '"CHEQUEPRE"
                Return "CHEQUEPRE"
            Case "56" '"CIELO"
                Return "CIELO"
            Case "57" '"CLARO"
                Return "CLARO"
            Case "58" '"CLARO OFF-LINE"
                Return "CLARO OFF-LINE"
            Case "59" '"COLABORADOR"
                Return "COLABORADOR"
            Case "60" '"COM VOCE"
                Return "COM VOCE"
            Case "61" '"COMPROCARD"
                Return "COMPROCARD"
            Case "62" '"CONSTRUCARD"
                Return "CONSTRUCARD"
            Case "63" '"CONVCARD"
                Return "CONVCARD"
            Case "64" '"COOPERCRED VALE"
                Return "COOPERCRED VALE"
            Case "65" '"CPF"
                Return "CPF"
            Case "66" '"CREDI-SHOP"
                Return "CREDI-SHOP"
            Case "67" '"CREDITEM"
                Return "CREDITEM"
            Case "68" '"CREDPAR"
                Return "CREDPAR"
            Case "69" '"CREDSYSTEM"
                Return "CREDSYSTEM"
            Case "70" '"CTBC-CELULAR"
                Return "CTBC-CELULAR"
            Case "71" '"CTBC-FIXO"
                Return "CTBC-FIXO"
            Case "72" '"DACASA"
                Return "DACASA"
            Case "73" '"DIAMANTE"
                Return "DIAMANTE"
            Case "74" '"DINERS"
                Return "DINERS"
            Case "75" '"DMCARD"
                Return "DMCARD"
            Case "76" '"ECXCARD"
                Return "ECXCARD"
            Case "77" '"ELAVON"
                Return "ELAVON"
            Case "78" '"ELECTRON"
                Return "ELECTRON"
            Case "79" '"ELO CREDITO"
                Return "ELO CREDITO"
            Case "80" '"ELO DEBITO"
                Return "ELO DEBITO"
            Case "81" '"ELO VOUCHER"
                Return "ELO VOUCHER"
            Case "82" '"EMBRATEL"
                Return "EMBRATEL"
            Case "83" '"EMBRATEL LIVRE ONLINE"
                Return "EMBRATEL LIVRE ONLINE"
            Case "84" '"EPAY"
                Return "EPAY"
            Case "85" '"EPAY SEGUROS"
                Return "EPAY SEGUROS"
            Case "86" '"EPHARMA"
                Return "EPHARMA"
            Case "87" '"EPHARMA BALCAO"
                Return "EPHARMA BALCAO"
            Case "88" '"EVANGELICO"
                Return "EVANGELICO"
            Case "89" '"FACIL"
                Return "FACIL"
            Case "90" '"FACIL_LOSANGO"
                Return "FACIL_LOSANGO"
            Case "91" '"FAI"
                Return "FAI"
            Case "92" '"FALA FACIL"
                Return "FALA FACIL"
            Case "93" '"FANCARD"
                Return "FANCARD"
            Case "94" '"FARMASEG"
                Return "FARMASEG"
            Case "95" '"FIC"
                Return "FIC"
            Case "96" '"FININVEST"
                Return "FININVEST"
            Case "97" '"FLEXMED"
                Return "FLEXMED"
            Case "98" '"FORTBRASIL"
                Return "FORTBRASIL"
            Case "99" '"FUNCIONAL CARD"
                Return "FUNCIONAL CARD"
            Case "100" '"GETNET"
                Return "GETNET"
            Case "101" '"GIVEX"
                Return "GIVEX"
            Case "102" '"GOIASCARD"
                Return "GOIASCARD"
            Case "103" '"GOODCARD"
                Return "GOODCARD"
            Case "104" '"GOODMED"
                Return "GOODMED"
            Case "105" '"GOODVALE"
                Return "GOODVALE"
            Case "106" '"GREENCARD"
                Return "GREENCARD"
            Case "107" '"GYNCARD"
                Return "GYNCARD"
            Case "108" '"HAPPY CARD"
                Return "HAPPY CARD"
            Case "109" '"HIPERCARD"
                Return "HIPERCARD"
            Case "110" '"IBI"
                Return "IBI"
            Case "111" '"IBICARD"
                Return "IBICARD"
            Case "112" '"IBIPL"
                Return "IBIPL"
            Case "113" '"INCOMM"
                Return "INCOMM"
            Case "114" '"INFOCARDS"
                Return "INFOCARDS"
            Case "115" '"ITAU"
                Return "ITAU"
            Case "116" '"ITAU-MOBILE"
                Return "ITAU-MOBILE"
            Case "117" '"J.C.B."
                Return "J.C.B."
            Case "118" '"JETPARCARD"
                Return "JETPARCARD"
            Case "119" '"LEADER CARD"
                Return "LEADER CARD"
            Case "120" '"LOJISTA"
                Return "LOJISTA"
            Case "121" '"LOSANGO"
                Return "LOSANGO"
            Case "122" '"MAESTRO"
                Return "MAESTRO"
            Case "123" '"MAIS!"
                Return "MAIS!"
            Case "124" '"MARISA"
                Return "MARISA"
            Case "125" '"MASTERCARD"
                Return "MASTERCARD"
            Case "126" '"MAXICRED"
                Return "MAXICRED"
            Case "127" '"MEDCHEQUE"
                Return "MEDCHEQUE"
            Case "128" '"MINASCRED"
                Return "MINASCRED"
            Case "129" '"MULTIALIMENTACAO"
                Return "MULTIALIMENTACAO"
            Case "130" '"MULTIALIMENTACAO BEN"
                Return "MULTIALIMENTACAO BEN"
            Case "131" '"MULTIBENEFICIO"
                Return "MULTIBENEFICIO"
            Case "132" '"MULTIBENEFICIOS"
                Return "MULTIBENEFICIOS"
            Case "133" '"MULTICASH"
                Return "MULTICASH"
            Case "134" '"MULTICESTABASICA"
                Return "MULTICESTABASICA"
            Case "135" '"MULTICHEQUE"
                Return "MULTICHEQUE"
            Case "136" '"MULTICHEQUE ANTIGO"
                Return "MULTICHEQUE ANTIGO"
            Case "137" '"MULTICHEQUE BEN"
                Return "MULTICHEQUE BEN"
            Case "138" '"MULTICOMBUSTIVEL"
                Return "MULTICOMBUSTIVEL"
            Case "139" '"MULTICULTURA"
                Return "MULTICULTURA"
            Case "140" '"MULTIEMPRESARIAL"
                Return "MULTIEMPRESARIAL"
            Case "141" '"MULTIFARMA"
                Return "MULTIFARMA"
            Case "142" '"MULTIREFEICAO"
                Return "MULTIREFEICAO"
            Case "143" '"MURY"
                Return "MURY"
            Case "144" '"NBC"
                Return "NBC"
            Case "145" '"NEUS"
                Return "NEUS"
            Case "146" '"NEXTEL"
                Return "NEXTEL"
            Case "147" '"NOKIA"
                Return "NOKIA"
            Case "148" '"NOVARTIS"
                Return "NOVARTIS"
            Case "149" '"NUTRICARD/BONUSCRED"
                Return "NUTRICARD/BONUSCRED"
            Case "150" '"NUTRICASH"
                Return "NUTRICASH"
            Case "151" '"OBOÉCARD"
                Return "OBOÉCARD"
            Case "152" '"OI"
                Return "OI"
            Case "153" '"OI FIXA"
                Return "OI FIXA"
            Case "154" '"OI OFF"
                Return "OI OFF"
            Case "155" '"ORGCARD CRED"
                Return "ORGCARD CRED"
            Case "156" '"ORGCARD DEB"
                Return "ORGCARD DEB"
            Case "157" '"ORGCARD DVCS"
                Return "ORGCARD DVCS"
            Case "158" '"PAGUE CONTAS VISANET 4.1"
                Return "PAGUE CONTAS VISANET 4.1"
            Case "159" '"PBMGOV"
                Return "PBMGOV"
            Case "160" '"PERSONAL CARD"
                Return "PERSONAL CARD"
            Case "161" '"PHARMASYSTEM"
                Return "PHARMASYSTEM"
            Case "162" '"PL FREECENTER"
                Return "PL FREECENTER"
            Case "163" '"PL GETNET MASTER"
                Return "PL GETNET MASTER"
            Case "164" '"PL GETNET VISA"
                Return "PL GETNET VISA"
            Case "165" '"PL MAGAZINE"
                Return "PL MAGAZINE"
            Case "166" '"PL TESOURA"
                Return "PL TESOURA"
            Case "167" '"PLANVALE"
                Return "PLANVALE"
            Case "168" '"PLANVALE R"
                Return "PLANVALE R"
            Case "169" '"POLICARD"
                Return "POLICARD"
            Case "170" '"PORTALCARD"
                Return "PORTALCARD"
            Case "171" '"POUPCARD"
                Return "POUPCARD"
            Case "172" '"PRATICARD"
                Return "PRATICARD"
            Case "173" '"PREMIACAO"
                Return "PREMIACAO"
            Case "174" '"PREMIUM"
                Return "PREMIUM"
            Case "175" '"PRESENTE"
                Return "PRESENTE"
            Case "176" '"PRESTASERV"
                Return "PRESTASERV"
            Case "177" '"PREVSAUDE"
                Return "PREVSAUDE"
            Case "178" '"PREZUNIC"
                Return "PREZUNIC"
            Case "179" '"PRIVATE LABEL REDECARD"
                Return "PRIVATE LABEL REDECARD"
            Case "180" '"QUALYCARD"
                Return "QUALYCARD"
            Case "181" '"RAINBOW"
                Return "RAINBOW"
            Case "182" '"RANCHO CARD ALIMENTACAO"
                Return "RANCHO CARD ALIMENTACAO"
            Case "183" '"RANCHO CARD CONVENIO"
                Return "RANCHO CARD CONVENIO"
            Case "184" '"REC-FININVEST"
                Return "REC-FININVEST"
            Case "185" '"REDECARD"
                Return "REDECARD"
            Case "186" '"REDESOFTNEX"
                Return "REDESOFTNEX"
            Case "187" '"REDESOFTNEX CONV"
                Return "REDESOFTNEX CONV"
            Case "188" '"REFEISUL"
                Return "REFEISUL"
            Case "189" '"ROSSI"
                Return "ROSSI"
            Case "190" '"SAFRA AMANCO"
                Return "SAFRA AMANCO"
            Case "191" '"SAPORE"
                Return "SAPORE"
            Case "192" '"SENFF"
                Return "SENFF"
            Case "193" '"SERASA"
                Return "SERASA"
            Case "194" '"SERCOMTEL-CELULAR"
                Return "SERCOMTEL-CELULAR"
            Case "195" '"SERCOMTEL-FIXO"
                Return "SERCOMTEL-FIXO"
            Case "196" '"SICREDI CREDITO"
                Return "SICREDI CREDITO"
            Case "197" '"SICREDI DEBITO"
                Return "SICREDI DEBITO"
            Case "198" '"SIFRAGO"
                Return "SIFRAGO"
            Case "199" '"SIMCRED"
                Return "SIMCRED"
            Case "200" '"SISCRED"
                Return "SISCRED"
            Case "201" '"SISTEMA"
                Return "SISTEMA"
            Case "202" '"SODEXO ALIMENTACAO"
                Return "SODEXO ALIMENTACAO"
            Case "203" '"SODEXO REFEICAO"
                Return "SODEXO REFEICAO"
            Case "204" '"SOLLO"
                Return "SOLLO"
            Case "205" '"SOLUCARD"
                Return "SOLUCARD"
            Case "206" '"SOMAR"
                Return "SOMAR"
            Case "207" '"SOROCRED"
                Return "SOROCRED"
            Case "208" '"SOROCRED CREDITO"
                Return "SOROCRED CREDITO"
            Case "209" '"STAFFCARD"
                Return "STAFFCARD"
            Case "210" '"SUPER BONUS"
                Return "SUPER BONUS"
            Case "211" '"SUPERCARD"
                Return "SUPERCARD"
            Case "212" '"SYSDATA"
                Return "SYSDATA"
            Case "213" '"TECBAN"
                Return "TECBAN"
            Case "214" '"TELECHEQUE"
                Return "TELECHEQUE"
            Case "215" '"TELEFONICA"
                Return "TELEFONICA"
            Case "216" '"TELEFONIC-FAMILIA"
                Return "TELEFONIC-FAMILIA"
            Case "217" '"TELEMAR"
                Return "TELEMAR"
            Case "218" '"TELEMIG"
                Return "TELEMIG"
            Case "219" '"TELENET"
                Return "TELENET"
            Case "220" '"TELESP-SUPER 15"
                Return "TELESP-SUPER 15"
            Case "221" '"TICKET ALIMENTAÇÃO"
                Return "TICKET ALIMENTAÇÃO"
            Case "222" '"TICKET CAR"
                Return "TICKET CAR"
            Case "223" '"TICKET RESTAURANTE"
                Return "TICKET RESTAURANTE"
            Case "224" '"TIM"
                Return "TIM"
            Case "225" '"TIM ON-LINE"
                Return "TIM ON-LINE"
            Case "226" '"TIPCARD"
                Return "TIPCARD"
            Case "227" '"TMS"
                Return "TMS"
            Case "228" '"TOKORO"
                Return "TOKORO"
            Case "229" '"TOPCARD"
                Return "TOPCARD"
            Case "230" '"TOPPREMIUM"
                Return "TOPPREMIUM"
            Case "231" '"TRANSCHECK"
                Return "TRANSCHECK"
            Case "232" '"TRICARD"
                Return "TRICARD"
            Case "233" '"TRNCENTRE"
                Return "TRNCENTRE"
            Case "234" '"UNIK"
                Return "UNIK"
            Case "235" '"UNNISA"
                Return "UNNISA"
            Case "236" '"USECRED"
                Return "USECRED"
            Case "237" '"VAELETRONICO"
                Return "VAELETRONICO"
            Case "238" '"VALE MAIS"
                Return "VALE MAIS"
            Case "239" '"VALECARD"
                Return "VALECARD"
            Case "240" '"VALECASH"
                Return "VALECASH"
            Case "241" '"VALEFROTA"
                Return "VALEFROTA"
            Case "242" '"VALEGAS"
                Return "VALEGAS"
            Case "243" '"VALESHOP"
                Return "VALESHOP"
            Case "244" '"VALETIK"
                Return "VALETIK"
            Case "245" '"VEGAS CARD"
                Return "VEGAS CARD"
            Case "246" '"VERDECARD"
                Return "VERDECARD"
            Case "247" '"VEROCHEQUE"
                Return "VEROCHEQUE"
            Case "248" '"VIA FINANCEIRA"
                Return "VIA FINANCEIRA"
            Case "249" '"VIDALINK"
                Return "VIDALINK"
            Case "250" '"VISA"
                Return "VISA"
            Case "251" '"VIVO"
                Return "VIVO"
            Case "252" '"VIVO OFF-LINE"
                Return "VIVO OFF-LINE"
            Case "253" '"VR ALIMENTACAO"
                Return "VR ALIMENTACAO"
            Case "254" '"VR AUTO"
                Return "VR AUTO"
            Case "255" '"VR CULTURA"
                Return "VR CULTURA"
            Case "256" '"VR REFEICAO"
                Return "VR REFEICAO"
            Case "257" '"ZOGBI"
                Return "ZOGBI"
            Case "259" '"SODEXO COMBUSTÍVEL"
                Return "SODEXO COMBUSTÍVEL"
            Case "260" '"ALGORIX"
                Return "ALGORIX"
            Case "261" '"ALGORIX_S"
                Return "ALGORIX_S"
            Case "262" '"SAVS"
                Return "SAVS"
            Case "263" '"VEROCHEQUE CREDITO"
                Return "VEROCHEQUE CREDITO"
            Case "265" '"CREDZ"
                Return "CREDZ"
            Case "266" '"ESPLANADA"
                Return "ESPLANADA"
            Case "267" '"SODEXO"
                Return "SODEXO"
            Case "268" '"ELO REFEICAO"
                Return "ELO REFEICAO"
            Case "269" '"ELO ALIMENTACAO"
                Return "ELO ALIMENTACAO"
            Case "270" '"PBM PADRAO"
                Return "PBM PADRAO"
            Case "271" '"CIELO AUTO"
                Return "CIELO AUTO"
            Case "273" '"BIGCARD DEB"
                Return "BIGCARD DEB"
            Case "276" '"TICKET ALIMENTACAO"
                Return "TICKET ALIMENTACAO"
            Case "277" '"ALELO REFEICAO"
                Return "ALELO REFEICAO"
            Case "278" '"ALELO ALIMENTACAO"
                Return "ALELO ALIMENTACAO"
            Case "279" '"BAHAMAS CRED"
                Return "BAHAMAS CRED"
            Case "280" '"BAHAMAS ALIM"
                Return "BAHAMAS ALIM"
            Case "281" '"BANESCARD DEBITO"
                Return "BANESCARD DEBITO"
            Case "283" '"FLEETCOR"
                Return "FLEETCOR"
            Case "284" '"MAXXCARD"
                Return "MAXXCARD"
            Case "285" '"METTACARD"
                Return "METTACARD"
            Case "286" '"REDE CRED"
                Return "REDE CRED"
            Case "287" '"REDE DEB"
                Return "REDE DEB"
            Case "288" '"REDE VOUCHER"
                Return "REDE VOUCHER"
            Case "289" '"HIPER DEB"
                Return "HIPER DEB"
            Case "290" '"ALGORIX-VOUCHER"
                Return "ALGORIX-VOUCHER"
            Case "291" '"CREDIALIMENTACAO"
                Return "CREDIALIMENTACAO"
            Case "292" '"VISA VALE"
                Return "VISA VALE"
            Case "293" '"UAI CARD"
                Return "UAI CARD"
            Case "294" '"REDEMED"
                Return "REDEMED"
            Case "295" '"PARACATUCARD"
                Return "PARACATUCARD"
            Case "296" '"VALECARD DEB"
                Return "VALECARD DEB"
            Case "297" '"MULTIPLUS"
                Return "MULTIPLUS"
            Case "298" '"POLICARD CREDITO"
                Return "POLICARD CREDITO"
            Case "299" '"POLICARD DEBITO"
                Return "POLICARD DEBITO"
            Case "300" '"POLICARD ALIMENTACAO"
                Return "POLICARD ALIMENTACAO"
            Case "301" '"POLICARD REFEICAO"
                Return "POLICARD REFEICAO"
            Case "302" '"GOODCARD ALIMENTACAO"
                Return "GOODCARD ALIMENTACAO"
            Case "303" '"GOODCARD REFEICAO"
                Return "GOODCARD REFEICAO"
            Case "304" '"ALELO REFEIÇÃO"
                Return "ALELO REFEIÇÃO"
            Case "305" '"ALELO ALIMENTAÇÃO"
                Return "ALELO ALIMENTAÇÃO"
            Case "306" '"VEGAS CARD"
                Return "VEGAS CARD"
            Case "307" '"VEGAS CARD"
                Return "VEGAS CARD"
            Case "308" '"VALLE EXPRESS"
                Return "VALLE EXPRESS"
            Case Else
                Return ""
        End Select

    End Function

End Class
