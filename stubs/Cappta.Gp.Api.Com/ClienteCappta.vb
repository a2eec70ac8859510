' Stand-in for the Cappta payment client (Cappta.Gp.Api.Com.ClienteCappta): the COM client of the
' program that drives the card terminal (pinpad) and talks to the acquirer. Neither exists here, so
' this class plays both: it authenticates the PDV, walks a payment through the terminal's messages,
' approves or refuses it by the acquirer's rules below, and keeps a journal file so that later runs
' can reprint, cancel, and see a payment an earlier run left unconfirmed as pending.
'
' Settings (environment variables):
'   TEF_CAPPTA_DIARIO  journal file (default CapptaGpPlus.diario beside the program)
'   TEF_CAPPTA_SENHA   administrative password that cancellations must give
'   TEF_PINPAD         what the customer "types" on the pinpad (SolicitarInformacoesPinpad)
' Rules: AutenticarPdv wants a 14-digit CNPJ, a PDV above 0 and a key; credit takes at most 12
' installments, store credit (crediario, which asks the customer's CPF) at most 24, and each
' installment must be at least R$ 5,00. The card brand follows the amount (cents Mod 3).
' IniciarMultiCartoes needs no authentication: it only opens the session in the terminal program.
Namespace Cappta.Gp.Api.Com

    Public Class ClienteCappta

        ' What the terminal program holds for every client of this process.
        Private Shared ReadOnly fTrava As New Object
        Private Shared ReadOnly fRodada As String = Process.GetCurrentProcess().Id & "-" & Process.GetCurrentProcess().StartTime.Ticks
        Private Shared fMultiAtiva As Boolean
        Private Shared fMultiRestantes As Integer
        Private Shared ReadOnly fBandeiras() As Integer = {250, 125, 79}

        Private fAutenticado As Boolean
        Private fCnpj As String
        Private fPdv As Integer
        Private fExibirInterface As Boolean

        ' The operation in progress: "" none, PAGAMENTO, CANCELAMENTO or REIMPRESSAO.
        Private fOperacao As String = ""
        Private fPassos As New List(Of Model.IIteracaoTef)
        Private fAguarda As Model.IIteracaoTef
        Private fRecusa As Model.RespostaOperacaoRecusada
        Private fTipo As String
        Private fValor As Decimal
        Private fParcelas As Integer
        Private fTipoParcelamento As Integer
        Private fCPF As String
        Private fControleAlvo As String
        Private fSenha As String
        Private fVia As Integer

        Private Class Lancamento
            Public Controle, Rodada, Estado, Tipo, NsuAdq, Autorizacao, Cnpj, Origem, CPF As String
            Public Valor As Decimal
            Public Parcelas, TipoParcelamento, Bandeira, NsuTef, Pdv As Integer
            Public DataHora As DateTime

            ' Estado: A open (approved, not confirmed), C confirmed, D undone, X cancelled.
            Function Linha() As String
                Return String.Join(vbTab, New String() {Controle, Rodada, Estado, Tipo, Valor.ToString("0.00", CultureInfo.InvariantCulture), Parcelas, TipoParcelamento, Bandeira, NsuTef, NsuAdq, Autorizacao, DataHora.ToString("yyyyMMddHHmmss"), Cnpj, Pdv, Origem, CPF})
            End Function

            Shared Function DaLinha(ByVal byLinha As String) As Lancamento
                Dim c() As String = Split(byLinha, vbTab)
                Return New Lancamento With {.Controle = c(0), .Rodada = c(1), .Estado = c(2), .Tipo = c(3), .Valor = Decimal.Parse(c(4), CultureInfo.InvariantCulture), .Parcelas = c(5), .TipoParcelamento = c(6), .Bandeira = c(7), .NsuTef = c(8), .NsuAdq = c(9), .Autorizacao = c(10), .DataHora = DateTime.ParseExact(c(11), "yyyyMMddHHmmss", CultureInfo.InvariantCulture), .Cnpj = c(12), .Pdv = c(13), .Origem = c(14), .CPF = c(15)}
            End Function
        End Class

