' Holds the result of one card or Pix transaction in public fields and turns it into one SQL
' statement for the TEFTransacao table. RetornaInsertUpdate checks its cases in a fixed order. It
' first looks for an UPDATE that stamps cancellation data onto an existing row, then an INSERT of
' a cancellation record, then an INSERT of a new sale, and otherwise returns an empty string.
' Receipt texts are stored as Base64 of their IBM860 bytes. TabelaBandeira supplies the brand name
' from the brand code when no name is given, and always does so for sales. All fields must be
' filled before the call, and the call itself may change pbValor and pbValorPixTroco.
Imports CentralCompumate.Net

Public Class TEFDadosTransacao
    Public pbControle As String
    Public pbControleOrigem As String
    Public pbCodigoBandeira As String
    Public pbNomeBandeira As String
    Public pbDataHoraTransacao As DateTime
    Public pbCodigoModalidade As String
    Public pbNomeModalidade As String
    Public pbValor As Decimal
    ''' <summary>
    ''' Zero means no transaction, and RetornaInsertUpdate then returns an empty string whatever
    ''' else is set.
    ''' </summary>
    Public pbNSU As Double
    Public pbNSUAutorizador As String
    Public pbNSUAutorizadorCancelamento As String
    Public pbCodigoAutorizadora As String
    Public pbNomeInstituicao As String
    Public pbNumeroParcelas As String
    Public pbDataPreDatado As String
    Public pbPrimeiraParcelaAVisa As String
    Public pbIntervaloDias As String
    Public pbMesFechadoParcela As String
    Public pbConfirmar As Byte
    Public pbStatusSincronizacao As Byte
    Public pbCNPJCredenciadoraNFCe As String
    Public pbBandeiraNFCe As String
    Public pbNumeroAutorizacaoNFCe As String
    Public pbPrimeiraVia As String
    Public pbSegundaVia As String
    Public pbFilial As Integer
    Public pbTerminal As Integer
    Public pbOperadorCodigo As Integer
    Public pbNumeroControle As String
    Public pbNumeroLogico As String
    Public pbNumeroControleCancelamento As String
    ''' <summary>
    ''' Besides the caller, RetornaInsertUpdate also sets this field, for a Pix Saque whose pbValor
    ''' is zero.
    ''' </summary>
    Public pbValorPixTroco As Decimal
    Public pbValorPagamentoDigitado As Decimal
    Public pbDocumentoCliente As String
    Public pbChamaSP_AcumulaSmartPDVTituloCartaoOutros As Boolean = False

    Public pbBin As String
    Public pbUltimos4Digitos As String

    ''' <summary>
    ''' Returns the SQL text, or an empty string when nothing applies. A non-empty
    ''' byControleTransacaoUpdate wins over every other case. bySQLLite swaps the server's getdate()
    ''' for a local date-time text and leaves DataTransmissao out.
    ''' </summary>
    Public Function RetornaInsertUpdate(Optional byControleTransacaoUpdate As String = "", Optional bySQLLite As Boolean = False)
        Dim tabela As New Recordset
        Dim xComprovantePrimeiraVia As String = ""
        ' ValNull turns a missing receipt into an empty string, so that column gets an empty
        ' string instead of failing in GetBytes.
        If Geral.glCommander.ValNull(pbPrimeiraVia, "") <> "" Then
            xComprovantePrimeiraVia = Convert.ToBase64String(System.Text.Encoding.GetEncoding("IBM860").GetBytes(pbPrimeiraVia))
        End If

        Dim xComprovanteSegundaVia As String = ""
        If Geral.glCommander.ValNull(pbSegundaVia, "") <> "" Then
            xComprovanteSegundaVia = Convert.ToBase64String(System.Text.Encoding.GetEncoding("IBM860").GetBytes(Geral.glCommander.ValNull(pbSegundaVia, "")))
        End If

        ' In VB a Nothing string equals "", so an unset pbControleOrigem also returns early. The
        ' receipts above are already encoded by this point but are simply discarded.
        If pbControleOrigem = "" Then
            Return ""
        ElseIf pbNSU = 0.0 Then
            Return ""
        End If

        ' Example: pbValor 0, pbValorPagamentoDigitado 50.00 and pbNomeInstituicao " pix saque "
        ' trim and upper-case to "PIX SAQUE". Both pbValor and pbValorPixTroco then become 50.00,
        ' which lets the sale branch below pass its pbValor > 0 test. The change stays on the
        ' object for later calls.
        If pbValor = 0 And pbValorPagamentoDigitado > 0 Then
            If UCase(Trim(pbNomeInstituicao)) = "PIX SAQUE" Then
                pbValor = pbValorPagamentoDigitado
                pbValorPixTroco = pbValorPagamentoDigitado
            End If
        End If

        ' Cancellation applied to an existing row: this transaction's NSU, authorizer NSU, time
        ' and control number go into that row's cancellation columns.
        If byControleTransacaoUpdate <> "" Then
            tabela.Clear()
            tabela.Add("NSUCancelamento", pbNSU, Recordset.TP.Numerico)
            tabela.Add("NSUAutorizadorCancelamento", Mid(pbNSUAutorizador, 1, 20), Recordset.TP.tpTEXTO)
            tabela.Add("DataHoraCancelamento", pbDataHoraTransacao, Recordset.TP.Dt)
            tabela.Add("NumeroControleCancelamento", Mid(Trim(pbNumeroControle), 1, 50), Recordset.TP.tpTEXTO)

            tabela.Add("Alterado", 2, Recordset.TP.Numerico)
            If bySQLLite Then
                ' The text comes from the current culture's date and time formatting, since Today
                ' and TimeOfDay are concatenated as strings.
                tabela.Add("DataAlt", Today() & " " & TimeOfDay, Recordset.TP.Dt)
            Else
                ' getdate() is passed with type tpFUNCAO, the same type used here for the integer
                ' Filial, Terminal, operator and Origem values, instead of as text.
                tabela.Add("DataAlt", "getdate()", Recordset.TP.tpFUNCAO)
                tabela.Add("DataTransmissao", "getdate()", Recordset.TP.tpFUNCAO)
            End If
            tabela.Add("OperadorAlt", pbOperadorCodigo, Recordset.TP.tpFUNCAO)
            ' Every branch resets StatusSincronizacao to 0 and sets Alterado, 2 for cancellations
            ' and 1 for sales.
            tabela.Add("StatusSincronizacao", 0, Recordset.TP.Numerico)

            tabela.Add("CancelamentoPrimeiraVia", xComprovantePrimeiraVia, Recordset.TP.tpTEXTO)
            tabela.Add("CancelamentoSegundaVia", xComprovanteSegundaVia, Recordset.TP.tpTEXTO)

            ' Single quotes in the key are doubled so the value stays inside its SQL string
            ' literal.
            Return "UPDATE TEFTransacao " & tabela.Update(False) & " WHERE Controle = '" & Replace(byControleTransacaoUpdate, "'", "''") & "'"
        End If

        ' Separate cancellation record. The identifier fields are crossed over: NSUAutorizador and
        ' NumeroControle take the cancellation values, while NumeroControleCancelamento takes this
        ' transaction's pbNumeroControle. A Nothing field compares equal to "" and does not
        ' trigger this branch.
        If pbNSUAutorizadorCancelamento <> "" Or pbNumeroControleCancelamento <> "" Then
            tabela.Clear()
            ' The literal text "@Controle" is written as the Controle value instead of a real key.
            tabela.Add("Controle", "@Controle", Recordset.TP.tpTEXTO)
            tabela.Add("NSUCancelamento", pbNSU, Recordset.TP.Numerico)
            tabela.Add("NSUAutorizadorCancelamento", Mid(pbNSUAutorizador, 1, 20), Recordset.TP.tpTEXTO)
            tabela.Add("DataHoraCancelamento", pbDataHoraTransacao, Recordset.TP.Dt)
            tabela.Add("NSUAutorizador", Mid(Trim(pbNSUAutorizadorCancelamento), 1, 20), Recordset.TP.tpTEXTO)
            tabela.Add("CodigoAutorizadora", Mid(Trim(pbCodigoAutorizadora), 1, 50), Recordset.TP.tpTEXTO)
            tabela.Add("CodigoBandeira", Mid(Trim(pbCodigoBandeira), 1, 10), Recordset.TP.tpTEXTO)
            ' Uses the given brand name when there is one, otherwise looks the name up from
            ' pbCodigoBandeira.
            If pbNomeBandeira <> "" Then
                tabela.Add("NomeBandeira", Mid(pbNomeBandeira, 1, 50), Recordset.TP.tpTEXTO)
            Else
                tabela.Add("NomeBandeira", Mid(TabelaBandeira(), 1, 50), Recordset.TP.tpTEXTO)
            End If
            tabela.Add("Filial", pbFilial, Recordset.TP.tpFUNCAO)
            tabela.Add("Terminal", pbTerminal, Recordset.TP.tpFUNCAO)
            tabela.Add("NumeroLogico", Mid(Trim(pbNumeroLogico), 1, 50), Recordset.TP.tpTEXTO)
            tabela.Add("NumeroControle", Mid(Trim(pbNumeroControleCancelamento), 1, 50), Recordset.TP.tpTEXTO)
            tabela.Add("NumeroControleCancelamento", Mid(Trim(pbNumeroControle), 1, 50), Recordset.TP.tpTEXTO)

            tabela.Add("Alterado", 2, Recordset.TP.Numerico)
            If bySQLLite Then
                tabela.Add("DataAlt", Today() & " " & TimeOfDay, Recordset.TP.Dt)
            Else
                tabela.Add("DataAlt", "getdate()", Recordset.TP.tpFUNCAO)
                tabela.Add("DataTransmissao", "getdate()", Recordset.TP.tpFUNCAO)
            End If
            tabela.Add("OperadorAlt", pbOperadorCodigo, Recordset.TP.tpFUNCAO)
            tabela.Add("StatusSincronizacao", 0, Recordset.TP.Numerico)

            tabela.Add("CancelamentoPrimeiraVia", xComprovantePrimeiraVia, Recordset.TP.tpTEXTO)
            tabela.Add("CancelamentoSegundaVia", xComprovanteSegundaVia, Recordset.TP.tpTEXTO)

            Return "INSERT INTO TEFTransacao" & tabela.Insert(False)
        End If

        ' Sale insert. pbNSU is already known to be non-zero from the guard above, so a zero or
        ' negative pbValor is what ends in the final empty string.
        If pbNSU <> 0.0 And pbValor > 0 Then
            tabela.Clear()
            tabela.Add("Controle", "@Controle", Recordset.TP.tpTEXTO)
            tabela.Add("CodigoBandeira", Mid(Trim(pbCodigoBandeira), 1, 10), Recordset.TP.tpTEXTO)
            ' Unlike the cancellation branch, the name here always comes from the code table, so
            ' pbNomeBandeira is ignored and an unknown code stores an empty name.
            tabela.Add("NomeBandeira", Mid(TabelaBandeira(), 1, 50), Recordset.TP.tpTEXTO)
            tabela.Add("ControleOrigem", pbControleOrigem, Recordset.TP.tpTEXTO)
            tabela.Add("CodigoModalidade", Mid(Trim(pbCodigoModalidade), 1, 10), Recordset.TP.tpTEXTO)
            tabela.Add("NomeModalidade", Mid(Trim(pbNomeModalidade), 1, 50), Recordset.TP.tpTEXTO)
            tabela.Add("NomeInstituicao", Mid(Trim(pbNomeInstituicao), 1, 50), Recordset.TP.tpTEXTO)
            tabela.Add("CNPJCredenciadoraNFCe", Mid(Trim(pbCNPJCredenciadoraNFCe), 1, 50), Recordset.TP.tpTEXTO)
            tabela.Add("BandeiraNFCe", Mid(Trim(pbBandeiraNFCe), 1, 50), Recordset.TP.tpTEXTO)
            ' Each text is trimmed and cut to its own length limit: 5, 10, 20, 50 or 150
            ' characters, depending on the column.
            tabela.Add("NumeroAutorizacaoNFCe", Mid(Trim(pbNumeroAutorizacaoNFCe), 1, 150), Recordset.TP.tpTEXTO)
            tabela.Add("NumeroParcelas", Mid(Trim(pbNumeroParcelas), 1, 10), Recordset.TP.tpTEXTO)
            tabela.Add("DataPreDatado", Mid(Trim(pbDataPreDatado), 1, 20), Recordset.TP.tpTEXTO)
            tabela.Add("PrimeiraParcelaAVisa", Mid(Trim(pbPrimeiraParcelaAVisa), 1, 5), Recordset.TP.tpTEXTO)
            tabela.Add("IntervaloDias", Mid(Trim(pbIntervaloDias), 1, 10), Recordset.TP.tpTEXTO)
            tabela.Add("MesFechadoParcela", Mid(Trim(pbMesFechadoParcela), 1, 5), Recordset.TP.tpTEXTO)

            tabela.Add("DataHoraTransacao", pbDataHoraTransacao, Recordset.TP.Dt)
            tabela.Add("Valor", pbValor, Recordset.TP.Numerico)
            tabela.Add("NSU", pbNSU, Recordset.TP.Numerico)
            tabela.Add("NSUAutorizador", Mid(Trim(pbNSUAutorizador), 1, 20), Recordset.TP.tpTEXTO)
            tabela.Add("CodigoAutorizadora", Mid(Trim(pbCodigoAutorizadora), 1, 50), Recordset.TP.tpTEXTO)
            tabela.Add("Filial", pbFilial, Recordset.TP.tpFUNCAO)
            tabela.Add("Terminal", pbTerminal, Recordset.TP.tpFUNCAO)
            tabela.Add("NumeroLogico", Mid(Trim(pbNumeroLogico), 1, 50), Recordset.TP.tpTEXTO)
            tabela.Add("NumeroControle", Mid(Trim(pbNumeroControle), 1, 50), Recordset.TP.tpTEXTO)

            tabela.Add("Alterado", 1, Recordset.TP.Numerico)
            If bySQLLite Then
                tabela.Add("DataAlt", Today() & " " & TimeOfDay, Recordset.TP.Dt)
            Else
                tabela.Add("DataAlt", "getdate()", Recordset.TP.tpFUNCAO)
                tabela.Add("DataTransmissao", "getdate()", Recordset.TP.tpFUNCAO)
            End If
            tabela.Add("OperadorAlt", pbOperadorCodigo, Recordset.TP.tpFUNCAO)
            tabela.Add("StatusSincronizacao", 0, Recordset.TP.Numerico)

            tabela.Add("PrimeiraVia", xComprovantePrimeiraVia, Recordset.TP.tpTEXTO)
            tabela.Add("SegundaVia", xComprovanteSegundaVia, Recordset.TP.tpTEXTO)

            ' Maps the two special origin keys to 1 and 2, and any other pbControleOrigem to 0.
            Dim iOrigem As Integer = 0
            Select Case pbControleOrigem
                Case "999999999"
                    iOrigem = 1
                Case "999999998"
                    iOrigem = 2
            End Select
            tabela.Add("Origem", iOrigem, Recordset.TP.tpFUNCAO)

            tabela.Add("ValorPixTroco", pbValorPixTroco, Recordset.TP.Numerico)

            ' These two are stored as given, without the trimming or length cut applied to the
            ' other text columns.
            tabela.Add("Bin", pbBin, Recordset.TP.tpTEXTO)
            tabela.Add("Ultimos4Digitos", pbUltimos4Digitos, Recordset.TP.tpTEXTO)

            Return "INSERT INTO TEFTransacao" & tabela.Insert(False)
        End If

        Return ""
    End Function

    ''' <summary>
    ''' Maps a trimmed brand code to a display name by exact text match, so " 00002 " gives
    ''' "Mastercard", while "2" matches no case.
    ''' </summary>
    Private Function TabelaBandeira() As String

        Select Case Trim(pbCodigoBandeira)

            Case "00000"

                Return "Outro"

            Case "00001"

                Return "Visa"

            Case "00002"

                Return "Mastercard"

            Case "00003"

                Return "Diners"

            Case "00004"

                Return "American Express"

            Case "00005"

                Return "Sollo"

            Case "00006"

                Return "Sidecard (Redecard)"

            Case "00007"

                Return "Private Label (Redecard)"

            Case "00008"

                Return "Redeshop"

            Case "00009"

                Return "Pão de Açúcar"
            Case "00010"

                Return "Fininvest (Visanet)"

            Case "00011"

                Return "JCB "

            Case "00012"

                Return "Hipercard"

            Case "00013"

                Return "Aura"

            Case "00014"

                Return "Losango"

            Case "00015"

                Return "Sorocred"

            Case "10014"

                Return "Discovery"

        End Select

        ' Codes outside the table, including an empty code, give an empty name.
        Return ""

    End Function

End Class
