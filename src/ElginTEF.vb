''' <summary>
''' Generic result holding a numeric code, a message and an untyped payload. Unset values are 0 and
''' Nothing.
''' </summary>
Public Class ElginRetorno

    Private _codigo As Integer

    Private _mensagem As String

    ''' <summary>
    ''' Declared as Object, so callers must cast it to the type they expect. Nothing here checks it.
    ''' </summary>
    Private _tef As Object

    ''' <summary>
    ''' Get and Set pass the same reference through with no copy and no type test, so a mutable
    ''' object read here and then changed by a caller is changed for every holder of this
    ''' ElginRetorno.
    ''' </summary>
    Public Property tef As Object
        Get
            Return _tef
        End Get
        Set(ByVal value As Object)
            ' Replacing the value only overwrites the reference; the previous object is not
            ' disposed or otherwise touched by this setter.
            _tef = value
        End Set
    End Property

    ''' <summary>
    ''' Unlike ElginRetornoTEF.mensagemResultado, no UTF-8 pass is applied here; the string comes
    ''' back exactly as stored, Nothing included.
    ''' </summary>
    Public Property mensagem As String
               Get
                   Return Me._mensagem
               End Get
               Set(ByVal value As String)
                   Me._mensagem = value
               End Set
           End Property

    ''' <summary>
    ''' Any Integer is accepted, negatives included; no range check and no mapping of codes to
    ''' meanings is done in this class.
    ''' </summary>
    Public Property codigo As Integer
               Get
                   Return Me._codigo
               End Get
               Set(ByVal value As Integer)
                   Me._codigo = value
               End Set
           End Property
End Class

