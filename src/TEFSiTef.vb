' Wraps the CliSitef32I.dll interactive payment API so that a caller can configure the client, run
' one function from start to end, and collect the results into a TEFDadosTransacao. Comando is the
' entry point. It stamps the fiscal date and time, calls IniciaFuncaoSiTefInterativo, and hands
' control to ExecTEFDedicado, which calls ContinuaFuncaoSiTefInterativo repeatedly until the
' library returns something other than 10000. Each step's field code fills transaction properties,
' and each step's command code drives messages and input dialogs. The dialogs exchange answers
' with the loop through the public pbBuffer and pbContinua fields. FinalizaTransacao reuses the
' date, time and coupon of the last Comando, so it must follow one.
Imports System.Runtime.InteropServices
Imports System.Threading

Public Class TEFSiTef
    ''' <summary>
    ''' Shared with the dialog forms: the loop writes the library buffer here before a dialog opens,
    ''' the form can overwrite it, and the loop copies it back as the next answer.
    ''' </summary>
    Public pbBuffer As String
    ''' <summary>
    ''' Shared the same way as pbBuffer, carrying the navigation value; after a dialog the loop
    ''' passes it back to the library as ContinuaNavegacao.
    ''' </summary>
    Public pbContinua As Long
    ''' <summary>
    ''' Set only when ConfiguraIntSiTefInterativo(Ex) returns 0, so Inicializa configures the
    ''' library at most once per instance and retries after any failure.
    ''' </summary>
    Private fTEFIniciado As Boolean
    ''' <summary>
    ''' Date (yyyyMMdd) and time (HHmmss) stamped by Comando. They are passed to
    ''' IniciaFuncaoSiTefInterativo, GravaArquivo and later FinalizaTransacaoSiTefInterativo, so all
    ''' three see the same values.
    ''' </summary>
    Private fTEFDataFiscal As String
    Private fTEFHorario As String
    ''' <summary>
    ''' Set by ObtemDadoPinpadNovo and read during command 29 to choose the fixed answer returned
    ''' for field codes 2967 to 2969.
    ''' </summary>
    Private fObtemDadoPinPadTipo As String
    ''' <summary>
    ''' The string parameters are marshalled as LPStr, that is, ANSI null-terminated text; the
    ''' integer result is the configuration status that Inicializa maps to messages.
    ''' </summary>
    Public Declare Function ConfiguraIntSiTefInterativo Lib "CliSitef32I.dll" (<MarshalAs(UnmanagedType.LPStr)> ByVal pEnderecoIP As String, <MarshalAs(UnmanagedType.LPStr)> ByVal pCodigoLoja As String, <MarshalAs(UnmanagedType.LPStr)> ByVal pNumeroTerminal As String, ByVal ConfiguraResultado As Integer) As Integer
    Public Declare Function ConfiguraIntSiTefInterativoEx Lib "CliSitef32I.dll" (<MarshalAs(UnmanagedType.LPStr)> ByVal pEnderecoIP As String, <MarshalAs(UnmanagedType.LPStr)> ByVal pCodigoLoja As String, <MarshalAs(UnmanagedType.LPStr)> ByVal pNumeroTerminal As String, ByVal ConfiguraResultado As Integer, <MarshalAs(UnmanagedType.LPStr)> ByVal pParametrosAdicionais As String) As Integer
    Public Declare Function IniciaFuncaoSiTefInterativo Lib "CliSitef32I.dll" (ByVal Funcao As Integer, <MarshalAs(UnmanagedType.LPStr)> ByVal pValor As String, <MarshalAs(UnmanagedType.LPStr)> ByVal pCuponFiscal As String, <MarshalAs(UnmanagedType.LPStr)> ByVal pDataFiscal As String, <MarshalAs(UnmanagedType.LPStr)> ByVal pHorario As String, <MarshalAs(UnmanagedType.LPStr)> ByVal pOperador As String, <MarshalAs(UnmanagedType.LPStr)> ByVal pParamAdic As String) As Integer
    Public Declare Sub FinalizaTransacaoSiTefInterativo Lib "CliSitef32I.dll" (ByVal Confirma As Integer, <MarshalAs(UnmanagedType.LPStr)> ByVal pNumeroCuponFiscal As String, <MarshalAs(UnmanagedType.LPStr)> ByVal pDataFiscal As String, <MarshalAs(UnmanagedType.LPStr)> ByVal pHorario As String)
    ''' <summary>
    ''' Each call advances the running function by one step. The ByRef integers return the next
    ''' command, the field code and the size limits. pBuffer is both the data received and the
    ''' answer sent back, up to TamMaxBuffer characters, and ContinuaNavegacao carries the caller's
    ''' navigation choice.
    ''' </summary>
    Public Declare Function ContinuaFuncaoSiTefInterativo Lib "CliSitef32I.dll" (ByRef pProximoComando As Integer, ByRef pTipoCampo As Integer, ByRef pTamanhoMinimo As Integer, ByRef pTamanhoMaximo As Integer, ByVal pBuffer As System.Text.StringBuilder, ByVal TamMaxBuffer As Integer, ByVal ContinuaNavegacao As Integer) As Integer
    Public Declare Function LeCartaoDireto Lib "CliSitef32I.dll" (<MarshalAs(UnmanagedType.AnsiBStr)> ByRef Mensagem As String, ByRef Trilha1 As String, ByRef Trilha2 As String) As Integer
    Public Declare Function VerificaPresencaPinPad Lib "CliSitef32I.dll" () As Integer
    Declare Function ValidaCampoCodigoEmBarras Lib "CliSitef32I.dll" (<MarshalAs(UnmanagedType.AnsiBStr)> ByRef Dados As String, ByRef Tipo As Long) As Integer
    Public Declare Function EscreveMensagemPermanentePinPad Lib "CliSitef32I.dll" (<MarshalAs(UnmanagedType.LPStr)> ByVal Mensagem As String) As Integer
    ''' <summary>
    ''' Saida receives the pinpad reply text; ObtemDadoPinpad sizes its StringBuilder to 670
    ''' characters for it.
    ''' </summary>
    Public Declare Function ObtemDadoPinPadDiretoEx Lib "CliSitef32I.dll" (<MarshalAs(UnmanagedType.LPStr)> ByVal ChaveAcesso As String, <MarshalAs(UnmanagedType.LPStr)> ByVal Identificador As String, <MarshalAs(UnmanagedType.LPStr)> ByVal Entrada As String, ByVal Saida As System.Text.StringBuilder) As Integer
    Private fTEFOrigem As TEF
    ''' <summary>
    ''' Created once per instance and filled step by step by ExecTEFDedicado; Comando hands it to
    ''' fTEFOrigem only when a receipt was captured.
    ''' </summary>
    Private fDadosTransacao As New TEFDadosTransacao
    ''' <summary>
    ''' Replaced on every Comando call, either with the caller's object or with a fresh
    ''' TEFCondicaoPgto, so it always describes the current run.
    ''' </summary>
    Private fCondicaoPgto As TEFCondicaoPgto
    ''' <summary>
    ''' Copies branch, terminal and operator code from the owning TEF, plus the caller's flag, into
    ''' the transaction record before any function runs.
    ''' </summary>
    Sub New(byTEFOrigem As TEF, Optional byChamaSP_AcumulaSmartPDVTituloCartaoOutros As Boolean = False)
        Me.fTEFOrigem = byTEFOrigem
        Me.fDadosTransacao.pbFilial = Me.fTEFOrigem.Filial
        Me.fDadosTransacao.pbTerminal = Me.fTEFOrigem.Terminal
        Me.fDadosTransacao.pbOperadorCodigo = Me.fTEFOrigem.OperadorCodigo
        Me.fDadosTransacao.pbChamaSP_AcumulaSmartPDVTituloCartaoOutros = byChamaSP_AcumulaSmartPDVTituloCartaoOutros
    End Sub
    Function CondicaoPgto() As TEFCondicaoPgto
        Return Me.fCondicaoPgto
    End Function
    Function DadosTransacao() As TEFDadosTransacao
        Return Me.fDadosTransacao
    End Function
    ''' <summary>
    ''' Configures the client library once; on success it writes a permanent message on the pinpad,
    ''' and on a known error code it shows the matching message box. Codes not listed, such as 4 or
    ''' 9, show nothing and leave fTEFIniciado False, so the next call tries again.
    ''' </summary>
    Sub Inicializa()
        If Not Me.fTEFIniciado Then
            Dim Retorno As Long
            Dim lEnderecoIP, lCodigoLoja, lNumeroTerminal, lParametrosAdicionais As String
            ' Uses the extended call only when CNPJAutomacao still contains something after
            ' SoNumeros; otherwise the plain call, which has no additional-parameters argument, is
            ' used.
            If glCommander.SoNumeros(glCommander.ValNull(Me.fTEFOrigem.CNPJAutomacao, ""), "") <> "" Then
                lEnderecoIP = glCommander.ValNull(Me.fTEFOrigem.IP, "localhost")
                lCodigoLoja = glCommander.ValNull(Me.fTEFOrigem.CodigoEmpresa, "00000000")
                lNumeroTerminal = glCommander.ValNull(Me.fTEFOrigem.IdentificacaoTerminal, "XX000000")
                ' Builds the bracketed ParmsClient block, with key 1 holding CNPJLoja and key 2
                ' holding CNPJAutomacao, both passed through SoNumeros.
                lParametrosAdicionais = "[ParmsClient=1=" & glCommander.SoNumeros(Me.fTEFOrigem.CNPJLoja, "") & ";2=" & glCommander.SoNumeros(Me.fTEFOrigem.CNPJAutomacao, "") & "]"
                ' ConfiguraResultado is passed as 0 in both branches.
                Retorno = ConfiguraIntSiTefInterativoEx(lEnderecoIP, lCodigoLoja, lNumeroTerminal, 0, lParametrosAdicionais)
            Else
                lEnderecoIP = glCommander.ValNull(Me.fTEFOrigem.IP, "localhost")
                lCodigoLoja = glCommander.ValNull(Me.fTEFOrigem.CodigoEmpresa, "00000000")
                lNumeroTerminal = glCommander.ValNull(Me.fTEFOrigem.IdentificacaoTerminal, "XX000000")
                Retorno = ConfiguraIntSiTefInterativo(pEnderecoIP:=lEnderecoIP, pCodigoLoja:=lCodigoLoja, pNumeroTerminal:=lNumeroTerminal, ConfiguraResultado:=0)
            End If
            ' Only 0 marks the module as started; every other code leaves fTEFIniciado False.
            Select Case Retorno
                Case 0
                    Me.fTEFIniciado = True
                    EscreveMensagemPermanentePinPad("Dranolix|Softwares")
                Case 1
                    MsgBoxNovo("Endereço IP inválido ou não resolvido", "TEF Dedicado", frmMensagem.TipoMensagem.MensagemOk, 1)
                Case 2
                    MsgBoxNovo("Código da loja inválido", "TEF Dedicado", frmMensagem.TipoMensagem.MensagemOk, 1)
                Case 3
                    MsgBoxNovo("Código de terminal invalido", "TEF Dedicado", frmMensagem.TipoMensagem.MensagemOk, 1)
                Case 6
                    MsgBoxNovo("Erro na inicialização do Tcp/Ip", "TEF Dedicado", frmMensagem.TipoMensagem.MensagemOk, 1)
                Case 7
                    MsgBoxNovo("Falta de memória", "TEF Dedicado", frmMensagem.TipoMensagem.MensagemOk, 1)
                Case 8
                    MsgBoxNovo("Não encontrou a CliSiTef ou ela está com problemas", "TEF Dedicado", frmMensagem.TipoMensagem.MensagemOk, 1)
                Case 10
                    MsgBoxNovo("Erro de acesso na pasta CliSiTef (Possível falta de permissão para escrita)", "TEF Dedicado", frmMensagem.TipoMensagem.MensagemOk, 1)
            End Select
            If Retorno > 0 Then
                Exit Sub
            End If
        End If
    End Sub
    ''' <summary>
    ''' Flags the transaction for confirmation only after field 133 has stored an NSU; while pbNSU
    ''' is still 0 the call does nothing.
    ''' </summary>
    Sub ConfirmarTransacao()
        If Me.fDadosTransacao.pbNSU = 0 Then Exit Sub
        Me.fDadosTransacao.pbConfirmar = 1
    End Sub
    ''' <summary>
    ''' Runs one library function end to end and returns True only when ExecTEFDedicado saw return
    ''' code 0. The caller's payment condition is adopted, or an empty one is created when Nothing
    ''' is passed. Its value is normalised, the library is initialised, and the interaction loop
    ''' runs while glTEFBloquear is held True.
    ''' </summary>
    Function Comando(Funcao As Long, pParamAdic As String, byCondicaoPgto As TEFCondicaoPgto) As Boolean
        If byCondicaoPgto IsNot Nothing Then
            Me.fCondicaoPgto = byCondicaoPgto
        Else
            Me.fCondicaoPgto = New TEFCondicaoPgto
        End If
        ' pbControleOrigem starts as the condition's Controle; field 599 in the loop can later
        ' overwrite it.
        Me.fDadosTransacao.pbControleOrigem = Me.fCondicaoPgto.Controle
        ' Normalises the amount to two decimals, for example 12.5 becomes "12.50", and CStr of
        ' this value is what IniciaFuncaoSiTefInterativo receives.
        Me.fCondicaoPgto.Valor = Format(Me.fCondicaoPgto.Valor, "0.00")
        Me.fDadosTransacao.pbValor = Me.fCondicaoPgto.Valor
        ' Inicializa returns at once when the module is already configured, so calling it before
        ' every function costs nothing after the first success.
        Me.Inicializa()
        ' Reads the PixQRCodeTela setting from the VB registry area; when it is "True", a request
        ' for the QR code string is appended to the caller's additional parameters.
        If GetSetting("Dranolix", "SmartPDV", "PixQRCodeTela", "False") = "True" Then
            pParamAdic += ";{DevolveStringQRCode=1}"
        End If
        ' These two stamps must be taken before IniciaFuncaoSiTefInterativo, because the same
        ' values are later passed to GravaArquivo and FinalizaTransacao.
        Me.fTEFDataFiscal = Format(Today, "yyyyMMdd")
        Me.fTEFHorario = Format(TimeOfDay, "HHmmss")
        Dim Retorno As Long
        ' Starts the function; its status is not inspected here, and any failure surfaces through
        ' the return codes of the continuation loop.
        Retorno = IniciaFuncaoSiTefInterativo(Funcao, CStr(Me.fCondicaoPgto.Valor), Me.fTEFOrigem.Cupom, Me.fTEFDataFiscal, Me.fTEFHorario,
                                                   Me.fTEFOrigem.OperadorNome, pParamAdic)
        ' glTEFBloquear stays True for the whole interaction and is cleared on both exit paths.
        glTEFBloquear = True
        If Not ExecTEFDedicado(Funcao) Then
            glTEFBloquear = False
            Return False
        Else
            ' Field 591 in the loop can rewrite fCondicaoPgto.Valor, so for this control value
            ' pbValor is refreshed from it after the run.
            If Me.fCondicaoPgto.Controle = "999999998" Then
                Me.fDadosTransacao.pbValor = Me.fCondicaoPgto.Valor
            End If
            ' A transaction is written to file and added to the origin's list only when at least
            ' one receipt copy (fields 121 or 122) arrived.
            If Trim(Me.fDadosTransacao.pbPrimeiraVia) <> "" Or Trim(Me.fDadosTransacao.pbSegundaVia) <> "" Then
                Me.fTEFOrigem.GravaArquivo(Me.fCondicaoPgto.Controle, Me.fTEFDataFiscal, Me.fTEFHorario)
                Me.fTEFOrigem.DadosTransacaoAdiciona(Me.fDadosTransacao)
            End If
            glTEFBloquear = False
            Return True
        End If
    End Function
    ''' <summary>
    ''' Drives the step loop. Every pass sends the current buffer and continuaNavegacao, receives
    ''' the next command, field code and buffer, and then runs two dispatches. The first stores the
    ''' buffer into the transaction by field code (tipoCampo); the second reacts to the command
    ''' (proximoComando), often by preparing the next buffer as the answer. Only return code 10000
    ''' reaches these dispatches, and any other code ends the loop. The result is True only for code
    ''' 0.
    ''' </summary>
    Function ExecTEFDedicado(byFuncao As Long) As Boolean
        Dim retorno As Long
        ' 20000 is both the StringBuilder capacity and the TamMaxBuffer passed to the library, so
        ' every answer built below is sized to it.
        Dim tamanhoBuffer As Integer = 20000
        Dim proximoComando As Integer
        Dim tipoCampo As Integer
        Dim tamanhoMinimo As Integer
        Dim tamanhoMaximo As Integer
        Dim continuaNavegacao As Integer
        Dim buffer As String
        Dim mensagem As String = ""
        Dim operacaoConcluidaComSucesso As Boolean = False
        Dim Titulo As String = ""
        Dim TituloMensagem As String
        Dim byLinhas() As String
        Dim almLinhas As Long
        ' Clears the global Escape flag so that a key press from before this run cannot interrupt
        ' the new one.
        glTEFESC = 0
        buffer = Space(tamanhoBuffer)
        Do
            Dim byRetorno As String
            ' A new StringBuilder is built from the current buffer on every pass, so the text
            ' prepared in the previous pass is the answer the library receives.
            Dim lBuffer As New System.Text.StringBuilder(buffer, tamanhoBuffer)
            retorno = ContinuaFuncaoSiTefInterativo(pProximoComando:=proximoComando, pTipoCampo:=tipoCampo, pTamanhoMinimo:=tamanhoMinimo, pTamanhoMaximo:=tamanhoMaximo, pBuffer:=lBuffer, TamMaxBuffer:=tamanhoBuffer, ContinuaNavegacao:=continuaNavegacao)
            ' The library's reply replaces the buffer; it usually carries a Chr(0) terminator,
            ' which ProcessarBuffer strips.
            buffer = lBuffer.ToString
            ' Lets the UI process pending messages between steps.
            Application.DoEvents()
            Select Case retorno
                ' 10000 means "continue": navigation is reset to 0 so that a previous cancel or
                ' back choice is not repeated, and the dispatches below run.
                Case 10000
                    continuaNavegacao = 0
                Case 0
                    operacaoConcluidaComSucesso = True                     'operação concluída com sucesso
                    Exit Do
                Case -1
                    MsgBoxNovo("Módulo não Inicializado.", "TEF", frmMensagem.TipoMensagem.MensagemOk, 1)
                    Exit Do
                Case -2
                    'Operação cancelada pelo operador
                    If byFuncao = 789 Then
                    Else
                        MsgBoxNovo("Operação cancelada pelo operador.", "TEF", frmMensagem.TipoMensagem.MensagemOk, 1)
                    End If
                    Exit Do
                Case -3
                    MsgBoxNovo("Fornecida uma modalidade  inválida.", "TEF", frmMensagem.TipoMensagem.MensagemOk, 1)
                    Exit Do
                Case -4
                    MsgBoxNovo("Falta de memória para rodar a função.", "TEF", frmMensagem.TipoMensagem.MensagemOk, 1)
                    Exit Do
                ' -5 ends the loop without a message box.
                Case -5
                    Exit Do
                Case -6
                    MsgBoxNovo("Operação cancelada pelo usuário.", "TEF", frmMensagem.TipoMensagem.MensagemOk, 1)
                    Exit Do
                ' Any positive code ends the loop as a denial; 10000 never gets here because it is
                ' matched first.
                Case Is > 0
                    MsgBoxNovo("Negada pelo autorizador.", "TEF", frmMensagem.TipoMensagem.MensagemOk, 1)
                    Exit Do
                Case Else
                    MsgBoxNovo("Erro Interno SiTef: " & retorno, "TEF", frmMensagem.TipoMensagem.MensagemOk, 1)
                    Exit Do

            End Select
            ' Every continuing step is logged with its command, its field code and the buffer up
            ' to Chr(0).
            glCommander.GravarLog("Comando: " & proximoComando & "; " & tipoCampo & ": " & ProcessarBuffer(buffer), True, "", "")
            ' Field-code dispatch: the buffer, cut at Chr(0), is stored in the TEFDadosTransacao
            ' property tied to each code. For receipts (121, 122) and NSU (133) the whole buffer
            ' is trimmed instead.
            Select Case tipoCampo
                Case 100
                    Me.fDadosTransacao.pbCodigoModalidade = Me.ProcessarBuffer(buffer)
                Case 101
                    Me.fDadosTransacao.pbNomeModalidade = ProcessarBuffer(buffer)
                Case 130
                    byRetorno = ProcessarBuffer(buffer)
                    If IsNumeric(byRetorno) Then
                        ' A non-numeric value for field 130 is ignored and does not raise an
                        ' error.
                        Me.fDadosTransacao.pbValorPixTroco = CDec(byRetorno)
                    End If
                Case 132
                    Me.fDadosTransacao.pbCodigoBandeira = ProcessarBuffer(buffer)
                Case 136
                    Me.fDadosTransacao.pbBin = ProcessarBuffer(buffer)
                Case 105
                    ' The numeric text is converted with CDbl and laid out as 0000/00/00 00:00:00,
                    ' so the slash and colon positions come from the digit count; non-numeric text
                    ' makes CDbl throw.
                    Me.fDadosTransacao.pbDataHoraTransacao = Format(CDbl(ProcessarBuffer(buffer)), "0000/00/00 00:00:00")
                Case 156
                    Me.fDadosTransacao.pbNomeInstituicao = Me.ProcessarBuffer(buffer)
                Case 158
                    Me.fDadosTransacao.pbCodigoAutorizadora = Me.ProcessarBuffer(buffer)


                Case 505

                Case 506
                    ' For field 506 the value is kept here only on the step whose next command is
                    ' 0; otherwise command 30 stores it from the dialog.
                    If proximoComando = 0 Then
                        'Se não terminar a função SiTef tem parcelas de data pre datadas
                        Me.fDadosTransacao.pbDataPreDatado = Me.ProcessarBuffer(buffer)

                    End If
                Case 140
                    Me.fDadosTransacao.pbDataPreDatado = Me.ProcessarBuffer(buffer)

                Case 507
                    'Mensagem “Senhor usuário, confirma lançamento da primeira parcela à vista?”, ao receber um solicitação de confirmação (código 12 ou 13 da função ContinuaTransacao();
                Case 508
                    'Mensagem “Senhor usuário, insira intervalo em dias para próximas parcelas”
                Case 509
                    'Mensagem “Senhor usuário, informe o mês que ficará fechada a parcela”, ao tratar um campo de entrada CNFS_DIG_CARTAO_CREDITO_PARCELAS_MES;
                Case 591
                    ' The library sends the amount in cents: for example "1250" becomes 12.5, and
                    ' it replaces both the condition value and pbValor.
                    byRetorno = ProcessarBuffer(buffer)
                    If IsNumeric(byRetorno) Then
                        Me.fCondicaoPgto.Valor = CDec(byRetorno) / 100
                        Me.fDadosTransacao.pbValor = Me.fCondicaoPgto.Valor
                    End If
                Case 599
                    ' Field 599 switches the origin control to 999999998, the same value Comando
                    ' checks after the loop.
                    If Me.fDadosTransacao.pbControleOrigem <> "999999998" Then
                        Me.fDadosTransacao.pbControleOrigem = "999999998"
                    End If
                Case 950
                    Me.fDadosTransacao.pbCNPJCredenciadoraNFCe = ProcessarBuffer(buffer)
                Case 951
                    Me.fDadosTransacao.pbBandeiraNFCe = ProcessarBuffer(buffer)
                Case 952
                    Me.fDadosTransacao.pbNumeroAutorizacaoNFCe = ProcessarBuffer(buffer)
                Case 1321
                    Me.fDadosTransacao.pbNSUAutorizadorCancelamento = ProcessarBuffer(buffer)
                Case 122
                    Me.fDadosTransacao.pbSegundaVia = Trim(buffer)
                Case 121
                    Me.fDadosTransacao.pbPrimeiraVia = Trim(buffer)
                Case 120
                    ' The caption comes from command 15 (Titulo), falling back to "TEF".
                    If Titulo = "" Then
                        TituloMensagem = "TEF"
                    Else
                        TituloMensagem = Titulo
                    End If
                    MsgBoxNovo(buffer, TituloMensagem, frmMensagem.TipoMensagem.MensagemOk, 1)
                    ' The buffer is blanked so the displayed text is not sent back as the answer.
                    buffer = Space(tamanhoBuffer)
                Case 133
                    Me.fDadosTransacao.pbNSU = Trim(buffer)
                    ' GravaArquivoFim runs only if a receipt copy was stored in an earlier step,
                    ' so receipts (121/122) must precede the NSU for the record to be closed.
                    If Trim(Me.fDadosTransacao.pbPrimeiraVia) <> "" Or Trim(Me.fDadosTransacao.pbSegundaVia) <> "" Then
                        Me.fTEFOrigem.GravaArquivoFim(Me.fCondicaoPgto.Controle, Me.fDadosTransacao.pbNSU)
                    End If
                Case 134
                    Me.fDadosTransacao.pbNSUAutorizador = Me.ProcessarBuffer(buffer)
                Case 1190
                    Me.fDadosTransacao.pbUltimos4Digitos = Me.ProcessarBuffer(buffer)
                ' Field 2971 carries the pinpad reply that ObtemDadoPinpadNovo returns; it is
                ' stored on the origin TEF object, not on the transaction.
                Case 2971
                    'Ckeck Parâmetro fuObtemDadoPinPadTipo
                    Me.fTEFOrigem.pbRetornoObtemDadoPinpad = Trim(Me.ProcessarBuffer(buffer))
            End Select
            ' The Escape flag survives only into steps where it is acted on: commands 23 and 52,
            ' or any step of function 122. In every other step it is cleared.
            If proximoComando <> 23 And byFuncao <> 122 And proximoComando <> 52 Then glTEFESC = 0
            ' Command dispatch: display commands update message areas and blank the buffer. Input
            ' commands open a dialog or build a fixed reply, then copy pbBuffer and pbContinua
            ' back into buffer and continuaNavegacao for the next call.
            Select Case proximoComando
                Case 0
                    buffer = Space(tamanhoBuffer)
                Case 1, 2, 3
                    ' Commands 1 to 3 show the text through TEFSetaMensagem without the QR area.
                    TEFSetaMensagem(Me.ProcessarBuffer(buffer), False, "", "")
                    buffer = Space(tamanhoBuffer)
                Case 4
                    ' Command 4 keeps the text as the caption used for the next menu (command 21);
                    ' command 14 clears it.
                    mensagem = buffer
                    buffer = Space(tamanhoBuffer)
                Case 11, 12, 13
                    '   Remove mensagens da área lateral
                    TEFSetaMensagem("", False, "", "")
                    buffer = Space(tamanhoBuffer)
                Case 14
                    '   Remove mensagens na parte lateral
                    mensagem = ""
                    buffer = Space(tamanhoBuffer)
                ' Command 15 sets the title used by commands 20 and 22 and by field 120; command
                ' 16 clears it.
                Case 15
                    Titulo = buffer
                    buffer = Space(tamanhoBuffer)
                Case 16
                    Titulo = ""
                    buffer = Space(tamanhoBuffer)
                Case 20
                    ' When byFuncao is 789 and the text contains "CANCELADA", no question is shown
                    ' and the buffer goes back unchanged.
                    If byFuncao = 789 And InStr(UCase(buffer), "CANCELADA") > 0 Then
                    Else
                        If Titulo = "" Then
                            TituloMensagem = "TEF"
                        Else
                            TituloMensagem = Titulo
                        End If
                        ' A yes/no answer is encoded as "0" for Yes and "1" for No, passed through
                        ' CFixo with the buffer length.
                        If MsgBoxNovo(buffer, TituloMensagem, frmMensagem.TipoMensagem.MensagemYesNo, 1) = DialogResult.Yes Then
                            buffer = glCommander.CFixo("0", tamanhoBuffer, "T")
                        Else
                            buffer = glCommander.CFixo("1", tamanhoBuffer, "T")
                        End If
                    End If
                Case 21 'chamado para apresentar o menu
                    ' The menu arrives as ";"-separated options; Chr(0) becomes a space so the
                    ' terminator does not end up inside the last option, and blank pieces are
                    ' skipped.
                    buffer = Replace(buffer, Chr(0), " ")
                    byLinhas = Split(buffer, ";")
                    ' The first open form hosts the dialog. It is invoked on that form's thread
                    ' only when InvokeRequired is True, that is, when this loop runs on another
                    ' thread.
                    Dim formAtivo As Form = Application.OpenForms.Cast(Of Form)().FirstOrDefault()
                    If formAtivo IsNot Nothing Then
                        If formAtivo.InvokeRequired Then
                            formAtivo.Invoke(New MethodInvoker(Sub()
                                                                   Using frm As New frmTEFMenu
                                                                       frm.Combo1.Items.Clear()
                                                                       For almLinhas = 0 To UBound(byLinhas)
                                                                           If Trim(byLinhas(almLinhas)) <> "" Then frm.Combo1.Items.Add(byLinhas(almLinhas))
                                                                       Next
                                                                       ' Pre-selects the first option so that the dialog
                                                                       ' has a choice even if the user confirms
                                                                       ' immediately.
                                                                       frm.Combo1.SelectedIndex = 0
                                                                       frm.lblTitulo.Text = mensagem
                                                                       ' The menu form receives this object as pbFormOrigem
                                                                       ' and reports its choice through pbBuffer and
                                                                       ' pbContinua.
                                                                       Me.pbBuffer = buffer
                                                                       Me.pbContinua = continuaNavegacao
                                                                       frm.pbFormOrigem = Me
                                                                       ' At a self-checkout the menu is never shown: option
                                                                       ' "1" is answered with navigation 0.
                                                                       If Me.fTEFOrigem.SelfCheckout Then
                                                                           continuaNavegacao = 0
                                                                           buffer = "1"
                                                                       Else
                                                                           frm.ShowDialog(formAtivo)
                                                                           continuaNavegacao = Me.pbContinua
                                                                           buffer = Me.pbBuffer
                                                                       End If
                                                                   End Using
                                                               End Sub))
                        End If
                    End If

                Case 22
                    If Titulo = "" Then
                        TituloMensagem = "TEF"
                    Else
                        TituloMensagem = Titulo
                    End If
                    ' Text longer than 150 characters after RTrim goes to a scrollable form with
                    ' LF converted to CRLF; shorter text uses a message box.
                    If Len(RTrim(buffer)) > 150 Then
                        Dim formAtivo As Form = Application.OpenForms.Cast(Of Form)().FirstOrDefault()
                        If formAtivo IsNot Nothing Then
                            If formAtivo.InvokeRequired Then
                                formAtivo.Invoke(New MethodInvoker(Sub()
                                                                       Using frm As New frmTEFmsg
                                                                           frm.lblTitulo.Text = TituloMensagem
                                                                           frm.text1.Text = Replace(buffer, vbLf, vbCrLf)
                                                                           frm.ShowDialog(formAtivo)
                                                                       End Using
                                                                   End Sub))
                            End If
                        End If
                    Else
                        MsgBoxNovo(buffer, TituloMensagem, frmMensagem.TipoMensagem.MensagemOk, 1)
                    End If
                    buffer = Space(tamanhoBuffer)
                Case 23 'chamado para início da coleta de dados
                    ' Command 23 starts data collection; if Escape was pressed, navigation -1 is
                    ' sent with an empty buffer and the flag is cleared.
                    If glTEFESC = Keys.Escape Then
                        continuaNavegacao = -1
                        buffer = Space(tamanhoBuffer)
                        glTEFESC = 0
                    End If
                Case 29 'chamado para inicio da leitura
                    Select Case tipoCampo
                        ' Field codes 2967 to 2969 are answered without a dialog. A fixed code
                        ' chosen by fObtemDadoPinPadTipo ("CPF", "CNPJ" or anything else) is
                        ' Chr(0)-terminated and sized by CFixo; navigation is taken from
                        ' pbContinua.
                        Case 2967
                            continuaNavegacao = pbContinua
                            Select Case fObtemDadoPinPadTipo
                                Case "CPF"
                                    buffer = glCommander.CFixo("7" & Chr(0), tamanhoBuffer, "T")
                                Case "CNPJ"
                                    buffer = glCommander.CFixo("D" & Chr(0), tamanhoBuffer, "T")
                                Case Else
                                    buffer = glCommander.CFixo("1D" & Chr(0), tamanhoBuffer, "T")
                            End Select
                        Case 2968
                            continuaNavegacao = pbContinua
                            Select Case fObtemDadoPinPadTipo
                                Case "CPF"
                                    buffer = glCommander.CFixo("11" & Chr(0), tamanhoBuffer, "T")
                                Case "CNPJ"
                                    buffer = glCommander.CFixo("14" & Chr(0), tamanhoBuffer, "T")
                                Case Else
                                    buffer = glCommander.CFixo("4" & Chr(0), tamanhoBuffer, "T")
                            End Select

                        Case 2969
                            continuaNavegacao = pbContinua
                            Select Case fObtemDadoPinPadTipo
                                Case "CPF"
                                    buffer = glCommander.CFixo("11" & Chr(0), tamanhoBuffer, "T")
                                Case "CNPJ"
                                    buffer = glCommander.CFixo("14" & Chr(0), tamanhoBuffer, "T")
                                Case Else
                                    buffer = glCommander.CFixo("12" & Chr(0), tamanhoBuffer, "T")
                            End Select

                        Case 2970
                            continuaNavegacao = pbContinua
                            buffer = glCommander.CFixo("0" & Chr(0), tamanhoBuffer, "T")

                        ' Field codes 4153, 4154 and 4156 are answered with an empty buffer and
                        ' the navigation kept in pbContinua.
                        Case 4153
                            continuaNavegacao = pbContinua
                            buffer = Space(tamanhoBuffer)
                        Case 4154
                            continuaNavegacao = pbContinua
                            buffer = Space(tamanhoBuffer)
                        Case 4156
                            continuaNavegacao = pbContinua
                            buffer = Space(tamanhoBuffer)
                        Case Else
                            ' Any other field under command 29 opens the generic input form
                            ' configured by ConfiguraCampo; the prompt shown is the buffer cut at
                            ' Chr(0).
                            Dim formAtivo As Form = Application.OpenForms.Cast(Of Form)().FirstOrDefault()
                            If formAtivo IsNot Nothing Then
                                If formAtivo.InvokeRequired Then
                                    formAtivo.Invoke(New MethodInvoker(Sub()
                                                                           Using frm As New frmTEFLeCampo
                                                                               Me.ConfiguraCampo(proximoComando, tipoCampo, tamanhoMaximo, tamanhoMinimo, frm)
                                                                               Me.pbBuffer = buffer
                                                                               frm.Text = "TEF Dedicado - Informe a Solicitação"
                                                                               frm.lblTitulo.Text = Me.ProcessarBuffer(buffer)
                                                                               Me.pbContinua = continuaNavegacao
                                                                               frm.pbOrigem = Me
                                                                               frm.ShowDialog(formAtivo)
                                                                               frm.Dispose()
                                                                           End Using
                                                                       End Sub))
                                End If
                            End If
                            ' Copies back whatever the form left in the shared fields; if no
                            ' dialog was shown, these hold the values written before it.
                            continuaNavegacao = pbContinua
                            buffer = Me.pbBuffer
                    End Select

                Case 30
                    ' Field 505 with more than one instalment in the payment condition is answered
                    ' automatically. For example, QuantidadeParcelas 3 stores "3" in
                    ' pbNumeroParcelas and sends "3" plus Chr(0) with navigation 0.
                    If tipoCampo = 505 And Me.fCondicaoPgto.QuantidadeParcelas > 1 Then
                        Me.fDadosTransacao.pbNumeroParcelas = CStr(Me.fCondicaoPgto.QuantidadeParcelas)
                        Me.pbBuffer = glCommander.CFixo(CStr(Me.fCondicaoPgto.QuantidadeParcelas) & Chr(0), tamanhoBuffer, "T")
                        Me.pbContinua = 0
                    Else
                        ' Otherwise the generic input form asks the user, and the answers for
                        ' fields 505 to 509 are kept only when the form leaves navigation at 0.
                        Dim formAtivo As Form = Application.OpenForms.Cast(Of Form)().FirstOrDefault()
                        If formAtivo IsNot Nothing Then
                            If formAtivo.InvokeRequired Then
                                formAtivo.Invoke(New MethodInvoker(Sub()
                                                                       Using frm As New frmTEFLeCampo
                                                                           Me.ConfiguraCampo(proximoComando, tipoCampo, tamanhoMaximo, tamanhoMinimo, frm)
                                                                           Me.pbBuffer = buffer
                                                                           frm.Text = "TEF Dedicado - Informe a Solicitação"
                                                                           frm.lblTitulo.Text = Me.ProcessarBuffer(buffer)
                                                                           Me.pbContinua = continuaNavegacao
                                                                           frm.pbOrigem = Me
                                                                           frm.ShowDialog(formAtivo)
                                                                           frm.Dispose()
                                                                       End Using
                                                                   End Sub))
                            End If
                        End If
                        If tipoCampo = 505 And pbContinua = 0 Then
                            Me.fDadosTransacao.pbNumeroParcelas = Me.ProcessarBuffer(pbBuffer)
                        End If
                        ' The pre-dated date keeps only what SoNumeros returns from the typed
                        ' answer; if that is empty, the original buffer is used instead and
                        ' logged.
                        If tipoCampo = 506 And pbContinua = 0 Then
                            'Se terminar DataPreDatado então não tem parcelas de data pre datadas
                            Me.fDadosTransacao.pbDataPreDatado = glCommander.SoNumeros(Me.ProcessarBuffer(pbBuffer), "")
                            If Trim(Me.fDadosTransacao.pbDataPreDatado) = "" Then
                                Me.fDadosTransacao.pbDataPreDatado = glCommander.SoNumeros(Me.ProcessarBuffer(buffer), "")
                                glCommander.GravarLog("mfrmTEFLeCampo fDataPreDatadoZ: " & Me.fDadosTransacao.pbDataPreDatado, True, "", "")
                            End If
                        End If
                        If tipoCampo = 507 And pbContinua = 0 Then
                            Me.fDadosTransacao.pbPrimeiraParcelaAVisa = Me.ProcessarBuffer(pbBuffer)
                        End If
                        If tipoCampo = 508 And pbContinua = 0 Then
                            Me.fDadosTransacao.pbIntervaloDias = Me.ProcessarBuffer(pbBuffer)
                        End If
                        If tipoCampo = 509 And pbContinua = 0 Then
                            Me.fDadosTransacao.pbMesFechadoParcela = Me.ProcessarBuffer(pbBuffer)

                        End If
                    End If

                    continuaNavegacao = pbContinua
                    buffer = Me.pbBuffer
                Case 31
                    Dim formAtivo As Form = Application.OpenForms.Cast(Of Form)().FirstOrDefault()
                    If formAtivo IsNot Nothing Then
                        If formAtivo.InvokeRequired Then
                            formAtivo.Invoke(New MethodInvoker(Sub()
                                                                   Using frm As New frmTEFLeCampoCheque
                                                                       Me.ConfiguraCampo(proximoComando, tipoCampo, tamanhoMaximo, tamanhoMinimo, frm)
                                                                       Me.pbBuffer = buffer
                                                                       frm.Text = "TEF Dedicado - Informe a Solicitação"
                                                                       frm.lblTefDedicado.Text = Me.ProcessarBuffer(buffer)
                                                                       Me.pbContinua = continuaNavegacao
                                                                       frm.pbSiTef = Me
                                                                       frm.ShowDialog(formAtivo)
                                                                   End Using
                                                               End Sub))
                        End If
                    End If
                    continuaNavegacao = pbContinua
                    buffer = Me.pbBuffer
                Case 34
                    Dim formAtivo As Form = Application.OpenForms.Cast(Of Form)().FirstOrDefault()
                    If formAtivo IsNot Nothing Then
                        If formAtivo.InvokeRequired Then
                            formAtivo.Invoke(New MethodInvoker(Sub()
                                                                   Using frm As New frmTEFLeCampo
                                                                       Me.ConfiguraCampo(proximoComando, tipoCampo, tamanhoMaximo, tamanhoMinimo, frm)
                                                                       Me.pbBuffer = buffer
                                                                       frm.Text = "TEF Dedicado - Informe a Solicitação"
                                                                       frm.lblTitulo.Text = Me.ProcessarBuffer(buffer)
                                                                       Me.pbContinua = continuaNavegacao
                                                                       frm.pbOrigem = Me
                                                                       frm.ShowDialog(formAtivo)
                                                                       frm.Dispose()
                                                                   End Using
                                                               End Sub))
                        End If
                    End If
                    ' Under command 34 the input form is set for a two-decimal amount, and for
                    ' field 145 the typed value is also kept as pbValorPagamentoDigitado.
                    If tipoCampo = 145 Then
                        Me.fDadosTransacao.pbValorPagamentoDigitado = Me.ProcessarBuffer(pbBuffer)
                    End If
                    continuaNavegacao = pbContinua
                    buffer = Me.pbBuffer
                Case 35
                    Dim formAtivo As Form = Application.OpenForms.Cast(Of Form)().FirstOrDefault()
                    If formAtivo IsNot Nothing Then
                        If formAtivo.InvokeRequired Then
                            formAtivo.Invoke(New MethodInvoker(Sub()
                                                                   ' Command 35 uses the boleto form, which, like the
                                                                   ' cheque form of command 31, receives this object as
                                                                   ' pbSiTef and answers through pbBuffer and
                                                                   ' pbContinua.
                                                                   Using frm As New frmTEFLeCampoBoleto
                                                                       Me.ConfiguraCampo(proximoComando, tipoCampo, tamanhoMaximo, tamanhoMinimo, frm)
                                                                       Me.pbBuffer = buffer
                                                                       frm.Text = "TEF Dedicado - Informe a Solicitação"
                                                                       frm.lblTefDedicado.Text = Me.ProcessarBuffer(buffer)
                                                                       Me.pbContinua = continuaNavegacao
                                                                       frm.pbSiTef = Me
                                                                       frm.ShowDialog(formAtivo)
                                                                   End Using
                                                               End Sub))
                        End If
                    End If
                    continuaNavegacao = pbContinua
                    buffer = Me.pbBuffer
                ' Command 41 uses the generic form with masked input set by ConfiguraCampo.
                Case 41
                    Dim formAtivo As Form = Application.OpenForms.Cast(Of Form)().FirstOrDefault()
                    If formAtivo IsNot Nothing Then
                        If formAtivo.InvokeRequired Then
                            formAtivo.Invoke(New MethodInvoker(Sub()
                                                                   Using frm As New frmTEFLeCampo
                                                                       Me.ConfiguraCampo(proximoComando, tipoCampo, tamanhoMaximo, tamanhoMinimo, frm)
                                                                       Me.pbBuffer = buffer
                                                                       frm.Text = "TEF Dedicado - Informe a Solicitação"
                                                                       frm.lblTitulo.Text = Me.ProcessarBuffer(buffer)
                                                                       Me.pbContinua = continuaNavegacao
                                                                       frm.pbOrigem = Me
                                                                       frm.ShowDialog(formAtivo)
                                                                       frm.Dispose()
                                                                   End Using
                                                               End Sub))
                        End If
                    End If
                    continuaNavegacao = pbContinua
                    buffer = Me.pbBuffer
                Case 50
                    'Inicio leitura QR Code VisionPlus (Mostra QR Code na tela)
                    If fTEFOrigem.SelfCheckout Then
                        ' Command 50 passes the buffer, the QR code content, as the third argument
                        ' so that TEFSetaMensagem can show it; only the instruction text depends
                        ' on SelfCheckout.
                        TEFSetaMensagem("Realize a leitura do QR Code utilizando o Smartphone", True, Me.ProcessarBuffer(buffer), "")
                    Else
                        TEFSetaMensagem("Solicite a leitura do QR Code na tela utilizando o Smartphone", True, Me.ProcessarBuffer(buffer), "")
                    End If
                    buffer = Space(tamanhoBuffer)
                    ' Pauses half a second after showing the QR code before the next library call.
                    Thread.Sleep(500)
                Case 51
                    'Fim leitura QR Code VisionPlus (Limpa QR Code da tela)
                    TEFSetaMensagem("", True, "", "")
                    buffer = Space(tamanhoBuffer)
                Case 52
                    'SiTef pede mensagem na tela principal padrão
                    TEFSetaMensagem(Me.ProcessarBuffer(buffer), False, "", "")
                    buffer = Space(tamanhoBuffer)
                    ' Command 52 also honours Escape, by sending navigation -1 and clearing the
                    ' flag.
                    If glTEFESC = Keys.Escape Then
                        continuaNavegacao = -1
                        buffer = Space(tamanhoBuffer)
                        glTEFESC = 0
                    End If
                ' These commands, and any other unlisted one, leave the buffer as received, so it
                ' is sent back unchanged.
                Case 5
                Case 6
                Case 7
                Case 8
                Case 9
                Case 10
                Case 17
                Case 18
                Case 19
                Case 24
                Case 25
                Case 26
                Case 27
                Case 28
                Case 32
                Case 33
                Case Else
            End Select
            ' During function 122, Escape interrupts at any step, not only at commands 23 or 52,
            ' and also clears the message and QR area.
            If byFuncao = 122 Then
                '   Cancelamentos
                If glTEFESC = Keys.Escape Then
                    continuaNavegacao = -1
                    buffer = Space(tamanhoBuffer)
                    glTEFESC = 0
                    TEFSetaMensagem("", True, "", "")
                End If
            End If
        Loop
        ' Only return code 0 sets this flag; every other exit returns False.
        Return operacaoConcluidaComSucesso
    End Function
    ''' <summary>
    ''' Returns the text before the first Chr(0), or the whole string if there is none. For example,
    ''' "ABC" &amp; Chr(0) &amp; "xyz" gives InStr 4 and returns "ABC"; a leading Chr(0) returns "".
    ''' </summary>
    Function ProcessarBuffer(byBuffer As String) As String
        Dim almPosicao As Long
        almPosicao = InStr(byBuffer, Chr(0))
        If almPosicao > 0 Then
            ProcessarBuffer = Mid(byBuffer, 1, almPosicao - 1)
        Else
            ProcessarBuffer = byBuffer
        End If
    End Function
    ''' <summary>
    ''' Prepares an input form for one library request in three passes. First the length limits and
    ''' field code are set by command, then the input mode by command, then the field code can
    ''' override that mode. The object passed must be the form type expected by these casts.
    ''' </summary>
    Sub ConfiguraCampo(byComando As Long, byTipoCampo As Long, byTamMax As Integer, byTamMin As Integer, byForm As Object)
        ' Commands 31 and 35 set their limits through the frmTEFLeCampoCheque type; every other
        ' command uses frmTEFLeCampo.
        Select Case byComando
            Case 31, 35
                With CType(byForm, frmTEFLeCampoCheque)
                    .txtCampo.MaxLength = byTamMax
                    .TamMin = byTamMin
                    .TamMax = byTamMax
                    .TipoCampo = byTipoCampo
                End With
            Case Else
                With CType(byForm, frmTEFLeCampo)
                    .txtCampo.MaxLength = byTamMax
                    .TamMin = byTamMin
                    .TamMax = byTamMax
                    .TipoCampo = byTipoCampo
                End With
        End Select
        ' Command 30 gives free alphanumeric text, 34 an amount with two decimals aligned right,
        ' and 41 a masked alphanumeric field.
        Select Case byComando
            Case 30
                With CType(byForm, frmTEFLeCampo)
                    .txtCampo.TipoCampo = TextBox.Net.TextBoxEx.TipoCampoConstants.tcAlfaNumerico
                    .txtCampo.CasasDecimais = 0
                    .txtCampo.TextAlign = HorizontalAlignment.Left

                End With
            Case 34
                With CType(byForm, frmTEFLeCampo)
                    .txtCampo.TipoCampo = TextBox.Net.TextBoxEx.TipoCampoConstants.tcValor
                    .txtCampo.CasasDecimais = 2
                    .txtCampo.TextAlign = HorizontalAlignment.Right
                End With
            Case 41
                With CType(byForm, frmTEFLeCampo)
                    .txtCampo.TipoCampo = TextBox.Net.TextBoxEx.TipoCampoConstants.tcAlfaNumerico
                    .txtCampo.CasasDecimais = 0
                    .txtCampo.TextAlign = HorizontalAlignment.Left
                    .txtCampo.PasswordChar = "*"c
                End With
        End Select
        ' Settings by field code come last and win. For example, command 30 with field 505 ends as
        ' a value field with 0 decimals, aligned left.
        Select Case byTipoCampo
            Case -1, 0
            Case 5, 6, 7, 8
                'Esta situação não irá ocorrer porque esses comandos já são feitos pelo código do campo.
            Case 130
            Case 146, 147
            Case 500 'senha
                With CType(byForm, frmTEFLeCampo)
                    .txtCampo.PasswordChar = "*"c
                End With
            Case 501, 502, 503, 504, 555, 556, 557, 558 'numérico, nenhum tratamento é realizado.
            Case 505
                With CType(byForm, frmTEFLeCampo)
                    .txtCampo.TipoCampo = TextBox.Net.TextBoxEx.TipoCampoConstants.tcValor
                    .txtCampo.CasasDecimais = 0
                    .txtCampo.TextAlign = HorizontalAlignment.Left
                End With
            Case 510 'data e horário, nenhum tratamento é realizado.
            Case 511 ' nenhum tratamento é realizado.
            Case 512 '(tela não sensível, espera uma tecla), nenhum tratamento é realizado.
            Case 513 '  (tela não sensível, espera <Enter> ou <Esc>), nenhum tratamento é realizado..  
            Case 514 ' (tela não sensível, espera <S> ou <N>), nenhum tratamento é realizado.
            Case 515 '(tela não sensível, não espera tecla), nenhum tratamento é realizado.
        End Select


    End Sub
    ''' <summary>
    ''' Reads data typed on the pinpad through the direct call. If that call returns neither 0 nor
    ''' -2, Comando runs function 670 behind a wait message instead. The result is the shared buffer
    ''' cut at Chr(0), trimmed, with its first four characters dropped.
    ''' </summary>
    Function ObtemDadoPinpad(ByVal byMensagem_32 As String, ByVal byMensagemConfirmacao_16 As String, ByVal byTamanhoMinimoCampo As Integer, ByVal byTamanhoMaximoCampo As Integer) As String
        Dim ChaveAcesso As String = ""
        Dim Identificador As String = ""
        Dim Entrada As String = ""
        Dim Resultado As String = ""
        'Leitura de CPF ou CNPJ na tela
        Entrada = Format(1, "00")
        ' Entrada is "01", then the minimum and maximum lengths as two digits each, then the 32-
        ' and 16-character messages sized by CFixo. For example, limits 11 and 14 start the string
        ' with "011114".
        Entrada = Entrada & Format(byTamanhoMinimoCampo, "00")
        Entrada = Entrada & Format(byTamanhoMaximoCampo, "00")
        Entrada = Entrada & glCommander.CFixo(byMensagem_32, 32, "T")
        Entrada = Entrada & glCommander.CFixo(byMensagemConfirmacao_16, 16, "T")
        ' The library is configured before the direct pinpad call, and the 670-character buffer is
        ' reset so that an earlier reply cannot leak into this one.
        Me.Inicializa()
        Me.pbBuffer = Space(670)
        Dim lSaida As New System.Text.StringBuilder(Me.pbBuffer, 670)
        Resultado = ObtemDadoPinPadDiretoEx(ChaveAcesso, Identificador, Entrada, lSaida)
        Me.pbBuffer = lSaida.ToString
        ' The integer status is converted to a string, so the comparisons are with "-2" and "0".
        If Resultado <> "-2" And Resultado <> "0" Then
            Dim frmMensagemAguarde As New frmMensagem("Aguarde", "TEF", frmMensagem.TipoMensagem.Mensagem, 1)
            frmMensagemAguarde.Show()
            ' This replaces the payment condition of any earlier Comando with one whose Controle
            ' is 999999999.
            Me.fCondicaoPgto = New TEFCondicaoPgto
            Me.fCondicaoPgto.Controle = "999999999"
            Me.Comando(670, "", Me.fCondicaoPgto)
            frmMensagemAguarde.Dispose()
        End If
        ' If Comando ran, its dialogs can also have written pbBuffer, so the returned text comes
        ' from whatever the shared buffer holds last.
        ObtemDadoPinpad = Trim(Me.ProcessarBuffer(pbBuffer))
        If ObtemDadoPinpad <> "" Then
            ObtemDadoPinpad = Mid(ObtemDadoPinpad, 5)
        End If
    End Function
    ''' <summary>
    ''' Reads a CPF, CNPJ or other entry through function 789. The type chosen here decides the
    ''' fixed answers to fields 2967 to 2969, and the value comes back through field 2971 on the
    ''' origin object, which is cleared first.
    ''' </summary>
    Function ObtemDadoPinpadNovo(byObtemDadoPinPadTipo As String) As String
        'Leitura de CPF ou CNPJ na tela
        Me.fObtemDadoPinPadTipo = byObtemDadoPinPadTipo
        fTEFOrigem.pbRetornoObtemDadoPinpad = ""
        Me.fCondicaoPgto = New TEFCondicaoPgto
        Me.fCondicaoPgto.Controle = "999999999"
        ' With function 789, operator cancellation and "CANCELADA" questions do not open message
        ' boxes; an empty return means field 2971 never arrived.
        Me.Comando(789, "", Me.fCondicaoPgto)
        ObtemDadoPinpadNovo = fTEFOrigem.pbRetornoObtemDadoPinpad
    End Function
    ''' <summary>
    ''' Ends the last function through the library, using the coupon and the date and time stamped
    ''' by the preceding Comando. Confirmation 0 marks the transaction as aborted.
    ''' </summary>
    Sub FinalizaTransacao(byConfirmar As Integer, byUltimaTransacao As Boolean)
        glCommander.GravarLog("FinalizaTransacao - byConfirmar:" & byConfirmar, True, "", "")
        FinalizaTransacaoSiTefInterativo(byConfirmar, Me.fTEFOrigem.Cupom, Me.fTEFDataFiscal, Me.fTEFHorario)
        ' For confirmation 0, the authoriser NSU and the control number move to the cancellation
        ' fields, the control number becomes "ABORTADO", and both receipts are cleared.
        If byConfirmar = 0 Then
            Me.fDadosTransacao.pbNSUAutorizadorCancelamento = Me.fDadosTransacao.pbNSUAutorizador
            Me.fDadosTransacao.pbNumeroControleCancelamento = Me.fDadosTransacao.pbNumeroControle
            Me.fDadosTransacao.pbNumeroControle = "ABORTADO"
            Me.fDadosTransacao.pbPrimeiraVia = ""
            Me.fDadosTransacao.pbSegundaVia = ""
        End If
    End Sub

End Class
