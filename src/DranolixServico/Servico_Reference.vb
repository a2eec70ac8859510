Option Strict On
Option Explicit On

Namespace DranolixServico
    
    ''' <summary>
    ''' Message contract for the paged query. IsWrapped makes the eleven members travel inside one
    ''' OpenClientPage element, in the sequence fixed by each Order value. The names, namespace and
    ''' order must match the service's contract for it to read them.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"), _
     System.ServiceModel.MessageContractAttribute(WrapperName:="OpenClientPage", WrapperNamespace:="http://tempuri.org/", IsWrapped:=true)> _
    Public Class OpenClientPageRequest
        
        ''' <summary>
        ''' Credentials come first, as in every other operation of this client.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://tempuri.org/", Order:=0)> _
        Public userName As String
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://tempuri.org/", Order:=1)> _
        Public password As String
        
        ''' <summary>
        ''' Conexao sends 0 for this argument in its ExecuteClient and ExecuteClientID calls.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://tempuri.org/", Order:=2)> _
        Public bykey As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://tempuri.org/", Order:=3)> _
        Public byGuid As System.Guid
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://tempuri.org/", Order:=4)> _
        Public bySql As String
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://tempuri.org/", Order:=5)> _
        Public byTable As String
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://tempuri.org/", Order:=6)> _
        Public byDataBase As String
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://tempuri.org/", Order:=7)> _
        Public byTimeOut As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://tempuri.org/", Order:=8)> _
        Public byPage As Long
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://tempuri.org/", Order:=9)> _
        Public byRows As Long
        
        ''' <summary>
        ''' byRowCount is sent in the request and also returned in the response, so the flat
        ''' OpenClientPage wrapper treats it as an in/out argument.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://tempuri.org/", Order:=10)> _
        Public byRowCount As Long
        
        ''' <summary>
        ''' Used by the OpenClientPage wrapper, which sets each member after construction.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Sets all eleven members in contract order; no argument is checked.
        ''' </summary>
        Public Sub New(ByVal userName As String, ByVal password As String, ByVal bykey As Integer, ByVal byGuid As System.Guid, ByVal bySql As String, ByVal byTable As String, ByVal byDataBase As String, ByVal byTimeOut As Integer, ByVal byPage As Long, ByVal byRows As Long, ByVal byRowCount As Long)
            MyBase.New
            Me.userName = userName
            Me.password = password
            Me.bykey = bykey
            Me.byGuid = byGuid
            Me.bySql = bySql
            Me.byTable = byTable
            Me.byDataBase = byDataBase
            Me.byTimeOut = byTimeOut
            Me.byPage = byPage
            Me.byRows = byRows
            Me.byRowCount = byRowCount
        End Sub
    End Class
    
    ''' <summary>
    ''' Response contract wrapped in OpenClientPageResponse: the result bytes first, then the row
    ''' count.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"), _
     System.ServiceModel.MessageContractAttribute(WrapperName:="OpenClientPageResponse", WrapperNamespace:="http://tempuri.org/", IsWrapped:=true)> _
    Public Class OpenClientPageResponse
        
        ''' <summary>
        ''' Returned unchanged to the caller by the flat OpenClientPage wrapper.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://tempuri.org/", Order:=0)> _
        Public OpenClientPageResult() As Byte
        
        ''' <summary>
        ''' Copied into the caller's ByRef byRowCount by the flat OpenClientPage wrapper.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://tempuri.org/", Order:=1)> _
        Public byRowCount As Long
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal OpenClientPageResult() As Byte, ByVal byRowCount As Long)
            MyBase.New
            Me.OpenClientPageResult = OpenClientPageResult
            Me.byRowCount = byRowCount
        End Sub
    End Class
    
    ''' <summary>
    ''' Client for IServico. Every method forwards to the channel that ClientBase builds from the
    ''' binding and address given at construction, and each synchronous IServico operation has a
    ''' Task-returning twin. DebuggerStepThrough makes the debugger step over these forwarding
    ''' calls.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")> _
    Public Class ServicoClient
        Inherits System.ServiceModel.ClientBase(Of IServico)
        Implements IServico
        
        ''' <summary>
        ''' Reads the IServico endpoint from the application configuration file. Conexao.Conecta
        ''' uses this constructor before CarregarURL supplies an explicit binding and address.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal endpointConfigurationName As String)
            MyBase.New(endpointConfigurationName)
        End Sub
        
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As String)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' CarregarURL uses this constructor, so that path needs no endpoint entry in the
        ''' configuration file.
        ''' </summary>
        Public Sub New(ByVal binding As System.ServiceModel.Channels.Binding, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(binding, remoteAddress)
        End Sub
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)> _
        Public Function OpenClientPage(ByVal request As OpenClientPageRequest) As OpenClientPageResponse Implements IServico.OpenClientPage
            Return MyBase.Channel.OpenClientPage(request)
        End Function
        
        ''' <summary>
        ''' Packs the eleven arguments into an OpenClientPageRequest and sends it through the
        ''' IServico method above. It then writes the returned row count back into byRowCount and
        ''' returns only the byte result.
        ''' </summary>
        Public Function OpenClientPage(ByVal userName As String, ByVal password As String, ByVal bykey As Integer, ByVal byGuid As System.Guid, ByVal bySql As String, ByVal byTable As String, ByVal byDataBase As String, ByVal byTimeOut As Integer, ByVal byPage As Long, ByVal byRows As Long, ByRef byRowCount As Long) As Byte()
            Dim inValue As OpenClientPageRequest = New OpenClientPageRequest()
            inValue.userName = userName
            inValue.password = password
            inValue.bykey = bykey
            inValue.byGuid = byGuid
            inValue.bySql = bySql
            inValue.byTable = byTable
            inValue.byDataBase = byDataBase
            inValue.byTimeOut = byTimeOut
            inValue.byPage = byPage
            inValue.byRows = byRows
            inValue.byRowCount = byRowCount
            ' The cast selects the interface method that takes the contract, since this class also
            ' has this overload with the flat argument list.
            Dim retVal As OpenClientPageResponse = CType(Me, IServico).OpenClientPage(inValue)
            byRowCount = retVal.byRowCount
            Return retVal.OpenClientPageResult
        End Function
        
        ''' <summary>
        ''' Task-based form of the contract call; the caller reads byRowCount from the completed
        ''' response instead of a ByRef argument.
        ''' </summary>
        Public Function OpenClientPageAsync(ByVal request As OpenClientPageRequest) As System.Threading.Tasks.Task(Of OpenClientPageResponse) Implements IServico.OpenClientPageAsync
            Return MyBase.Channel.OpenClientPageAsync(request)
        End Function
        
        ''' <summary>
        ''' Unpaged query: the same eight leading arguments as OpenClientPage without the page
        ''' fields, returning the result bytes directly.
        ''' </summary>
        Public Function OpenClient(ByVal userName As String, ByVal password As String, ByVal bykey As Integer, ByVal byGuid As System.Guid, ByVal bySql As String, ByVal byTable As String, ByVal byDataBase As String, ByVal byTimeOut As Integer) As Byte() Implements IServico.OpenClient
            Return MyBase.Channel.OpenClient(userName, password, bykey, byGuid, bySql, byTable, byDataBase, byTimeOut)
        End Function
        
        Public Function OpenClientAsync(ByVal userName As String, ByVal password As String, ByVal bykey As Integer, ByVal byGuid As System.Guid, ByVal bySql As String, ByVal byTable As String, ByVal byDataBase As String, ByVal byTimeOut As Integer) As System.Threading.Tasks.Task(Of Byte()) Implements IServico.OpenClientAsync
            Return MyBase.Channel.OpenClientAsync(userName, password, bykey, byGuid, bySql, byTable, byDataBase, byTimeOut)
        End Function
        
        ''' <summary>
        ''' Command with no return value. Conexao.ExecuteService calls it with an empty byTable and
        ''' a timeout of 0.
        ''' </summary>
        Public Sub ExecuteClient(ByVal userName As String, ByVal password As String, ByVal bykey As Integer, ByVal byGuid As System.Guid, ByVal bySql As String, ByVal byTable As String, ByVal byDataBase As String, ByVal byTimeOut As Integer) Implements IServico.ExecuteClient
            MyBase.Channel.ExecuteClient(userName, password, bykey, byGuid, bySql, byTable, byDataBase, byTimeOut)
        End Sub
        
        Public Function ExecuteClientAsync(ByVal userName As String, ByVal password As String, ByVal bykey As Integer, ByVal byGuid As System.Guid, ByVal bySql As String, ByVal byTable As String, ByVal byDataBase As String, ByVal byTimeOut As Integer) As System.Threading.Tasks.Task Implements IServico.ExecuteClientAsync
            Return MyBase.Channel.ExecuteClientAsync(userName, password, bykey, byGuid, bySql, byTable, byDataBase, byTimeOut)
        End Function
        
        ''' <summary>
        ''' Same arguments as ExecuteClient, but returns a Long. Conexao.ExecuteServiceID passes
        ''' this value on, or returns 0 when the call throws.
        ''' </summary>
        Public Function ExecuteClientID(ByVal userName As String, ByVal password As String, ByVal bykey As Integer, ByVal byGuid As System.Guid, ByVal bySql As String, ByVal byTable As String, ByVal byDataBase As String, ByVal byTimeOut As Integer) As Long Implements IServico.ExecuteClientID
            Return MyBase.Channel.ExecuteClientID(userName, password, bykey, byGuid, bySql, byTable, byDataBase, byTimeOut)
        End Function
        
        Public Function ExecuteClientIDAsync(ByVal userName As String, ByVal password As String, ByVal bykey As Integer, ByVal byGuid As System.Guid, ByVal bySql As String, ByVal byTable As String, ByVal byDataBase As String, ByVal byTimeOut As Integer) As System.Threading.Tasks.Task(Of Long) Implements IServico.ExecuteClientIDAsync
            Return MyBase.Channel.ExecuteClientIDAsync(userName, password, bykey, byGuid, bySql, byTable, byDataBase, byTimeOut)
        End Function
        
        ''' <summary>
        ''' Unlike the client operations, the server operations take only credentials and their own
        ''' arguments, with no key, guid or database.
        ''' </summary>
        Public Function OpenServer(ByVal userName As String, ByVal password As String, ByVal bySql As String, ByVal byTabela As String) As Byte() Implements IServico.OpenServer
            Return MyBase.Channel.OpenServer(userName, password, bySql, byTabela)
        End Function
        
        Public Function OpenServerAsync(ByVal userName As String, ByVal password As String, ByVal bySql As String, ByVal byTabela As String) As System.Threading.Tasks.Task(Of Byte()) Implements IServico.OpenServerAsync
            Return MyBase.Channel.OpenServerAsync(userName, password, bySql, byTabela)
        End Function
        
        ''' <summary>
        ''' Sends a byte payload with its row count, identified by byGuid and byKey, and returns
        ''' nothing.
        ''' </summary>
        Public Sub PutServer(ByVal userName As String, ByVal password As String, ByVal byGuid As System.Guid, ByVal byKey As Integer, ByVal byRetorno() As Byte, ByVal byRowCount As Long) Implements IServico.PutServer
            MyBase.Channel.PutServer(userName, password, byGuid, byKey, byRetorno, byRowCount)
        End Sub
        
        Public Function PutServerAsync(ByVal userName As String, ByVal password As String, ByVal byGuid As System.Guid, ByVal byKey As Integer, ByVal byRetorno() As Byte, ByVal byRowCount As Long) As System.Threading.Tasks.Task Implements IServico.PutServerAsync
            Return MyBase.Channel.PutServerAsync(userName, password, byGuid, byKey, byRetorno, byRowCount)
        End Function
        
        Public Sub ExecuteServer(ByVal userName As String, ByVal password As String, ByVal byComando As String) Implements IServico.ExecuteServer
            MyBase.Channel.ExecuteServer(userName, password, byComando)
        End Sub
        
        Public Function ExecuteServerAsync(ByVal userName As String, ByVal password As String, ByVal byComando As String) As System.Threading.Tasks.Task Implements IServico.ExecuteServerAsync
            Return MyBase.Channel.ExecuteServerAsync(userName, password, byComando)
        End Function
        
        ''' <summary>
        ''' The file operations send and receive whole byte arrays in one message, so their size is
        ''' bounded by the binding quotas that CarregarURL raises.
        ''' </summary>
        Public Sub WriteAllBytes(ByVal userName As String, ByVal password As String, ByVal path As String, ByVal bytes() As Byte) Implements IServico.WriteAllBytes
            MyBase.Channel.WriteAllBytes(userName, password, path, bytes)
        End Sub
        
        Public Function WriteAllBytesAsync(ByVal userName As String, ByVal password As String, ByVal path As String, ByVal bytes() As Byte) As System.Threading.Tasks.Task Implements IServico.WriteAllBytesAsync
            Return MyBase.Channel.WriteAllBytesAsync(userName, password, path, bytes)
        End Function
        
        Public Function ReadAllBytes(ByVal userName As String, ByVal password As String, ByVal path As String) As Byte() Implements IServico.ReadAllBytes
            Return MyBase.Channel.ReadAllBytes(userName, password, path)
        End Function
        
        ''' <summary>
        ''' Task form of ReadAllBytes, passing the same three arguments to the channel.
        ''' </summary>
        Public Function ReadAllBytesAsync(ByVal userName As String, ByVal password As String, ByVal path As String) As System.Threading.Tasks.Task(Of Byte()) Implements IServico.ReadAllBytesAsync
            Return MyBase.Channel.ReadAllBytesAsync(userName, password, path)
        End Function
    End Class
    
End Namespace
