' Stand-in for the maker's data service (servico.svc), which the point of sale reaches through
' DranolixServico.ServicoClient when Commander.URL is set. It hosts the project's own contract
' (TEF.DranolixServico.IServico) with ServiceHost on BasicHttpBinding and runs the statements on
' the stand-in SQLite database through CentralCompumate.Net.
' Result sets go back as the bytes Recordset.GetString/SetXMLDecompress read: the DataTable
' written as XML with its schema, gzip-compressed.
' Start: mono DranolixServico.exe [URL [BancoDados]]; without arguments URL and BancoDados come
' from conexao.ini beside the program (URL=http://127.0.0.1:8731, BancoDados=tef.db).
Imports System.IO
Imports System.IO.Compression
Imports System.ServiceModel
Imports CentralCompumate.Net
Imports TEF.DranolixServico

Public Module ServicoDranolix
    Friend glCommander As New Commander
    Friend glConexao As New Connection
    Friend glTrava As New Object

    Public Function Main(ByVal args() As String) As Integer
        glCommander.CarregarConexao("")
        If args.Length > 0 Then glCommander.URL = args(0).TrimEnd("/"c)
        If args.Length > 1 Then glCommander.BancoDados = Path.GetFullPath(args(1))
        If glCommander.URL = "" Then
            Console.Error.WriteLine("Informe a URL (argumento ou URL= em conexao.ini), ex.: http://127.0.0.1:8731")
            Return 1
        End If
        If Not glCommander.ConectarBase(glConexao, "GERAL", "", 0, False) Then
            Console.Error.WriteLine("Não foi possível abrir o banco de dados " & glCommander.BancoDados)
            Return 1
        End If
        Dim lBinding As New BasicHttpBinding
        lBinding.MaxReceivedMessageSize = 2147483647
        lBinding.MaxBufferSize = Int32.MaxValue
        lBinding.ReaderQuotas.MaxArrayLength = Int32.MaxValue
        Dim lHost As New ServiceHost(GetType(Servico), New Uri(glCommander.URL & "/"))
        lHost.AddServiceEndpoint(GetType(IServico), lBinding, "servico.svc")
        lHost.Open()
        Console.WriteLine("Serviço em " & glCommander.URL & "/servico.svc, banco " & glCommander.BancoDados)
        Threading.Thread.Sleep(Threading.Timeout.Infinite)
        Return 0
    End Function

    ''' <summary>byTabela (its name, or "Tabela") as XML with schema, gzip-compressed.</summary>
    Friend Function Compacta(ByVal byTabela As DataTable, ByVal byNome As String) As Byte()
        byTabela.TableName = IIf(byNome = "", "Tabela", byNome)
        Using lMemoria As New MemoryStream
            Using lGz As New GZipStream(lMemoria, CompressionMode.Compress, True)
                byTabela.WriteXml(lGz, XmlWriteMode.WriteSchema)
            End Using
            Return lMemoria.ToArray
        End Using
    End Function
End Module

<ServiceBehavior(InstanceContextMode:=InstanceContextMode.PerCall, ConcurrencyMode:=ConcurrencyMode.Multiple, UseSynchronizationContext:=False)>
Public Class Servico
    Implements IServico

    Private Function Abre(ByVal bySql As String) As DataTable
        Dim lTbl As New Recordset
        SyncLock glTrava
            lTbl.Open(glConexao, bySql)
        End SyncLock
        Return lTbl.DataTable
    End Function

    Private Function Executa(ByVal bySql As String) As Long
        Dim lTbl As New Recordset
        SyncLock glTrava
            glConexao.Execute(bySql)
            lTbl.Open(glConexao, "SELECT last_insert_rowid() AS ID")
        End SyncLock
        Return CLng(lTbl.Fields("ID"))
    End Function

    Public Function OpenClient(userName As String, password As String, bykey As Integer, byGuid As Guid, bySql As String, byTable As String, byDataBase As String, byTimeOut As Integer) As Byte() Implements IServico.OpenClient
        Return Compacta(Abre(bySql), byTable)
    End Function

    ''' <summary>Rows of page byPage (from 1) of byRows rows each (0 = all); byRowCount gives the total.</summary>
    Public Function OpenClientPage(request As OpenClientPageRequest) As OpenClientPageResponse Implements IServico.OpenClientPage
        Dim lTabela As DataTable = Abre(request.bySql)
        Dim lTotal As Long = lTabela.Rows.Count
        If request.byRows > 0 Then
            Dim lPagina As DataTable = lTabela.Clone
            For Each lLinha As DataRow In lTabela.Rows.Cast(Of DataRow).Skip(CInt((Math.Max(request.byPage, 1) - 1) * request.byRows)).Take(CInt(request.byRows))
                lPagina.ImportRow(lLinha)
            Next
            lTabela = lPagina
        End If
        Return New OpenClientPageResponse(Compacta(lTabela, request.byTable), lTotal)
    End Function

    Public Sub ExecuteClient(userName As String, password As String, bykey As Integer, byGuid As Guid, bySql As String, byTable As String, byDataBase As String, byTimeOut As Integer) Implements IServico.ExecuteClient
        Executa(bySql)
    End Sub

    ''' <summary>Runs the statement and gives the row id of the last INSERT.</summary>
    Public Function ExecuteClientID(userName As String, password As String, bykey As Integer, byGuid As Guid, bySql As String, byTable As String, byDataBase As String, byTimeOut As Integer) As Long Implements IServico.ExecuteClientID
        Return Executa(bySql)
    End Function

    Public Function OpenServer(userName As String, password As String, bySql As String, byTabela As String) As Byte() Implements IServico.OpenServer
        Return Compacta(Abre(bySql), byTabela)
    End Function

    Public Sub ExecuteServer(userName As String, password As String, byComando As String) Implements IServico.ExecuteServer
        Executa(byComando)
    End Sub

    ' Server-to-server transfer and file access of the real service: not part of this stand-in.
    Public Sub PutServer(userName As String, password As String, byGuid As Guid, byKey As Integer, byRetorno() As Byte, byRowCount As Long) Implements IServico.PutServer
        Throw New NotSupportedException("PutServer não faz parte do serviço substituto.")
    End Sub

    Public Sub WriteAllBytes(userName As String, password As String, path As String, bytes() As Byte) Implements IServico.WriteAllBytes
        Throw New NotSupportedException("WriteAllBytes não faz parte do serviço substituto.")
    End Sub

    Public Function ReadAllBytes(userName As String, password As String, path As String) As Byte() Implements IServico.ReadAllBytes
        Throw New NotSupportedException("ReadAllBytes não faz parte do serviço substituto.")
    End Function

    ' The Task twins of the contract answer with the same work.
    Public Function OpenClientPageAsync(request As OpenClientPageRequest) As Task(Of OpenClientPageResponse) Implements IServico.OpenClientPageAsync
        Return Task.FromResult(OpenClientPage(request))
    End Function

    Public Function OpenClientAsync(userName As String, password As String, bykey As Integer, byGuid As Guid, bySql As String, byTable As String, byDataBase As String, byTimeOut As Integer) As Task(Of Byte()) Implements IServico.OpenClientAsync
        Return Task.FromResult(OpenClient(userName, password, bykey, byGuid, bySql, byTable, byDataBase, byTimeOut))
    End Function

    Public Function ExecuteClientAsync(userName As String, password As String, bykey As Integer, byGuid As Guid, bySql As String, byTable As String, byDataBase As String, byTimeOut As Integer) As Task Implements IServico.ExecuteClientAsync
        Return Task.FromResult(ExecuteClientID(userName, password, bykey, byGuid, bySql, byTable, byDataBase, byTimeOut))
    End Function

    Public Function ExecuteClientIDAsync(userName As String, password As String, bykey As Integer, byGuid As Guid, bySql As String, byTable As String, byDataBase As String, byTimeOut As Integer) As Task(Of Long) Implements IServico.ExecuteClientIDAsync
        Return Task.FromResult(ExecuteClientID(userName, password, bykey, byGuid, bySql, byTable, byDataBase, byTimeOut))
    End Function

    Public Function OpenServerAsync(userName As String, password As String, bySql As String, byTabela As String) As Task(Of Byte()) Implements IServico.OpenServerAsync
        Return Task.FromResult(OpenServer(userName, password, bySql, byTabela))
    End Function

    Public Function ExecuteServerAsync(userName As String, password As String, byComando As String) As Task Implements IServico.ExecuteServerAsync
        Return Task.FromResult(Executa(byComando))
    End Function

    Public Function PutServerAsync(userName As String, password As String, byGuid As Guid, byKey As Integer, byRetorno() As Byte, byRowCount As Long) As Task Implements IServico.PutServerAsync
        Return Task.Run(Sub() PutServer(userName, password, byGuid, byKey, byRetorno, byRowCount))
    End Function

    Public Function WriteAllBytesAsync(userName As String, password As String, path As String, bytes() As Byte) As Task Implements IServico.WriteAllBytesAsync
        Return Task.Run(Sub() WriteAllBytes(userName, password, path, bytes))
    End Function

    Public Function ReadAllBytesAsync(userName As String, password As String, path As String) As Task(Of Byte()) Implements IServico.ReadAllBytesAsync
        Return Task.Run(Function() ReadAllBytes(userName, password, path))
    End Function
End Class