#Region "Diário"
        Private Shared Function Diario() As String
            Dim lCaminho As String = Environment.GetEnvironmentVariable("TEF_CAPPTA_DIARIO")
            If lCaminho = "" Then lCaminho = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "CapptaGpPlus.diario")
            Return lCaminho
        End Function

        Private Shared Function Le() As List(Of Lancamento)
            Dim lLista As New List(Of Lancamento)
            If File.Exists(Diario) Then
                For Each lLinha In File.ReadAllLines(Diario)
                    If lLinha <> "" Then lLista.Add(Lancamento.DaLinha(lLinha))
                Next
            End If
            Return lLista
        End Function

        Private Shared Sub Grava(ByVal byLista As List(Of Lancamento))
            File.WriteAllLines(Diario, byLista.Select(Function(l) l.Linha))
        End Sub

        ' Confirms or undoes an open entry; undoing a cancellation gives the payment back.
        Private Shared Sub Fecha(ByVal byLancamento As Lancamento, ByVal byConfirma As Boolean, ByVal byLista As List(Of Lancamento))
            If byConfirma Then
                byLancamento.Estado = "C"
                Exit Sub
            End If
            byLancamento.Estado = "D"
            If byLancamento.Tipo = "CANCELAMENTO" Then
                Dim lOrigem = byLista.Find(Function(l) l.Controle = byLancamento.Origem)
                If lOrigem IsNot Nothing Then lOrigem.Estado = "C"
            End If
        End Sub
#End Region

        Public Function AutenticarPdv(ByVal cnpj As String, ByVal pdv As Integer, ByVal chaveAutenticacao As String) As Integer
            Dim lCnpj As String = Replace(Replace(Replace(cnpj & "", ".", ""), "/", ""), "-", "")
            ' Any key that isn't blank is accepted here, and so is any well-formed 14-digit CNPJ
            ' with a PDV above 0. Only the format is checked, whereas the real client
            ' authenticates the key itself.
            fAutenticado = lCnpj.Length = 14 AndAlso lCnpj.All(AddressOf Char.IsDigit) AndAlso pdv > 0 AndAlso Trim(chaveAutenticacao & "") <> ""
            If Not fAutenticado Then Return 1
            fCnpj = lCnpj
            fPdv = pdv
            Return 0
        End Function

        Public Function Configurar(ByVal configuracoes As Model.IConfiguracoes) As Integer
            If Not fAutenticado Then Return 1
            fExibirInterface = configuracoes.ExibirInterface
            Return 0
        End Function

        Public Function IniciarMultiCartoes(ByVal quantidadeCartoes As Integer) As Integer
            If quantidadeCartoes < 2 Then Return 3
            If fOperacao <> "" Then Return 9
            SyncLock fTrava
                If Le().Exists(Function(l) l.Estado = "A" And l.Rodada = fRodada) Then Return 9
                fMultiAtiva = True
                fMultiRestantes = quantidadeCartoes
            End SyncLock
            Return 0
        End Function

