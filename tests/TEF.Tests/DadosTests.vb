Imports System.Net
Imports System.Net.Sockets
Imports System.Reflection
Imports System.Text.RegularExpressions
Imports CentralCompumate.Net

''' <summary>
''' The database jobs: RetornaInsertUpdate on the stand-in database (tef.db beside
''' the tests, as the example opens it), linking a refused entry to an earlier transaction, the
''' operator's password, and the way through the service stand-in. Refused entries come from the
''' Elgin stand-in, which refuses a card above R$ 5.000,00.
''' </summary>
Public Class DadosTests
    ''' <summary>
    ''' The ConfigRelatorio key whose Dado lists the operator codes allowed to link a refused entry
    ''' to an earlier one.
    ''' </summary>
    Private Const Vincular As String = "TerminalPDVOperadoresQuePodemVincularTransacaoAnterior"

    Public Sub New()
        Operador.Cultura()
    End Sub

    ''' <summary>
    ''' Opens a new connection on every call. The assertion fails the test when the connection
    ''' cannot be loaded or opened, instead of a later query failing with a less clear error.
    ''' </summary>
    Private Shared Function Banco() As Connection
        Dim lCommander As New Commander
        Dim lConexao As New Connection
        Assert.True(lCommander.CarregarConexao("") AndAlso lCommander.ConectarBase(lConexao, "GERAL", "", 0, False))
        Return lConexao
    End Function

    ''' <summary>
    ''' Loads the whole result into the Recordset's DataTable and returns its rows. An empty result
    ''' gives an empty collection.
    ''' </summary>
    Private Shared Function Linhas(bySql As String) As DataRowCollection
        Dim lTbl As New Recordset
        lTbl.Open(Banco(), bySql)
        Return lTbl.DataTable.Rows
    End Function

    Private Shared Function Transacao(byControle As String) As DataRow
        ' Index 0 throws when no row has that Controle, which fails the test when nothing was
        ' stored.
        Return Linhas("SELECT * FROM TEFTransacao WHERE Controle = '" & byControle & "'")(0)
    End Function

    ''' <summary>
    ''' Delete-then-insert keeps one setting row and one row per operator, however often tests run.
    ''' "" leaves the setting absent. Operator 6 is marked inactive, and 7 is active but outside the
    ''' lists the tests use, so each refusal path can be reached.
    ''' </summary>
    Private Shared Sub Cadastros(byOperadores As String)
        Dim lBanco As Connection = Banco()
        lBanco.Execute("DELETE FROM ConfigRelatorio WHERE Chave = @Chave", New Dictionary(Of String, Object) From {{"@Chave", Vincular}})
        If byOperadores <> "" Then lBanco.Execute("INSERT INTO ConfigRelatorio (Chave, Dado) VALUES (@Chave, @Dado)", New Dictionary(Of String, Object) From {{"@Chave", Vincular}, {"@Dado", byOperadores}})
        For Each lOperador In {New Object() {5, "GERENTE", "0555", 0}, New Object() {6, "ANTIGO", "666", 1}, New Object() {7, "FISCAL", "777", 0}}
            lBanco.Execute("DELETE FROM Operador WHERE Codigo = @C", New Dictionary(Of String, Object) From {{"@C", lOperador(0)}})
            lBanco.Execute("INSERT INTO Operador (Codigo, Nome, Senha, Inativo) VALUES (@C, @N, @S, @I)", New Dictionary(Of String, Object) From {{"@C", lOperador(0)}, {"@N", lOperador(1)}, {"@S", lOperador(2)}, {"@I", lOperador(3)}})
        Next
    End Sub

    ''' <summary>A value above the Elgin card limit that no earlier test stored.</summary>
    Private Shared Function ValorNovo() As Decimal
        ' Next(1, 9999999) gives 1 to 9999998, so the value runs from 5000,01 to 104999,98. It is
        ' always above the card limit, and random cents make a clash with stored rows unlikely.
        Return 5000D + New Random().Next(1, 9999999) / 100D
    End Function

    ''' <summary>A sale as a terminal gives it back.</summary>
    Private Shared Function Venda(byValor As Decimal, byNSU As Double, Optional byHora As Integer = 0) As TEFDadosTransacao
        ' Fields derive from byNSU: 41 gives NSUAutorizador "A41" and NumeroControle "N41". byHora
        ' is added to today at midnight, so sales of the same value can be ordered by time, as the
        ' linking test does with 8, 9 and 10.
        Return New TEFDadosTransacao With {.pbControleOrigem = "123", .pbNSU = byNSU, .pbValor = byValor, .pbCodigoBandeira = "00002",
            .pbNomeModalidade = "CREDITO A VISTA", .pbNSUAutorizador = "A" & byNSU, .pbNumeroControle = "N" & byNSU,
            .pbDataHoraTransacao = Today.AddHours(byHora), .pbPrimeiraVia = "VIA CLIENTE", .pbFilial = 1, .pbTerminal = 1, .pbOperadorCodigo = 1}
    End Function

    ''' <summary>Stores as the example does and gives the Controle bound to @Controle ("" when nothing was written).</summary>
    Private Shared Function Gravar(byDado As TEFDadosTransacao, Optional byControle As String = "") As String
        Dim lSaida As New StringWriter
        ' The example reports the stored row as "Controle=…". \S+ stops at the first blank, and
        ' with no match the group value is "", which is how "nothing written" is seen.
        Global.Exemplo.Programa.Gravar({byDado}, byControle, lSaida)
        Return Regex.Match(lSaida.ToString, "Controle=(\S+)").Groups(1).Value
    End Function

    ''' <summary>
    ''' Plays the operator of a refused Elgin card entry up to the list of earlier transactions:
    ''' answers the terminal's menus and messages, No to "tentar novamente?", Yes to "vincular".
    ''' </summary>
    Private Shared Function AteALista() As frmUtilizaDadosTransacaoAnterior
        Do
            ' Waits for whichever of the three screens is open next. F3 answers menus and messages
            ' except one asking "tentar novamente", which gets Esc (No). The loop only returns
            ' once the list of earlier transactions is shown.
            Dim lForm As Form = Tela(Function(f) TypeOf f Is frmTEFMenu Or TypeOf f Is frmMensagem Or TypeOf f Is frmUtilizaDadosTransacaoAnterior)
            If TypeOf lForm Is frmUtilizaDadosTransacaoAnterior Then Return lForm
            Try
                Dim lTecla As Keys = Keys.F3
                If TypeOf lForm Is frmMensagem AndAlso CStr(lForm.Invoke(Function() CType(lForm, frmMensagem).lblMensagem.Text)).Contains("tentar novamente") Then lTecla = Keys.Escape
                ' The key is pressed on the form's own thread through Invoke, and the loop waits
                ' for that form to close before looking for the next screen.
                lForm.Invoke(Sub() Operador.Tecla(lForm, lTecla))
                Operador.Fechou(lForm)
            Catch ex As InvalidOperationException
                ' It closed by itself meanwhile (the "Aguarde" box).
            End Try
        Loop
    End Function

    Private Shared Function Controles(byLista As frmUtilizaDadosTransacaoAnterior) As List(Of String)
        ' Reads the Controle cell of every grid row, in display order, on the form's thread. Tests
        ' compare this order to newest-first.
        Return byLista.Invoke(Function() byLista.grdGrid.Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells("Controle").Value)).ToList())
    End Function

    ''' <summary>Presses a key on a form without waiting for it (the key opens a modal screen).</summary>
    Private Shared Sub TeclaSemEsperar(byForm As Form, byTecla As Keys)
        ' BeginInvoke returns at once. Invoke would wait for the key handler, which would only
        ' return after the modal screen it opens was closed, leaving the script waiting on itself.
        byForm.BeginInvoke(Sub() Operador.Tecla(byForm, byTecla))
    End Sub


    <Fact>
    Public Sub RetornaInsertUpdateGravaVendaCancelamentoEAtualizacao()
        Dim lValor As Decimal = ValorNovo()
        Dim lControle As String = Gravar(Venda(lValor, 41))
        Dim lLinha As DataRow = Transacao(lControle)
        ' A new sale is written with Alterado 1, its brand name taken from code 00002, and its
        ' receipt stored as Base64 of IBM860 bytes.
        Assert.Equal(lValor, CDec(lLinha("Valor")))
        Assert.Equal({"123", "41", "A41", "N41", "Mastercard", "1"}, {"ControleOrigem", "NSU", "NSUAutorizador", "NumeroControle", "NomeBandeira", "Alterado"}.Select(Function(c) CStr(lLinha(c))))
        Assert.Equal("VIA CLIENTE", Text.Encoding.GetEncoding("IBM860").GetString(Convert.FromBase64String(lLinha("PrimeiraVia"))))
        ' byHora is 0, so the stored time is today at midnight. DataTransmissao is filled when the
        ' row is written.
        Assert.Equal(Today, CDate(lLinha("DataHoraTransacao")))
        Assert.False(IsDBNull(lLinha("DataTransmissao")))

        ' The cancellation of that stored row updates it.
        Dim lCancelamento As TEFDadosTransacao = Venda(lValor, 42)
        lCancelamento.pbPrimeiraVia = "CANCELAMENTO"
        Assert.NotEqual("", Gravar(lCancelamento, lControle))
        lLinha = Transacao(lControle)
        Assert.Equal({"42", "A42", "N42", "2", "41"}, {"NSUCancelamento", "NSUAutorizadorCancelamento", "NumeroControleCancelamento", "Alterado", "NSU"}.Select(Function(c) CStr(lLinha(c))))
        Assert.Equal("CANCELAMENTO", Text.Encoding.GetEncoding("IBM860").GetString(Convert.FromBase64String(lLinha("CancelamentoPrimeiraVia"))))

        ' A cancellation with no stored row is a row of its own, the two control pairs crossed.
        lCancelamento = Venda(lValor, 43)
        lCancelamento.pbNumeroControleCancelamento = "N41"
        lCancelamento.pbNSUAutorizadorCancelamento = "A41"
        lCancelamento.pbNomeBandeira = "ELO"
        lLinha = Transacao(Gravar(lCancelamento))
        Assert.Equal({"A41", "N41", "N43", "A43", "43", "ELO", "2"}, {"NSUAutorizador", "NumeroControle", "NumeroControleCancelamento", "NSUAutorizadorCancelamento", "NSUCancelamento", "NomeBandeira", "Alterado"}.Select(Function(c) CStr(lLinha(c))))
    End Sub

    <Fact>
    Public Sub RetornaInsertUpdateRegras()
        ' No origin or no NSU: nothing to write, even for a cancellation of a stored row.
        Dim lDado As TEFDadosTransacao = Venda(10D, 1)
        ' With no origin, or NSU 0, RetornaInsertUpdate returns "", even when a Controle to update
        ' is given.
        lDado.pbControleOrigem = ""
        Assert.Equal("", lDado.RetornaInsertUpdate())
        lDado = Venda(10D, 0)
        Assert.Equal("", lDado.RetornaInsertUpdate("X"))
        ' A zero value is no sale; a PIX SAQUE takes the typed value as value and change.
        lDado = Venda(0D, 1)
        lDado.pbValorPagamentoDigitado = 30D
        Assert.Equal("", lDado.RetornaInsertUpdate())
        lDado.pbNomeInstituicao = " pix saque "
        Dim lLinha As DataRow = Transacao(Gravar(lDado))
        Assert.Equal({30D, 30D}, {CDec(lLinha("Valor")), CDec(lLinha("ValorPixTroco"))})
        ' Origin 1 and 2 only for the two fixed controls; the sale's brand only from the code table.
        Dim lOrigens As New List(Of String)
        ' Each case pairs an origin control with a brand code. 999999999 gives Origem 1 and
        ' 999999998 gives 2; anything else gives 0. The name comes only from the code table, so
        ' code 99999 stores an empty brand even though the terminal named one.
        For Each lCaso In {New String() {"999999999", "10014"}, New String() {"999999998", "99999"}, New String() {"999999997", "00004"}}
            lDado = Venda(10D, 1)
            lDado.pbControleOrigem = lCaso(0)
            lDado.pbCodigoBandeira = lCaso(1)
            lDado.pbNomeBandeira = "DO TERMINAL"
            lLinha = Transacao(Gravar(lDado))
            lOrigens.Add(lLinha("Origem") & "/" & lLinha("NomeBandeira"))
        Next
        Assert.Equal({"1/Discovery", "2/", "0/American Express"}, lOrigens)
    End Sub

    <Fact>
    Public Sub VendaRecusadaVinculaTransacaoAnterior()
        ' An empty operator list means no password is asked before linking.
        Cadastros("")
        Dim lValor As Decimal = ValorNovo()
        ' Three sales of the same value at 8, 9 and 10 o'clock, with the last one then cancelled.
        ' The list must show 9 then 8, newest first, without the cancelled sale.
        Dim lAntiga As String = Gravar(Venda(lValor, 51, 8))
        Dim lNova As String = Gravar(Venda(lValor, 52, 9))
        Dim lCancelada As String = Gravar(Venda(lValor, 53, 10))
        Gravar(Venda(lValor, 54), lCancelada)
        Dim lLista As List(Of String) = Nothing
        Dim lOperador = Operador.Roteiro(Sub()
                                             Dim lForm As frmUtilizaDadosTransacaoAnterior = AteALista()
                                             lLista = Controles(lForm)
                                             lForm.Invoke(Sub() Operador.Tecla(lForm, Keys.F3))
                                         End Sub)
        ' Only TEFDedicado=3 is passed, and the amount is written with two decimals in the current
        ' culture (for example 5123,45). The card is refused, and F3 links the first listed row.
        ' The linked row gets a new numeric ControleOrigem, while the older row keeps "123".
        Dim lSaida As String = Operador.Exemplo("venda", "8/" & lValor.ToString("0.00") & "/3", "TEFDedicado=3")
        Operador.Fim(lOperador)
        Assert.Contains("Resultado: OK", lSaida)
        Assert.Equal({lNova, lAntiga}, lLista)
        Dim lLinha As DataRow = Transacao(lNova)
        Assert.Matches("^\d+$", CStr(lLinha("ControleOrigem")))
        Assert.NotEqual("123", lLinha("ControleOrigem"))
        Assert.Equal("123", Transacao(lAntiga)("ControleOrigem"))

        ' An empty list leaves the form waiting; Esc answers No and the sale is aborted.
        Dim lAberta As Boolean
        ' A new value has no stored sales, so the list is empty. F3 leaves it open, as the
        ' half-second wait then checks, and Esc ends the sale as Ignore.
        lOperador = Operador.Roteiro(Sub()
                                         Dim lForm As frmUtilizaDadosTransacaoAnterior = AteALista()
                                         lForm.Invoke(Sub() Operador.Tecla(lForm, Keys.F3))
                                         Threading.Thread.Sleep(500)
                                         lAberta = lForm.Visible
                                         lForm.Invoke(Sub() Operador.Tecla(lForm, Keys.Escape))
                                     End Sub)
        lSaida = Operador.Exemplo("venda", "8/" & ValorNovo().ToString("0.00") & "/3", "TEFDedicado=3")
        Operador.Fim(lOperador)
        Assert.True(lAberta)
        Assert.Contains("Resultado: Ignore", lSaida)
    End Sub

    ''' <summary>The operators' setting filled: frmLogin refuses, then lets a listed operator link.</summary>
    Private Shared Function VincularComSenha(byValor As Decimal, byLogins As String()()) As List(Of String)
        Dim lMensagens As New List(Of String)
        Dim lOperador = Operador.Roteiro(Sub()
                                             TeclaSemEsperar(AteALista(), Keys.F3)
                                             Dim lLogin As frmLogin = Operador.Esperar(Of frmLogin)()
                                             For Each lTentativa In byLogins
                                                 lLogin.Invoke(Sub()
                                                                   lLogin.txtOperador.Text = lTentativa(0)
                                                                   lLogin.txtSenha.Text = lTentativa(1)
                                                               End Sub)
                                                 TeclaSemEsperar(lLogin, Keys.F3)
                                                 ' Is compares references. The attempts are separate
                                                 ' arrays, so only the final one ends the loop
                                                 ' without reading a box.
                                                 If lTentativa Is byLogins.Last Then Exit For
                                                 lMensagens.Add(Operador.Caixa())
                                                 ' A refusal ends by clearing the password box.
                                                 Do While CStr(lLogin.Invoke(Function() lLogin.txtSenha.Text)) <> ""
                                                     Threading.Thread.Sleep(100)
                                                 Loop
                                             Next
                                         End Sub)
        lMensagens.Add(Operador.Exemplo("venda", "8/" & byValor.ToString("0.00") & "/3", "TEFDedicado=3"))
        Operador.Fim(lOperador)
        Return lMensagens
    End Function

    <Fact>
    Public Sub VincularPedeSenhaRecusaEGravaLog()
        ' Operators 5 and 6 are listed. The attempts are 5 with a wrong password, 6 inactive, 7
        ' not listed, then 5 correct, giving three refusals in that order and then OK.
        Cadastros("5,6")
        Dim lValor As Decimal = ValorNovo()
        Dim lControle As String = Gravar(Venda(lValor, 61))
        ' The log count is taken before the run. Only one row is added, for the successful link,
        ' recording the operator, the terminal and the fixed text of the operation.
        Dim lLogs As Integer = Linhas("SELECT * FROM LogDranolix").Count
        Dim lSaidas = VincularComSenha(lValor, {({"5", "999"}), ({"6", "666"}), ({"7", "777"}), ({"5", "555"})})
        Assert.Equal({"Senha Inválida para operador GERENTE", "Operador inativo!", "Operador não tem permissão para vincular com operação anterior do TEF"}, lSaidas.Take(3))
        Assert.Contains("Resultado: OK", lSaidas(3))
        Assert.NotEqual("123", Transacao(lControle)("ControleOrigem"))
        Dim lLog As DataRow = Linhas("SELECT * FROM LogDranolix ORDER BY Controle DESC")(0)
        Assert.Equal(lLogs + 1, Linhas("SELECT * FROM LogDranolix").Count)
        Assert.Equal({"SMARTPDV VINCULAR OPERAÇÃO ANTERIOR TEF", "5", "1"}, {lLog("Obs"), lLog("OperadorAlt"), lLog("ECF")}.Select(Function(v) CStr(v)))
    End Sub

    <Fact>
    Public Sub SenhaDoDiaDoAdministrador()
        Cadastros("5")
        Dim lBanco As Connection = Banco()
        lBanco.Execute("DELETE FROM ConfigRelatorio WHERE Chave = 'SENHA BD'")
        lBanco.Execute("INSERT INTO ConfigRelatorio (Chave, Dado) VALUES ('SENHA BD', 'abc')")
        ' Operador 0 has no row, so the day's password is tried. For example, on 14 March: 14 is
        ' even, so 14 + 22 + 3 = 39, and "39abc" is accepted.
        Conexao.Conecta()
        ' Day + 22 (even day) or 11 (odd day) + month, then SENHA BD; typed in any case.
        Dim lNumero As Integer = Today.Day + If(Today.Day Mod 2 = 0, 22, 11) + Today.Month
        Assert.True(Conexao.LogValidarOperador("SMARTPDV VINCULAR OPERAÇÃO ANTERIOR TEF", 0, lNumero & "abc", 1))
        Dim lMensagem As String = ""
        ' The script is set up before the second call, so the "Senha Inválida!" box it opens is
        ' read and closed. The wrong number is refused, whatever the case of the text.
        Dim lOperador = Operador.Roteiro(Sub() lMensagem = Operador.Caixa())
        Assert.False(Conexao.LogValidarOperador("SMARTPDV VINCULAR OPERAÇÃO ANTERIOR TEF", 0, (lNumero + 1) & "ABC", 1))
        Operador.Fim(lOperador)
        Assert.Equal("Senha Inválida!", lMensagem)
    End Sub

    ''' <summary>The same job through the service stand-in (its own process, as in a shop), conexao.ini pointing at it.</summary>
    <Fact>
    Public Sub VincularPeloServico()
        Cadastros("5")
        ' Port 0 asks the system for a free port, which is read and released so the service can
        ' bind it.
        Dim lPorta As New TcpListener(IPAddress.Loopback, 0)
        lPorta.Start()
        Dim lURL As String = "http://127.0.0.1:" & CType(lPorta.LocalEndpoint, IPEndPoint).Port
        lPorta.Stop()
        Dim lPasta As String = AppDomain.CurrentDomain.BaseDirectory
        ' The service is started as its own process with the URL and the database file. Its first
        ' output line, "Serviço em", means it is ready before conexao.ini is written.
        Dim lServico As Process = Process.Start(New ProcessStartInfo("mono", """" & Path.Combine(lPasta, "DranolixServico.exe") & """ " & lURL & " """ & Path.Combine(lPasta, "tef.db") & """") With {.UseShellExecute = False, .RedirectStandardOutput = True})
        Try
            Assert.StartsWith("Serviço em", lServico.StandardOutput.ReadLine())
            File.WriteAllText(Path.Combine(lPasta, "conexao.ini"), "URL=" & lURL & vbLf)
            Dim lValor As Decimal = ValorNovo()
            Dim lControle As String = Gravar(Venda(lValor, 71))
            Dim lSaidas = VincularComSenha(lValor, {({"7", "777"}), ({"5", "555"})})
            Assert.Equal("Operador não tem permissão para vincular com operação anterior do TEF", lSaidas(0))
            Assert.Contains("Resultado: OK", lSaidas(1))
            Assert.NotEqual("123", Transacao(lControle)("ControleOrigem"))
            ' glCommander holding the service URL shows the connection went through the service,
            ' not straight to the file.
            Assert.Equal(lURL, Geral.glCommander.URL)
        Finally
            ' Removing conexao.ini and stopping the process keep other tests on the direct
            ' database, even when an assertion fails.
            File.Delete(Path.Combine(lPasta, "conexao.ini"))
            lServico.Kill()
        End Try
    End Sub
End Class
