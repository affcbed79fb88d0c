' Stands in for the attachment service: the operations VelleRel calls do the real work on
' attachments kept in memory while the process runs; the user's data comes from App.config.
Imports System.Configuration
Imports System.Threading
Imports TELTANORSystem.WCFServices.Services
Imports TELTANORSystem.WCFServices.Services.AttachmentObjects

<ServiceBehavior(InstanceContextMode:=InstanceContextMode.PerSession)>
Public Class AttachService
    Implements TELTANORAttachService.IAttachService

    Private Class Attachment
        Public DocID, AppID, DocumentType, Key, District, Description, FileType, Data, LastUser As String
        Public Uploaded, LastViewed As Date
        Public TimesViewed As Integer
        Public Deleted As Boolean
    End Class

    Private Shared ReadOnly Attachments As New List(Of Attachment)
    Private Shared ReadOnly Tokens As New HashSet(Of String)
    Private Shared _LastDocID As Integer

    ''' <summary>The text of this session's upload, gathered from its Attachment batches.</summary>
    Private _Upload As New Text.StringBuilder

    Private Shared Function Setting(ByVal name As String) As String
        Return If(ConfigurationManager.AppSettings(name), "")
    End Function

    Friend Shared ReadOnly Property DataFolder As String
        Get
            Return Path.Combine(AppDomain.CurrentDomain.BaseDirectory, Setting("DataFolder"))
        End Get
    End Property

    Private Shared ReadOnly Property SuperUser As Boolean
        Get
            Return Setting("Usersec.ATCHSU").StartsWith("Y", StringComparison.OrdinalIgnoreCase)
        End Get
    End Property

    ''' <summary>Makes the change to the stored attachment with this DocID, or answers that there is none.</summary>
    Private Shared Function Change(Of T As AttachmentRequest)(ByVal request As T, ByVal docID As String, ByVal makeChange As Action(Of Attachment)) As T
        SyncLock Attachments
            Dim stored As Attachment = Attachments.Find(Function(a) a.DocID = docID)
            If stored Is Nothing Then
                request.HadDBError = True
                request.DBErrorMessage = "No attachment with DOC ID " & docID & "."
            Else
                makeChange(stored)
            End If
        End SyncLock
        Return request
    End Function

#Region " Session and user "

    Public Function Connect(ByVal appName As String) As String Implements TELTANORAttachService.IAttachService.Connect
        Dim token As String = Guid.NewGuid().ToString("N")
        SyncLock Tokens
            Tokens.Add(token)
        End SyncLock
        Return token
    End Function

    Public Sub Disconnect(ByVal appToken As String) Implements TELTANORAttachService.IAttachService.Disconnect
        SyncLock Tokens
            Tokens.Remove(appToken)
        End SyncLock
    End Sub

    Public Function GetUsersec(ByVal appToken As String, ByVal usersecKey As String) As String Implements TELTANORAttachService.IAttachService.GetUsersec
        Return Setting("Usersec." & usersecKey)
    End Function

    Public Function GetTELTANORPathDataQCCUser(ByVal appToken As String) As String Implements TELTANORAttachService.IAttachService.GetTELTANORPathDataQCCUser
        Return DataFolder
    End Function

    Public Function GetGlobalSocketInfo(ByVal appToken As String) As IAttachService.GlobalSocketInfo Implements TELTANORAttachService.IAttachService.GetGlobalSocketInfo
        Return New IAttachService.GlobalSocketInfo With {.UserYear = Setting("UserYear"), .UserDiNo = Setting("UserDiNo")}
    End Function

    Public Function CurrentPerpayDistRecordName(ByVal Dist As String) As String Implements TELTANORAttachService.IAttachService.CurrentPerpayDistRecordName
        Dim name As String = Setting("District." & Dist)
        If name = "" Then Throw New FaultException("No district " & Dist & ".")
        Return name
    End Function

    Public Function CurrentGLDSYSDistRecordName(ByVal Dist As String, ByVal Year As String) As String Implements TELTANORAttachService.IAttachService.CurrentGLDSYSDistRecordName
        Return CurrentPerpayDistRecordName(Dist)
    End Function

#End Region