#Region "Início das operações"
        ' 1 not authenticated, 9 an operation or payment not finished, 10 reprint/cancel inside a
        ' multi-card session.
        Private Function PodeIniciar(ByVal byPagamento As Boolean) As Integer
            If Not fAutenticado Then Return 1
            If fOperacao <> "" Then Return 9
            SyncLock fTrava
                If fMultiAtiva Then
                    If Not byPagamento Then Return 10
                    If fMultiRestantes < 1 Then Return 9
                ElseIf Le().Exists(Function(l) l.Estado = "A" And l.Rodada = fRodada) Then
                    Return 9
                End If
            End SyncLock
            Return 0
        End Function

        Private Sub Inicia(ByVal byOperacao As String)
            fOperacao = byOperacao
            fPassos.Clear()
            fAguarda = Nothing
            fRecusa = Nothing
            fCPF = ""
            ' Payments an earlier run left open are shown first; the answer confirms (1) or undoes (2) them.
            Dim lPendente As New Model.RespostaTransacaoPendente
            SyncLock fTrava
                For Each l In Le().Where(Function(x) x.Estado = "A" And x.Rodada <> fRodada)
                    lPendente.ListaTransacoesPendentes.Add(New Model.TransacaoPendente With {.NumeroControle = l.Controle, .NomeBandeiraCartao = NomeBandeira(l.Bandeira), .NomeAdquirente = Adquirente(l.Bandeira), .Valor = l.Valor, .DataHoraAutorizacao = l.DataHora})
                Next
            End SyncLock
            If lPendente.ListaTransacoesPendentes.Count > 0 Then fPassos.Add(lPendente)
        End Sub

        Private Sub Passo(ByVal byDescricao As String)
            fPassos.Add(New Model.Mensagem With {.Descricao = byDescricao})
        End Sub

        Private Function Pagamento(ByVal byTipo As String, ByVal byValor As Double, ByVal byParcelas As Integer, ByVal byTipoParcelamento As Integer) As Integer
            Dim lCodigo As Integer = PodeIniciar(True)
            If lCodigo <> 0 Then Return lCodigo
            If byValor <= 0 Then Return 3
            Inicia("PAGAMENTO")
            fTipo = byTipo
            fValor = Math.Round(CDec(byValor), 2)
            fParcelas = Math.Max(byParcelas, 1)
            fTipoParcelamento = byTipoParcelamento
            Passo("Insira, passe ou aproxime o cartão")
            If byTipo = "CREDIARIO" Then fPassos.Add(New Model.RequisicaoParametro With {.Mensagem = "Digite o CPF do cliente"})
            Passo("Digite a senha no pinpad")
            Passo("Aguarde, processando...")
            Dim lMaximo As Integer = If(byTipo = "CREDIARIO", 24, 12)
            If fParcelas > lMaximo Then
                fRecusa = Recusa(6, "Quantidade de parcelas não permitida (máximo " & lMaximo & ")")
            ElseIf fParcelas > 1 AndAlso fValor / fParcelas < 5D Then
                fRecusa = Recusa(6, "Valor da parcela abaixo do mínimo de R$ 5,00")
            End If
            Return 0
        End Function

        Public Function PagamentoDebito(ByVal valor As Double) As Integer
            Return Pagamento("DEBITO", valor, 1, 0)
        End Function

        Public Function PagamentoCredito(ByVal valor As Double, ByVal detalhes As Model.IDetalhesCredito) As Integer
            If detalhes.TransacaoParcelada And (detalhes.QuantidadeParcelas < 2 Or (detalhes.TipoParcelamento <> 1 And detalhes.TipoParcelamento <> 2)) Then Return 3
            Return Pagamento("CREDITO", valor, If(detalhes.TransacaoParcelada, detalhes.QuantidadeParcelas, 1), If(detalhes.TransacaoParcelada, detalhes.TipoParcelamento, 0))
        End Function

        Public Function PagamentoCrediario(ByVal valor As Double, ByVal detalhes As Model.IDetalhesCrediario) As Integer
            Return Pagamento("CREDIARIO", valor, detalhes.QuantidadeParcelas, 0)
        End Function

        Public Function ReimprimirUltimoCupom(ByVal tipoVia As Integer) As Integer
            Return ReimprimirCupom("", tipoVia, True)
        End Function

        Public Function ReimprimirCupom(ByVal numeroControle As String, ByVal tipoVia As Integer, Optional ByVal byUltimo As Boolean = False) As Integer
            Dim lCodigo As Integer = PodeIniciar(False)
            If lCodigo <> 0 Then Return lCodigo
            If tipoVia < 1 Or tipoVia > 3 Or (Not byUltimo And Trim(numeroControle & "") = "") Then Return 3
            Inicia("REIMPRESSAO")
            fControleAlvo = Trim(numeroControle & "")
            fVia = tipoVia
            Passo("Aguarde, buscando comprovante...")
            Return 0
        End Function

        Public Function CancelarPagamento(ByVal senhaAdministrativa As String, ByVal numeroControle As String) As Integer
            Dim lCodigo As Integer = PodeIniciar(False)
            If lCodigo <> 0 Then Return lCodigo
            If Trim(numeroControle & "") = "" Then Return 3
            Inicia("CANCELAMENTO")
            fSenha = senhaAdministrativa & ""
            fControleAlvo = Trim(numeroControle)
            Passo("Aguarde, validando senha administrativa...")
            Passo("Aguarde, processando cancelamento...")
            Return 0
        End Function
