Imports System.ServiceModel
Imports TELTANORSystem.TELTANORNetBase
Imports TELTANORSystem.WCFServices.Services.AttachmentObjects
Imports VelleRel.TELTANORAttachService

''' <summary>
''' The client of the attachment service. The channel comes from the client endpoint in App.config
''' and is opened on first use, when Connect hands over the token the other calls take. The
''' instance is the callback side of the contract, and what it receives goes into the WCF log.
''' </summary>
Public NotInheritable Class ServiceProxy
    Implements IAttachServiceCallback

    ''' <summary>
    ''' Must match the name of a client endpoint in the configuration file. The DuplexChannelFactory
    ''' constructor looks up the address, binding and contract by this name.
    ''' </summary>
    Private Const EndpointName As String = "TELTANORAttachService"

    ''' <summary>
    ''' Service sets these three shared fields together and DisconnectService clears them together,
    ''' so every caller in the process shares one channel and one token.
    ''' </summary>
    Private Shared _Factory As DuplexChannelFactory(Of IAttachService)
    Private Shared _Service As IAttachService
    Private Shared _AppToken As String

    ''' <summary>
    ''' Private, so the only instance is the callback object that Service wraps in an
    ''' InstanceContext.
    ''' </summary>
    Private Sub New()
    End Sub

    Private Shared ReadOnly Property Service() As IAttachService
        Get
            ' The factory and channel are built on first access. Every later call reuses them
            ' until DisconnectService sets _Service back to Nothing.
            If _Service Is Nothing Then
                _Factory = New DuplexChannelFactory(Of IAttachService)(New InstanceContext(New ServiceProxy), EndpointName)
                _Service = _Factory.CreateChannel()
                ' Connect runs before the getter returns. In a call such as
                ' Service.GetUsersec(_AppToken, key), VB evaluates Service before the arguments,
                ' so _AppToken is already set even on the very first call.
                _AppToken = _Service.Connect(My.Application.Info.AssemblyName)
            End If
            Return _Service
        End Get
    End Property

#Region " Global Info "

    ''' <summary>
    ''' Puts the user's year, district number and data folder into TELTANORNetBase.
    ''' </summary>
    Public Shared Sub PushGlobalInfoToNetBase()
        Dim info As TELTANORSystem.WCFServices.Services.IAttachService.GlobalSocketInfo = Service.GetGlobalSocketInfo(_AppToken)
        TELTANORClass.UserYear = info.UserYear
        TELTANORClass.UserDiNo = info.UserDiNo
        ' Runs after the year and district number are stored, and makes a second service call on
        ' the same channel.
        TELTANORGlobal.TELTANORPathDataQCCUser = GetTELTANORPathDataQCCUser()
    End Sub

    Public Shared Function GetTELTANORPathDataQCCUser() As String
        Return Service.GetTELTANORPathDataQCCUser(_AppToken)
    End Function

    Public Shared Function GetUsersec(ByVal usersecKey As String) As String
        Return Service.GetUsersec(_AppToken, usersecKey)
    End Function

    Public Shared Function CurrentPerpayDistRecordName(ByVal Dist As String) As String
        ' These two record-name calls pass no token, but they still go through Service, so they
        ' open the connection if none is open.
        Return Service.CurrentPerpayDistRecordName(Dist)
    End Function

    Public Shared Function CurrentGLDSYSDistRecordName(ByVal Dist As String, ByVal Year As String) As String
        Return Service.CurrentGLDSYSDistRecordName(Dist, Year)
    End Function

#End Region

#Region " Attachment Commands "

    Public Shared Function SendLookupCommand(ByVal holdAttachLookupData As AttachmentLookupData) As AttachmentLookupData
        ' The reply comes back over the channel as a new object. The fields the service fills are
        ' on the returned value, not on the argument, so callers must use what these command
        ' methods return.
        Return Service.SendLookupCommand(holdAttachLookupData)
    End Function

    Public Shared Function RetrieveFileCommand(ByVal holdAttachRetrieveFileData As AttachmentsRetrieveFileData) As AttachmentsRetrieveFileData
        Return Service.RetrieveFileCommand(holdAttachRetrieveFileData)
    End Function

    Public Shared Function UpdateFileCommand(ByVal holdUploadFileData As AttachmentsUploadFileData) As AttachmentsUploadFileData
        Return Service.UpdateFileCommand(holdUploadFileData)
    End Function

    Public Shared Function DeleteFileCommand(ByVal holdDeleteFileData As AttachmentsDeleteFileData) As AttachmentsDeleteFileData
        Return Service.DeleteFileCommand(holdDeleteFileData)
    End Function

    Public Shared Function UpdateURLCommand(ByVal holdUpdateURLData As AttachmentsUpdateURLData) As AttachmentsUpdateURLData
        Return Service.UpdateURLCommand(holdUpdateURLData)
    End Function

    Public Shared Function UpdateDescCommand(ByVal holdUpdateDescData As AttachmentsUpdateDescData) As AttachmentsUpdateDescData
        Return Service.UpdateDescCommand(holdUpdateDescData)
    End Function

    ''' <summary>
    ''' Says goodbye to the service and closes the channel; the next call opens a new one.
    ''' </summary>
    Public Shared Sub DisconnectService()
        ' When no channel has been opened there is nothing to disconnect or close.
        If _Service Is Nothing Then Exit Sub
        Try
            _Service.Disconnect(_AppToken)
            _Factory.Close()
        Finally
            _Service = Nothing
            _Factory = Nothing
        End Try
    End Sub

#End Region

#Region " Callbacks "

    ''' <summary>
    ''' Called by the service over the duplex channel. Each callback only logs its name and its
    ''' arguments joined by spaces; for example, SocketConnected("ab", "7") logs "SocketConnected:
    ''' ab 7".
    ''' </summary>
    Public Sub SendMessageToClient(ByVal msg As String) Implements IAttachServiceCallback.SendMessageToClient
        AddToLog("SendMessageToClient: " & msg)
    End Sub

    Public Sub SocketConnected(ByVal appToken As String, ByVal socketHandle As String) Implements IAttachServiceCallback.SocketConnected
        AddToLog("SocketConnected: " & appToken & " " & socketHandle)
    End Sub

    Public Sub SocketDataReceived(ByVal handle As String, ByVal packet As String) Implements IAttachServiceCallback.SocketDataReceived
        AddToLog("SocketDataReceived: " & handle & " " & packet)
    End Sub

#End Region

End Class