''' <summary>
''' Terminal reply during a transaction. Every value is kept as the string assigned to it, and
''' nothing here validates or converts it. Unset properties return Nothing.
''' </summary>
Public Class ElginRetornoTEF

    ''' <summary>
    ''' Backs retorno and is kept as text, so a reply such as "0" stays a string and a caller that
    ''' needs a number must parse it.
    ''' </summary>
    Private _retorno As String

    Private _sequencial As String

    ''' <summary>
    ''' The only field of this class that is read back through encode; the setter stores it raw and
    ''' the conversion happens on each read.
    ''' </summary>
    Private _mensagemResultado As String

    ''' <summary>
    ''' First of the eight automacao_coleta_* backing fields. Each is a plain slot with no link to
    ''' the others, so setting one never clears or changes another.
    ''' </summary>
    Private _automacao_coleta_mensagem As String

    Private _automacao_coleta_palavra_chave As String

    Private _automacao_coleta_tipo As String

    Private _automacao_coleta_informacao As String

    Private _automacao_coleta_opcao As String

    ''' <summary>
    ''' The mask is only stored; nothing in this class applies it to input or checks input against
    ''' it.
    ''' </summary>
    Private _automacao_coleta_mascara As String

    Private _automacao_coleta_retorno As String

    Private _automacao_coleta_sequencial As String

    ''' <summary>
    ''' Same names as two properties of ElginRetornoAprovado, but no code here copies values between
    ''' the classes; each instance holds its own strings.
    ''' </summary>
    Private _comprovanteDiferenciadoLoja As String

    Private _comprovanteDiferenciadoPortador As String

    ''' <summary>
    ''' Backs resultadoCapturaPinPad; stays Nothing until set and is returned unchanged.
    ''' </summary>
    Private _resultadoCapturaPinPad As String

    Public Property automacao_coleta_informacao As String
        Get
            Return _automacao_coleta_informacao
        End Get
        Set(ByVal value As String)
            _automacao_coleta_informacao = value
        End Set
    End Property

    Public Property automacao_coleta_palavra_chave As String
        Get
            Return _automacao_coleta_palavra_chave
        End Get
        Set(ByVal value As String)
            _automacao_coleta_palavra_chave = value
        End Set
    End Property

    Public Property automacao_coleta_mensagem As String
        Get
            Return _automacao_coleta_mensagem
        End Get
        Set(ByVal value As String)
            _automacao_coleta_mensagem = value
        End Set
    End Property

    Public Property automacao_coleta_mascara As String
        Get
            Return _automacao_coleta_mascara
        End Get
        Set(ByVal value As String)
            _automacao_coleta_mascara = value
        End Set
    End Property


    Public Property resultadoCapturaPinPad As String
        Get
            Return _resultadoCapturaPinPad
        End Get
        Set(ByVal value As String)
            _resultadoCapturaPinPad = value
        End Set
    End Property


    Public Property comprovanteDiferenciadoPortador As String
        Get
            Return _comprovanteDiferenciadoPortador
        End Get
        Set(ByVal value As String)
            _comprovanteDiferenciadoPortador = value
        End Set
    End Property

    Public Property comprovanteDiferenciadoLoja As String
        Get
            Return _comprovanteDiferenciadoLoja
        End Get
        Set(ByVal value As String)
            _comprovanteDiferenciadoLoja = value
        End Set
    End Property


    Public Property automacao_coleta_opcao As String
        Get
            Return _automacao_coleta_opcao
        End Get
        Set(ByVal value As String)
            _automacao_coleta_opcao = value
        End Set
    End Property


    Public Property automacao_coleta_tipo As String
        Get
            Return _automacao_coleta_tipo
        End Get
        Set(ByVal value As String)
            _automacao_coleta_tipo = value
        End Set
    End Property

    ''' <summary>
    ''' Unlike every other property in this class, the getter passes the stored text through encode;
    ''' a result message never set reads as Nothing, like the others.
    ''' </summary>
    Public Property mensagemResultado As String
        Get
            ' encode runs on every read, so each read builds a new byte array and a new string.
            ' Two reads give equal strings, not necessarily the same instance.
            Return encode(Me._mensagemResultado)
        End Get
        Set(ByVal value As String)
            ' Stores the value unchanged, so a lone surrogate assigned here stays in the field,
            ' and only the value read through the getter carries U+FFFD.
            Me._mensagemResultado = value
        End Set
    End Property

    ''' <summary>
    ''' Round-trips the string through UTF-8. For ordinary text the result equals the input: "ação"
    ''' becomes bytes 61 C3 A7 C3 A3 6F and decodes back to "ação". An unpaired surrogate comes back
    ''' as U+FFFD.
    ''' </summary>
    Private Function encode(ByVal str As String) As String
        ' The True argument only affects GetPreamble. GetBytes adds no byte order mark, so no
        ' U+FEFF is prepended to the result.
        Dim u8 = New System.Text.UTF8Encoding(True)
        ' GetBytes throws ArgumentNullException on Nothing, so Nothing is handed back as it is.
        If str Is Nothing Then Return Nothing
        ' Example: "€" (U+20AC) encodes to the three bytes E2 82 AC. A lone high surrogate is
        ' replaced during encoding by EF BF BD, because this encoder is built without
        ' throw-on-invalid.
        Dim utf8bytes() As Byte = u8.GetBytes(str)
        ' Decoding bytes made by GetBytes always yields well-formed UTF-16. For input without
        ' unpaired surrogates the result has the same characters and length as the input, so "€"
        ' reads back as "€".
        Return u8.GetString(utf8bytes)
    End Function

    ''' <summary>
    ''' Separate from the sequencial property below; the two fields are never synced, so a caller
    ''' must choose which one to read.
    ''' </summary>
    Public Property automacao_coleta_sequencial As String
        Get
            Return _automacao_coleta_sequencial
        End Get
        Set(ByVal value As String)
            _automacao_coleta_sequencial = value
        End Set
    End Property


    Public Property automacao_coleta_retorno As String
        Get
            Return _automacao_coleta_retorno
        End Get
        Set(ByVal value As String)
            _automacao_coleta_retorno = value
        End Set
    End Property

    ''' <summary>
    ''' Independent of automacao_coleta_sequencial above; setting one leaves the other as it was.
    ''' </summary>
    Public Property sequencial As String
        Get
            Return _sequencial
        End Get
        Set(ByVal value As String)
            _sequencial = value
        End Set
    End Property


    ''' <summary>
    ''' Returned exactly as stored. Any mapping of this text to outcomes happens outside this class.
    ''' </summary>
    Public Property retorno As String
        Get
            Return _retorno
        End Get
        Set(ByVal value As String)
            _retorno = value
        End Set
    End Property

