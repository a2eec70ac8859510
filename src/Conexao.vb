Option Explicit On

Imports System.ServiceModel
Imports CentralCompumate.Net
Imports TEF.DranolixServico

Module Conexao
    ''' <summary>
    ''' Shared service client used by ExecuteService and ExecuteServiceID. Conecta creates it and
    ''' CarregarURL replaces it with one bound to the configured URL. Until Conecta has run, the
    ''' field is Nothing.
    ''' </summary>
    Public glServico As DranolixServico.ServicoClient
    ''' <summary>
    ''' These credentials are passed as the first two arguments of every ExecuteClient and
    ''' ExecuteClientID call, so the service gets them with each request.
    ''' </summary>
    Public Property glUsr As String = "DranolixAPP"
    Public Property glPwd As String = "<service-password>"
    ''' <summary>
    ''' Direct database connection, opened by ConectaBase. Open and Execute use it only when no
    ''' service URL is configured.
    ''' </summary>
    Public dbGeral As New CentralCompumate.Net.Connection
    ''' <summary>
    ''' Operator written to the LogDranolix row as OperadorAlt. LogPedirSenha resets it to 0 first
    ''' and, when no prompt is needed, sets it to the current terminal operator.
    ''' </summary>
    Public glCodigoOperadorValidado As Integer
    ''' <summary>
    ''' LogPedirSenha clears this before showing frmLogin and reads it after the dialog closes. If
    ''' it is still False, the function returns False without writing a log row.
    ''' </summary>
    Public glOperadorValidado As Boolean

    ''' <summary>
    ''' CarregarConexao loads the settings, including URL. A non-empty URL selects the web service
    ''' at URL plus "/servico.svc"; otherwise the direct database path through ConectaBase is used.
    ''' Either failure shows a message and returns False.
    ''' </summary>
    Function Conecta() As Boolean
        glCommander.CarregarConexao("")
        If glCommander.URL <> "" Then
            ' The client is built with the default constructor first, then CarregarURL replaces it
            ' with a client that has an explicit binding and address.
            glServico = New DranolixServico.ServicoClient
            Try
                CarregarURL(glCommander.URL + "/servico.svc")
            Catch ex As Exception
                MsgBox("Não foi possível carregar URL: " + ex.Message, MsgBoxStyle.Information)
                Return False
            End Try
        Else
            If Not ConectaBase() Then Return False
        End If
        Return True
    End Function
    ''' <summary>
    ''' Three steps run in order, and each stops with False on failure: reload the connection
    ''' settings, open the GERAL database into dbGeral, then validate the database user. The first
    ''' two failures show a message; the last one is only logged.
    ''' </summary>
    Function ConectaBase() As Boolean
        If Not glCommander.CarregarConexao("") Then
            MsgBox("Problema para efetuar conexão com banco de dados.", MsgBoxStyle.Information, "Mensagem para admin")
            Return False
        End If
        If Not glCommander.ConectarBase(dbGeral, "GERAL", "", 0, False) Then
            MsgBox("Problema para efetuar conexão com banco de dados.", MsgBoxStyle.Information, "Mensagem para admin")
            Return False
        End If
        If Not glCommander.ValidarUsuario(dbGeral) Then
            glCommander.GravarLog("Não foi possível validar usuário do banco de dados.", False, "", "")
            Return False
        End If

        Return True
    End Function
    ''' <summary>
    ''' The size limits are raised to Int32.MaxValue because OpenClient and OpenClientPage return
    ''' whole result sets as byte arrays, and the default binding quotas would reject large ones.
    ''' </summary>
    Sub CarregarURL(byURL As String)

        Dim binding As New BasicHttpBinding(ModoSeguranca(byURL))
        binding.MaxReceivedMessageSize = Int32.MaxValue
        binding.MaxBufferSize = Int32.MaxValue
        binding.ReaderQuotas.MaxArrayLength = Int32.MaxValue
        glServico = New DranolixServico.ServicoClient(binding, New EndpointAddress(byURL))

    End Sub
    ''' <summary>An https URL is reached with transport security; http with none.</summary>
    Function ModoSeguranca(byURL As String) As BasicHttpSecurityMode
        Return If(byURL.StartsWith("https:", StringComparison.OrdinalIgnoreCase), BasicHttpSecurityMode.Transport, BasicHttpSecurityMode.None)
    End Function
    ''' <summary>
    ''' Runs a command through the service and returns no data. With waitCursor, the wait cursor is
    ''' shown during the call and restored on both success and failure. On error it optionally shows
    ''' a message, always logs the error with the SQL text, and returns False instead of throwing.
    ''' </summary>
    Function ExecuteService(source As String, database As String, guid As Guid, Optional waitCursor As Boolean = False, Optional msg As Boolean = True) As Boolean
        Try
            If waitCursor Then
                Cursor.Current = Cursors.WaitCursor
            End If

            ' Arguments in ExecuteClient order: credentials, key 0, the caller's guid, the command
            ' as bySql, an empty table, the database and a timeout of 0.
            glServico.ExecuteClient(Conexao.glUsr, Conexao.glPwd, 0, guid, source, "", database, 0)

            If waitCursor Then
                Cursor.Current = Cursors.Default
            End If
            Return True
        Catch ex As Exception
            If waitCursor Then
                Cursor.Current = Cursors.Default
            End If
            If msg Then
                MessageBox.Show("ExecuteService falhou: " & ex.Message, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
            glCommander.GravarLog("ExecuteService falhou: " & ex.Message & " Source: " & source, True, "", "")
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Same flow as ExecuteService, but returns the Long from ExecuteClientID. Because id starts at
    ''' 0 and the call throws before it is assigned, a failure returns 0. The failure log omits the
    ''' SQL text.
    ''' </summary>
    Function ExecuteServiceID(source As String, database As String, guid As Guid, Optional waitCursor As Boolean = False, Optional msg As Boolean = True) As Long
        Dim id As Long = 0
        Try
            If waitCursor Then
                Cursor.Current = Cursors.WaitCursor
            End If
            id = glServico.ExecuteClientID(Conexao.glUsr, Conexao.glPwd, 0, guid, source, "", database, 0)

            If waitCursor Then
                Cursor.Current = Cursors.Default
            End If
            Return id
        Catch ex As Exception
            If waitCursor Then
                Cursor.Current = Cursors.Default
            End If
            If msg Then
                MessageBox.Show("ExecuteServiceID falhou: " & ex.Message, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
            glCommander.GravarLog("ExecuteServiceID falhou: " & ex.Message, True, "", "")
            Return id
        End Try

    End Function
    ''' <summary>
    ''' Fills byTbl from the service when a URL is configured, otherwise from dbGeral. Errors are
    ''' shown and swallowed, so the caller gets the recordset back without an exception and must
    ''' check it, as BuscaEntradaPadrao does with EOF.
    ''' </summary>
    Sub Open(bySql As String, byTbl As CentralCompumate.Net.Recordset, Optional byNomeTabela As String = "")
        Try
            If glCommander.URL <> "" Then
                byTbl.OpenService(bySql, byNomeTabela, "Geral", False, True, 10)
            Else
                byTbl.Open(dbGeral, bySql)
            End If
        Catch ex As Exception

            MsgBox("Erro no comando: " & ex.Message, MsgBoxStyle.Information, "Mensagem para administrador")
        End Try

    End Sub
    Sub Execute(bySql As String, byBase As String)
        Try
            If glCommander.URL <> "" Then
                ' Each command gets a fresh Guid, and the returned id is discarded.
                ' ExecuteServiceID catches and reports its own errors, so the Catch below mainly
                ' serves the dbGeral path.
                ExecuteServiceID(bySql, byBase, Guid.NewGuid, False, True)
            Else
                dbGeral.Execute(bySql)
            End If
        Catch ex As Exception
            MsgBox("Erro no comando: " & ex.Message, MsgBoxStyle.Information, "Mensagem para administrador")
        End Try

    End Sub
    ''' <summary>
    ''' Reads one setting from GERAL..ConfigRelatorio by key and returns "" when no row matches.
    ''' Single quotes in the key are doubled, so O'Brien becomes 'O''Brien' inside the query.
    ''' </summary>
    Function BuscaEntradaPadrao(byChave As String) As String
        Dim tbl As New CentralCompumate.Net.Recordset
        Open("Select Dado from GERAL..ConfigRelatorio Where Chave = '" & Replace(byChave, "'", "''") & "'", tbl, "ConfigRelatorio")
        If tbl.EOF Then Return ""
        Return tbl.Fields("Dado")
    End Function
    ''' <summary>
    ''' Decides whether the operation needs operator authentication through frmLogin, then writes a
    ''' LogDranolix row. It returns False, and writes no row, only when the dialog closes without
    ''' validating.
    ''' </summary>
    Public Function LogPedirSenha(byOperacao As String, byCaption As String, Optional byCupom As Long = 0, Optional byECF As Long = 0, Optional byOperador As String = "", Optional byControleMovimento As String = "", Optional byControleMovimentoItem As String = "", Optional byItem As Long = 0, Optional byProduto As Long = 0, Optional bySomenteGravaLog As Boolean = False, Optional byObs As String = "", Optional byMotivo As String = "", Optional byTefOrigem As TEF = Nothing) As Boolean
        Dim tbl As New Recordset
        LogPedirSenha = False
        glCodigoOperadorValidado = 0
        Dim lFrmLogin As New frmLogin
        Dim lSempreSolicitarSenha As Boolean = False
        ' A setting equal to 1 forces the password prompt for every operation.
        If glCommander.ValNull(BuscaEntradaPadrao("TerminalPDVSempreSolicitarSenha"), "**") = 1 Then lSempreSolicitarSenha = True
        ' The prompt appears only when bySomenteGravaLog is False and at least one of these holds:
        ' GAVETA or TROCAR OPERADOR, the always-ask setting, the current operator failing
        ' LogValidarOperacao (checked silently), or a self-checkout terminal. VB And does not
        ' short-circuit, so every part is evaluated.
        If Not bySomenteGravaLog And (byOperacao = "GAVETA" Or byOperacao = "TROCAR OPERADOR" Or lSempreSolicitarSenha Or Not LogValidarOperacao(byOperacao, byTefOrigem.OperadorCodigo, True) Or byTefOrigem.SelfCheckout()) Then
            glOperadorValidado = False
            If byCaption <> "" Then lFrmLogin.Text = byCaption
            lFrmLogin.pbOperacao = byOperacao
            lFrmLogin.pbModo = 1
            lFrmLogin.txtOperador.SetaPadrao()
            lFrmLogin.txtSenha.SetaPadrao()
            lFrmLogin.txtOperador.Enabled = False
            ' A supplied operator is fixed in the dialog; without one, the operator field stays
            ' editable.
            If byOperador <> "" Then
                lFrmLogin.txtOperador.Text = byOperador
                lFrmLogin.txtOperador.Enabled = False
            Else
                lFrmLogin.txtOperador.Enabled = True
            End If
            lFrmLogin.pbOperadorLogado = byTefOrigem.OperadorCodigo
            lFrmLogin.ShowDialog()
            ' A form shown with ShowDialog is not disposed when it closes, so it is disposed here.
            ' The outcome stays readable afterwards in the module-level glOperadorValidado.
            lFrmLogin.Dispose()
            If Not glOperadorValidado Then Exit Function

            LogPedirSenha = True
        Else
            glCodigoOperadorValidado = byTefOrigem.OperadorCodigo
            LogPedirSenha = True
        End If
        'Registrar log
        tbl.Add("", Nothing, Recordset.TP.Nenhum)
        tbl.Add("Filial", byTefOrigem.Filial(), Recordset.TP.Numerico)
        tbl.Add("Data", Today, Recordset.TP.Dt)
        tbl.Add("ECF", byTefOrigem.Terminal(), Recordset.TP.Numerico)

        ' Trim makes a whitespace-only observation count as absent. The combined text is cut to
        ' 1000 characters, so a 995-character operation plus " - note" keeps only its first 1000.
        If Trim(byObs) <> "" Then
            tbl.Add("Obs", Microsoft.VisualBasic.Left(byOperacao & " - " & byObs, 1000), Recordset.TP.Campo)
        Else
            tbl.Add("Obs", Microsoft.VisualBasic.Left(byOperacao, 1000), Recordset.TP.Campo)
        End If
        ' Empty control values are stored as database nulls rather than empty strings.
        If byControleMovimento = "" Then
            tbl.Add("ControleMovto", DBNull.Value, Recordset.TP.Campo)
        Else
            tbl.Add("ControleMovto", byControleMovimento, Recordset.TP.Campo)
        End If
        If byControleMovimentoItem = "" Then
            tbl.Add("ControleDoItem", DBNull.Value, Recordset.TP.Campo)
        Else
            tbl.Add("ControleDoItem", byControleMovimentoItem, Recordset.TP.Campo)
        End If

        ' With no reason given, the Motivo column is left out of the INSERT entirely.
        If byMotivo <> "" Then
            tbl.Add("Motivo", byMotivo, Recordset.TP.Campo)
        End If

        ' Timestamp of the entry, built as a string from Today and TimeOfDay.
        tbl.Add("DataAlt", Today & " " & TimeOfDay, Recordset.TP.Dt)
        tbl.Add("OperadorAlt", glCodigoOperadorValidado, Recordset.TP.Numerico)
        ' Goes through Execute, so the insert follows the connection mode, and errors are shown
        ' rather than returned.
        Execute("INSERT INTO LogDranolix " & tbl.Insert(True), "GERAL")
    End Function
    ''' <summary>
    ''' Only "SMARTPDV VINCULAR OPERAÇÃO ANTERIOR TEF" is restricted: the operator's code must
    ''' appear in the configured list placed inside the SQL IN clause. Every other operation returns
    ''' True. bySilencioso suppresses the refusal message.
    ''' </summary>
    Public Function LogValidarOperacao(byOperacao As String, byOperador As Long, Optional bySilencioso As Boolean = False) As Boolean
        LogValidarOperacao = False
        Dim tblAux As New Recordset
        If byOperacao = "SMARTPDV VINCULAR OPERAÇÃO ANTERIOR TEF" Then
            Open("select * from operador where codigo = " & byOperador & " AND Codigo IN (" & BuscaEntradaPadrao("TerminalPDVOperadoresQuePodemVincularTransacaoAnterior") & ")", tblAux, "Operador")
            If tblAux.EOF Then
                If Not bySilencioso Then
                    MsgBox("Operador não tem permissão para vincular com operação anterior do TEF", MsgBoxStyle.Critical, "Mensagem")
                End If
                Exit Function
            End If
        End If
        LogValidarOperacao = True
    End Function
    ''' <summary>
    ''' Checks run in order: the self-release block, the administrator password for operator 0, then
    ''' the stored operator record (existence, password, Inativo, then LogValidarOperacao). Each
    ''' failure shows its own message and returns False.
    ''' </summary>
    Public Function LogValidarOperador(byOperacao As String, byOperador As Long, bySenha As String, byOperadorLogado As Integer) As Boolean
        Dim tbl As New Recordset
        LogValidarOperador = False
        ' Operations in this setting are exempt from the self-release block. The test is a
        ' substring search, so any operation whose name occurs anywhere in the setting text is
        ' exempt.
        Dim lOperacoesAutorizaAdmins As String = glCommander.ValNull(BuscaEntradaPadrao("TerminalPDVExcecoes"), "")
        ' Refuses when the setting equals 1, the operator entered is the logged-in one, and the
        ' operation is not exempt.
        If glCommander.ValNull(BuscaEntradaPadrao("TerminalPDVAdminNaoLiberaPropriaVenda"), "**") = 1 And byOperador = byOperadorLogado And lOperacoesAutorizaAdmins.IndexOf(glCommander.ValNull(byOperacao, "**")) < 0 Then
            MsgBox("Bloqueios para operadores Admin precisam ser liberados por outro Admin!", MsgBoxStyle.Information, "Mensagem")
            Exit Function
        ElseIf byOperador = 0 Then
            If UCase(bySenha) <> SenhaAdministrador() Then
                MsgBox("Senha Inválida!", MsgBoxStyle.Information, "Mensagem")
                tbl.Close()
                Exit Function
            End If

        Else
            Open("Select * from Operador where codigo = " & byOperador, tbl, "GERAL")
            If tbl.EOF Then
                MsgBox("Operador inexistente", MsgBoxStyle.Critical, "Mensagem")
                tbl.Close()
                Exit Function
            End If

            ' A text mismatch is retried as numbers when both sides are numeric, so a stored
            ' "0123" accepts "123". A null stored password is not numeric, so it is always
            ' rejected.
            If IsDBNull(tbl.Fields("Senha")) OrElse tbl.Fields("Senha") <> bySenha Then
                If IsNumeric(tbl.Fields("senha")) And IsNumeric(bySenha) Then
                    If CLng(bySenha) <> CLng(tbl.Fields("senha")) Then
                        MsgBox("Senha Inválida para operador " & tbl.Fields("Nome"), MsgBoxStyle.Information, "Mensagem")
                        tbl.Close()
                        Exit Function
                    End If
                Else
                    MsgBox("Senha Inválida para operador " & tbl.Fields("Nome"), MsgBoxStyle.Information, "Mensagem")
                    tbl.Close()
                    Exit Function
                End If
            End If
            ' Checked only after the password matches, so a wrong password on an inactive operator
            ' reports the password error.
            If tbl.Fields("Inativo") = 1 Then
                MsgBox("Operador inativo!", MsgBoxStyle.Critical, "Atenção")
                tbl.Close()
                Exit Function
            End If

            ' Not silent here, so LogValidarOperacao shows its own refusal message.
            If Not LogValidarOperacao(byOperacao, byOperador, False) Then
                tbl.Close()
                Exit Function
            End If
            tbl.Close()

        End If
        LogValidarOperador = True

    End Function
    ''' <summary>
    ''' The numeric part changes daily: the day plus 22 on even days or plus 11 on odd days, plus
    ''' the month. For 14 March that is 14+22+3 = 39; for 7 December it is 7+11+12 = 30. The
    ''' upper-cased SENHA BD setting is appended after the number.
    ''' </summary>
    Public Function SenhaAdministrador() As String
        Dim byFator As Long
        If Today.Day Mod 2 = 0 Then
            byFator = 22
        Else
            byFator = 11
        End If

        SenhaAdministrador = CStr(Today.Day + byFator + Today.Month) & UCase(BuscaEntradaPadrao("SENHA BD"))

    End Function

End Module
