' Loads a Recordset from a remote service. Each method sends the query source, table and database,
' using credentials held in Conexao, and gets back a byte payload. It turns the payload into a
' string and passes it to the recordset's decompress-and-load routine, after giving the recordset
' a new DataTable. OpenService can build a one-off client with its own send timeout, and
' OpenServicePAGE asks for a single page of rows. On failure both set EOF so that callers see no
' rows.
Imports CentralCompumate.Net
Imports System.Data

Module MyExtensions

    <System.Runtime.CompilerServices.Extension>
    Public Function OpenService(ByVal tbl As Recordset, ByVal source As String, ByVal table As String, ByVal database As String, Optional ByVal waitCursor As Boolean = False, Optional ByVal msg As Boolean = True, Optional ByVal byTimeOut As Integer = 0) As Boolean
        Try
            If waitCursor = True Then Cursor.Current = Cursors.WaitCursor
            Dim bytes As Byte()
            ' A positive byTimeOut builds a client used for this one call, and its send timeout is
            ' that many seconds, so 30 gives 0:00:30; zero or a negative value uses the shared
            ' Conexao client instead.
            If byTimeOut > 0 Then
                Dim basicBinding As New System.ServiceModel.BasicHttpBinding(Conexao.ModoSeguranca(Geral.glCommander.URL))
                ' Message, buffer and array limits are raised to the maximum so that large result
                ' payloads are not rejected by the binding.
                basicBinding.MaxReceivedMessageSize = Int32.MaxValue
                basicBinding.MaxBufferSize = Int32.MaxValue
                basicBinding.ReaderQuotas.MaxArrayLength = Int32.MaxValue
                basicBinding.SendTimeout = New TimeSpan(0, 0, byTimeOut)

                Dim servicoTimeOut As New DranolixServico.ServicoClient(basicBinding, New System.ServiceModel.EndpointAddress(Geral.glCommander.URL & "/servico.svc"))
                bytes = servicoTimeOut.OpenClient(Conexao.glUsr, Conexao.glPwd, 0, Guid.NewGuid, source, table, database, 0)
                servicoTimeOut.Close()
            Else
                bytes = Conexao.glServico.OpenClient(Conexao.glUsr, Conexao.glPwd, 0, Guid.NewGuid, source, table, database, 0)
            End If
            ' A new DataTable is created before loading so that rows from an earlier call do not
            ' remain.
            tbl.DataTable = New DataTable With {.TableName = ""}
            tbl.SetXMLDecompress(tbl.GetString(bytes))
            If waitCursor = True Then Cursor.Current = Cursors.Default
            Return True
        Catch ex As Exception
            ' The warning box appears only when waitCursor and msg are both True, but the log
            ' entry is always written.
            If waitCursor = True Then
                Cursor.Current = Cursors.Default
                If msg = True Then MessageBox.Show("OpenService falhou: " & ex.Message, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
            Geral.glCommander.GravarLog("OpenService falhou: " & ex.Message & "- Comando Executado: " & source, True, "", "")
            tbl.EOF = True
            Return False
        End Try
    End Function

    <System.Runtime.CompilerServices.Extension>
    Public Sub OpenServicePAGE(ByVal tbl As Recordset, ByVal source As String, ByVal table As String, ByVal database As String, ByVal page As Long, ByVal qtde As Long)
        Dim lLinhas As Long = 0
        Try
            Cursor.Current = Cursors.WaitCursor
            Dim bytes As Byte() = Conexao.glServico.OpenClientPage(Conexao.glUsr, Conexao.glPwd, 0, Guid.NewGuid, source, table, database, 0, page, qtde, lLinhas)
            tbl.DataTable = New DataTable With {.TableName = ""}
            tbl.SetXMLDecompress(tbl.GetString(bytes))
            Cursor.Current = Cursors.Default
        Catch ex As Exception
            ' Unlike OpenService, this always shows a message box, writes no log, and signals
            ' failure to the caller only through EOF.
            Cursor.Current = Cursors.Default
            MessageBox.Show("OpenService falhou: " & ex.Message, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            tbl.EOF = True
        End Try
    End Sub
End Module
