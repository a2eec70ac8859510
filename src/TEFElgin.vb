Imports CentralCompumate.Net

Imports System.Runtime.InteropServices
Imports System.Text
Imports System.Text.RegularExpressions
Imports Newtonsoft.Json

Public Class TEFElgin

    ''' <summary>
    ''' Operation kinds passed to Interacao and coletar to choose which library call continues the
    ''' dialogue. OPERACAO_TEF (0) is also sent as the operation code in coletar's follow-up calls.
    ''' </summary>
    Private Const OPERACAO_TEF As Integer = 0
    Private Const OPERACAO_ADM As Integer = 1
    Private Const OPERACAO_PIX As Integer = 2
    ''' <summary>
    ''' Supplies connection settings, store identity and admin credentials, and receives the
    ''' finished record through GravaArquivo and DadosTransacaoAdiciona.
    ''' </summary>
    Private fTEFOrigem As TEF
    ''' <summary>
    ''' Created once per instance and then updated field by field, never replaced.
    ''' </summary>
    Private fDadosTransacao As TEFDadosTransacao = New TEFDadosTransacao
    Private fCondicaoPgto As TEFCondicaoPgto
    ''' <summary>
    ''' Written by the input forms, which receive this object as their origin. It holds the
    ''' operator's typed value or menu choice that coletar sends back.
    ''' </summary>
    Public pbBuffer As String
    ''' <summary>
    ''' Set by the same forms. coletar treats 0 as accept and any other value as cancel, which it
    ''' sends as reply code "9".
    ''' </summary>
    Public pbContinua As Long
    Private fTEFDataFiscal As String
    Private fTEFHorario As String
    ''' <summary>
    ''' Gates finalizar. Callers set it to True just before calling finalizar when they need the
    ''' library's FinalizarOperacaoTEF to run.
    ''' </summary>
    Private fConectado As Boolean = False
    ''' <summary>
    ''' Gates confirmar, so ConfirmarOperacaoTEF is only sent after a reply that needs it. confirmar
    ''' clears it again.
    ''' </summary>
    Private fConfirmar As Boolean = False
    ''' <summary>
    ''' Operation number as text, taken from the library's replies. IncrementarSequencial advances
    ''' it before each new operation.
    ''' </summary>
    Private fSequencial As String
    Private fNomeAutomacaoComercial As String = "Dranolix"
    Private fVersaoAutomacaoComercial As String = "v01.01.01"
    ''' <summary>
    ''' Set by adm when the option is 1, or when the operator picks the cancel entry in a menu.
    ''' Nothing in this class clears it afterwards, so it also affects later calls on the same
    ''' instance.
    ''' </summary>
    Private fAdministrativoCancelar As Boolean = False
    Private fAdministrativoCancelarNSU As String = ""

    ''' <summary>
    ''' Each declared library function returns a pointer to an ANSI JSON string, which TrataRetorno
    ''' turns into text.
    ''' </summary>
    Public Declare Ansi Function SetClientTCP Lib "E1_Tef01.dll" (ByVal ip As String, porta As Integer) As IntPtr

    ''' <summary>
    ''' Called by Inicializa right after SetClientTCP, with the automation name, version, store
    ''' name, company code and terminal identification.
    ''' </summary>
    Public Declare Ansi Function ConfigurarDadosPDV Lib "E1_Tef01.dll" (ByVal textoPinpad As String, ByVal versaoAC As String, ByVal nomeEstabelecimento As String, ByVal loja As String, ByVal identificadorPontoCaptura As String) As IntPtr

    '-> METODO USADO PARA INICIAR UMA NOVA OPERACAO.
    Public Declare Ansi Function IniciarOperacaoTEF Lib "E1_Tef01.dll" (ByVal dadosCaptura As String) As IntPtr

    '-> METODO USADO PARA FINALIZAR A OPERACAO.
    Public Declare Ansi Function FinalizarOperacaoTEF Lib "E1_Tef01.dll" (id As Integer) As IntPtr

    '-> METODO USADO PARA DEFINIR O ID DA OPERACAO E DEFINIR O VALOR TOTAL DA VENDA.
    Public Declare Ansi Function RealizarPagamentoTEF Lib "E1_Tef01.dll" (codigoOperacao As Integer, ByVal dadosCaptura As String, novaTransacao As Boolean) As IntPtr

    '-> METODO USADO PARA DEFINIR O ID DA OPERACAO E DEFINIR O VALOR TOTAL DA VENDA.
    Public Declare Ansi Function RealizarPixTEF Lib "E1_Tef01.dll" (ByVal dadosCaptura As String, novaTransacao As Boolean) As IntPtr

    '-> METODO USADO PARA DEFINIR O ID DA OPERACAO E DEFINIR O VALOR TOTAL DA VENDA DAS OPERACOES ADMINISTRATIVAS.
    Public Declare Ansi Function RealizarAdmTEF Lib "E1_Tef01.dll" (codigoOperacao As Integer, ByVal dadosCaptura As String, novaTransacao As Boolean) As IntPtr

    '-> METODO USADO PARA CONFIRMAR OU DESFAZER UMA TRANSACAO.
    Public Declare Ansi Function ConfirmarOperacaoTEF Lib "E1_Tef01.dll" (id As Integer, acao As Integer) As IntPtr

    '-> METODO USADO PARA REALIZAR A COLETA DE INFORMACAO SENSIVEL NO PINPAD.
    Public Declare Ansi Function RealizarColetaPinPad Lib "E1_Tef01.dll" (tipoColeta As Integer, confirmar As Boolean) As IntPtr

    '-> METODO USADO PARA CONFIRMAR A LEITURA DA INFORMACAO SENSIVEL NO PINPAD.
    Public Declare Ansi Function ConfirmarCapturaPinPad Lib "E1_Tef01.dll" (tipoColeta As Integer, ByRef dadosCaptura As String) As IntPtr

    '-> METODO USADO PARA RECUPERAR AS COMANDAS DA ULTIMA OPERACAO POSTERIOR AO FECHAMENTO INESPERADO DE UMA AUTOMACAO.
    Public Declare Ansi Function RecuperarOperacaoTEF Lib "E1_Tef01.dll" (ByVal dadosCaptura As String) As IntPtr

    ''' <summary>
    ''' Copies branch, terminal and operator code into the record once. Later transactions on this
    ''' instance reuse these values.
    ''' </summary>
    Public Sub New(byTEFOrigem As TEF)

        fTEFOrigem = byTEFOrigem
        fDadosTransacao.pbFilial = fTEFOrigem.Filial()
        fDadosTransacao.pbTerminal = fTEFOrigem.Terminal()
        fDadosTransacao.pbOperadorCodigo = fTEFOrigem.OperadorCodigo()

    End Sub

    ''' <summary>
    ''' Returns the condition from the last Comando or Administrativo call. It is Nothing before
    ''' either has run.
    ''' </summary>
    Public Function CondicaoPgto() As TEFCondicaoPgto

        Return fCondicaoPgto

    End Function

    Public Function DadosTransacao() As TEFDadosTransacao

        Return fDadosTransacao

    End Function

    ''' <summary>
    ''' Only flags the record with pbConfirmar = 1 and makes no library call. The library
    ''' confirmation itself happens in FinalizaTransacao through confirmar. A record with NSU 0 is
    ''' left unflagged.
    ''' </summary>
    Public Sub ConfirmarTransacao()

        If fDadosTransacao.pbNSU = 0 Then Exit Sub

        fDadosTransacao.pbConfirmar = 1

    End Sub

    ''' <summary>
    ''' Runs one sale. When byPrimeiraTransacao is True it connects first, and it also runs recovery
    ''' of any pending operation. Returns False if initialization or the prompt dialogue fails. In
    ''' that case the operation is undone via confirmar, which only sends when fConfirmar is set,
    ''' and then finalized.
    ''' </summary>
    Public Function Comando(byCondicaoPgto As TEFCondicaoPgto, byPrimeiraTransacao As Boolean) As Boolean

        Dim lvRespostaEnvioOperacao As String
        Dim lvTipoOperacao As Integer
        Dim lvCartao As Integer = 0

        ' A missing condition becomes an empty one, so the later property reads work.
        If byCondicaoPgto IsNot Nothing Then
            fCondicaoPgto = byCondicaoPgto
        Else
            fCondicaoPgto = New TEFCondicaoPgto
        End If
        fDadosTransacao.pbControleOrigem = fCondicaoPgto.Controle
        fDadosTransacao.pbValor = fCondicaoPgto.Valor

        If byPrimeiraTransacao Then
            If Not Inicializa(True) Then Return False
        End If

        ' These date and time stamps are passed to GravaArquivo when the receipts are stored.
        fTEFDataFiscal = Format(Today(), "yyyyMMdd")
        fTEFHorario = Format(TimeOfDay(), "HHmmss")
        ' This global flag is set for the whole operation, and every later exit path in this
        ' method sets it back to False.
        glTEFBloquear = True
        ' The previous operation number comes from the last reply. On the first call fSequencial
        ' is Nothing, the parse fails, and the request carries an empty sequencial.
        fSequencial = IncrementarSequencial(fSequencial)
        ' Payment form index 10 goes through the PIX call and ignores the card type.
        If fCondicaoPgto.IndiceFormaPgto = 10 Then
            lvTipoOperacao = OPERACAO_PIX
            lvRespostaEnvioOperacao = Vender(0, fSequencial, fCondicaoPgto.Valor, True)
        Else
            lvTipoOperacao = OPERACAO_TEF
            ' Card type "2" or "02" is sent as card code 2, and "3" or "03" as code 1. Any other
            ' type stays 0. For example, TipoCartao "03" produces RealizarPagamentoTEF(1, …).
            If fCondicaoPgto.TipoCartao = "2" Or fCondicaoPgto.TipoCartao = "02" Then
                lvCartao = 2
            End If
            If fCondicaoPgto.TipoCartao = "3" Or fCondicaoPgto.TipoCartao = "03" Then
                lvCartao = 1
            End If
            lvRespostaEnvioOperacao = Vender(lvCartao, fSequencial, fCondicaoPgto.Valor, False)
        End If
        If Not Interacao(lvRespostaEnvioOperacao, lvTipoOperacao) Then
            confirmar(fSequencial, 0)
            finalizar()
            glTEFBloquear = False
            Return False
        End If

        ' The record is handed over only when both the customer and store receipts are present.
        ' Administrativo needs just one of them.
        If Trim(fDadosTransacao.pbPrimeiraVia) <> "" And Trim(fDadosTransacao.pbSegundaVia) <> "" Then
            fTEFOrigem.GravaArquivo(fCondicaoPgto.Controle, fTEFDataFiscal, fTEFHorario)
            fTEFOrigem.DadosTransacaoAdiciona(fDadosTransacao)
        End If

        glTEFBloquear = False

        Return True

    End Function

    ''' <summary>
    ''' Opens a library session in three steps: first the TCP client, then the point-of-sale data,
    ''' then IniciarOperacaoTEF with the JSON from Configuracoes. The recovery step runs between
    ''' these only when byRecuperarOperacao is True.
    ''' </summary>
    Public Function Inicializa(Optional byRecuperarOperacao As Boolean = True) As Boolean

        Dim loConfiguracoes As String
        Dim lvRetornoJSON As String

        lvRetornoJSON = TrataRetorno(SetClientTCP(fTEFOrigem.IP, fTEFOrigem.Porta))
        If Not VerificaRetorno(lvRetornoJSON) Then Return False

        lvRetornoJSON = TrataRetorno(ConfigurarDadosPDV(fNomeAutomacaoComercial, fVersaoAutomacaoComercial, fTEFOrigem.NomeLoja, fTEFOrigem.CodigoEmpresa, fTEFOrigem.IdentificacaoTerminal))
        If Not VerificaRetorno(lvRetornoJSON) Then Return False

        ' Recovery runs before the new operation starts, so that a pending operation from an
        ' earlier run is confirmed and finalized first.
        If byRecuperarOperacao Then RecuperarOperacao()

        loConfiguracoes = Configuracoes()
        lvRetornoJSON = TrataRetorno(IniciarOperacaoTEF(loConfiguracoes))
        ' With the ignore flag set, a reply code of 3 passes as success without any message.
        If Not VerificaRetorno(lvRetornoJSON, True) Then
            ' Set to True even on failure so that finalizar really closes the operation that was
            ' opened.
            fConectado = True
            finalizar()
            Return False
        Else
            fConectado = True
            Return True
        End If

    End Function

    ''' <summary>
    ''' Builds the identification JSON sent to IniciarOperacaoTEF and RecuperarOperacaoTEF. The same
    ''' values appear under both the current and the older key names, so either key set is accepted.
    ''' </summary>
    Public Function Configuracoes() As String

        '-> Tres Colunas, para atender Elgin (Forum, Wiki e Comunicado T3) e CappTa(codigos obsoletos? Talvez teremos que suportar no futuro)
        'Sao as chaves padroes que devem ser usadas pelas automacoes evoluidas, nem o POS Tef aceitar mais chaves

        'Nome; Codigo obsoleto; Nome antigo Dranolix; Comentario Elgin Forum
        ' aplicacao – Usado para orientar o POS-TEF sobre qual versão de comprovante deve ser impressa. Se o valor = "e1_tef", o cupom impresso será no formato curto. Se o valor for qualquer outro, no cupom impresso será no formato antigo.
        ' aplicacao_tela – Mesmo do “aplicação”, mas escreve a mensagem no cabeçalho dos dados enviados ao PinPad
        ' versao – Número da versão da automação
        ' estabelecimento – Mesmo que nomeEstabelecimento
        ' loja - Nome real (ou apelido) da loja
        ' terminal No momento ainda não possuímos uma chave pré-definida para este valor, porém nos próximos 2 releases estaremos pré-definindo as chaves de terminal e operador.
        ' nomeAC Nome da "Aplicacao Comercial" / PDV "Point of Sale"
        ' textoPinpad Nome da automacao
        ' versaoAC -
        ' nomeEstabelecimento Nome do estabelecimento
        ' identificadorPontoCaptura Nome da identificação do ponto de captura

        Dim lvDic As IDictionary(Of String, Object) = New Dictionary(Of String, Object)

        lvDic.Add("aplicacao", fNomeAutomacaoComercial)
        lvDic.Add("aplicacao_tela", fNomeAutomacaoComercial)
        lvDic.Add("versao", fVersaoAutomacaoComercial)
        lvDic.Add("estabelecimento", fTEFOrigem.NomeLoja)
        lvDic.Add("loja", fTEFOrigem.CodigoEmpresa)
        lvDic.Add("terminal", fTEFOrigem.IdentificacaoTerminal)

        lvDic.Add("nomeAC", fNomeAutomacaoComercial)
        lvDic.Add("textoPinpad", fNomeAutomacaoComercial)
        lvDic.Add("versaoAC", fVersaoAutomacaoComercial)
        lvDic.Add("nomeEstabelecimento", fTEFOrigem.NomeLoja)
        lvDic.Add("identificadorPontoCaptura", fTEFOrigem.IdentificacaoTerminal)

        ' The Add calls would throw on a duplicate key. Every key above is distinct.
        Return stringify(lvDic)

    End Function

    ''' <summary>
    ''' Asks the library for the last operation left open. A reply of "{}" means there is nothing to
    ''' recover and is silent. An empty reply shows an error message.
    ''' </summary>
    Public Sub RecuperarOperacao()

        Dim loConfiguracoes As String
        Dim lvRetornoJSON As String
        Dim loRetorno As ElginRetorno
        Dim loTEFRetorno As ElginRetornoTEF

        loConfiguracoes = Configuracoes()

        lvRetornoJSON = TrataRetorno(RecuperarOperacaoTEF(loConfiguracoes))
        If lvRetornoJSON <> "" And lvRetornoJSON <> "{}" Then
            fConectado = True
            loRetorno = JsonConvert.DeserializeObject(Of ElginRetorno)(lvRetornoJSON)
            ' A non-zero envelope code is shown to the operator, and no confirmation is sent.
            If loRetorno.codigo <> 0 Then
                MsgBoxNovo(loRetorno.mensagem, "Mensagem", frmMensagem.TipoMensagem.MensagemOk, 1)
            Else
                loTEFRetorno = JsonConvert.DeserializeObject(Of ElginRetornoTEF)(loRetorno.tef.ToString)
                ' A pending operation with reply code 0 is confirmed by its own sequencial, not by
                ' fSequencial.
                If loTEFRetorno.retorno = 0 Then
                    fConfirmar = True
                    confirmar(loTEFRetorno.sequencial, 0)
                End If
            End If
            ' Runs for every non-empty reply, because fConectado was set just above.
            finalizar()
        Else
            If lvRetornoJSON <> "{}" Then
                MsgBoxNovo("Retorno IniciarOperacaoTEF inválido!", "Mensagem", frmMensagem.TipoMensagem.MensagemOk, 1)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Interprets the reply to the opening request. An empty "retorno" in the tef part means the
    ''' library wants prompts answered, which coletar does. A non-empty one is a final reply, and
    ''' its message is shown as a failure.
    ''' </summary>
    Public Function Interacao(byRespostaEnvioOperacao As String, byTipoOperacao As Integer) As Boolean

        Dim loRetorno As ElginRetorno
        Dim loTEFRetorno As ElginRetornoTEF
        Dim loTEFRetornoAprovado As ElginRetornoAprovado
        Dim lvRespostaColeta As String

        loRetorno = JsonConvert.DeserializeObject(Of ElginRetorno)(byRespostaEnvioOperacao)

        ' A reply without a tef part, for example when the start call returned nothing, ends the
        ' operation as failed.
        If loRetorno.tef Is Nothing Then
            Return False
        End If

        loTEFRetorno = JsonConvert.DeserializeObject(Of ElginRetornoTEF)(loRetorno.tef.ToString)

        If loTEFRetorno.retorno = String.Empty Or loTEFRetorno.retorno = "" Then
            '-> Em preparacao para coleta
            If byTipoOperacao = OPERACAO_ADM Then
                lvRespostaColeta = coletar(OPERACAO_ADM, loTEFRetorno)
            Else
                lvRespostaColeta = coletar(byTipoOperacao, loTEFRetorno)
            End If
            If lvRespostaColeta = "" Then
                Return False
            End If
            ' Logs the final reply returned by coletar.
            glCommander.GravarLog("Retorno TEF Elgin 'coletar': " & lvRespostaColeta, True, "", "")
            loTEFRetornoAprovado = JsonConvert.DeserializeObject(Of ElginRetornoAprovado)(lvRespostaColeta)
            ' A final reply with no "retorno" means the dialogue ended without a result, for
            ' example after a cancel. Its message is shown, if there is one.
            If loTEFRetornoAprovado.retorno = String.Empty Or loTEFRetornoAprovado.retorno = "" Then
                If loTEFRetornoAprovado.mensagemResultado <> "" Then
                    MsgBoxNovo(loTEFRetornoAprovado.mensagemResultado, "Mensagem", frmMensagem.TipoMensagem.MensagemOk, 1)
                End If
                Return False
            Else
                ' Codes "0" and "1" are both treated as approved, and the reply fields are copied
                ' into the record. Any other code shows a generic error and returns False.
                If loTEFRetornoAprovado.retorno = "0" Or loTEFRetornoAprovado.retorno = "1" Then
                    ' An administrative operation only needs confirming when it is a cancellation.
                    ' Sales and PIX always do.
                    If byTipoOperacao = OPERACAO_ADM Then
                        If fAdministrativoCancelar Then
                            fConfirmar = True
                        End If
                    Else
                        fConfirmar = True
                    End If
                    fDadosTransacao.pbNSU = loTEFRetornoAprovado.nsuTerminal
                    fDadosTransacao.pbNSUAutorizador = loTEFRetornoAprovado.nsuTransacao
                    fDadosTransacao.pbNomeBandeira = loTEFRetornoAprovado.nomeBandeira
                    fDadosTransacao.pbNumeroParcelas = loTEFRetornoAprovado.numeroParcelas
                    ' The date is stored only when it parses, so the record keeps any earlier
                    ' value otherwise.
                    If IsDate(loTEFRetornoAprovado.dataHoraTransacao) Then
                        fDadosTransacao.pbDataHoraTransacao = CDate(loTEFRetornoAprovado.dataHoraTransacao)
                    End If
                    fDadosTransacao.pbPrimeiraVia = loTEFRetornoAprovado.comprovanteDiferenciadoPortador
                    fDadosTransacao.pbSegundaVia = loTEFRetornoAprovado.comprovanteDiferenciadoLoja

                    ' The terminal NSU doubles as the control number. For a cancellation, the NSU
                    ' being cancelled is kept next to it.
                    fDadosTransacao.pbNumeroControle = loTEFRetornoAprovado.nsuTerminal
                    If fAdministrativoCancelar Then
                        fDadosTransacao.pbNumeroControleCancelamento = fAdministrativoCancelarNSU
                    End If

                    fDadosTransacao.pbCodigoAutorizadora = loTEFRetornoAprovado.nomeProvedor

                    ' Joins card type, payment form and financing type with spaces and trims the
                    ' ends. For example, "Credito", "A vista" and "" give "Credito A vista".
                    fDadosTransacao.pbNomeModalidade = Trim(loTEFRetornoAprovado.tipoCartao & " " & loTEFRetornoAprovado.formaPagamento & " " & loTEFRetornoAprovado.tipoFinanciamento)

                    '-> Dados para a NFCe
                    Select Case UCase(loTEFRetornoAprovado.nomeBandeira)
                        Case "VISA"
                            fDadosTransacao.pbBandeiraNFCe = "01"
                        Case "MASTERCARD"
                            fDadosTransacao.pbBandeiraNFCe = "02"
                        Case "AMERICAN EXPRESS"
                            fDadosTransacao.pbBandeiraNFCe = "03"
                        Case "SOROCRED"
                            fDadosTransacao.pbBandeiraNFCe = "04"
                        Case "DINERS CLUB"
                            fDadosTransacao.pbBandeiraNFCe = "05"
                        Case "ELO"
                            fDadosTransacao.pbBandeiraNFCe = "06"
                        Case "HIPERCARD"
                            fDadosTransacao.pbBandeiraNFCe = "07"
                        Case "AURA"
                            fDadosTransacao.pbBandeiraNFCe = "08"
                        Case "CABAL"
                            fDadosTransacao.pbBandeiraNFCe = "09"
                        Case "ALELO"
                            fDadosTransacao.pbBandeiraNFCe = "10"
                        Case "BANES CARD"
                            fDadosTransacao.pbBandeiraNFCe = "11"
                        Case "CALCARD"
                            fDadosTransacao.pbBandeiraNFCe = "12"
                        Case "CREDZ"
                            fDadosTransacao.pbBandeiraNFCe = "13"
                        Case "DISCOVER"
                            fDadosTransacao.pbBandeiraNFCe = "14"
                        Case "GOODCARD"
                            fDadosTransacao.pbBandeiraNFCe = "15"
                        Case "GREENCARD"
                            fDadosTransacao.pbBandeiraNFCe = "16"
                        Case "HIPER"
                            fDadosTransacao.pbBandeiraNFCe = "17"
                        Case "JCB"
                            fDadosTransacao.pbBandeiraNFCe = "18"
                        Case "MAIS"
                            fDadosTransacao.pbBandeiraNFCe = "19"
                        Case "MAXVAN"
                            fDadosTransacao.pbBandeiraNFCe = "20"
                        Case "POLICARD"
                            fDadosTransacao.pbBandeiraNFCe = "21"
                        Case "REDECOMPRAS"
                            fDadosTransacao.pbBandeiraNFCe = "22"
                        Case "SODEXO"
                            fDadosTransacao.pbBandeiraNFCe = "23"
                        Case "VALECARD"
                            fDadosTransacao.pbBandeiraNFCe = "24"
                        Case "VEROCHEQUE"
                            fDadosTransacao.pbBandeiraNFCe = "25"
                        Case "VR"
                            fDadosTransacao.pbBandeiraNFCe = "26"
                        Case "TICKET"
                            fDadosTransacao.pbBandeiraNFCe = "27"
                        Case Else
                            fDadosTransacao.pbBandeiraNFCe = "99"
                    End Select
                    fDadosTransacao.pbCNPJCredenciadoraNFCe = loTEFRetornoAprovado.cnpjCredenciadora
                    fDadosTransacao.pbNumeroAutorizacaoNFCe = loTEFRetornoAprovado.codigoAutorizacao
                    ' Keeps the first six and the last four characters of the masked card number.
                    ' For example, "123456******7890" gives "123456" and "7890".
                    fDadosTransacao.pbBin = Left(loTEFRetornoAprovado.panMascarado, 6)
                    fDadosTransacao.pbUltimos4Digitos = Right(loTEFRetornoAprovado.panMascarado, 4)

                    ' The approved operation's sequencial replaces fSequencial, so that
                    ' FinalizaTransacao confirms this same operation.
                    fSequencial = loTEFRetornoAprovado.sequencial
                Else
                    If loTEFRetornoAprovado.retorno = "1" Then
                        fConfirmar = True
                    Else
                        MsgBoxNovo("ERRO NA TRANSAÇÃO!", "Mensagem", frmMensagem.TipoMensagem.MensagemOk, 1)
                        Return False
                    End If
                End If
            End If
        Else
            If loTEFRetorno.mensagemResultado <> "" Then
                MsgBoxNovo(loTEFRetorno.mensagemResultado, "Mensagem", frmMensagem.TipoMensagem.MensagemOk, 1)
            End If
            Return False
        End If
        Return True

    End Function

    ''' <summary>
    ''' Confirms or undoes the current operation with the caller's action code. The session is
    ''' closed only after the last transaction. Always returns True, whatever the library replies.
    ''' </summary>
    Public Function FinalizaTransacao(byConfirmar As Integer, byUltimaTransacao As Boolean) As Boolean

        confirmar(fSequencial, byConfirmar)

        If byUltimaTransacao Then
            fConectado = True
            finalizar()
        End If

        Return True

    End Function

    ''' <summary>
    ''' Runs an administrative operation on a fresh session without recovery. It uses the fixed
    ''' control "999999999", so the stored receipt is not tied to a sale. On failure the session is
    ''' finalized but no undo is sent.
    ''' </summary>
    Public Function Administrativo(byOpcao As Integer, Optional byNsuTerminal As String = "", Optional byValor As String = "", Optional byTransacaoData As String = "") As Boolean

        Dim lvRespostaEnvioOperacao As String

        If Not Inicializa(False) Then Return False
        glTEFBloquear = True
        fCondicaoPgto = New TEFCondicaoPgto
        fCondicaoPgto.Controle = "999999999"
        fDadosTransacao.pbControleOrigem = fCondicaoPgto.Controle

        fTEFDataFiscal = Format(Today(), "yyyyMMdd")
        fTEFHorario = Format(TimeOfDay(), "HHmmss")

        fSequencial = IncrementarSequencial(fSequencial)
        lvRespostaEnvioOperacao = adm(byOpcao, fSequencial, byNsuTerminal, byValor, byTransacaoData)
        If Not Interacao(lvRespostaEnvioOperacao, OPERACAO_ADM) Then
            finalizar()
            glTEFBloquear = False
            Return False
        End If

        ' Either receipt is enough here, unlike Comando, which needs both.
        If Trim(fDadosTransacao.pbPrimeiraVia) <> "" Or Trim(fDadosTransacao.pbSegundaVia) <> "" Then
            fTEFOrigem.GravaArquivo(fCondicaoPgto.Controle, fTEFDataFiscal, fTEFHorario)
            fTEFOrigem.DadosTransacaoAdiciona(fDadosTransacao)
        End If
        glTEFBloquear = False

        Return True

    End Function

    ''' <summary>
    ''' Reads a CPF, CNPJ or telephone number on the pinpad in its own session and returns it, or ""
    ''' on any failure.
    ''' </summary>
    Public Function RequisicaoInformacaoPinpad(byMensagem As String) As String

        Dim lvRetornoJSON As String
        Dim loRetorno As ElginRetorno
        Dim loTEFRetorno As ElginRetornoTEF
        Dim lvColeta As Integer

        If Not Inicializa(False) Then Return ""
        glTEFBloquear = True

        ' The keyword checks run in order: CNPJ first, then TELEFONE, and CPF otherwise. A message
        ' containing both "CNPJ" and "TELEFONE" therefore asks for a CNPJ.
        If InStr(UCase(byMensagem), "CNPJ") > 0 Then
            lvColeta = 3 '-> Feita a coleta / Cliente Pessoa Juridica.
        Else
            If InStr(UCase(byMensagem), "TELEFONE") > 0 Then
                lvColeta = 4 '-> Feita a coleta de telefone do cliente.
            Else
                lvColeta = 2 '-> Feita a coleta de CPF do cliente.
            End If
        End If
        lvRetornoJSON = TrataRetorno(RealizarColetaPinPad(lvColeta, True))

        loRetorno = JsonConvert.DeserializeObject(Of ElginRetorno)(lvRetornoJSON)
        ' The session is closed before the reply is examined, so every path below leaves it
        ' closed.
        finalizar()
        glTEFBloquear = False

        If loRetorno.codigo <> 0 Then
            MsgBoxNovo(loRetorno.mensagem, "Mensagem", frmMensagem.TipoMensagem.MensagemOk, 1)
            Return ""
        Else
            loTEFRetorno = JsonConvert.DeserializeObject(Of ElginRetornoTEF)(loRetorno.tef.ToString)
            ' Only reply code "1" counts as a completed capture.
            If loTEFRetorno.retorno <> "1" Then
                Return ""
            Else
                Return loTEFRetorno.resultadoCapturaPinPad
            End If
        End If

    End Function

    ''' <summary>
    ''' Sends the confirm or undo only when a sequencial exists and fConfirmar is set. Clearing the
    ''' flag afterwards means repeated calls do nothing until a new reply sets it again.
    ''' </summary>
    Public Sub confirmar(bySequencial As String, byAcao As Integer)

        Dim lvRetornoJSON As String

        If bySequencial Is Nothing Or bySequencial = "" Then
            Exit Sub
        End If

        If Not fConfirmar Then
            Exit Sub
        End If

        '-> identificador da operacao, 1 - confirmar, 2 - desfazer
        lvRetornoJSON = TrataRetorno(ConfirmarOperacaoTEF(Integer.Parse(bySequencial), byAcao))

        ' Besides showing any error, this may replace fSequencial with the sequencial in the
        ' reply.
        VerificaRetorno(lvRetornoJSON)
        fConfirmar = False
    End Sub

    ''' <summary>
    ''' Starts a card or PIX payment. The request JSON holds the sequencial and, when a value is
    ''' given, the total in cents. The True argument marks the start of a new transaction. Returns
    ''' the raw JSON reply for Interacao.
    ''' </summary>
    Public Function Vender(cartao As Integer, sequencial As String, byValor As String, Optional byPix As Boolean = False) As String

        Dim lvRetornoJSON As String
        Dim loConfiguracoes As String

        Dim lvDic As IDictionary(Of String, Object) = New Dictionary(Of String, Object)

        lvDic.Add("sequencial", sequencial)
        If byValor <> String.Empty Then
            ' The value goes in cents: two decimals, then every non-digit stripped. For example,
            ' 12,5 is sent as "1250".
            byValor = Regex.Replace(Format(CDec(byValor), "0.00"), "[^\d]", "")
            lvDic.Add("valorTotal", byValor)
        End If

        loConfiguracoes = stringify(lvDic)

        If byPix Then
            lvRetornoJSON = TrataRetorno(RealizarPixTEF(loConfiguracoes, True))
        Else
            lvRetornoJSON = TrataRetorno(RealizarPagamentoTEF(cartao, loConfiguracoes, True))
        End If

        Return lvRetornoJSON

    End Function

    ''' <summary>
    ''' Starts an administrative operation. Credentials, NSU, value and date are added only when
    ''' present. The value is sent as the caller's text, not converted to cents as in Vender.
    ''' </summary>
    Public Function adm(opcao As Integer, sequencial As String, Optional nsuTerminal As String = "", Optional byValor As String = "", Optional byTransacaoData As String = "") As String

        Dim lvRetornoJSON As String
        Dim loConfiguracoes As String

        Dim lvDic As IDictionary(Of String, Object) = New Dictionary(Of String, Object)

        lvDic.Add("sequencial", sequencial)
        ' Each credential goes under two key names, so that both spellings the library may read
        ' are filled.
        If Trim(fTEFOrigem.AdmUsuario) <> "" Then
            lvDic.Add("admUsuario", fTEFOrigem.AdmUsuario)
            lvDic.Add("transacao_administracao_usuario", fTEFOrigem.AdmUsuario)
        End If
        If Trim(fTEFOrigem.AdmSenha) <> "" Then
            lvDic.Add("admSenha", fTEFOrigem.AdmSenha)
            lvDic.Add("transacao_administracao_senha", fTEFOrigem.AdmSenha)
        End If
        If Trim(nsuTerminal) <> "" Then
            lvDic.Add("nsuTerminal", nsuTerminal)
        End If
        If IsNumeric(byValor) Then
            If CDec(byValor) > 0 Then
                lvDic.Add("valorTotal", byValor)
            End If
        End If
        If IsDate(byTransacaoData) Then
            ' The date is sent as day/month/two-digit year.
            lvDic.Add("transacao_data", Format(CDate(byTransacaoData), "dd/MM/yy"))
        End If

        loConfiguracoes = stringify(lvDic)

        ' Option 1 is a cancellation. Flagging it here lets Interacao store the cancelled NSU and
        ' mark the operation for confirmation.
        If opcao = 1 Then
            fAdministrativoCancelar = True
            fAdministrativoCancelarNSU = nsuTerminal
        End If

        lvRetornoJSON = TrataRetorno(RealizarAdmTEF(opcao, loConfiguracoes, True))

        Return lvRetornoJSON

    End Function

    ''' <summary>
    ''' Closes the library operation, ignoring the reply, and clears fConectado. Calling it again
    ''' does nothing until fConectado is set again.
    ''' </summary>
    Public Sub finalizar()

        If Not fConectado Then
            Exit Sub
        End If

        TrataRetorno(FinalizarOperacaoTEF(1))

        fConectado = False
    End Sub

    ''' <summary>
    ''' Returns True when the envelope code is 0 and either there is no tef part or its retorno is
    ''' 1. The ignore flag also lets retorno 3 pass silently. Other failures show the library's
    ''' message. On success with a tef part, fSequencial is updated, and later steps use that value.
    ''' </summary>
    Public Function VerificaRetorno(byElginRetornoJSON As String, Optional byIgnorarMensagemTransacaoCanceladaPeloOperador As Boolean = False) As Boolean

        Dim loRetorno As ElginRetorno
        Dim loTefRetorno As ElginRetornoTEF

        If byElginRetornoJSON = "" Then
            Return False
        End If

        loRetorno = JsonConvert.DeserializeObject(Of ElginRetorno)(byElginRetornoJSON)
        If loRetorno.codigo <> 0 Then
            MsgBoxNovo(loRetorno.mensagem, "Mensagem", frmMensagem.TipoMensagem.MensagemOk, 1)
            Return False
        Else
            If loRetorno.tef Is Nothing Then
                Return True
            End If
            loTefRetorno = JsonConvert.DeserializeObject(Of ElginRetornoTEF)(loRetorno.tef.ToString)
            If loTefRetorno.retorno <> 1 Then
                If Not byIgnorarMensagemTransacaoCanceladaPeloOperador Or (byIgnorarMensagemTransacaoCanceladaPeloOperador And loTefRetorno.retorno <> 3) Then
                    MsgBoxNovo(loTefRetorno.mensagemResultado, "Mensagem", frmMensagem.TipoMensagem.MensagemOk, 1)
                    Return False
                End If
            End If
            fSequencial = loTefRetorno.sequencial
        End If

        Return True

    End Function

    ''' <summary>
    ''' Answers one prompt from the library and calls itself with each next prompt until a final
    ''' reply arrives. Each step is one recursion level. It returns the final tef JSON, or "" on
    ''' cancel or failure.
    ''' </summary>
    Public Function coletar(byOperacao As Integer, byElginRetornoTEF As ElginRetornoTEF) As String
        '-> byOperacao: 0-TEF 1-ADM 2-PIX

        Dim loElginRetornoTEF As ElginRetornoTEF = byElginRetornoTEF
        Dim loConfiguracoes As String
        Dim loElginRetorno As ElginRetorno
        Dim loElginRetornoTEFColeta As ElginRetornoTEF
        Dim loAux As String = ""
        Dim lvResult As String

        '-> Ja coletado
        If loElginRetornoTEF.automacao_coleta_retorno <> "0" Then
            Return JsonConvert.SerializeObject(loElginRetornoTEF, Formatting.Indented)
        End If

        '-> Nao coletado
        Dim lvDic As IDictionary(Of String, Object) = New Dictionary(Of String, Object)
        ' An Escape key recorded globally cancels the prompt with code 9, and the sequencial is
        ' not sent.
        If glTEFESC = Keys.Escape Then
            lvDic.Add("automacao_coleta_retorno", 9) '-> '0' não foi feita a coleta / '9' cancelado
        Else
            lvDic.Add("automacao_coleta_retorno", loElginRetornoTEF.automacao_coleta_retorno) '-> '0' não foi feita a coleta / '1' foi feita a coleta
            lvDic.Add("automacao_coleta_sequencial", loElginRetornoTEF.automacao_coleta_sequencial)
        End If

        '-> Entrada de dados não mandatória
        If loElginRetornoTEF.automacao_coleta_tipo <> String.Empty AndAlso loElginRetornoTEF.automacao_coleta_opcao = String.Empty Then
            ExibirModal(Function()
                            Dim lvForm As New frmTEFLeCampo
                            lvForm.lblTitulo.Text = loElginRetornoTEF.mensagemResultado
                            lvForm.Mascara = loElginRetornoTEF.automacao_coleta_mascara
                            lvForm.pbOrigem = Me
                            lvForm.cmdAnterior.Visible = False
                            Return lvForm
                        End Function)
            If pbContinua = 0 Then
                loAux = String.Empty
                ' With the ".##" mask, thousands dots are removed and the decimal comma becomes a
                ' dot. For example, "1.234,56" becomes "1234.56".
                If loElginRetornoTEF.automacao_coleta_mascara = ".##" Then
                    pbBuffer = Replace(Replace(pbBuffer, ".", ""), ",", ".")
                End If
                If fAdministrativoCancelar Then
                    ' During a cancellation, the typed NSU replaces the one given to adm, so
                    ' Interacao stores the NSU actually entered.
                    If loElginRetornoTEF.automacao_coleta_palavra_chave = "transacao_nsu" Then
                        fAdministrativoCancelarNSU = pbBuffer
                    End If
                End If
            Else
                loAux = "9"
            End If

            If loAux <> String.Empty Then
                lvDic.Remove("automacao_coleta_retorno")
                lvDic.Add("automacao_coleta_retorno", loAux) '-> '9' cancelado
                loAux = String.Empty
            End If
            lvDic.Add("automacao_coleta_informacao", pbBuffer)

        Else
            '-> Entrada de dados mandatória
            If loElginRetornoTEF.automacao_coleta_tipo <> String.Empty AndAlso loElginRetornoTEF.automacao_coleta_opcao <> String.Empty Then
                Dim lvOpcao As String()
                lvOpcao = loElginRetornoTEF.automacao_coleta_opcao.Split(Char.Parse(";"))
                Dim lvValidou As Boolean = False
                Select Case loElginRetornoTEF.mensagemResultado
                    Case "Forma de Pagamento"
                        ' Self-checkout always answers "A vista". Card type "2" falls through to
                        ' the menu. Other cards answer "Parcelado" only when there is more than
                        ' one instalment.
                        If fTEFOrigem.SelfCheckout() Then
                            loAux = String.Empty
                            pbBuffer = "A vista"
                            lvValidou = True
                        Else
                            If fCondicaoPgto.TipoCartao = "2" Or fCondicaoPgto.TipoCartao = "02" Then
                                '-> Credito
                            Else
                                If fCondicaoPgto.QuantidadeParcelas > 1 Then
                                    loAux = String.Empty
                                    pbBuffer = "Parcelado"
                                    lvValidou = True
                                Else
                                    '-> Padrao normal pergunta "a vista"
                                End If
                            End If
                        End If
                    Case "Financiado pelo"
                        ' Financing type 1 answers "Estabelecimento" and type 2 answers
                        ' "Administradora". Any other type shows the menu.
                        If fCondicaoPgto.TipoFinanciamento = 1 Or fCondicaoPgto.TipoFinanciamento = 2 Then
                            loAux = String.Empty
                            Select Case fCondicaoPgto.TipoFinanciamento
                                Case 1
                                    pbBuffer = "Estabelecimento"
                                Case 2
                                    pbBuffer = "Administradora"
                            End Select
                            lvValidou = True
                        End If
                    Case "Parcelas"
                        If fCondicaoPgto.QuantidadeParcelas > 1 Then
                            loAux = String.Empty
                            pbBuffer = fCondicaoPgto.QuantidadeParcelas
                            lvValidou = True
                        End If
                End Select
                If Not lvValidou Then
                    ' The buffer and continue flag are reset before the form opens, so an answer
                    ' left from an earlier prompt is not sent again.
                    ExibirModal(Function()
                                    Dim lvForm As New frmTEFMenu
                                    lvForm.Combo1.Items.Clear()
                                    For A As Integer = 0 To lvOpcao.Length - 1
                                        lvForm.Combo1.Items.Add(lvOpcao(A))
                                    Next
                                    lvForm.Combo1.SelectedIndex = 0
                                    lvForm.lblTitulo.Text = loElginRetornoTEF.mensagemResultado
                                    pbBuffer = ""
                                    pbContinua = 0
                                    lvForm.pbFormOrigem = Me
                                    Return lvForm
                                End Function)
                    If pbContinua = 0 Then
                        loAux = String.Empty
                        ' Picking the cancel entry marks the operation as a cancellation, with the
                        ' same effect as adm option 1.
                        If loElginRetornoTEF.automacao_coleta_palavra_chave = "Administracao Cancelar" Then
                            fAdministrativoCancelar = True
                        ElseIf loElginRetornoTEF.automacao_coleta_palavra_chave = "transacao" And pbBuffer = "Administracao Cancelar" Then
                            fAdministrativoCancelar = True
                        End If
                    Else
                        loAux = "9"
                    End If
                End If
                If loAux <> String.Empty Then
                    lvDic.Remove("automacao_coleta_retorno")
                    lvDic.Add("automacao_coleta_retorno", loAux) '-> '9' cancelado
                    loAux = String.Empty
                End If
                ' The chosen option text, or the automatic answer, is sent as the prompt's
                ' information.
                lvDic.Add("automacao_coleta_informacao", pbBuffer)
            Else
                ' A prompt with neither type nor options is display-only, and no information is
                ' added to the reply. A "QRCODE;" message shows a scan instruction, and the text
                ' after the first ";" is added only when the PixQRCodeTela setting is "True".
                If UCase(Left(loElginRetornoTEF.mensagemResultado, 7)) = "QRCODE;" Then
                    Dim lvLocalizador As String()
                    lvLocalizador = Split(loElginRetornoTEF.mensagemResultado, ";")
                    Dim lvMensagem As String = ""
                    If GetSetting("Dranolix", "SmartPDV", "PixQRCodeTela", "False") = "True" Then
                        lvMensagem = lvLocalizador(1)
                    End If
                    If fTEFOrigem.SelfCheckout() Then
                        TEFSetaMensagem("Realize a leitura do QR Code utilizando o Smartphone", True, lvMensagem, "")
                    Else
                        TEFSetaMensagem("Solicite a leitura do QR Code utilizando o Smartphone", True, lvMensagem, "")
                    End If
                Else
                    TEFSetaMensagem(loElginRetornoTEF.mensagemResultado, False, "", "")
                End If
            End If
        End If

        lvResult = ""
        Try
            ' The follow-up goes to the same library call that started the operation, with False
            ' so it continues the current transaction. Administrative follow-ups add the
            ' credentials again.
            If byOperacao = OPERACAO_ADM Then  '-> ADM
                '-> Insere USUARIO e SENHA TEF na ADM
                If Trim(fTEFOrigem.AdmUsuario) <> "" Then
                    lvDic.Add("admUsuario", fTEFOrigem.AdmUsuario)
                End If
                If Trim(fTEFOrigem.AdmSenha) <> "" Then
                    lvDic.Add("admSenha", fTEFOrigem.AdmSenha)
                End If
                loConfiguracoes = stringify(lvDic)
                lvResult = TrataRetorno(RealizarAdmTEF(OPERACAO_TEF, loConfiguracoes, False))
            Else
                If byOperacao = OPERACAO_PIX Then  '-> PIX
                    loConfiguracoes = stringify(lvDic)
                    lvResult = TrataRetorno(RealizarPixTEF(loConfiguracoes, False))
                Else '-> TEF
                    loConfiguracoes = stringify(lvDic)
                    lvResult = TrataRetorno(RealizarPagamentoTEF(OPERACAO_TEF, loConfiguracoes, False))
                End If
            End If
        Catch ex As Exception

        End Try

        If lvResult <> "" Then
            loElginRetorno = JsonConvert.DeserializeObject(Of ElginRetorno)(lvResult)
        Else
            loElginRetorno = New ElginRetorno
        End If
        If loElginRetorno.tef Is Nothing Then
            Return ""
        End If
        loElginRetornoTEFColeta = JsonConvert.DeserializeObject(Of ElginRetornoTEF)(loElginRetorno.tef.ToString)

        '-> Em preparacao para coleta
        If loElginRetornoTEFColeta.retorno <> String.Empty And loElginRetornoTEFColeta.retorno <> "" Then
            TEFSetaMensagem(loElginRetornoTEFColeta.mensagemResultado, False, "", "")
            Return loElginRetorno.tef.ToString
        End If

        ' Code 9 from the library means the collection was cancelled. Its message is shown and the
        ' dialogue stops.
        If loElginRetornoTEFColeta.automacao_coleta_retorno = "9" Then
            MsgBoxNovo(loElginRetornoTEFColeta.mensagemResultado, "Mensagem", frmMensagem.TipoMensagem.MensagemOk, 1)
            Return ""
        End If

        '-> Continua a coleta
        Return coletar(byOperacao, loElginRetornoTEFColeta)

    End Function

    ''' <summary>
    ''' Adds one to a numeric sequencial. For example, "41" gives "42". Empty, Nothing, non-numeric,
    ''' NaN or infinite input returns an empty string.
    ''' </summary>
    Public Function IncrementarSequencial(sequencial As String) As String

        Dim parsedText As Boolean
        Dim number As Double = 0

        parsedText = Double.TryParse(sequencial, number) AndAlso Not Double.IsNaN(number) AndAlso Not Double.IsInfinity(number)

        If Not parsedText Then
            Return String.Empty
        End If

        number += 1

        Return number.ToString

    End Function

    ''' <summary>
    ''' Reads the library's ANSI string and re-reads its bytes as UTF-8. When the system ANSI code
    ''' page is windows-1252, this restores accented text. For example, "Ã©" becomes "é".
    ''' </summary>
    Public Function TrataRetorno(byRetorno As IntPtr) As String

        Dim lvRetornoJSON As String

        lvRetornoJSON = Marshal.PtrToStringAnsi(byRetorno)
        lvRetornoJSON = Encoding.UTF8.GetString(Encoding.GetEncoding("windows-1252").GetBytes(lvRetornoJSON))

        Return lvRetornoJSON

    End Function

    ''' <summary>
    ''' Serializes a request dictionary as indented JSON with Json.NET. All requests to the library
    ''' are built this way.
    ''' </summary>
    Public Function stringify(_jsonDic As IDictionary(Of String, Object)) As String

        Return JsonConvert.SerializeObject(_jsonDic, Formatting.Indented)

    End Function

End Class