#End Region

#Region "Iteração"
        Public Function IterarOperacaoTef() As Model.IIteracaoTef
            Espera()
            If fOperacao = "" Then Return Recusa(3, "Nenhuma operação em andamento")
            ' The terminal keeps asking until EnviarParametro answers.
            If fAguarda IsNot Nothing Then Return fAguarda
            If fPassos.Count > 0 Then
                Dim lPasso = fPassos(0)
                fPassos.RemoveAt(0)
                If Not TypeOf lPasso Is Model.IMensagem Then fAguarda = lPasso
                Return lPasso
            End If
            Dim lFim As Model.IIteracaoTef = fRecusa
            If lFim Is Nothing Then
                SyncLock fTrava
                    lFim = Conclui()
                End SyncLock
            End If
            fOperacao = ""
            Return lFim
        End Function

        ''' <summary>acao 1 sends the value, 2 means the operator gave up (the operation ends refused, 4).</summary>
        Public Function EnviarParametro(ByVal parametro As String, ByVal acao As Integer) As Integer
            If fAguarda Is Nothing Then Return 3
            Dim lPedido = fAguarda
            fAguarda = Nothing
            parametro = Trim(parametro & "")
            If acao = 2 Then
                fRecusa = Recusa(4, "Operação cancelada pelo operador")
                fPassos.Clear()
            ElseIf TypeOf lPedido Is Model.IRespostaTransacaoPendente Then
                If parametro <> "1" And parametro <> "2" Then
                    fAguarda = lPedido
                    Return 3
                End If
                SyncLock fTrava
                    Dim lLista = Le()
                    For Each l In lLista.Where(Function(x) x.Estado = "A" And x.Rodada <> fRodada).ToList
                        Fecha(l, parametro = "1", lLista)
                    Next
                    Grava(lLista)
                End SyncLock
            ElseIf Digitos(parametro).Length = 11 Then
                fCPF = Digitos(parametro)
            Else
                fPassos.Insert(0, New Model.RequisicaoParametro With {.Mensagem = "CPF inválido. Digite o CPF do cliente"})
            End If
            Return 0
        End Function

        Private Function Conclui() As Model.IIteracaoTef
            Dim lLista = Le()
            Dim lNovo As New Lancamento With {.Controle = Format(fPdv Mod 1000, "000") & Format(lLista.Count + 1, "000000"), .Rodada = fRodada, .Estado = "A", .NsuTef = lLista.Count + 1, .DataHora = Now, .Cnpj = fCnpj, .Pdv = fPdv, .Origem = "", .CPF = fCPF}
            Select Case fOperacao
                Case "PAGAMENTO"
                    lNovo.Tipo = fTipo
                    lNovo.Valor = fValor
                    lNovo.Parcelas = fParcelas
                    lNovo.TipoParcelamento = fTipoParcelamento
                    ' In this stub the brand is picked from the amount rather than read from the
                    ' card, as the real client does. For example, R$ 10,01 gives 1001 cents, and
                    ' 1001 Mod 3 = 2, so fBandeiras(2) = 79, which NomeBandeira names ELO. Store
                    ' credit always gets 120, which maps to "LOJISTA" and "CREDIARIO LOJA".
                    lNovo.Bandeira = If(fTipo = "CREDIARIO", 120, fBandeiras(CInt(fValor * 100) Mod 3))
                    If fMultiAtiva Then fMultiRestantes -= 1
                Case "CANCELAMENTO"
                    Dim lSenha As String = Environment.GetEnvironmentVariable("TEF_CAPPTA_SENHA")
                    If lSenha = "" Then Return Recusa(1, "Senha administrativa não configurada")
                    If fSenha <> lSenha Then Return Recusa(1, "Senha administrativa inválida")
                    Dim lAlvo = lLista.Find(Function(l) l.Controle = fControleAlvo And l.Tipo <> "CANCELAMENTO")
                    If lAlvo Is Nothing OrElse lAlvo.Estado = "D" Then Return Recusa(5, "Pagamento " & fControleAlvo & " não encontrado")
                    If lAlvo.Estado = "X" Then Return Recusa(5, "Pagamento " & fControleAlvo & " já cancelado")
                    If lAlvo.Estado = "A" Then Return Recusa(5, "Pagamento " & fControleAlvo & " pendente")
                    lAlvo.Estado = "X"
                    lNovo.Tipo = "CANCELAMENTO"
                    lNovo.Origem = lAlvo.Controle
                    lNovo.Valor = lAlvo.Valor
                    lNovo.Parcelas = lAlvo.Parcelas
                    lNovo.Bandeira = lAlvo.Bandeira
                    lNovo.CPF = lAlvo.CPF
                Case Else
                    ' Reprint: the last receipt that was confirmed, or the one asked for.
                    Dim lAchado = lLista.FindLast(Function(l) (l.Estado = "C" Or l.Estado = "X") And (fControleAlvo = "" Or l.Controle = fControleAlvo))
                    If lAchado Is Nothing Then Return Recusa(5, "Comprovante não encontrado")
                    Return Aprovada(lAchado, fVia, True)
            End Select
            Dim lCentavos As Integer = CInt(lNovo.Valor * 100)
            ' The acquirer's NSU and authorisation code are computed locally in this stub, not
            ' received from an acquirer. For example, NsuTef 3 at R$ 10,00 gives 1000 cents and
            ' 1000 Mod 97 = 30, so the NSU is "00000330". The authorisation is (3·7919 + 1000·31)
            ' Mod 1000000 = 54757, written as "054757".
            lNovo.NsuAdq = Format(lNovo.NsuTef, "000000") & Format(lCentavos Mod 97, "00")
            lNovo.Autorizacao = Format((lNovo.NsuTef * 7919L + lCentavos * 31L) Mod 1000000, "000000")
            lLista.Add(lNovo)
            Grava(lLista)
            Return Aprovada(lNovo, 1, False)
        End Function
#End Region

        Public Function ConfirmarPagamentos() As Integer
            Return Finaliza(True)
        End Function

        Public Function DesfazerPagamentos() As Integer
            Return Finaliza(False)
        End Function

        ' Acts on every payment this run left open, and ends the multi-card session.
        Private Function Finaliza(ByVal byConfirma As Boolean) As Integer
            Espera()
            fOperacao = ""
            fAguarda = Nothing
            SyncLock fTrava
                Dim lLista = Le()
                For Each l In lLista.Where(Function(x) x.Estado = "A" And x.Rodada = fRodada).ToList
                    Fecha(l, byConfirma, lLista)
                Next
                Grava(lLista)
                fMultiAtiva = False
                fMultiRestantes = 0
            End SyncLock
            Return 0
        End Function

        ''' <summary>The value typed on the pinpad (TEF_PINPAD), or "" when it does not fit the type asked.</summary>
        Public Function SolicitarInformacoesPinpad(ByVal requisicao As Model.IRequisicaoInformacaoPinpad) As String
            If Not fAutenticado Then Return ""
            Espera()
            ' The pinpad's answer comes from the TEF_PINPAD variable, kept to its digits, instead
            ' of from a customer typing on a device. Each type is then checked only for length.
            Dim lValor As String = Digitos(Environment.GetEnvironmentVariable("TEF_PINPAD"))
            Select Case requisicao.TipoInformacaoPinpad
                Case 1
                    If lValor.Length = 11 Then Return lValor
                Case 2
                    If lValor.Length = 10 Or lValor.Length = 11 Then Return lValor
                Case 3
                    If lValor.Length >= 4 And lValor.Length <= 12 Then Return lValor
            End Select
            Return ""
        End Function

