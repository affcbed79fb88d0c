' Declares the duplex WCF contract pair the client uses to reach the attach service.
' IAttachService lists the operations the client calls on the server. IAttachServiceCallback lists
' the one-way messages the server sends back over the same session. Session mode is Required and
' the callback contract is tied to the service contract, so a proxy needs a session-capable duplex
' binding and a client object implementing IAttachServiceCallback. Connect returns a string, and
' most later operations take an appToken string, so Connect normally comes first and Disconnect
' last.
Imports TELTANORSystem.WCFServices.Services.IAttachService
Imports TELTANORSystem.WCFServices.Services.AttachmentObjects

Namespace TELTANORAttachService

    ''' <summary>
    ''' Defines callback methods implemented on the client.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")> _
    Public Interface IAttachServiceCallback

        ''' <summary>
        ''' One-way callback: the server does not wait for the client to handle it, and an exception
        ''' thrown in the client's handler does not travel back to the server.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(IsOneWay:=True, Action:="http://tempuri.org/IAttachService/SendMessageToClient")> _
        Sub SendMessageToClient(ByVal msg As String)

        ''' <summary>
        ''' Arrives on the callback channel, so the client only receives it while its session with
        ''' the service is open; both the token and the socket handle come as plain strings.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(IsOneWay:=True, Action:="http://tempuri.org/IAttachService/SocketConnected")> _
        Sub SocketConnected(ByVal appToken As String, ByVal socketHandle As String)

        ''' <summary>
        ''' The packet is carried as a String, not as bytes, so any binary content has to be
        ''' text-encoded by the sender before it can travel through this call.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(IsOneWay:=True, Action:="http://tempuri.org/IAttachService/SocketDataReceived")> _
        Sub SocketDataReceived(ByVal handle As String, ByVal packet As String)

    End Interface

    ''' <summary>
    ''' Defines service methods implemented on the server.
    ''' </summary>
    <System.ServiceModel.ServiceContractAttribute(ConfigurationName:="TELTANORAttachService.IAttachService", SessionMode:=System.ServiceModel.SessionMode.Required, CallbackContract:=GetType(IAttachServiceCallback)), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")> _
    Public Interface IAttachService

        ''' <summary>
        ''' Request-reply: the caller blocks until the server returns a string. Because the contract
        ''' requires a session, this call also runs on the session that the later calls share.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IAttachService/Connect", ReplyAction:="http://tempuri.org/IAttachService/ConnectResponse")> _
        Function Connect(ByVal appName As String) As String

        ''' <summary>
        ''' One-way, so the client gets no confirmation and no fault if the server fails while
        ''' handling it.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(IsOneWay:=True, Action:="http://tempuri.org/IAttachService/Disconnect")> _
        Sub Disconnect(ByVal appToken As String)

        <System.ServiceModel.OperationContractAttribute(IsOneWay:=True, Action:="http://tempuri.org/IAttachService/TestPing")> _
        Sub TestPing(ByVal appToken As String)

        <System.ServiceModel.OperationContractAttribute(IsOneWay:=True, Action:="http://tempuri.org/IAttachService/LogApplicationMessage")> _
        Sub LogApplicationMessage(ByVal appToken As String, ByVal msg As String)

        <System.ServiceModel.OperationContractAttribute(IsOneWay:=True, Action:="http://tempuri.org/IAttachService/SendMessageToApp")> _
        Sub SendMessageToApp(ByVal appTokenFrom As String, ByVal appTokenTo As String, ByVal msg As String)

        ''' <summary>
        ''' Request-reply returning a string array; a caller should handle both an empty array and
        ''' Nothing, since either can come back through serialization.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IAttachService/GetLogs", ReplyAction:="http://tempuri.org/IAttachService/GetLogsResponse")> _
        Function GetLogs(ByVal appToken As String) As String()

        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IAttachService/GetMessagesForApp", ReplyAction:="http://tempuri.org/IAttachService/GetMessagesForAppResponse")> _
        Function GetMessagesForApp(ByVal appToken As String) As String()

        <System.ServiceModel.OperationContractAttribute(IsOneWay:=True, Action:="http://tempuri.org/IAttachService/ClearLogs")> _
        Sub ClearLogs(ByVal appToken As String)

        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IAttachService/GetActiveClients", ReplyAction:="http://tempuri.org/IAttachService/GetActiveClientsResponse")> _
        Function GetActiveClients(ByVal appToken As String) As String()

        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IAttachService/GetAppNameFromToken", ReplyAction:="http://tempuri.org/IAttachService/GetAppNameFromTokenResponse")> _
        Function GetAppNameFromToken(ByVal appToken As String) As String

        ''' <summary>
        ''' Fire-and-forget: the selectors go out as two enums and four strings, but nothing is
        ''' returned to this call, so the caller cannot see a result or an error here.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(IsOneWay:=True, Action:="http://tempuri.org/IAttachService/GetAttachment")> _
        Sub GetAttachment(ByVal appTokenFrom As String, ByVal appID As TELTANORSystem.WCFServices.Services.IAttachService.AttachmentAppID, ByVal docType As TELTANORSystem.WCFServices.Services.IAttachService.AttachmentDocType, ByVal key As String, ByVal dist As String, ByVal FY As String)

        <System.ServiceModel.OperationContractAttribute(IsOneWay:=True, Action:="http://tempuri.org/IAttachService/GetAttachmentSuperUser")> _
        Sub GetAttachmentSuperUser(ByVal appToken As String)

        ''' <summary>
        ''' Unlike most of its neighbours this operation takes no appToken, only the info object.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(IsOneWay:=True, Action:="http://tempuri.org/IAttachService/SetGlobalSocketInfo")> _
        Sub SetGlobalSocketInfo(ByVal info As TELTANORSystem.WCFServices.Services.IAttachService.GlobalSocketInfo)

        ''' <summary>
        ''' The returned GlobalSocketInfo is deserialized into a new object, so changing it on the
        ''' client does not change the server's data; SetGlobalSocketInfo is the call that sends
        ''' data the other way.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IAttachService/GetGlobalSocketInfo", ReplyAction:="http://tempuri.org/IAttachService/GetGlobalSocketInfoResponse")> _
        Function GetGlobalSocketInfo(ByVal appToken As String) As TELTANORSystem.WCFServices.Services.IAttachService.GlobalSocketInfo

        ''' <summary>
        ''' The server type and server name are enum values from the shared namespace, so client and
        ''' server must use the same enum definitions for the numbers to map to the same members.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(IsOneWay:=True, Action:="http://tempuri.org/IAttachService/CreateSocket")> _
        Sub CreateSocket(ByVal appToken As String, ByVal serverType As TELTANORSystem.WCFServices.Services.IAttachService.ServerType, ByVal serverName As TELTANORSystem.WCFServices.Services.IAttachService.ServerNames, ByVal msg As String)

        <System.ServiceModel.OperationContractAttribute(IsOneWay:=True, Action:="http://tempuri.org/IAttachService/SubscribeClient")> _
        Sub SubscribeClient(ByVal appToken As String)

        <System.ServiceModel.OperationContractAttribute(IsOneWay:=True, Action:="http://tempuri.org/IAttachService/TriggerSocketcallback")> _
        Sub TriggerSocketcallback(ByVal appToken As String, ByVal msg As String)

        ''' <summary>
        ''' Request-reply lookup of one string for a key, sent together with the caller's appToken.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IAttachService/GetUsersec", ReplyAction:="http://tempuri.org/IAttachService/GetUsersecResponse")> _
        Function GetUsersec(ByVal appToken As String, ByVal usersecKey As String) As String

        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IAttachService/GetTELTANORPathDataQCCUser", ReplyAction:="http://tempuri.org/IAttachService/GetTELTANORPathDataQCCUserResponse")> _
        Function GetTELTANORPathDataQCCUser(ByVal appToken As String) As String

        ''' <summary>
        ''' Each attachment command sends a data object and returns a new object of the same type,
        ''' so results must be read from the returned value; the object that was passed in is not
        ''' updated.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IAttachService/SendLookupCommand", ReplyAction:="http://tempuri.org/IAttachService/SendLookupCommandResponse")> _
        Function SendLookupCommand(ByVal holdAttachLookupData As TELTANORSystem.WCFServices.Services.AttachmentObjects.AttachmentLookupData) As TELTANORSystem.WCFServices.Services.AttachmentObjects.AttachmentLookupData

        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IAttachService/RetrieveFileCommand", ReplyAction:="http://tempuri.org/IAttachService/RetrieveFileCommandResponse")> _
        Function RetrieveFileCommand(ByVal holdAttachRetrieveFileData As TELTANORSystem.WCFServices.Services.AttachmentObjects.AttachmentsRetrieveFileData) As TELTANORSystem.WCFServices.Services.AttachmentObjects.AttachmentsRetrieveFileData

        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IAttachService/UpdateFileCommand", ReplyAction:="http://tempuri.org/IAttachService/UpdateFileCommandResponse")> _
        Function UpdateFileCommand(ByVal holdUploadFileData As TELTANORSystem.WCFServices.Services.AttachmentObjects.AttachmentsUploadFileData) As TELTANORSystem.WCFServices.Services.AttachmentObjects.AttachmentsUploadFileData

        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IAttachService/DeleteFileCommand", ReplyAction:="http://tempuri.org/IAttachService/DeleteFileCommandResponse")> _
        Function DeleteFileCommand(ByVal holdDeleteFileData As TELTANORSystem.WCFServices.Services.AttachmentObjects.AttachmentsDeleteFileData) As TELTANORSystem.WCFServices.Services.AttachmentObjects.AttachmentsDeleteFileData

        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IAttachService/UpdateURLCommand", ReplyAction:="http://tempuri.org/IAttachService/UpdateURLCommandResponse")> _
        Function UpdateURLCommand(ByVal holdUpdateURLData As TELTANORSystem.WCFServices.Services.AttachmentObjects.AttachmentsUpdateURLData) As TELTANORSystem.WCFServices.Services.AttachmentObjects.AttachmentsUpdateURLData

        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IAttachService/UpdateDescCommand", ReplyAction:="http://tempuri.org/IAttachService/UpdateDescCommandResponse")> _
        Function UpdateDescCommand(ByVal holdUpdateDescData As TELTANORSystem.WCFServices.Services.AttachmentObjects.AttachmentsUpdateDescData) As TELTANORSystem.WCFServices.Services.AttachmentObjects.AttachmentsUpdateDescData

        ''' <summary>
        ''' Takes only a district value and no appToken.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IAttachService/CurrentPerpayDistRecordName", ReplyAction:="http://tempuri.org/IAttachService/CurrentPerpayDistRecordNameResponse")> _
        Function CurrentPerpayDistRecordName(ByVal Dist As String) As String

        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IAttachService/CurrentGLDSYSDistRecordName", ReplyAction:="http://tempuri.org/IAttachService/CurrentGLDSYSDistRecordNameResponse")> _
        Function CurrentGLDSYSDistRecordName(ByVal Dist As String, ByVal Year As String) As String

        ''' <summary>
        ''' Restore and Store take no arguments and are one-way, so the caller cannot tell when, or
        ''' whether, the server finished.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(IsOneWay:=True, Action:="http://tempuri.org/IAttachService/RestoreMasterfileDataCache")> _
        Sub RestoreMasterfileDataCache()

        <System.ServiceModel.OperationContractAttribute(IsOneWay:=True, Action:="http://tempuri.org/IAttachService/StoreMasterfileDataCache")> _
        Sub StoreMasterfileDataCache()

    End Interface

End Namespace
