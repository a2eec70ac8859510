Option Strict On
Option Explicit On

Namespace DranolixServico
    
    ''' <summary>
    ''' ConfigurationName is the contract name that a client endpoint in the application's
    ''' configuration must give to be used for this interface. Each operation below comes in a
    ''' blocking form and a Task form.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"), _
     System.ServiceModel.ServiceContractAttribute(ConfigurationName:="DranolixServico.IServico")> _
    Public Interface IServico
        
        'CODEGEN: Generating message contract since the operation OpenClientPage has multiple return values.
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IServico/OpenClientPage", ReplyAction:="http://tempuri.org/IServico/OpenClientPageResponse")>  _
        Function OpenClientPage(ByVal request As DranolixServico.OpenClientPageRequest) As DranolixServico.OpenClientPageResponse
        
        ''' <summary>
        ''' It has the same Action and ReplyAction as OpenClientPage, so WCF treats both as one
        ''' operation and the service sees no difference. The caller only chooses between blocking
        ''' and awaiting.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IServico/OpenClientPage", ReplyAction:="http://tempuri.org/IServico/OpenClientPageResponse")>  _
        Function OpenClientPageAsync(ByVal request As DranolixServico.OpenClientPageRequest) As System.Threading.Tasks.Task(Of DranolixServico.OpenClientPageResponse)
        
        ''' <summary>
        ''' Every operation takes userName and password as its first two parameters. The parameter
        ''' names become element names in the message, so renaming one breaks the match with the
        ''' service even when the order stays the same.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IServico/OpenClient", ReplyAction:="http://tempuri.org/IServico/OpenClientResponse")>  _
        Function OpenClient(ByVal userName As String, ByVal password As String, ByVal bykey As Integer, ByVal byGuid As System.Guid, ByVal bySql As String, ByVal byTable As String, ByVal byDataBase As String, ByVal byTimeOut As Integer) As Byte()
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IServico/OpenClient", ReplyAction:="http://tempuri.org/IServico/OpenClientResponse")>  _
        Function OpenClientAsync(ByVal userName As String, ByVal password As String, ByVal bykey As Integer, ByVal byGuid As System.Guid, ByVal bySql As String, ByVal byTable As String, ByVal byDataBase As String, ByVal byTimeOut As Integer) As System.Threading.Tasks.Task(Of Byte())
        
        ''' <summary>
        ''' Without IsOneWay this is still request-reply: the call waits for the service's reply,
        ''' and a fault comes back as an exception.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IServico/ExecuteClient", ReplyAction:="http://tempuri.org/IServico/ExecuteClientResponse")>  _
        Sub ExecuteClient(ByVal userName As String, ByVal password As String, ByVal bykey As Integer, ByVal byGuid As System.Guid, ByVal bySql As String, ByVal byTable As String, ByVal byDataBase As String, ByVal byTimeOut As Integer)
        
        ''' <summary>
        ''' The same operation as ExecuteClient. The returned Task finishes when the reply arrives.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IServico/ExecuteClient", ReplyAction:="http://tempuri.org/IServico/ExecuteClientResponse")>  _
        Function ExecuteClientAsync(ByVal userName As String, ByVal password As String, ByVal bykey As Integer, ByVal byGuid As System.Guid, ByVal bySql As String, ByVal byTable As String, ByVal byDataBase As String, ByVal byTimeOut As Integer) As System.Threading.Tasks.Task
        
        ''' <summary>
        ''' Takes exactly the same parameters as ExecuteClient but returns a Long.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IServico/ExecuteClientID", ReplyAction:="http://tempuri.org/IServico/ExecuteClientIDResponse")>  _
        Function ExecuteClientID(ByVal userName As String, ByVal password As String, ByVal bykey As Integer, ByVal byGuid As System.Guid, ByVal bySql As String, ByVal byTable As String, ByVal byDataBase As String, ByVal byTimeOut As Integer) As Long
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IServico/ExecuteClientID", ReplyAction:="http://tempuri.org/IServico/ExecuteClientIDResponse")>  _
        Function ExecuteClientIDAsync(ByVal userName As String, ByVal password As String, ByVal bykey As Integer, ByVal byGuid As System.Guid, ByVal bySql As String, ByVal byTable As String, ByVal byDataBase As String, ByVal byTimeOut As Integer) As System.Threading.Tasks.Task(Of Long)
        
        ''' <summary>
        ''' Takes only the credentials, a SQL text and a table name, without the key, Guid, database
        ''' or timeout of the client calls.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IServico/OpenServer", ReplyAction:="http://tempuri.org/IServico/OpenServerResponse")>  _
        Function OpenServer(ByVal userName As String, ByVal password As String, ByVal bySql As String, ByVal byTabela As String) As Byte()
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IServico/OpenServer", ReplyAction:="http://tempuri.org/IServico/OpenServerResponse")>  _
        Function OpenServerAsync(ByVal userName As String, ByVal password As String, ByVal bySql As String, ByVal byTabela As String) As System.Threading.Tasks.Task(Of Byte())
        
        ''' <summary>
        ''' Carries the same Guid and integer key as the client calls, plus a byte array and a row
        ''' count.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IServico/PutServer", ReplyAction:="http://tempuri.org/IServico/PutServerResponse")>  _
        Sub PutServer(ByVal userName As String, ByVal password As String, ByVal byGuid As System.Guid, ByVal byKey As Integer, ByVal byRetorno() As Byte, ByVal byRowCount As Long)
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IServico/PutServer", ReplyAction:="http://tempuri.org/IServico/PutServerResponse")>  _
        Function PutServerAsync(ByVal userName As String, ByVal password As String, ByVal byGuid As System.Guid, ByVal byKey As Integer, ByVal byRetorno() As Byte, ByVal byRowCount As Long) As System.Threading.Tasks.Task
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IServico/ExecuteServer", ReplyAction:="http://tempuri.org/IServico/ExecuteServerResponse")>  _
        Sub ExecuteServer(ByVal userName As String, ByVal password As String, ByVal byComando As String)
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IServico/ExecuteServer", ReplyAction:="http://tempuri.org/IServico/ExecuteServerResponse")>  _
        Function ExecuteServerAsync(ByVal userName As String, ByVal password As String, ByVal byComando As String) As System.Threading.Tasks.Task
        
        ''' <summary>
        ''' The whole byte array travels in one message, so the binding's message size limits bound
        ''' how large it can be.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IServico/WriteAllBytes", ReplyAction:="http://tempuri.org/IServico/WriteAllBytesResponse")>  _
        Sub WriteAllBytes(ByVal userName As String, ByVal password As String, ByVal path As String, ByVal bytes() As Byte)
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IServico/WriteAllBytes", ReplyAction:="http://tempuri.org/IServico/WriteAllBytesResponse")>  _
        Function WriteAllBytesAsync(ByVal userName As String, ByVal password As String, ByVal path As String, ByVal bytes() As Byte) As System.Threading.Tasks.Task
        
        ''' <summary>
        ''' Like WriteAllBytes, the file content is returned in a single message.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IServico/ReadAllBytes", ReplyAction:="http://tempuri.org/IServico/ReadAllBytesResponse")>  _
        Function ReadAllBytes(ByVal userName As String, ByVal password As String, ByVal path As String) As Byte()
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IServico/ReadAllBytes", ReplyAction:="http://tempuri.org/IServico/ReadAllBytesResponse")>  _
        Function ReadAllBytesAsync(ByVal userName As String, ByVal password As String, ByVal path As String) As System.Threading.Tasks.Task(Of Byte())
        
    End Interface
    
    ''' <summary>
    ''' Combining the contract with IClientChannel lets a channel made by a ChannelFactory be called
    ''' through the contract and also be opened, closed or aborted.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")> _
    Public Interface IServicoChannel
        Inherits DranolixServico.IServico, System.ServiceModel.IClientChannel
    End Interface
    
End Namespace
