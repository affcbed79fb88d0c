' Stand-in for the TELTANORSystem library (WCFServices): the types that the attachment service's
' contract and the forms share, serializable by WCF.
Namespace TELTANORSystem.WCFServices.Services

    ''' <summary>The enums and types of the attachment service's contract.</summary>
    Public NotInheritable Class IAttachService

        Public Enum AttachmentAppID
            GLDSYearAPAttachmentLookup = 1
            VendorAttachmentLookup = 2
            FixedAssetsAttachmentLookup = 3
            VehicleAttachmentLookup = 4
            WorkorderAttachmentLookup = 5
        End Enum

        Public Enum AttachmentDocType
            NONE = 0
            GLDSYearRequisition = 1
            GLDSYearPurchaseOrder = 2
            GLDSYearPaymentMemo = 3
            GLDSYearContract = 4
            GLDSYearW9 = 5
            OTHER = 6
        End Enum

        Public Enum ServerType
            GLDSYS
            PERPAY
        End Enum

        Public Enum ServerNames
            Primary
            Secondary
        End Enum

        ''' <summary>The signed-in user's year and district number.</summary>
        <DataContract>
        Public Class GlobalSocketInfo
            <DataMember> Public Property UserYear As String
            <DataMember> Public Property UserDiNo As String
        End Class

    End Class

End Namespace

Namespace TELTANORSystem.WCFServices.Services.AttachmentObjects

    ''' <summary>Every request carries the service's answer back in HadDBError and DBErrorMessage.</summary>
    <DataContract>
    Public MustInherit Class AttachmentRequest
        <DataMember> Public Property HadDBError As Boolean
        <DataMember> Public Property DBErrorMessage As String = ""
    End Class

    <DataContract>
    Public Class AttachmentLookupData
        Inherits AttachmentRequest
        <DataMember> Public Property District As String
        <DataMember> Public Property Year As String
        <DataMember> Public Property AppID As String
        <DataMember> Public Property DocumentType As String
        <DataMember> Public Property Key As String
        <DataMember> Public Property HasFiles As Boolean
        <DataMember> Public Property Attachment_DataSet As DataSet
    End Class

    <DataContract>
    Public Class AttachmentsRetrieveFileData
        Inherits AttachmentRequest
        <DataMember> Public Property District As String
        <DataMember> Public Property DocID As String
        <DataMember> Public Property ShowProgress As Boolean
        <DataMember> Public Property FileAsString As String
        <DataMember> Public Property FileType As String

        Public Function GetFileName() As String
            Return DocID & "." & FileType
        End Function
    End Class

    <DataContract>
    Public Class AttachmentsUploadFileData
        Inherits AttachmentRequest

        Public Enum UpdateMode
            TestAttachment
            Attachment
            AttachmentComplete
        End Enum

        <DataMember> Public Property Mode As UpdateMode
        <DataMember> Public Property District As String
        <DataMember> Public Property Year As String
        <DataMember> Public Property AppID As String
        <DataMember> Public Property DocumentType As String
        <DataMember> Public Property Key As String
        <DataMember> Public Property Description As String
        <DataMember> Public Property FileType As String
        <DataMember> Public Property CompressedFlag As String
        <DataMember> Public Property FileData As String = ""
        <DataMember> Public Property RecordCount As Integer
        <DataMember> Public Property RecordValue As String = ""
        <DataMember> Public Property FileNumber As String

        ''' <summary>FileData cut into pieces of at most 128 characters.</summary>
        Public Function RecordAsArray() As String()
            Dim pieces As New List(Of String)
            For start As Integer = 0 To FileData.Length - 1 Step 128
                pieces.Add(FileData.Substring(start, Math.Min(128, FileData.Length - start)))
            Next
            Return pieces.ToArray()
        End Function
    End Class

    <DataContract>
    Public Class AttachmentsDeleteFileData
        Inherits AttachmentRequest
        <DataMember> Public Property DocID As String
        <DataMember> Public Property PermanentlyDelete As Boolean
        <DataMember> Public Property UnDelete As Boolean
    End Class

    <DataContract>
    Public Class AttachmentsUpdateURLData
        Inherits AttachmentRequest
        <DataMember> Public Property DocID As String
        <DataMember> Public Property Desc As String
        <DataMember> Public Property Path As String
    End Class

    <DataContract>
    Public Class AttachmentsUpdateDescData
        Inherits AttachmentRequest
        <DataMember> Public Property DocID As String
        <DataMember> Public Property Description As String
    End Class

End Namespace
