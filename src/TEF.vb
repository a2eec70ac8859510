' Runs card and PIX payment operations for a sale, a bill receipt, a title payment, a cancellation
' and administrative requests, and sends each one to the provider chosen in configuration.
' CarregaConfiguracao must run first: it sets fTEFTipo, counts the enabled providers and sets the
' flag that most entry points test before doing anything. Each public entry stores its inputs in
' fields and opens frmTEF with an action code and this instance. The Friend ...Thread methods
' drive the provider objects, keep each one that succeeds in the fTEFs collection, print their
' receipts, and then confirm or abort them all as a group. Temporary tra. and cf. files under the
' TefDedicado folder, named by payment control, are written and removed along the way.
Option Explicit On
Imports System.IO
Imports CentralCompumate.Net.Net
'----------------------------------------------------
Public Class TEF
    '----------------------------------------------------
    '----------------------------------------------------
    Private fPixParametros As Global.CentralPix.Net.PixParametros
    '----------------------------------------------------
    Friend fTEFTipo As TEFTipo
    ''' <summary>
    ''' Within this class it is only ever set to False, after a completed sale or an abort, and
    ''' VerificarTipo passes it to frmTEFTipo when the operator picks a provider.
    ''' </summary>
    Private fTEFDiscadoRealizado As Boolean
    ''' <summary>
    ''' Number of providers that CarregaConfiguracao enabled. It is at most 4, since byTEFDedicado
    ''' can match only one of its three values. At 0, which is also its value before configuration,
    ''' EfetuaOperacao returns without charging. Above 1, VerificarTipo asks the operator which
    ''' provider to use.
    ''' </summary>
    Private fContTEF As Integer = 0
    ''' <summary>
    ''' Payment entries of the current sale or title, stored by EfetuaOperacao or PagamentoTitulo
    ''' for the matching Thread method. EfetuaOperacaoThreadNovo takes UBound of this array, so it
    ''' must not be Nothing there.
    ''' </summary>
    Private fTEFCondicaoPgto() As TEFCondicaoPgto
    ''' <summary>
    ''' Inputs that Cancelar parks for CancelarThread: date, amount, modality text and provider
    ''' control number. fValor is also the amount that PagamentoTituloThread charges.
    ''' </summary>
    Private fDataTransacao As String
    Private fValor As Decimal
    Private fNomeModalidade As String
    Private fNumeroControle As String
    ''' <summary>
    ''' True only when CarregaConfiguracao received 1. In self-checkout mode the TEF and PIX
    ''' questions are treated as answered Yes, and the 'Aguarde...' line showing the amount is not
    ''' displayed.
    ''' </summary>
    Private fSelfCheckout As Boolean
    Private fSelfCheckoutMensagemTop As Single
    ''' <summary>
    ''' For PIX and card: 0 means charge without asking and any other value means ask.
    ''' PagamentoTitulo also reads the PIX value 2 as settle the title without TEF, and reads 1 as
    ''' ask.
    ''' </summary>
    Private fPerguntarSeUsaTEFComPIX As Integer
    Private fPerguntarSeUsaTEFComCartao As Integer
    ''' <summary>
    ''' Connection and identity settings copied by CarregaConfiguracao. This class uses them only
    ''' through the read/write properties below.
    ''' </summary>
    Private fIP As String
    Private fPorta As Integer
    Private fCodigoEmpresa As String
    Private fIdentificacaoTerminal As String
    ''' <summary>
    ''' Exposed through AlterouConfiguracoes. This class neither sets nor reads it in any other way.
    ''' </summary>
    Private fAlterouConfiguracoes As Boolean
    '----------------------------------------------------
    Private fCNPJAutomacao As String
    ''' <summary>
    ''' Store and administrator values. Like the connection settings, they pass in and out only
    ''' through the properties below.
    ''' </summary>
    Private fCNPJLoja As String
    Private fAdmUsuario As String
    Private fAdmSenha As String
    Private fNomeLoja As String
    '----------------------------------------------------
    Private fImprimirCupomAoSelecionarNao As Boolean
    '----------------------------------------------------
    Private fTEFDedicado As Integer
    ''' <summary>
    ''' Raw provider flags kept as they were received, together with fTEFDedicado above (1, 2 or 3
    ''' for its three variants). VerificarTipo hands them to frmTEFTipo so it can show which
    ''' providers are enabled.
    ''' </summary>
    Private fTEFDiscado As Integer
    Private fTEFBanrisul As Integer
    Private fTEFSicredi As Integer
    '----------------------------------------------------
    Private fTEFs As New Collection
    '----------------------------------------------------
    Private fTemSmartPOS As Boolean
    '----------------------------------------------------
    Private fCupom As String
    ''' <summary>
    ''' Operator, terminal and branch values, returned by the Friend functions of the same names.
    ''' fCupom is set for each sale by EfetuaOperacao and is written into the tra. file by
    ''' GravaArquivo.
    ''' </summary>
    Private fOperadorCodigo As Integer
    Private fOperadorNome As String
    Private fTerminal As Integer
    Private fFilial As Integer
    '----------------------------------------------------
    Friend pbRetornaDadosTransacao() As TEFDadosTransacao
    '----------------------------------------------------
    Private myThread As System.Threading.Thread
    '----------------------------------------------------
    '----------------------------------------------------
    Friend pbRetornoObtemDadoPinpad As String
    '----------------------------------------------------
    Public pbBuffer As String
    ''' <summary>
    ''' pbBuffer and pbContinua are the reply channel of frmTEFMenu in ObtemDadoPinpadThread. Both
    ''' are cleared before the menu opens. A non-zero pbContinua means no choice was made; otherwise
    ''' pbBuffer holds the chosen document type.
    ''' </summary>
    Public pbContinua As Long
    '----------------------------------------------------
    Private fThread As System.Threading.Thread
    '----------------------------------------------------
    Private fCarregouConfiguracao As Boolean = False
    ''' <summary>
    ''' Held as Object, so ShowDialog and pbMovimentoCondicaoPgtoControle are resolved at run time.
    ''' Nothing turns off the SmartPDV branch of the link-to-earlier-transaction fallback.
    ''' </summary>
    Private fSmartPDVfrmUtilizaDadosTransacaoAnterior As Object
    '----------------------------------------------------
    Public Enum TEFRetornoEfetuarOperacao As Byte
        ''' <summary>
        ''' The two ImprimirCupomAoSelecionarNao values come back when an entry was not charged and
        ''' the whole sale was aborted. fImprimirCupomAoSelecionarNao decides which one is returned.
        ''' </summary>
        Erro = 0
        OK = 1
        OK_ImprimirCupomAoSelecionarNao = 2
        Erro_ImprimirCupomAoSelecionarNao = 3
    End Enum
    '----------------------------------------------------
    Public Enum TEFTipo As Byte
        ''' <summary>
        ''' VerificarTipo converts frmTEFTipo's dialog result into this type with CByte, so these
        ''' numbers must match what that form returns.
        ''' </summary>
        TEFNaoConfigurado = 0
        TEFBanrisul = 1
        TEFDiscado = 2
        TEFSiTef = 3
        TEFSicredi = 4
        TEFCappta = 5
        TEFElgin = 6
    End Enum
    '----------------------------------------------------
    Public Sub CarregaConfiguracao(ByVal byTEFDedicado As Integer, ByVal byTEFDiscado As Integer, ByVal byTEFBanrisul As Integer, ByVal byTEFSicredi As Integer, ByVal bySelfCheckout As Integer, ByVal byPerguntarSeUsaTEFComPIX As Integer, ByVal byNaoImprimirCupomAoSelecionarNao As Integer, ByVal byIP As String, ByVal byPorta As Integer, ByVal byCodigoEmpresa As String, ByVal byIdentificacaoTerminal As String, ByVal byOperadorCodigo As Integer, ByVal byOperadorNome As String, ByVal byTerminal As Integer, ByVal byFilial As Integer, ByVal bySelfCheckoutMensagemTop As Single, ByVal byCNPJAutomacao As String, ByVal byCNPJLoja As String, ByVal byNomeLoja As String, ByVal byAdmUsuario As String, ByVal byAdmSenha As String, Optional ByVal byTemSmartPOS As Boolean = False, Optional ByVal bySmartPDVCor As System.Drawing.Color = Nothing, Optional ByVal bySmartPDVCorItens As System.Drawing.Color = Nothing, Optional ByVal byAbrirTecladoVirtual As Boolean = False, Optional ByVal byPerguntarSeUsaTEFComCartao As Integer = 0, Optional ByVal byImpressora As String = "")
        ' The provider flags are checked in a fixed order and each match overwrites fTEFTipo, so
        ' the last enabled provider wins while fContTEF counts all of them. Example: Banrisul = 1
        ' and Dedicado = 3 give TEFElgin with fContTEF = 2, which makes VerificarTipo ask for each
        ' payment.
        fTEFDedicado = byTEFDedicado
        fTEFDiscado = byTEFDiscado
        fTEFBanrisul = byTEFBanrisul
        fTEFSicredi = byTEFSicredi
        ' Resetting the count here means a second call does not add to the count from the first.
        fContTEF = 0
        fTEFTipo = TEFTipo.TEFNaoConfigurado
        If byTEFBanrisul = 1 Then
            fTEFTipo = TEFTipo.TEFBanrisul
            fContTEF += 1
        End If
        If byTEFDiscado = 1 Then
            fTEFTipo = TEFTipo.TEFDiscado
            fContTEF += 1
        End If
        If byTEFDedicado = 1 Then
            fTEFTipo = TEFTipo.TEFSiTef
            fContTEF += 1
        End If
        If byTEFSicredi = 1 Then
            fTEFTipo = TEFTipo.TEFSicredi
            fContTEF += 1
        End If
        If byTEFDedicado = 2 Then
            fTEFTipo = TEFTipo.TEFCappta
            fContTEF += 1
        End If
        If byTEFDedicado = 3 Then
            fTEFTipo = TEFTipo.TEFElgin
            fContTEF += 1
        End If
        '------------------------------------
        If bySelfCheckout = 2 Then
            ' The value 2 is treated like 0, so only 1 turns self-checkout on.
            bySelfCheckout = 0
        End If
        fSelfCheckout = False
        If bySelfCheckout = 1 Then
            fSelfCheckout = True
        End If
        fSelfCheckoutMensagemTop = bySelfCheckoutMensagemTop
        fPerguntarSeUsaTEFComPIX = byPerguntarSeUsaTEFComPIX
        fPerguntarSeUsaTEFComCartao = byPerguntarSeUsaTEFComCartao
        ' By default the coupon is printed when TEF is declined. Only
        ' byNaoImprimirCupomAoSelecionarNao = 1 turns this off.
        fImprimirCupomAoSelecionarNao = True
        If byNaoImprimirCupomAoSelecionarNao = 1 Then
            fImprimirCupomAoSelecionarNao = False
        End If
        fIP = byIP
        fPorta = byPorta
        fCodigoEmpresa = byCodigoEmpresa
        fIdentificacaoTerminal = byIdentificacaoTerminal
        fCNPJAutomacao = byCNPJAutomacao
        fCNPJLoja = byCNPJLoja
        fAdmUsuario = byAdmUsuario
        fAdmSenha = byAdmSenha
        fNomeLoja = byNomeLoja
        '------------------------------------
        fOperadorCodigo = byOperadorCodigo
        fOperadorNome = byOperadorNome
        fTerminal = byTerminal
        fFilial = byFilial
        '------------------------------------
        fTemSmartPOS = byTemSmartPOS
        ' Color is a structure, so comparing it with Nothing compares it with its default empty
        ' value. An omitted color leaves the global color as it was.
        If bySmartPDVCor <> Nothing Then
            Geral.glSmartPDVCor = bySmartPDVCor
        End If
        If bySmartPDVCorItens <> Nothing Then
            Geral.glSmartPDVCorItens = bySmartPDVCorItens
        End If
        ' Unlike the colors, the keyboard flag and the printer name are always written. Omitting
        ' them sets the globals to the optional parameters' defaults.
        Geral.glAbrirTecladoVirtual = byAbrirTecladoVirtual
        '------------------------------------
        Geral.glImpressora = byImpressora
        '------------------------------------
        fCarregouConfiguracao = True
    End Sub
    '----------------------------------------------------
    Public Sub CarregaConfiguracaoPixParametros(ByVal byPixParametros As Global.CentralPix.Net.PixParametros)
        ' RecebimentoThread uses these parameters. While they are Nothing, a PIX bill receipt goes
        ' through the provider path instead of CentralPix.
        fPixParametros = byPixParametros
    End Sub
    '----------------------------------------------------
    Public Sub ConcluirOperacao()
        ' ConcluirOperacaoThread works on fTEFs, which holds only what an earlier
        ' EfetuaOperacaoThreadNovo left there. Opening this after EfetuaOperacao returned prints
        ' and confirms that sale's entries.
        Dim lFrmTEF As frmTEF = New frmTEF(Me, "TEF", "")
        lFrmTEF.pbAcao = frmTEF.TEFAcao.ConcluirOperacao
        lFrmTEF.ShowDialog()
    End Sub
    '----------------------------------------------------
    Friend Sub ConcluirOperacaoThread()
        Dim x As Integer
        '----------------------------------------------------
        If fTEFs.Count > 0 Then
            ' Every receipt is printed before any entry is confirmed. The inner Do While never
            ' runs more than once, so a single failed print aborts every transaction of the sale
            ' and nothing is confirmed.
            For x = 1 To fTEFs.Count
                Do While Imprime(fTEFs(x).CondicaoPgto, fTEFs(x).DadosTransacao, "C O M P R O V A N T E   T E F") = False
                    Geral.glCommander.GravarLog("ConcluirOperacaoThread - Abortar", True, "", "")
                    Abortar()
                    Exit Sub
                Loop
            Next x
        End If
        ' Reached only after every receipt printed. It confirms all entries and empties fTEFs.
        TEFConfirmar()
        fTEFDiscadoRealizado = False
    End Sub
    '----------------------------------------------------
    Private Function Imprime(ByVal byCondicaoPgto As TEFCondicaoPgto, ByVal byDadosTransacao As TEFDadosTransacao, Optional ByVal byTituloComprovante As String = "C O M P R O V A N T E   T E F") As Boolean
        ' Returns True without printing when both receipt copies are empty, so an entry with no
        ' receipt does not block confirmation.
        If fCarregouConfiguracao = False Then
            Return False
        End If
        If Geral.glCommander.ValNull(byDadosTransacao.pbPrimeiraVia, "") = "" And Geral.glCommander.ValNull(byDadosTransacao.pbSegundaVia, "") = "" Then
            Return True
        End If
        ' Deletes the cf. file for this control before printing. The tra. file stays until
        ' TEFConfirmar or Abortar removes it.
        RemoveArquivoFimTemp(byCondicaoPgto.Controle)
        ' Keeps retrying until printing succeeds or the operator answers No. No returns False, and
        ' every caller then aborts.
        Do While ImprimeVinculadoCartao(byCondicaoPgto, byDadosTransacao, byTituloComprovante) = False
            If Geral.MsgBoxNovo("Impressora não responde, tentar novamente?", "Transação TEF Dedicado", frmMensagem.TipoMensagem.MensagemYesNo, 1) = DialogResult.No Then
                Return False
            End If
            '----------------------------------------------------
            TEFFimTransacao()
        Loop
        Return True
        '----------------------------------------------------
    End Function
    '----------------------------------------------------
    Private Function ImprimeVinculadoCartao(ByVal byCondicaoPgto As TEFCondicaoPgto, ByVal byDadosTransacao As TEFDadosTransacao, Optional ByVal byTituloComprovante As String = "C O M P R O V A N T E   T E F") As Boolean
        Dim x As Int64
        If fCarregouConfiguracao = False Then
            Return False
        End If

        ' lContaVia counts the non-empty copies, from 0 to 2. With 0 the loop does not run and the
        ' method still returns True.
        Dim lContaVia As Byte = 0
        If byDadosTransacao.pbPrimeiraVia <> "" Then
            lContaVia += 1
        End If
        If byDadosTransacao.pbSegundaVia <> "" Then
            lContaVia += 1
        End If
        ' DoEvents lets the status message paint before the copies are handled.
        TEFSetaMensagem("Imprimindo comprovante TEF...", False, "", "")
        DoEvents()
        Dim lComprovante As String = ""
        Dim lSoLoja As Boolean = False
        ' Each pass picks a copy with a fallback: pass 1 prefers the first copy and pass 2 prefers
        ' the second. Example: with only pbSegundaVia set, lContaVia = 1 and pass 1 takes
        ' pbSegundaVia. With both set there are two passes, first copy and then second.
        For x = 1 To lContaVia
            If x = 1 Then
                If byDadosTransacao.pbPrimeiraVia <> "" Then
                    lComprovante = byDadosTransacao.pbPrimeiraVia
                Else
                    lComprovante = byDadosTransacao.pbSegundaVia

                End If
            End If
            If x = 2 Then
                If byDadosTransacao.pbSegundaVia <> "" Then
                    lComprovante = byDadosTransacao.pbSegundaVia
                Else
                    lComprovante = byDadosTransacao.pbPrimeiraVia
                End If
            End If

            ' After every pass except the last, the operator is told to tear off the copy just
            ' handled. With two copies this shows 'Destaque a 1ª Via' once and then restores the
            ' printing message.
            If x <> lContaVia Then
                TEFSetaMensagem("Destaque a " & x & "ª Via", False, "", "")
                DoEvents()
                TEFSetaMensagem("Imprimindo comprovante TEF...", False, "", "")
                DoEvents()
            End If
        Next
        Return True
    End Function
    '----------------------------------------------------
    Private Sub TEFFimTransacao()
    End Sub
    '----------------------------------------------------
    Private Sub TEFConfirmar()
        ' Finalizes each entry with 1 plus a flag that is True only for the last entry; with three
        ' entries the flags are False, False, True. Temp files are removed only for entries that
        ' have a CondicaoPgto. A ConfirmarTransacao that throws is logged without stopping the
        ' loop, so the later entries are still confirmed.
        Dim x As Integer
        Dim lUltimo As Boolean
        lUltimo = False
        Geral.glCommander.GravarLog("TEFConfirmar", True, "", "")
        If fTEFs.Count > 0 Then
            For x = 1 To fTEFs.Count
                If x = fTEFs.Count Then
                    lUltimo = True
                End If
                Geral.glCommander.GravarLog("TEFConfirmar: FinalizaTransacao 1", True, "", "")
                fTEFs(x).FinalizaTransacao(1, lUltimo)
                If fTEFs(x).CondicaoPgto IsNot Nothing Then
                    RemoveArquivoTemp(fTEFs(x).CondicaoPgto.Controle)
                End If
                Try
                    fTEFs(x).ConfirmarTransacao()
                Catch ex As Exception
                    Geral.glCommander.GravarLog("Erro na função TEFDedicado GravarTransacao(): " & ex.Message, True, "", "")
                End Try
            Next
        End If
        ' The collection is emptied even when a confirmation threw. The next operation then starts
        ' empty, and its keys cannot clash with these, since Collection.Add rejects a duplicate
        ' key.
        fTEFs.Clear()
    End Sub
    '----------------------------------------------------
    Public Sub Abortar(Optional ByVal byCancelamento As Boolean = False)
        ' Every entry is finalized with 0 and True, unlike the position-based flag in
        ' TEFConfirmar. CondicaoPgto is read here without a Nothing check, so each entry must
        ' carry one.
        Dim x As Integer
        Geral.glCommander.GravarLog("Abortar", True, "", "")
        For x = 1 To fTEFs.Count
            Geral.glCommander.GravarLog("Abortar: FinalizaTransacao 0", True, "", "")
            fTEFs(x).FinalizaTransacao(0, True)
            RemoveArquivoTemp(fTEFs(x).CondicaoPgto.Controle)
        Next
        fTEFs.Clear()
        fTEFDiscadoRealizado = False
        ' Within this class only CancelarThread passes True, which adds the 'not done' message.
        ' Every other abort is silent.
        If byCancelamento Then
            Geral.MsgBoxNovo("Transação não foi efetuada.", "TEF", frmMensagem.TipoMensagem.MensagemOk, 1)
        End If
    End Sub
    '----------------------------------------------------
    Public Function EfetuaOperacao(ByVal byCondicaoPgto() As TEFCondicaoPgto, ByVal byCupom As String, Optional ByVal bySmartPDVfrmUtilizaDadosTransacaoAnterior As Object = Nothing) As DialogResult
        Geral.glCommander.GravarLog("EfetuaOperacao 1 " & Now, True, "", "")
        ' With no provider enabled nothing is charged. A SmartPOS setup gets Abort or Ignore
        ' depending on the coupon-printing setting; any other setup gets OK.
        If fContTEF = 0 Then
            If fTemSmartPOS Then
                If fImprimirCupomAoSelecionarNao = False Then
                    Return DialogResult.Abort
                Else
                    Return DialogResult.Ignore
                End If
            Else
                Return DialogResult.OK
            End If
        End If
        Geral.glCommander.GravarLog("EfetuaOperacao 2 " & Now, True, "", "")
        If fCarregouConfiguracao = False Then
            If fImprimirCupomAoSelecionarNao = False Then
                Return DialogResult.Abort
            Else
                Return DialogResult.Ignore
            End If
        End If
        Geral.glCommander.GravarLog("EfetuaOperacao 3 " & Now, True, "", "")
        '----------------------------------------------------
        pbRetornaDadosTransacao = Nothing
        ' pbRetornaDadosTransacao was cleared just above so DadosTransacaoAdiciona builds a new
        ' list for this sale. The inputs are kept in fields because the form receives only this
        ' instance.
        fSmartPDVfrmUtilizaDadosTransacaoAnterior = bySmartPDVfrmUtilizaDadosTransacaoAnterior
        fTEFCondicaoPgto = byCondicaoPgto
        fCupom = byCupom
        Geral.glCommander.GravarLog("EfetuaOperacao 4 " & Now, True, "", "")
        Dim lFrmTEF As frmTEF = New frmTEF(Me, "TEF", "")
        lFrmTEF.pbAcao = frmTEF.TEFAcao.EfetuarOperacao
        Geral.glCommander.GravarLog("EfetuaOperacao 5 " & Now, True, "", "")
        Return lFrmTEF.ShowDialog
    End Function
    '----------------------------------------------------
    Friend Function EfetuaOperacaoThreadNovo() As TEFRetornoEfetuarOperacao
        Dim x As Integer
        Dim lOperacaoRealizada As Boolean
        ' Counted once before the loop. The TEFCappta branch uses it to start multi-card mode and
        ' then sets it to zero.
        Dim lQtdeCartoes As Integer = QuantidadeCartoes(fTEFCondicaoPgto)
        Dim lTEFBanrisul As Boolean = False
        Dim lTEFDiscado As Boolean = False
        Dim lTEFDedicado As Boolean = False
        Dim lTipoFormaPgto As String
        Dim lPerguntaCartao As String = ""
        Dim lPerguntaPix As String = ""
        Dim lTodosOsTEFsComPrevio As Boolean = False
        Geral.MsgBoxNovo("Aguarde", "Aguarde", frmMensagem.TipoMensagem.AbrirFechar, 1)
        ' Entries are handled in array order. Each one must end charged or linked to an earlier
        ' transaction; otherwise the whole sale is aborted and the method returns.
        For x = 0 To UBound(fTEFCondicaoPgto)
            Geral.glTEFMensagemValor = fTEFCondicaoPgto(x).Valor
            lOperacaoRealizada = False
            ' This index test only chooses the wording of the retry message. The routing below
            ' tests the index again.
            If fTEFCondicaoPgto(x).IndiceFormaPgto = 10 Then
                lTipoFormaPgto = "PIX"
            Else
                lTipoFormaPgto = "CARTÃO"
            End If
            '---------------------------------------------------------------------------------------------------------------------
            If fSelfCheckout Then
                ' lPerguntaCartao and lPerguntaPix are declared outside the loop, so each question
                ' is asked at most once per call and its answer applies to every later entry of
                ' that kind. They hold a dialog result converted with CStr, which is its number as
                ' text (Yes is 6), and are compared below with MsgBoxResult.Yes, which is also 6.
                lPerguntaCartao = CStr(MsgBoxResult.Yes)
                lPerguntaPix = CStr(MsgBoxResult.Yes)
            Else
                If fPerguntarSeUsaTEFComCartao = 0 Then '(Cappta)
                    lPerguntaCartao = CStr(MsgBoxResult.Yes)
                End If
                If fPerguntarSeUsaTEFComPIX = 0 Then
                    lPerguntaPix = CStr(MsgBoxResult.Yes)
                End If
                '----------------------------------------------------
                If fTEFCondicaoPgto(x).IndiceFormaPgto = 10 Then
                    If lPerguntaPix = "" Then
                        Dim lResPergunta As New frmMensagem("Realizar Operação TEF com PIX?", "Atenção", frmMensagem.TipoMensagem.MensagemYesNoCancel, 1)
                        lPerguntaPix = CStr(lResPergunta.ShowDialog())
                        lResPergunta.Dispose()
                    End If
                Else
                    ' The card question is asked only for index 8. An entry whose index is neither
                    ' 8 nor 10 never reaches a provider below and goes straight to the
                    ' link-or-abort step.
                    If fTEFCondicaoPgto(x).IndiceFormaPgto = 8 Then
                        If lPerguntaCartao = "" Then
                            Dim lResPergunta As New frmMensagem("Realizar Operação TEF com CARTÃO?", "Atenção", frmMensagem.TipoMensagem.MensagemYesNoCancel, 1)
                            lPerguntaCartao = CStr(lResPergunta.ShowDialog())
                            lResPergunta.Dispose()
                        End If

                    End If
                End If
            End If
            '----------------------------------------------------
            If fTEFCondicaoPgto(x).PixParametros IsNot Nothing Then
                ' An entry carrying PixParametros goes only through CentralPix, and only when it
                ' is a PIX entry answered Yes. Any other entry with PixParametros stays
                ' unrealized.
                If fTEFCondicaoPgto(x).IndiceFormaPgto = 10 And Geral.glCommander.ValNull(lPerguntaPix, "0") = MsgBoxResult.Yes Then
                    ' While CentralPix runs, a TEFElgin setting is switched to TEFSiTef and
                    ' restored afterwards. CentralPix is built with this instance, which carries
                    ' the switched value during Registrar.
                    Dim lTEFTipo As TEF.TEFTipo = fTEFTipo
                    Dim lCentralPix As CentralPix = New CentralPix(Me)
                    If lTEFTipo = TEF.TEFTipo.TEFElgin Then fTEFTipo = TEF.TEFTipo.TEFSiTef
                    If fSelfCheckout = False Then
                        TEFSetaMensagem("Aguarde...", False, "", fTEFCondicaoPgto(x).Nome & " R$ " & Format(fTEFCondicaoPgto(x).Valor, "###,###,##0.00"))
                    End If
                    ' Retry loop: on success the provider object is added to fTEFs under the
                    ' entry's Controle and the loop ends; No leaves the entry unrealized. Controle
                    ' values must be distinct across entries, because Collection.Add rejects a
                    ' duplicate key. glTEFESC is set back to 0 before each retry.
                    Do
                        If lCentralPix.Registrar(fTEFCondicaoPgto(x)) Then
                            fTEFs.Add(lCentralPix, fTEFCondicaoPgto(x).Controle)
                            lOperacaoRealizada = True
                            Exit Do
                        Else
                            If Geral.MsgBoxNovo("Operação com " & lTipoFormaPgto & " NÃO REALIZADA, tentar novamente?", "Mensagem", frmMensagem.TipoMensagem.MensagemYesNo, 1) = DialogResult.No Then
                                Exit Do
                            Else
                                Geral.glTEFESC = 0
                                TEFSetaMensagem("Aguarde...", False, "", "")
                            End If
                        End If
                    Loop
                    If lTEFTipo = TEF.TEFTipo.TEFElgin Then fTEFTipo = lTEFTipo
                End If
            Else
                ' Without PixParametros, card entries (index 8) and PIX entries (index 10)
                ' answered Yes go to the configured provider. VerificarTipo may first ask which
                ' provider to use and overwrite fTEFTipo, so that choice also routes the following
                ' entries and later operations. A fTEFTipo that matches none of the blocks below
                ' leaves the entry unrealized.
                If (fTEFCondicaoPgto(x).IndiceFormaPgto = 8 And Geral.glCommander.ValNull(lPerguntaCartao, "0") = MsgBoxResult.Yes) Or (fTEFCondicaoPgto(x).IndiceFormaPgto = 10 And Geral.glCommander.ValNull(lPerguntaPix, "0") = MsgBoxResult.Yes) Then
                    '--------------------------------------------------------------------------
                    If VerificarTipo(fTEFCondicaoPgto(x)) Then
                        '----------------------------------------------------
                        If fTEFTipo = TEFTipo.TEFSiTef Then
                            Dim lTEFSiTef As New TEFSiTef(Me, False)
                            If fSelfCheckout = False Then
                                TEFSetaMensagem("Aguarde...", False, "", fTEFCondicaoPgto(x).Nome & " R$ " & Format(fTEFCondicaoPgto(x).Valor, "###,###,##0.00"))
                            End If

                            ' PIX through TEFSiTef uses the fixed code 122 in place of the entry's
                            ' TipoCartao. RecebimentoThread and PagamentoTituloThread use the same
                            ' code.
                            Dim lTipoCartao As Integer = fTEFCondicaoPgto(x).TipoCartao


                            If fTEFCondicaoPgto(x).IndiceFormaPgto = 10 Then
                                lTipoCartao = 122
                            End If

                            Do
                                If lTEFSiTef.Comando(lTipoCartao, "", fTEFCondicaoPgto(x)) Then
                                    fTEFs.Add(lTEFSiTef, fTEFCondicaoPgto(x).Controle)
                                    lOperacaoRealizada = True
                                    lTEFDedicado = True
                                    Exit Do
                                Else
                                    If Geral.MsgBoxNovo("Operação com " & lTipoFormaPgto & " NÃO REALIZADA, tentar novamente?", "TEF", frmMensagem.TipoMensagem.MensagemYesNo, 1) = DialogResult.No Then
                                        Exit Do
                                    Else
                                        TEFSetaMensagem("Aguarde...", False, "", "")
                                    End If
                                End If
                            Loop
                        End If
                        '----------------------------------------------------
                        '----------------------------------------------------
                        If fTEFTipo = TEFTipo.TEFCappta Then
                            ' PIX entries are counted as done without any TEFCappta call, which
                            ' matches QuantidadeCartoes leaving them out of the card count.
                            If fTEFCondicaoPgto(x).IndiceFormaPgto = 10 Then ' PIX Cappta
                                lOperacaoRealizada = True
                            Else
                                Dim lTEFCappta As New TEFCappta(Me)
                                If fSelfCheckout = False Then
                                    TEFSetaMensagem("Aguarde...", False, "", fTEFCondicaoPgto(x).Nome & " R$ " & Format(fTEFCondicaoPgto(x).Valor, "###,###,##0.00"))
                                End If

                                ' Multi-card mode starts once, on the first card entry, and is
                                ' given the count of the card entries (PIX skips Cappta).
                                ' lQtdeCartoes is then set to 0 so later card entries do not start
                                ' it again.
                                If lQtdeCartoes > 1 Then
                                    ' If the start fails the method returns Erro straight away and
                                    ' skips the link-or-abort step below.
                                    If lTEFCappta.IniciarMultiCartoes(lQtdeCartoes) = False Then
                                        Return TEFRetornoEfetuarOperacao.Erro
                                    End If
                                    lQtdeCartoes = 0
                                End If
                                Do
                                    If lTEFCappta.Comando(fTEFCondicaoPgto(x)) Then
                                        fTEFs.Add(lTEFCappta, fTEFCondicaoPgto(x).Controle)
                                        lOperacaoRealizada = True
                                        lTEFDedicado = True
                                        Exit Do
                                    Else
                                        If Geral.MsgBoxNovo("Operação com " & lTipoFormaPgto & " NÃO REALIZADA, tentar novamente?", "TEF", frmMensagem.TipoMensagem.MensagemYesNo, 1) = DialogResult.No Then
                                            Exit Do
                                        Else
                                            TEFSetaMensagem("Aguarde...", False, "", "")
                                        End If
                                    End If
                                Loop
                            End If
                        End If

                        '----------------------------------------------------
                        If fTEFTipo = TEFTipo.TEFElgin Then
                            Dim lTEFElgin As New TEFElgin(Me)
                            If fSelfCheckout = False Then
                                TEFSetaMensagem("Aguarde...", False, "", fTEFCondicaoPgto(x).Nome & " R$ " & Format(fTEFCondicaoPgto(x).Valor, "###,###,##0.00"))
                            End If
                            ' Only the first entry of the sale that goes to Elgin, whatever its index, is sent
                            ' with lPrevio True.
                            Dim lPrevio As Boolean = True
                            ' The scan runs over fTEFs before this entry's object is added, so it
                            ' only finds TEFElgin objects from earlier entries.
                            For Each lTEF In fTEFs
                                If TypeOf lTEF Is TEFElgin Then lPrevio = False
                            Next
                            ' Unlike the other providers, this object is added before Comando
                            ' runs. It stays in fTEFs even if the operator gives up, and the
                            ' Abortar below then finalizes it with 0 along with the rest.
                            fTEFs.Add(lTEFElgin, fTEFCondicaoPgto(x).Controle)
                            Do
                                If lTEFElgin.Comando(fTEFCondicaoPgto(x), lPrevio) Then
                                    lOperacaoRealizada = True
                                    lTEFDedicado = True
                                    Exit Do
                                Else
                                    If Geral.MsgBoxNovo("Operação com " & lTipoFormaPgto & " NÃO REALIZADA, tentar novamente?", "TEF", frmMensagem.TipoMensagem.MensagemYesNo, 1) = DialogResult.No Then
                                        Exit Do
                                    Else
                                        Geral.glTEFESC = 0
                                        TEFSetaMensagem("Aguarde...", False, "", "")
                                    End If
                                End If
                            Loop
                        End If
                        '----------------------------------------------------
                    End If
                    '--------------------------------------------------------------------------
                End If
            End If
            ' Fallback for an entry no provider charged. A numeric Controle offers
            ' frmUtilizaDadosTransacaoAnterior to link an earlier transaction; any other Controle
            ' uses the SmartPDV form passed to EfetuaOperacao, if one was given. Yes from either
            ' form counts the entry as done.
            If lOperacaoRealizada = False Then
                '------------
                If IsNumeric(fTEFCondicaoPgto(x).Controle) Then
                    If Geral.MsgBoxNovo("Deseja vincular com uma operação TEF realizada anteriormente?", "Atenção", frmMensagem.TipoMensagem.MensagemYesNo, 1) = DialogResult.Yes Then
                        Dim lUtilizaDadosTransacaoAnterior As New frmUtilizaDadosTransacaoAnterior
                        lUtilizaDadosTransacaoAnterior.pbTefOrigem = Me
                        lUtilizaDadosTransacaoAnterior.pbCondicaoPgto = fTEFCondicaoPgto(x)
                        If lUtilizaDadosTransacaoAnterior.ShowDialog = DialogResult.Yes Then
                            lOperacaoRealizada = True
                        End If
                    End If
                Else
                    If fSmartPDVfrmUtilizaDadosTransacaoAnterior IsNot Nothing Then
                        If Geral.MsgBoxNovo("Deseja vincular com uma operação TEF realizada anteriormente?", "Atenção", frmMensagem.TipoMensagem.MensagemYesNo, 2) = DialogResult.Yes Then
                            ' This assignment on the Object field is resolved at run time, so the
                            ' form must expose pbMovimentoCondicaoPgtoControle.
                            fSmartPDVfrmUtilizaDadosTransacaoAnterior.pbMovimentoCondicaoPgtoControle = fTEFCondicaoPgto(x).Controle
                            If fSmartPDVfrmUtilizaDadosTransacaoAnterior.ShowDialog = DialogResult.Yes Then
                                lOperacaoRealizada = True
                            End If
                        End If
                    End If
                End If
            End If
            ' One unrealized entry undoes the whole sale. Abortar finalizes every entry already in
            ' fTEFs with 0 and clears the collection, and the return value tells the caller
            ' whether to print the coupon anyway.
            If lOperacaoRealizada = False Then
                Geral.glCommander.GravarLog("EfetuaOperacaoThreadNovo - mOperacaoRealizada = False - Abortar", True, "", "")
                Abortar()
                If fImprimirCupomAoSelecionarNao = False Then
                    Return TEFRetornoEfetuarOperacao.Erro_ImprimirCupomAoSelecionarNao
                Else
                    Return TEFRetornoEfetuarOperacao.OK_ImprimirCupomAoSelecionarNao
                End If
            End If
        Next
        '----------------------------------------------------
        Return TEFRetornoEfetuarOperacao.OK
    End Function
    '----------------------------------------------------
    Friend Function QuantidadeCartoes(byCondicaoPgto() As TEFCondicaoPgto) As Integer
        ' Counts every entry whose index is not 10, so any non-PIX index counts as a card.
        ' Example: indices 8, 10, 8 give 2. The array must not be Nothing, because UBound fails on
        ' it.
        Dim lQtdeCartoes As Integer = 0
        For x = 0 To UBound(byCondicaoPgto)
            If byCondicaoPgto(x).IndiceFormaPgto <> 10 Then
                lQtdeCartoes += 1
            End If
        Next
        Return lQtdeCartoes
    End Function
    '----------------------------------------------------
    Public Function Cancelar(ByVal byValor As Decimal, ByVal byNomeModalidade As String, Optional ByVal byNumeroControle As String = "", Optional ByVal byData As String = "") As Boolean
        ' The inputs are parked in fields for CancelarThread. Only an OK from the form counts as
        ' success; any other dialog result returns False.
        If fCarregouConfiguracao = False Then
            Return False
        End If
        fValor = byValor
        fDataTransacao = byData
        fNomeModalidade = byNomeModalidade
        fNumeroControle = byNumeroControle
        Dim lFrmTEF As frmTEF = New frmTEF(Me, "TEF", "")
        lFrmTEF.pbAcao = frmTEF.TEFAcao.Cancelar
        If lFrmTEF.ShowDialog <> DialogResult.OK Then
            Return False
        Else
            Return True
        End If
    End Function
    '----------------------------------------------------
    Friend Function CancelarThread() As Boolean
        Dim lOperacao As Long
        Dim lTEFSiTef As TEFSiTef
        Dim lCondicaoPgto As TEFCondicaoPgto
        Dim lTEFCappta As TEFCappta
        Dim lTEFElgin As TEFElgin
        ' Only the block that matches fTEFTipo runs. Each block adds its provider object under the
        ' key "0" before the shared print-and-confirm step.
        If fTEFTipo = TEFTipo.TEFSiTef Then
            lTEFSiTef = New TEFSiTef(Me, False)
            ' The operation code comes from the modality text, uppercased and matched with and
            ' without accents, and each later check overrides the earlier ones. Example: 'Cartão
            ' Débito' gives 211; a name containing both CARTEIRA DIGITAL and CREDITO ends at 123;
            ' a name matching nothing keeps 200.
            lOperacao = 200
            If InStr(UCase(fNomeModalidade), "CREDITO") > 0 Or InStr(UCase(fNomeModalidade), "CRÉDITO") > 0 Then
                lOperacao = 210
            End If
            If InStr(UCase(fNomeModalidade), "DEBITO") > 0 Or InStr(UCase(fNomeModalidade), "DÉBITO") > 0 Then
                lOperacao = 211
            End If
            If (InStr(UCase(fNomeModalidade), "CARTEIRA DIGITAL") > 0) Then
                lOperacao = 123
            End If
            lCondicaoPgto = New TEFCondicaoPgto
            ' The Controle is fixed and the amount is the one given to Cancelar. The retry loop
            ' repeats until the operator answers No, which aborts with the message.
            lCondicaoPgto.Controle = "999999999"
            lCondicaoPgto.Valor = fValor
            Do While lTEFSiTef.Comando(lOperacao, "", lCondicaoPgto) = False
                If Geral.MsgBoxNovo("Cancelamento  do TEF NÃO REALIZADO, tentar novamente?", "Mensagem", frmMensagem.TipoMensagem.MensagemYesNo, 1) = DialogResult.No Then
                    Geral.glCommander.GravarLog("CancelarThread - Abortar", True, "", "")
                    Abortar(True)
                    Return False
                End If
            Loop
            fTEFs.Add(lTEFSiTef, "0")
        End If
        '----------------------------------------------------
        If fTEFTipo = TEFTipo.TEFCappta Then
            lTEFCappta = New TEFCappta(Me)
            ' TEFCappta cancels by the provider control number passed to Cancelar, not by amount
            ' or modality.
            Do While lTEFCappta.CancelarPagamento(fNumeroControle, "") = False
                If Geral.MsgBoxNovo("Cancelamento  do TEF NÃO REALIZADO, tentar novamente?", "Mensagem", frmMensagem.TipoMensagem.MensagemYesNo, 1) = DialogResult.No Then
                    Geral.glCommander.GravarLog("CancelarThread - Abortar", True, "", "")
                    Abortar(True)
                    Return False
                End If
            Loop
            fTEFs.Add(lTEFCappta, "0")
        End If
        '----------------------------------------------------
        If fTEFTipo = TEFTipo.TEFElgin Then
            lTEFElgin = New TEFElgin(Me)
            ' TEFElgin gets one attempt with no retry prompt, and a failure returns False without
            ' Abortar. The amount is formatted with two decimals, using the current culture's
            ' decimal separator.
            If Not lTEFElgin.Administrativo(1, fNumeroControle, Format(fValor, "0.00"), fDataTransacao) Then Return False
            fTEFs.Add(lTEFElgin, "0")
        End If
        '----------------------------------------------------
        For x = 1 To fTEFs.Count
            ' Receipts carry the cancellation title. A print the operator gives up on aborts
            ' everything with the message and returns False.
            Do While Imprime(fTEFs(x).CondicaoPgto, fTEFs(x).DadosTransacao, "C A N C E L A M E N T O  T E F") = False
                Geral.glCommander.GravarLog("CancelarThread - Abortar", True, "", "")
                Abortar(True)
                Return False
            Loop
        Next x
        '----------------------------------------------------
        TEFConfirmar()
        System.Threading.Thread.Sleep(1000)
        Return True
    End Function
    '----------------------------------------------------
    Friend Sub Reimprimir()
        If fCarregouConfiguracao = False Then
            Exit Sub
        End If
        Dim lFrmTEF As frmTEF = New frmTEF(Me, "TEF", "")
        lFrmTEF.pbAcao = frmTEF.TEFAcao.Reimprimir
        lFrmTEF.ShowDialog()
    End Sub
    '----------------------------------------------------
    Friend Sub ReimprimirThread()
        Dim lTEFCappta As TEFCappta
        If fTEFTipo = TEFTipo.TEFCappta Then
            lTEFCappta = New TEFCappta(Me)
            ' Only TEFCappta reprints here. Its object stays in fTEFs under a fixed key, and this
            ' method neither prints nor confirms, so the object remains until a later TEFConfirmar
            ' or Abortar clears the collection.
            If lTEFCappta.Reimprimir = True Then
                fTEFs.Add(lTEFCappta, "999999997")
            End If
        End If
    End Sub
    '----------------------------------------------------
    Friend Sub Configuracoes()
        Dim lFrmConfiguracoes As New frmConfiguracoes
        lFrmConfiguracoes.pbTEFOrigem = Me
        lFrmConfiguracoes.ShowDialog()
    End Sub
    '----------------------------------------------------
    Friend Function VerificarTipo(ByVal byCondicaoPgto As TEFCondicaoPgto) As Boolean
        '----------------------------------------------------
        Dim lResposta As String
        '----------------------------------------------------
        If fContTEF > 1 Then
            ' The label shows the entry name and amount. Example: 1234.5 shows as 1.234,50 under a
            ' pt-BR culture.
            Dim lFrmTEFTipo As New frmTEFTipo(byCondicaoPgto.Nome & " R$ " & Format(byCondicaoPgto.Valor, "###,###,##0.00"), fTEFDedicado, fTEFDiscado, fTEFBanrisul, fTEFSicredi, fTEFDiscadoRealizado)
            ' The form's dialog result, taken as its number, is the chosen TEFTipo.
            ' DialogResult.No (7) counts as no choice and fails the entry.
            lResposta = CStr(lFrmTEFTipo.ShowDialog())
            'is numeric
            If IsNumeric(lResposta) = False Or lResposta = CStr(DialogResult.No) Then
                Geral.MsgBoxNovo("Nenhuma operadora de cartão foi selecionada. Processo abortado.", "TEF", frmMensagem.TipoMensagem.MensagemOk, 1)
                Return False
            End If
            ' This overwrites the configured provider for every later call as well, not just for
            ' this entry.
            fTEFTipo = CByte(lResposta)
        End If
        Return True
    End Function
    '----------------------------------------------------
    Public Function Bloquear() As Boolean
        ' Reads a global flag that this class never sets.
        Return Geral.glTEFBloquear
    End Function
    '----------------------------------------------------
    Friend Function OperadorCodigo() As Integer
        Return fOperadorCodigo
    End Function
    '----------------------------------------------------
    Friend Function OperadorNome() As String
        Return fOperadorNome
    End Function
    '----------------------------------------------------
    Friend Function Cupom() As String
        Return fCupom
    End Function
    '----------------------------------------------------
    Friend Function Terminal() As Integer
        Return fTerminal
    End Function
    '----------------------------------------------------
    Friend Function Filial() As Integer
        Return fFilial
    End Function
    '----------------------------------------------------
    Public Property IP() As String
        Get
            Return fIP
        End Get
        Set(value As String)
            fIP = value
        End Set
    End Property
    '----------------------------------------------------
    Public Property Porta() As Integer
        Get
            Return fPorta
        End Get
        Set(value As Integer)
            fPorta = value
        End Set
    End Property
    '----------------------------------------------------
    Public Property CodigoEmpresa() As String
        Get
            Return fCodigoEmpresa
        End Get
        Set(value As String)
            fCodigoEmpresa = value
        End Set
    End Property
    '----------------------------------------------------
    Public Property IdentificacaoTerminal() As String
        Get
            Return fIdentificacaoTerminal
        End Get
        Set(value As String)
            fIdentificacaoTerminal = value
        End Set
    End Property
    '----------------------------------------------------
    Public Property CNPJAutomacao() As String
        Get
            Return fCNPJAutomacao
        End Get
        Set(value As String)
            fCNPJAutomacao = value
        End Set
    End Property
    '----------------------------------------------------
    Public Property CNPJLoja() As String
        Get
            Return fCNPJLoja
        End Get
        Set(value As String)
            fCNPJLoja = value
        End Set
    End Property
    '----------------------------------------------------
    Public Property NomeLoja() As String
        Get
            Return fNomeLoja
        End Get
        Set(value As String)
            fNomeLoja = value
        End Set
    End Property
    '----------------------------------------------------
    Public Property AdmUsuario() As String
        Get
            Return fAdmUsuario
        End Get
        Set(value As String)
            fAdmUsuario = value
        End Set
    End Property
    '----------------------------------------------------
    Public Property AdmSenha() As String
        Get
            Return fAdmSenha
        End Get
        Set(value As String)
            fAdmSenha = value
        End Set
    End Property
    '----------------------------------------------------
    Public Property AlterouConfiguracoes() As Boolean
        Get
            Return fAlterouConfiguracoes
        End Get
        Set(value As Boolean)
            fAlterouConfiguracoes = value
        End Set
    End Property
    '----------------------------------------------------
    Public Property TEFTipoGetSet() As TEFTipo
        Get
            ' Setting this changes the provider that every later Thread method dispatches on.
            ' fContTEF is not changed.
            Return fTEFTipo
        End Get
        Set(value As TEFTipo)
            fTEFTipo = value
        End Set
    End Property
    '----------------------------------------------------
    Friend Function SelfCheckout() As Boolean
        Return fSelfCheckout
    End Function
    '----------------------------------------------------
    Friend Function SelfCheckoutMensagemTop() As Single
        Return fSelfCheckoutMensagemTop
    End Function
    '----------------------------------------------------
    Friend Sub GravaArquivo(ByVal byControleCondicaoPgto As String, ByVal byDataFiscal As String, ByVal byHorario As String)
        ' Errors while creating the folder are ignored. After On Error GoTo 0, errors from opening
        ' or writing the file propagate to the caller.
        On Error Resume Next
        If Directory.Exists(Geral.glCommander.Path & "\TefDedicado\") = False Then
            Directory.CreateDirectory(Geral.glCommander.Path & "\TefDedicado\")
        End If
        On Error GoTo 0
        ' File number 7 is shared by all four file helpers, so it is closed first in case an
        ' earlier call left it open.
        FileClose(7)
        ' OpenMode.Output replaces any earlier tra. file for the same control.
        FileOpen(7, Geral.glCommander.Path & "\TefDedicado\" & "tra." & byControleCondicaoPgto, OpenMode.Output)
        ' Writes one fixed-width record of 70 characters: coupon 20, fiscal date 8, time 6 and
        ' control 36, each fitted to its width by CFixo.
        PrintLine(7, Geral.glCommander.CFixo(fCupom, 20, "T") & Geral.glCommander.CFixo(byDataFiscal, 8, "T") & Geral.glCommander.CFixo(byHorario, 6, "T") & Geral.glCommander.CFixo(byControleCondicaoPgto, 36, "T"))
        FileClose(7)
    End Sub
    '----------------------------------------------------
    Friend Sub GravaArquivoFim(ByVal byControleCondicaoPgto As String, ByVal byNSU As String)
        On Error Resume Next
        If Directory.Exists(Geral.glCommander.Path & "\TefDedicado\") = False Then
            Directory.CreateDirectory(Geral.glCommander.Path & "\TefDedicado\")
        End If
        On Error GoTo 0
        FileClose(7)
        ' The cf. file holds the NSU fitted to 20 characters. Imprime deletes it before each
        ' print, and TEFConfirmar or Abortar delete it together with the tra. file.
        FileOpen(7, Geral.glCommander.Path & "\TefDedicado\" & "cf." & byControleCondicaoPgto, OpenMode.Output)
        PrintLine(7, Geral.glCommander.CFixo(byNSU, 20, "T"))
        FileClose(7)
    End Sub
    '----------------------------------------------------
    Friend Sub RemoveArquivoTemp(ByVal byControleCondicaoPgto As String)
        ' Errors stay suppressed for the whole method, so a missing folder or a locked file is
        ' silently skipped.
        On Error Resume Next
        FileClose(7)
        If File.Exists(Geral.glCommander.Path & "\TefDedicado\" & "tra." & byControleCondicaoPgto) Then
            File.Delete(Geral.glCommander.Path & "\TefDedicado\" & "tra." & byControleCondicaoPgto)
        End If
        If File.Exists(Geral.glCommander.Path & "\TefDedicado\" & "cf." & byControleCondicaoPgto) Then
            File.Delete(Geral.glCommander.Path & "\TefDedicado\" & "cf." & byControleCondicaoPgto)
        End If
        On Error GoTo 0
    End Sub
    '----------------------------------------------------
    Friend Sub RemoveArquivoFimTemp(ByVal byControleCondicaoPgto As String)
        ' Only the cf. file is removed; the tra. file for the same control stays.
        On Error Resume Next
        FileClose(7)
        If File.Exists(Geral.glCommander.Path & "\TefDedicado\" & "cf." & byControleCondicaoPgto) Then
            File.Delete(Geral.glCommander.Path & "\TefDedicado\" & "cf." & byControleCondicaoPgto)
        End If
        On Error GoTo 0
    End Sub
    '----------------------------------------------------
    Public Sub Menu()
        If fCarregouConfiguracao = False Then
            Exit Sub
        End If
        Dim lFrmTEFTransacaoGerencial As New frmTEFTransacaoGerencial(Me)
        lFrmTEFTransacaoGerencial.ShowDialog()
    End Sub
    '----------------------------------------------------
    Friend Function Administrativo(Optional ByVal byOpcao As String = "") As Boolean
        If fCarregouConfiguracao = False Then
            Return False
        End If

        ' byOpcao is passed to the form as its third argument. This method does not read it.
        Dim lFrmTEF As frmTEF = New frmTEF(Me, "TEF", byOpcao)
        lFrmTEF.pbAcao = frmTEF.TEFAcao.Administrativo
        If lFrmTEF.ShowDialog <> DialogResult.OK Then
            Return False
        Else
            Return True
        End If

    End Function
    '----------------------------------------------------
    Friend Function AdministrativoThread(Optional ByVal byOpcao As String = "") As Boolean
        Dim lTEFSiTef As TEFSiTef
        Dim lCondicaoPgto As TEFCondicaoPgto
        Dim lOperacao As Boolean

        ' TEFSiTef gets one attempt with operation 110 and a fixed Controle, and its object is
        ' kept only if the attempt succeeds.
        If fTEFTipo = TEFTipo.TEFSiTef Then
            lTEFSiTef = New TEFSiTef(Me, True)
            lCondicaoPgto = New TEFCondicaoPgto
            lCondicaoPgto.Controle = "1234567890"
            lOperacao = lTEFSiTef.Comando(110, "", lCondicaoPgto)
            If lOperacao Then fTEFs.Add(lTEFSiTef, "0")
        End If
        '----------
        '----------
        If fTEFTipo = TEFTipo.TEFElgin Then
            Dim lTEFElgin As New TEFElgin(Me)
            ' The TEFElgin object is kept whatever Administrativo returns, so its receipt is still
            ' printed and confirmed. The option is converted with CType to Integer, so it must
            ' hold digits or the conversion throws.
            lTEFElgin.Administrativo(CType(Geral.glCommander.ValNull(byOpcao, "**"), Integer), "", "", "")
            fTEFs.Add(lTEFElgin, "0")
        End If
        '----------
        If fTEFs.Count < 1 Then
            ' With no provider object in fTEFs, nothing was done. Otherwise every receipt is
            ' printed before one confirmation covers all of them.
            Return False
        Else
            For x = 1 To fTEFs.Count
                Do While Imprime(fTEFs(x).CondicaoPgto, fTEFs(x).DadosTransacao, "C O M P R O V A N T E   T E F") = False
                    Geral.glCommander.GravarLog("AdministrativoThread - Abortar", True, "", "")
                    Abortar()
                    Return False
                Loop
            Next x
            TEFConfirmar()
            System.Threading.Thread.Sleep(1000)
            Return True
        End If
    End Function
    '----------------------------------------------------
    Friend Function Recebimento() As Boolean
        If fCarregouConfiguracao = False Then
            Return False
        End If
        Dim lFrmTEF As frmTEF = New frmTEF(Me, "TEF", "")
        lFrmTEF.pbAcao = frmTEF.TEFAcao.Recebimento
        If lFrmTEF.ShowDialog <> DialogResult.OK Then
            Return False
        Else
            Return True
        End If
    End Function
    '----------------------------------------------------
    Friend Function RecebimentoThread() As Boolean
        Dim lTipoCartao As Integer = 0
        Dim lIndiceFormaPgto As Integer = 8
        Dim lTEFSiTef As TEFSiTef
        Dim lCondicaoPgto As TEFCondicaoPgto
        Dim x As Integer
        Dim lFrmTEFRecebimentoValor As New frmTEFRecebimentoValor
        ' The value form reports through the globals glTEFValorRecebimento,
        ' glTEFValorRecebimentoCondicaoPgto and glTEFValorRecebimentoDocumentoCliente; a cancel
        ' leaves the amount at 0, not at an earlier receipt's.
        glTEFValorRecebimento = 0
        lFrmTEFRecebimentoValor.txtValor.SetaPadrao()
        lFrmTEFRecebimentoValor.ShowDialog()

        '---------------------------------------------------
        If glTEFValorRecebimento = 0 Then
            ' A zero amount, which is also what a cancelled value form leaves, ends the receipt
            ' without calling any provider.
            Return False
        End If

        ' The chosen payment text sets the codes: 'CARTÃO CRÉDITO' gives TipoCartao 3, 'CARTÃO
        ' DÉBITO' gives 2, and 'PIX' gives 122 with index 10. Any other text keeps 0 and index 8.
        ' Trim removes outer spaces, but case and accents must match exactly.
        Select Case Trim(glTEFValorRecebimentoCondicaoPgto)
            Case "CARTÃO CRÉDITO"
                lTipoCartao = 3
            Case "CARTÃO DÉBITO"
                lTipoCartao = 2
            Case "PIX"
                lTipoCartao = 122
                lIndiceFormaPgto = 10
        End Select
        TEFSetaMensagem("Recebimento de Conta...", False, "", "")
        '----------
        '----------
        lCondicaoPgto = New TEFCondicaoPgto
        lCondicaoPgto.Controle = "999999999"
        lCondicaoPgto.Valor = glTEFValorRecebimento
        lCondicaoPgto.PixParametros = fPixParametros
        lCondicaoPgto.IndiceFormaPgto = lIndiceFormaPgto
        lCondicaoPgto.TipoCartao = lTipoCartao

        If lCondicaoPgto.PixParametros IsNot Nothing And Trim(glTEFValorRecebimentoCondicaoPgto) = "PIX" Then
            Dim lTEFTipo As TEF.TEFTipo = fTEFTipo
            Dim lCentralPix As CentralPix = New CentralPix(Me)
            ' The same temporary switch from TEFElgin to TEFSiTef as in EfetuaOperacaoThreadNovo.
            ' It is restored both when the operator gives up and after success.
            If lTEFTipo = TEF.TEFTipo.TEFElgin Then fTEFTipo = TEF.TEFTipo.TEFSiTef
            If fSelfCheckout = False Then
                TEFSetaMensagem("Aguarde...", False, "", glTEFValorRecebimentoCondicaoPgto & " R$ " & Format(lCondicaoPgto.Valor, "###,###,##0.00"))
            End If
            Do
                If lCentralPix.Registrar(lCondicaoPgto) Then
                    fTEFs.Add(lCentralPix, "0")
                    Exit Do
                Else
                    If Geral.MsgBoxNovo("Operação com " & glTEFValorRecebimentoCondicaoPgto & " NÃO REALIZADA, tentar novamente?", "Mensagem", frmMensagem.TipoMensagem.MensagemYesNo, 1) = DialogResult.No Then
                        If lTEFTipo = TEF.TEFTipo.TEFElgin Then fTEFTipo = lTEFTipo
                        Return False
                    Else
                        Geral.glTEFESC = 0
                        TEFSetaMensagem("Aguarde...", False, "", "")
                    End If
                End If
            Loop
            If lTEFTipo = TEF.TEFTipo.TEFElgin Then fTEFTipo = lTEFTipo
        Else
            '----------
            If fTEFTipo = TEFTipo.TEFSiTef Then
                ' Only TEFSiTef and TEFElgin are handled on this path. With any other fTEFTipo,
                ' fTEFs stays empty and the method returns False.
                lTEFSiTef = New TEFSiTef(Me, True)
                Do While lTEFSiTef.Comando(lTipoCartao, "", lCondicaoPgto) = False
                    If Geral.MsgBoxNovo("Operação com CARTÃO NÃO REALIZADA, tentar novamente?", "TEF", frmMensagem.TipoMensagem.MensagemYesNo, 1) = DialogResult.No Then
                        Geral.glCommander.GravarLog("RecebimentoThread - Abortar", True, "", "")
                        Abortar()
                        Return False
                    End If
                Loop
                fTEFs.Add(lTEFSiTef, "0")
            End If
            '----------
            '----------
            If fTEFTipo = TEFTipo.TEFElgin Then
                Dim lTEFElgin As New TEFElgin(Me)
                Do While lTEFElgin.Comando(lCondicaoPgto, True) = False
                    If Geral.MsgBoxNovo("Operação com CARTÃO NÃO REALIZADA, tentar novamente?", "TEF", frmMensagem.TipoMensagem.MensagemYesNo, 1) = DialogResult.No Then
                        Geral.glCommander.GravarLog("RecebimentoThread - Abortar", True, "", "")
                        Abortar()
                        Return False
                    End If
                Loop
                fTEFs.Add(lTEFElgin, "0")
            End If
            '----------
            '----------
        End If
        If fTEFs.Count < 1 Then
            Return False
        Else
            For x = 1 To fTEFs.Count
                ' Before printing, each transaction gets the customer document that the value form
                ' entered, set late-bound on DadosTransacao.
                fTEFs(x).DadosTransacao.pbDocumentoCliente = glTEFValorRecebimentoDocumentoCliente
                Do While Imprime(fTEFs(x).CondicaoPgto, fTEFs(x).DadosTransacao, "C O M P R O V A N T E   T E F") = False
                    Geral.glCommander.GravarLog("RecebimentoThread - Imprime - Abortar", True, "", "")
                    Abortar()
                    Return False
                Loop
            Next x
            TEFConfirmar()
            System.Threading.Thread.Sleep(1000)
            Return True
        End If
    End Function
    '----------------------------------------------------
    Friend Sub Bancario()
        If fCarregouConfiguracao = False Then
            Exit Sub
        End If
        Dim lFrmTEF As frmTEF = New frmTEF(Me, "TEF", "")
        lFrmTEF.pbAcao = frmTEF.TEFAcao.Bancario
        lFrmTEF.ShowDialog()
    End Sub
    '----------------------------------------------------
    Friend Sub BancarioThread()
        Dim lTEFSiTef As TEFSiTef
        Dim x As Integer
        If fTEFTipo = TEFTipo.TEFSiTef Then
            lTEFSiTef = New TEFSiTef(Me, False)
            ' Operation 310 is sent with Nothing as the payment entry, so no amount or Controle
            ' goes with it.
            Do While lTEFSiTef.Comando(310, "", Nothing) = False
                If Geral.MsgBoxNovo("Operação NÃO REALIZADA, tentar novamente?", "TEF", frmMensagem.TipoMensagem.MensagemYesNo, 1) = DialogResult.No Then
                    Geral.glCommander.GravarLog("BancarioThread - Abortar", True, "", "")
                    Abortar()
                    Exit Sub
                End If
            Loop
            fTEFs.Add(lTEFSiTef, "0")
        End If
        If fTEFs.Count < 1 Then
            Exit Sub
        Else
            For x = 1 To fTEFs.Count
                Do While Imprime(fTEFs(x).CondicaoPgto, fTEFs(x).DadosTransacao, "C O M P R O V A N T E   T E F") = False
                    Geral.glCommander.GravarLog("BancarioThread - Imprime - Abortar", True, "", "")
                    Abortar()
                    Exit Sub
                Loop
            Next x
            TEFConfirmar()
            System.Threading.Thread.Sleep(1000)
        End If
    End Sub
    '----------------------------------------------------
    Friend Function Recarga() As Boolean
        If fCarregouConfiguracao = False Then
            Return False
        End If
        Dim lFrmTEF As frmTEF = New frmTEF(Me, "TEF", "")
        lFrmTEF.pbAcao = frmTEF.TEFAcao.Recarga
        If lFrmTEF.ShowDialog <> DialogResult.OK Then
            Return False
        Else
            Return True
        End If
    End Function
    '----------------------------------------------------
    Friend Function RecargaThread() As Boolean
        Dim lTEFSiTef As TEFSiTef
        Dim lCondicaoPgto As TEFCondicaoPgto
        Dim x As Integer
        '----------
        '----------
        If fTEFTipo = TEFTipo.TEFSiTef Then
            lTEFSiTef = New TEFSiTef(Me, True)
            lCondicaoPgto = New TEFCondicaoPgto
            ' The recharge uses operation 300 with its own fixed Controle and the same retry,
            ' print and confirm pattern as the other operations.
            lCondicaoPgto.Controle = "999999998"
            Do While lTEFSiTef.Comando(300, "", lCondicaoPgto) = False
                If Geral.MsgBoxNovo("Operação NÃO REALIZADA, tentar novamente?", "TEF", frmMensagem.TipoMensagem.MensagemYesNo, 1) = DialogResult.No Then
                    Geral.glCommander.GravarLog("RecargaThread - Abortar", True, "", "")
                    Abortar()
                    Return False
                End If
            Loop
            fTEFs.Add(lTEFSiTef, "0")
        End If
        If fTEFs.Count < 1 Then
            Return False
        Else
            For x = 1 To fTEFs.Count
                Do While Imprime(fTEFs(x).CondicaoPgto, fTEFs(x).DadosTransacao, "C O M P R O V A N T E   T E F") = False
                    Geral.glCommander.GravarLog("RecargaThread - Imprime - Abortar", True, "", "")
                    Abortar()
                    Return False
                Loop
            Next x
            TEFConfirmar()
            System.Threading.Thread.Sleep(1000)
            Return True
        End If
    End Function
    '----------------------------------------------------
    Public Function PagamentoTitulo(ByVal byValor As Decimal, ByVal byTipoNome As String, Optional ByVal byCondicaoPgto() As TEFCondicaoPgto = Nothing) As Boolean
        Dim lPix As Boolean
        ' A zero amount returns True even before the configuration check, so such a title is
        ' settled without any TEF.
        If byValor = 0 Then
            Return True
        End If
        If fCarregouConfiguracao = False Then
            Return False
        End If
        lPix = False
        ' PIX is detected by 'PIX' appearing anywhere in the uppercased type name.
        If InStr(UCase(byTipoNome), "PIX") > 0 Then
            lPix = True
        End If
        Dim lMensagemPergunta As String = "Realizar Operação TEF com "
        If lPix Then
            lMensagemPergunta = lMensagemPergunta & "PIX?"
        Else
            lMensagemPergunta = lMensagemPergunta & "CARTÃO?"
        End If
        ' Question rules: cards always ask; PIX asks only when fPerguntarSeUsaTEFComPIX is 1,
        ' settles without TEF when it is 2, and goes straight to TEF for any other value. On No, a
        ' SmartPOS setup returns False, while other setups may choose to settle the title without
        ' TEF.
        If lPix = False Or (lPix = True And fPerguntarSeUsaTEFComPIX = 1) Then
            If Geral.MsgBoxNovo(lMensagemPergunta, "Mensagem", frmMensagem.TipoMensagem.MensagemYesNo, 1) = DialogResult.No Then
                If fTemSmartPOS Then
                    Return False
                End If
                If Geral.MsgBoxNovo("Deseja liquidar o titulo sem realizar a operação com TEF?", "Mensagem", frmMensagem.TipoMensagem.MensagemYesNo, 2) = DialogResult.Yes Then
                    Return True
                Else
                    Return False
                End If
            End If
        Else
            If fPerguntarSeUsaTEFComPIX = 2 And lPix = True Then
                Return True
            End If
        End If
        ' The entries and the amount are parked for PagamentoTituloThread. byCondicaoPgto may be
        ' Nothing, which sends the title down the provider path.
        fTEFCondicaoPgto = byCondicaoPgto
        fValor = byValor
        Dim lFrmTEF As frmTEF = New frmTEF(Me, "TEF", "")
        lFrmTEF.pbAcao = frmTEF.TEFAcao.PagamentoTitulo
        lFrmTEF.pbPix = lPix
        If lFrmTEF.ShowDialog <> DialogResult.OK Then
            Return False
        Else
            Return True
        End If
    End Function
    '----------------------------------------------------
    Friend Function PagamentoTituloThread(ByVal byPix As Boolean)
        ' Declared without As, so it returns an Object holding a Boolean. A first entry with
        ' PixParametros goes through CentralPix and skips the provider path, and byPix is not
        ' consulted there. That entry's Controle and Valor are overwritten with the fixed control
        ' and fValor.
        Dim lUsaTEF As Boolean = True
        If fTEFCondicaoPgto IsNot Nothing Then
            If fTEFCondicaoPgto(0) IsNot Nothing Then
                If fTEFCondicaoPgto(0).PixParametros IsNot Nothing Then
                    lUsaTEF = False
                    fTEFCondicaoPgto(0).Controle = "999999999"
                    fTEFCondicaoPgto(0).Valor = fValor
                    Dim lTEFTipo As TEF.TEFTipo = fTEFTipo
                    Dim lCentralPix As CentralPix = New CentralPix(Me)
                    If lTEFTipo = TEF.TEFTipo.TEFElgin Then fTEFTipo = TEF.TEFTipo.TEFSiTef
                    If fSelfCheckout = False Then
                        TEFSetaMensagem("Aguarde...", False, "", fTEFCondicaoPgto(0).Nome & " R$ " & Format(fTEFCondicaoPgto(0).Valor, "###,###,##0.00"))
                    End If
                    Do
                        If lCentralPix.Registrar(fTEFCondicaoPgto(0)) Then
                            fTEFs.Add(lCentralPix, fTEFCondicaoPgto(0).Controle)
                            Exit Do
                        Else
                            If Geral.MsgBoxNovo("Operação com PIX NÃO REALIZADA, tentar novamente?", "Mensagem", frmMensagem.TipoMensagem.MensagemYesNo, 1) = DialogResult.No Then
                                If lTEFTipo = TEF.TEFTipo.TEFElgin Then fTEFTipo = lTEFTipo
                                ' Giving up restores fTEFTipo and returns False without calling
                                ' Abortar.
                                Return False
                            Else
                                Geral.glTEFESC = 0
                                TEFSetaMensagem("Aguarde...", False, "", "")
                            End If
                        End If
                    Loop
                    If lTEFTipo = TEF.TEFTipo.TEFElgin Then fTEFTipo = lTEFTipo
                End If
            End If
        End If
        If lUsaTEF Then
            If fTEFTipo = TEFTipo.TEFSiTef Then
                Dim lTEFSiTef As New TEFSiTef(Me, False)
                Dim lCondicaoPgto As New TEFCondicaoPgto
                lCondicaoPgto.Controle = "999999999"
                lCondicaoPgto.Valor = fValor
                ' TEFSiTef gets operation 0 for a card and 122 for PIX.
                Dim lOperacaoPix As Integer = 0
                If byPix Then
                    lOperacaoPix = 122
                End If
                Do While lTEFSiTef.Comando(lOperacaoPix, "", lCondicaoPgto) = False
                    If Geral.MsgBoxNovo("Operação NÃO REALIZADA, tentar novamente?", "Mensagem", frmMensagem.TipoMensagem.MensagemYesNo, 1) = DialogResult.No Then
                        Geral.glCommander.GravarLog("PagamentoTituloThread - Abortar", True, "", "")
                        Abortar()
                        Return False
                    End If
                Loop
                fTEFs.Add(lTEFSiTef, "0")
            End If
            ' The TEFCappta path ignores byPix and always sends a plain entry with the amount.
            If fTEFTipo = TEFTipo.TEFCappta Then
                Dim lTEFCappta As New TEFCappta(Me)
                Dim lCondicaoPgto As New TEFCondicaoPgto
                lCondicaoPgto.Controle = "999999999"
                lCondicaoPgto.Valor = fValor
                Do While lTEFCappta.Comando(lCondicaoPgto) = False
                    If Geral.MsgBoxNovo("Operação com CARTÃO NÃO REALIZADA, tentar novamente?", "TEF", frmMensagem.TipoMensagem.MensagemYesNo, 1) = DialogResult.No Then
                        Geral.glCommander.GravarLog("PagamentoTituloThread - Abortar", True, "", "")
                        Abortar()
                        Return False
                    Else
                        TEFSetaMensagem("Aguarde...", False, "", "")
                    End If
                Loop
                fTEFs.Add(lTEFCappta, "0")
            End If
            If fTEFTipo = TEFTipo.TEFElgin Then
                Dim lTEFElgin As New TEFElgin(Me)
                ' Format rounds fValor to two decimals before it is assigned to Valor. Only the
                ' PIX case also sets index 10.
                Dim lCondicaoPgto As TEFCondicaoPgto = New TEFCondicaoPgto With {.Controle = "999999999", .Valor = Format(fValor, "0.00")}
                'PIX
                If byPix Then
                    lCondicaoPgto.IndiceFormaPgto = 10
                End If
                Do While lTEFElgin.Comando(lCondicaoPgto, True) = False
                    If Geral.MsgBoxNovo("Operação NÃO REALIZADA, tentar novamente?", "TEF", frmMensagem.TipoMensagem.MensagemYesNo, 1) = DialogResult.No Then
                        Geral.glCommander.GravarLog("PagamentoTituloThread - Abortar", True, "", "")
                        Abortar()
                        Return False
                    Else
                        TEFSetaMensagem("Aguarde...", False, "", "")
                    End If
                Loop
                fTEFs.Add(lTEFElgin, "0")
            End If
        End If
        'Imprime transações das duas formas.
        For x = 1 To fTEFs.Count
            Do While Imprime(fTEFs(x).CondicaoPgto, fTEFs(x).DadosTransacao, "C O M P R O V A N T E   T E F") = False
                Geral.glCommander.GravarLog("PagamentoTituloThread - Imprime - Abortar", True, "", "")
                Abortar()
                Return False
            Loop
        Next x
        TEFConfirmar()
        System.Threading.Thread.Sleep(1000)
        Return True
    End Function
    '----------------------------------------------------
    Friend Sub DadosTransacaoAdiciona(ByVal byTEFDadosTransacao As TEFDadosTransacao)
        ' Appends one record. A Nothing array becomes size one; otherwise ReDim Preserve grows it
        ' by one and copies the contents. Example: with two records UBound is 1, the array grows
        ' to three, and the new record lands at index 2.
        If pbRetornaDadosTransacao Is Nothing Then
            ReDim pbRetornaDadosTransacao(0)
        Else
            ReDim Preserve pbRetornaDadosTransacao(UBound(pbRetornaDadosTransacao) + 1)
        End If
        pbRetornaDadosTransacao(UBound(pbRetornaDadosTransacao)) = byTEFDadosTransacao
    End Sub
    '----------------------------------------------------
    Public Function DadosTransacaoRetorna(ByVal byApaga As Boolean) As TEFDadosTransacao()
        ' Returns the same array reference. byApaga only clears the field, so the caller's array
        ' stays intact and the next DadosTransacaoAdiciona starts a new one. Nothing means no
        ' record was added since EfetuaOperacao cleared the list.
        Dim lRetorno() As TEFDadosTransacao = pbRetornaDadosTransacao
        If byApaga Then
            pbRetornaDadosTransacao = Nothing
        End If
        Return lRetorno
    End Function
    '----------------------------------------------------
    Public Function ObtemDadoPinpad(ByVal byObtemDadoPinPadTipo As String) As String
        If fCarregouConfiguracao = False Then
            Return ""
        End If
        ' The field carries the result back: it is cleared here, may be filled while frmTEF runs,
        ' and is read after the dialog closes.
        pbRetornoObtemDadoPinpad = ""
        Dim lFrmTef As frmTEF = New frmTEF(Me, "Aguarde", "")
        lFrmTef.pbAcao = frmTEF.TEFAcao.ObtemDadoPinpad
        lFrmTef.pbObtemDadoPinPadTipo = byObtemDadoPinPadTipo
        lFrmTef.ShowDialog()
        Return pbRetornoObtemDadoPinpad
    End Function
    '----------------------------------------------------
    Public Function ObtemDadoPinpadThread(ByVal byObtemDadoPinPadTipo As String) As Boolean
        Dim lObtemDadoPinPadTipo() As String
        Dim x As Integer
        Dim lTEFSiTef As TEFSiTef
        Dim lTEFCappta As TEFCappta
        Dim lTEFElgin As TEFElgin
        If fCarregouConfiguracao = False Then
            Return False
        End If

        ' With no type given, the operator picks CPF or CNPJ from frmTEFMenu, which replies
        ' through pbContinua and pbBuffer. A non-zero pbContinua ends the call with False.
        If byObtemDadoPinPadTipo = "" Then
            pbContinua = 0
            pbBuffer = ""
            lObtemDadoPinPadTipo = Split("CPF;CNPJ", ";")
            Dim lFrmTEFMenu As New frmTEFMenu
            lFrmTEFMenu.Combo1.Items.Clear()
            For x = 0 To UBound(lObtemDadoPinPadTipo)
                If Trim(lObtemDadoPinPadTipo(x)) <> "" Then
                    lFrmTEFMenu.Combo1.Items.Add(lObtemDadoPinPadTipo(x))
                End If
            Next
            ' Selecting index 0 needs at least one item; the fixed list here always has two.
            lFrmTEFMenu.Combo1.SelectedIndex = 0
            lFrmTEFMenu.lblTitulo.Text = "Informar documento?"
            lFrmTEFMenu.pbFormOrigem = Me
            lFrmTEFMenu.ShowDialog()
            If pbContinua <> 0 Then
                Return False
            End If
            byObtemDadoPinPadTipo = pbBuffer
        End If
        '----------------------------------------------------
        If fTEFTipo = TEFTipo.TEFSiTef Then
            lTEFSiTef = New TEFSiTef(Me, False)
            ' This call's result is not assigned to pbRetornoObtemDadoPinpad here. The check below
            ' reads whatever value the field holds.
            lTEFSiTef.ObtemDadoPinpadNovo(byObtemDadoPinPadTipo)
        End If
        '----------------------------------------------------
        If fTEFTipo = TEFTipo.TEFCappta Then
            lTEFCappta = New TEFCappta(Me)
            ' Any type text without 'CPF', CNPJ included, is sent as the Senha request.
            If InStr(UCase(byObtemDadoPinPadTipo), "CPF") > 0 Then
                pbRetornoObtemDadoPinpad = lTEFCappta.RequisicaoInformacaoPinpad(TEFCappta.RequisicaoInformacaoPinpadTipoInformacao.Cpf)
            Else
                pbRetornoObtemDadoPinpad = lTEFCappta.RequisicaoInformacaoPinpad(TEFCappta.RequisicaoInformacaoPinpadTipoInformacao.Senha)
            End If
        End If
        '----------------------------------------------------
        If fTEFTipo = TEFTipo.TEFElgin Then
            lTEFElgin = New TEFElgin(Me)
            pbRetornoObtemDadoPinpad = lTEFElgin.RequisicaoInformacaoPinpad(byObtemDadoPinPadTipo)
        End If
        '----------------------------------------------------
        If pbRetornoObtemDadoPinpad = "" Then
            ' An empty reply counts as failure for every provider path.
            Return False
        End If
        Return True
    End Function
End Class