#Region "Respostas"
        ' The terminal and the acquirer take a moment to answer each step.
        Private Shared Sub Espera()
            Threading.Thread.Sleep(300)
        End Sub

        Private Shared Function Digitos(ByVal byTexto As String) As String
            Return New String((byTexto & "").Where(AddressOf Char.IsDigit).ToArray)
        End Function

        Private Shared Function Recusa(ByVal byCodigo As Integer, ByVal byMotivo As String) As Model.RespostaOperacaoRecusada
            Return New Model.RespostaOperacaoRecusada With {.CodigoMotivo = byCodigo, .Motivo = byMotivo}
        End Function

        Private Shared Function NomeBandeira(ByVal byCodigo As Integer) As String
            Select Case byCodigo
                Case 250 : Return "VISA"
                Case 125 : Return "MASTERCARD"
                Case 79 : Return "ELO"
                Case Else : Return "LOJISTA"
            End Select
        End Function

        Private Shared Function Adquirente(ByVal byCodigo As Integer) As String
            Return If(byCodigo = 120, "CREDIARIO LOJA", "REDE")
        End Function

        ' Via 1 both receipts, 2 customer only, 3 merchant only.
        Private Shared Function Aprovada(ByVal l As Lancamento, ByVal byVia As Integer, ByVal byReimpressao As Boolean) As Model.RespostaOperacaoAprovada
            Return New Model.RespostaOperacaoAprovada With {.NsuAdquirente = l.NsuAdq, .NsuTef = l.NsuTef, .CodigoAutorizacaoAdquirente = l.Autorizacao, .CodigoBandeiraCartao = l.Bandeira, .NomeBandeiraCartao = NomeBandeira(l.Bandeira), .QuantidadeParcelas = l.Parcelas, .DataHoraAutorizacao = l.DataHora, .CupomCliente = If(byVia = 3, "", Cupom(l, False, byReimpressao)), .CupomLojista = If(byVia = 2, "", Cupom(l, True, byReimpressao)), .NumeroAfiliacao = l.Cnpj.Substring(0, 8) & Format(l.Pdv Mod 1000, "000"), .NumeroControle = l.Controle, .NomeAdquirente = Adquirente(l.Bandeira)}
        End Function

        Private Shared Function Cupom(ByVal l As Lancamento, ByVal byLojista As Boolean, ByVal byReimpressao As Boolean) As String
            Dim lPt As CultureInfo = CultureInfo.GetCultureInfo("pt-BR")
            Dim lS As New Text.StringBuilder
            lS.AppendLine(If(l.Tipo = "CANCELAMENTO", "CANCELAMENTO DE PAGAMENTO", "COMPROVANTE DE PAGAMENTO"))
            If byReimpressao Then lS.AppendLine("*** REIMPRESSAO ***")
            lS.AppendLine("CNPJ " & Format(CLng(l.Cnpj), "00\.000\.000\/0000\-00") & "  PDV " & l.Pdv)
            lS.AppendLine(NomeBandeira(l.Bandeira) & " - " & l.Tipo)
            lS.AppendLine("VALOR R$ " & l.Valor.ToString("#,##0.00", lPt))
            If l.Parcelas > 1 Then lS.AppendLine(l.Parcelas & " PARCELAS DE R$ " & Math.Round(l.Valor / l.Parcelas, 2).ToString("#,##0.00", lPt) & If(l.TipoParcelamento = 1, " ADMINISTRADORA", If(l.TipoParcelamento = 2, " LOJA", "")))
            If l.CPF <> "" Then lS.AppendLine("CPF " & l.CPF)
            If l.Origem <> "" Then lS.AppendLine("PAGAMENTO CANCELADO " & l.Origem)
            lS.AppendLine("NSU " & l.NsuAdq & "  AUT " & l.Autorizacao)
            lS.AppendLine("CONTROLE " & l.Controle)
            lS.AppendLine(l.DataHora.ToString("dd/MM/yyyy HH:mm:ss"))
            lS.Append(If(byLojista, "VIA LOJISTA", "VIA CLIENTE"))
            Return lS.ToString
        End Function
#End Region

    End Class

End Namespace