End Class
''' <summary>
''' Data of an approved transaction, stored as plain strings. valorTotal, numeroParcelas and
''' dataHoraTransacao are text as well, so parsing them and handling their format is up to the
''' caller.
''' </summary>
Public Class ElginRetornoAprovado

    ''' <summary>
    ''' Kept as a string, so leading zeros and any punctuation in the value survive unchanged.
    ''' </summary>
    Private _cnpjCredenciadora As String

    Private _codigoAutorizacao As String

    Private _comprovanteDiferenciadoLoja As String

    Private _comprovanteDiferenciadoPortador As String

    Private _dataHoraTransacao As String

    Private _formaPagamento As String

    Private _identificadorEstabelecimento As String

    Private _identificadorPontoCaptura As String

    Private _loja As String

    Private _mensagemResultado As String

    Private _nomeBandeira As String

    Private _nomeEstabelecimento As String

    Private _nomeProduto As String

    Private _nomeProvedor As String

    ''' <summary>
    ''' Held as text, so an identifier like "000123" keeps its leading zeros, which converting to a
    ''' number would drop.
    ''' </summary>
    Private _nsuTerminal As String

    Private _nsuTransacao As String

    ''' <summary>
    ''' Compared as strings, "02" and "2" are different values, and "10" sorts before "9" ordinally.
    ''' Parse before comparing installment counts.
    ''' </summary>
    Private _numeroParcelas As String

    ''' <summary>
    ''' The setter stores whatever it is given; nothing here masks or checks the digits.
    ''' </summary>
    Private _panMascarado As String

    Private _resultadoTransacao As String

    Private _retorno As String

    Private _sequencial As String

    Private _servico As String

    Private _tipoFinanciamento As String

    Private _tipoCartao As String

    Private _transacao As String

    Private _uniqueID As String

    Private _valorTotal As String

    Public Property cnpjCredenciadora As String
        Get
            Return Me._cnpjCredenciadora
        End Get
        Set(ByVal value As String)
            Me._cnpjCredenciadora = value
        End Set
    End Property

    ''' <summary>
    ''' Stored and returned as given; no length or character rules are enforced on the authorisation
    ''' code.
    ''' </summary>
    Public Property codigoAutorizacao As String
        Get
            Return Me._codigoAutorizacao
        End Get
        Set(ByVal value As String)
            Me._codigoAutorizacao = value
        End Set
    End Property

    Public Property comprovanteDiferenciadoLoja As String
        Get
            Return Me._comprovanteDiferenciadoLoja
        End Get
        Set(ByVal value As String)
            Me._comprovanteDiferenciadoLoja = value
        End Set
    End Property

    Public Property comprovanteDiferenciadoPortador As String
        Get
            Return Me._comprovanteDiferenciadoPortador
        End Get
        Set(ByVal value As String)
            Me._comprovanteDiferenciadoPortador = value
        End Set
    End Property

    ''' <summary>
    ''' No parsing happens, so any text, including a malformed timestamp, is accepted and returned
    ''' as is.
    ''' </summary>
    Public Property dataHoraTransacao As String
        Get
            Return Me._dataHoraTransacao
        End Get
        Set(ByVal value As String)
            Me._dataHoraTransacao = value
        End Set
    End Property

    Public Property formaPagamento As String
        Get
            Return Me._formaPagamento
        End Get
        Set(ByVal value As String)
            Me._formaPagamento = value
        End Set
    End Property

    Public Property identificadorEstabelecimento As String
        Get
            Return Me._identificadorEstabelecimento
        End Get
        Set(ByVal value As String)
            Me._identificadorEstabelecimento = value
        End Set
    End Property

    Public Property identificadorPontoCaptura As String
        Get
            Return Me._identificadorPontoCaptura
        End Get
        Set(ByVal value As String)
            Me._identificadorPontoCaptura = value
        End Set
    End Property

    Public Property loja As String
        Get
            Return Me._loja
        End Get
        Set(ByVal value As String)
            Me._loja = value
        End Set
    End Property

    ''' <summary>
    ''' Returned exactly as assigned, without the UTF-8 pass that ElginRetornoTEF applies to its
    ''' property of the same name. Unset, it returns Nothing without throwing.
    ''' </summary>
    Public Property mensagemResultado As String
        Get
            Return Me._mensagemResultado
        End Get
        Set(ByVal value As String)
            Me._mensagemResultado = value
        End Set
    End Property

    Public Property nomeBandeira As String
        Get
            Return Me._nomeBandeira
        End Get
        Set(ByVal value As String)
            Me._nomeBandeira = value
        End Set
    End Property

    Public Property nomeEstabelecimento As String
        Get
            Return Me._nomeEstabelecimento
        End Get
        Set(ByVal value As String)
            Me._nomeEstabelecimento = value
        End Set
    End Property

    Public Property nomeProduto As String
        Get
            Return Me._nomeProduto
        End Get
        Set(ByVal value As String)
            Me._nomeProduto = value
        End Set
    End Property

    Public Property nomeProvedor As String
        Get
            Return Me._nomeProvedor
        End Get
        Set(ByVal value As String)
            Me._nomeProvedor = value
        End Set
    End Property

    Public Property nsuTerminal As String
        Get
            Return Me._nsuTerminal
        End Get
        Set(ByVal value As String)
            Me._nsuTerminal = value
        End Set
    End Property

    Public Property nsuTransacao As String
        Get
            Return Me._nsuTransacao
        End Get
        Set(ByVal value As String)
            Me._nsuTransacao = value
        End Set
    End Property

    Public Property numeroParcelas As String
        Get
            Return Me._numeroParcelas
        End Get
        Set(ByVal value As String)
            Me._numeroParcelas = value
        End Set
    End Property

    Public Property panMascarado As String
        Get
            Return Me._panMascarado
        End Get
        Set(ByVal value As String)
            Me._panMascarado = value
        End Set
    End Property

    ''' <summary>
    ''' resultadoTransacao and retorno are distinct fields, and nothing here keeps them consistent
    ''' with each other.
    ''' </summary>
    Public Property resultadoTransacao As String
        Get
            Return Me._resultadoTransacao
        End Get
        Set(ByVal value As String)
            Me._resultadoTransacao = value
        End Set
    End Property

    Public Property retorno As String
        Get
            Return Me._retorno
        End Get
        Set(ByVal value As String)
            Me._retorno = value
        End Set
    End Property

    ''' <summary>
    ''' Not linked to ElginRetornoTEF.sequencial; copying one into the other is left to the caller.
    ''' </summary>
    Public Property sequencial As String
        Get
            Return Me._sequencial
        End Get
        Set(ByVal value As String)
            Me._sequencial = value
        End Set
    End Property

    Public Property servico As String
        Get
            Return Me._servico
        End Get
        Set(ByVal value As String)
            Me._servico = value
        End Set
    End Property

    Public Property tipoFinanciamento As String
        Get
            Return Me._tipoFinanciamento
        End Get
        Set(ByVal value As String)
            Me._tipoFinanciamento = value
        End Set
    End Property

    Public Property tipoCartao As String
        Get
            Return Me._tipoCartao
        End Get
        Set(ByVal value As String)
            Me._tipoCartao = value
        End Set
    End Property

    Public Property transacao As String
        Get
            Return Me._transacao
        End Get
        Set(ByVal value As String)
            Me._transacao = value
        End Set
    End Property

    Public Property uniqueID As String
        Get
            Return Me._uniqueID
        End Get
        Set(ByVal value As String)
            Me._uniqueID = value
        End Set
    End Property

    ''' <summary>
    ''' A string compare of amounts is textual: "9,00" orders after "10,00" ordinally, so parse
    ''' before comparing or summing.
    ''' </summary>
    Public Property valorTotal As String
        Get
            Return Me._valorTotal
        End Get
        Set(ByVal value As String)
            Me._valorTotal = value
        End Set
    End Property
End Class


''' <summary>
''' Has no fields or behaviour. The empty constructor only allows New TEFAnt().
''' </summary>
Public Class TEFAnt
    ''' <summary>
    ''' With no other constructor declared, Visual Basic would generate this same parameterless one.
    ''' Keeping it explicit means that adding a constructor with parameters later will not remove
    ''' New TEFAnt().
    ''' </summary>
    Public Sub New()

    End Sub
End Class