#Region " Attachments "

    ''' <summary>Rows for the request's district and key, and its app id and document type where given.</summary>
    Public Function SendLookupCommand(ByVal holdAttachLookupData As AttachmentLookupData) As AttachmentLookupData Implements TELTANORAttachService.IAttachService.SendLookupCommand
        Dim table As New DataTable("Table1")
        For Each column As String In {"gDocType", "gDocID", "gDocDate", "gKey", "gDescription", "gFileType", "gUploadDate", "gTimesViewed", "gLastUser", "gLastUserDate", "gLastUserTime", "gDistrict", "gDeleted"}
            table.Columns.Add(column, GetType(String))
        Next
        With holdAttachLookupData
            SyncLock Attachments
                For Each a As Attachment In Attachments
                    If a.District = .District AndAlso a.Key = .Key AndAlso
                       (String.IsNullOrEmpty(.AppID) OrElse a.AppID = .AppID) AndAlso
                       (String.IsNullOrEmpty(.DocumentType) OrElse a.DocumentType = .DocumentType) AndAlso
                       (SuperUser OrElse Not a.Deleted) Then
                        table.Rows.Add(a.DocumentType, a.DocID, a.Uploaded.ToString("MM/dd/yyyy"), a.Key, a.Description, a.FileType,
                                       a.Uploaded.ToString("MM/dd/yyyy"), a.TimesViewed.ToString(), a.LastUser,
                                       If(a.TimesViewed = 0, "", a.LastViewed.ToString("MM/dd/yyyy")),
                                       If(a.TimesViewed = 0, "", a.LastViewed.ToString("HH:mm:ss")), a.District, If(a.Deleted, "Y", "N"))
                    End If
                Next
            End SyncLock
            .Attachment_DataSet = New DataSet("Attachment_DataSet")
            .Attachment_DataSet.Tables.Add(table)
            .HasFiles = table.Rows.Count > 0
        End With
        Return holdAttachLookupData
    End Function

    ''' <summary>
    ''' TestAttachment checks the request and starts this session's upload; each Attachment call
    ''' adds its records (a 4-digit length, then a 128-character field); AttachmentComplete stores it.
    ''' </summary>
    Public Function UpdateFileCommand(ByVal holdUploadFileData As AttachmentsUploadFileData) As AttachmentsUploadFileData Implements TELTANORAttachService.IAttachService.UpdateFileCommand
        With holdUploadFileData
            Select Case .Mode
                Case AttachmentsUploadFileData.UpdateMode.TestAttachment
                    _Upload = New Text.StringBuilder
                    Dim missing As New List(Of String)
                    If String.IsNullOrWhiteSpace(.District) Then missing.Add("district")
                    If String.IsNullOrWhiteSpace(.Key) Then missing.Add("key")
                    If String.IsNullOrWhiteSpace(.Description) Then missing.Add("description")
                    If String.IsNullOrWhiteSpace(.FileType) Then missing.Add("file type")
                    If missing.Count > 0 Then
                        .HadDBError = True
                        .DBErrorMessage = "The attachment has no " & String.Join(", ", missing) & "."
                    End If
                Case AttachmentsUploadFileData.UpdateMode.Attachment
                    For record As Integer = 0 To .RecordCount - 1
                        Dim field As String = .RecordValue.Substring(record * 132, 132)
                        _Upload.Append(field.Substring(4, CInt(field.Substring(0, 4))))
                    Next
                Case AttachmentsUploadFileData.UpdateMode.AttachmentComplete
                    Dim stored As New Attachment With {
                        .DocID = Interlocked.Increment(_LastDocID).ToString("D9"), .AppID = holdUploadFileData.AppID,
                        .DocumentType = holdUploadFileData.DocumentType, .Key = holdUploadFileData.Key,
                        .District = holdUploadFileData.District, .Description = holdUploadFileData.Description,
                        .FileType = holdUploadFileData.FileType, .Data = _Upload.ToString(), .Uploaded = Now,
                        .LastUser = Setting("UserName")}
                    SyncLock Attachments
                        Attachments.Add(stored)
                    End SyncLock
                    .FileNumber = stored.DocID
                    _Upload = New Text.StringBuilder
            End Select
        End With
        Return holdUploadFileData
    End Function

    ''' <summary>The file's text, or the reference of a URL; counts the view.</summary>
    Public Function RetrieveFileCommand(ByVal holdAttachRetrieveFileData As AttachmentsRetrieveFileData) As AttachmentsRetrieveFileData Implements TELTANORAttachService.IAttachService.RetrieveFileCommand
        With holdAttachRetrieveFileData
            Return Change(holdAttachRetrieveFileData, .DocID, Sub(a)
                                                                  .FileAsString = a.Data
                                                                  .FileType = a.FileType
                                                                  a.TimesViewed += 1
                                                                  a.LastUser = Setting("UserName")
                                                                  a.LastViewed = Now
                                                              End Sub)
        End With
    End Function

    ''' <summary>Marks the attachment deleted; PermanentlyDelete removes it and UnDelete clears the mark.</summary>
    Public Function DeleteFileCommand(ByVal holdDeleteFileData As AttachmentsDeleteFileData) As AttachmentsDeleteFileData Implements TELTANORAttachService.IAttachService.DeleteFileCommand
        With holdDeleteFileData
            Return Change(holdDeleteFileData, .DocID, Sub(a)
                                                          If .PermanentlyDelete Then Attachments.Remove(a) Else a.Deleted = Not .UnDelete
                                                      End Sub)
        End With
    End Function

    Public Function UpdateURLCommand(ByVal holdUpdateURLData As AttachmentsUpdateURLData) As AttachmentsUpdateURLData Implements TELTANORAttachService.IAttachService.UpdateURLCommand
        With holdUpdateURLData
            Return Change(holdUpdateURLData, .DocID, Sub(a)
                                                         a.Data = .Path
                                                         a.Description = .Desc
                                                     End Sub)
        End With
    End Function

    Public Function UpdateDescCommand(ByVal holdUpdateDescData As AttachmentsUpdateDescData) As AttachmentsUpdateDescData Implements TELTANORAttachService.IAttachService.UpdateDescCommand
        With holdUpdateDescData
            Return Change(holdUpdateDescData, .DocID, Sub(a) a.Description = .Description)
        End With
    End Function

#End Region

#Region " Not called by the client "

    Public Sub TestPing(ByVal appToken As String) Implements TELTANORAttachService.IAttachService.TestPing
        Throw New NotSupportedException()
    End Sub

    Public Sub LogApplicationMessage(ByVal appToken As String, ByVal msg As String) Implements TELTANORAttachService.IAttachService.LogApplicationMessage
        Throw New NotSupportedException()
    End Sub

    Public Sub SendMessageToApp(ByVal appTokenFrom As String, ByVal appTokenTo As String, ByVal msg As String) Implements TELTANORAttachService.IAttachService.SendMessageToApp
        Throw New NotSupportedException()
    End Sub

    Public Function GetLogs(ByVal appToken As String) As String() Implements TELTANORAttachService.IAttachService.GetLogs
        Throw New NotSupportedException()
    End Function

    Public Function GetMessagesForApp(ByVal appToken As String) As String() Implements TELTANORAttachService.IAttachService.GetMessagesForApp
        Throw New NotSupportedException()
    End Function

    Public Sub ClearLogs(ByVal appToken As String) Implements TELTANORAttachService.IAttachService.ClearLogs
        Throw New NotSupportedException()
    End Sub

    Public Function GetActiveClients(ByVal appToken As String) As String() Implements TELTANORAttachService.IAttachService.GetActiveClients
        Throw New NotSupportedException()
    End Function

    Public Function GetAppNameFromToken(ByVal appToken As String) As String Implements TELTANORAttachService.IAttachService.GetAppNameFromToken
        Throw New NotSupportedException()
    End Function

    Public Sub GetAttachment(ByVal appTokenFrom As String, ByVal appID As IAttachService.AttachmentAppID, ByVal docType As IAttachService.AttachmentDocType, ByVal key As String, ByVal dist As String, ByVal FY As String) Implements TELTANORAttachService.IAttachService.GetAttachment
        Throw New NotSupportedException()
    End Sub

    Public Sub GetAttachmentSuperUser(ByVal appToken As String) Implements TELTANORAttachService.IAttachService.GetAttachmentSuperUser
        Throw New NotSupportedException()
    End Sub

    Public Sub SetGlobalSocketInfo(ByVal info As IAttachService.GlobalSocketInfo) Implements TELTANORAttachService.IAttachService.SetGlobalSocketInfo
        Throw New NotSupportedException()
    End Sub

    Public Sub CreateSocket(ByVal appToken As String, ByVal serverType As IAttachService.ServerType, ByVal serverName As IAttachService.ServerNames, ByVal msg As String) Implements TELTANORAttachService.IAttachService.CreateSocket
        Throw New NotSupportedException()
    End Sub

    Public Sub SubscribeClient(ByVal appToken As String) Implements TELTANORAttachService.IAttachService.SubscribeClient
        Throw New NotSupportedException()
    End Sub

    Public Sub TriggerSocketcallback(ByVal appToken As String, ByVal msg As String) Implements TELTANORAttachService.IAttachService.TriggerSocketcallback
        Throw New NotSupportedException()
    End Sub

    Public Sub RestoreMasterfileDataCache() Implements TELTANORAttachService.IAttachService.RestoreMasterfileDataCache
        Throw New NotSupportedException()
    End Sub

    Public Sub StoreMasterfileDataCache() Implements TELTANORAttachService.IAttachService.StoreMasterfileDataCache
        Throw New NotSupportedException()
    End Sub

#End Region

End Class
