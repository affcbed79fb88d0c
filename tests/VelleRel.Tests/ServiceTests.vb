Imports TELTANORSystem.TELTANORNetBase
Imports TELTANORSystem.WCFServices.Services.AttachmentObjects

''' <summary>ServiceProxy against the attachment service's stand-in.</summary>
<Collection("Attachment service")>
Public Class ServiceTests

    <Fact>
    Public Sub StartPushesTheGlobalInfoAndLooksUpAttachments()
        ServiceProxy.PushGlobalInfoToNetBase()
        ' PushGlobalInfoToNetBase must set the year "2024" and the district number "10". It must
        ' also create the temp subfolder of the user's data folder, which is where View Attachment
        ' fetches files to.
        Assert.Equal("2024", TELTANORClass.UserYear)
        Assert.Equal("10", TELTANORClass.UserDiNo)
        Assert.True(Directory.Exists(Path.Combine(TELTANORGlobal.TELTANORPathDataQCCUser, "temp")))

        ' NewKey gives a key no other test in this run uses, so nothing is attached under it. The
        ' lookup should therefore succeed with no files and an empty "Table1".
        Dim lookup As AttachmentLookupData = ServiceProxy.SendLookupCommand(New AttachmentLookupData With {.District = "010", .Key = NewKey(), .AppID = "APY", .DocumentType = "PO"})
        Assert.False(lookup.HadDBError)
        Assert.False(lookup.HasFiles)
        Assert.Empty(lookup.Attachment_DataSet.Tables("Table1").Rows)
    End Sub

    <Fact>
    Public Sub UnknownDistrictGivesNoNameCaption()
        ' The start argument has the same form as PurchaseOrder but with district 999, which has
        ' no name, so the caption falls back to "999 - NO NAME".
        Using ui As frmViewFiles = OpenMainWindow("1.2." & NewKey() & ".999.24.Purchasing")
            Assert.Contains("999 - NO NAME", ui.Text)
        End Using
    End Sub

    <Fact>
    Public Sub UnknownDocIDIsADBError()
        ' An unknown DocID comes back as a flagged database error that names the ID, not as an
        ' exception.
        Dim retrieve As AttachmentsRetrieveFileData = ServiceProxy.RetrieveFileCommand(New AttachmentsRetrieveFileData With {.District = "010", .DocID = "999999999"})
        Assert.True(retrieve.HadDBError)
        Assert.Contains("999999999", retrieve.DBErrorMessage)
    End Sub

End Class
