Imports System.Text

''' <summary>The dialogs that the main window opens, driven as a person would, against the stand-in.</summary>
<Collection("Attachment service")>
Public Class DialogTests

    ''' <summary>View Attachment on the first row; the bytes that land in the user's temp folder.</summary>
    Private Shared Function Fetched(ByVal ui As frmViewFiles) As Byte()
        ' The click runs inside a Person scope so that a message box it raises, such as the
        ' overwrite question seen in MainWindowTests, gets an answer instead of leaving the test
        ' waiting.
        Using person As New Person
            ui.mnuDisplayFile.PerformClick()
        End Using
        ' Row 0 supplies the name, so this helper suits a list whose wanted row is the first, as
        ' in both callers here, where exactly one file is attached.
        Dim row As DataGridViewRow = ui.grdMain.Rows(0)
        ' The name is DocID, a dot and FileType, the same shape
        ' AttachmentsRetrieveFileData.GetFileName builds; with DocID 123 and FileType PDF the
        ' bytes are read from 123.PDF in the temp folder.
        Dim fileName As String = Path.Combine(TempFolder(), row.Cells("DocID").Value & "." & row.Cells("FileType").Value)
        Return File.ReadAllBytes(fileName)
    End Function

    <Fact>
    Public Sub UploadFileTakesThePickedFileAndListsIt()
        ' A new key gives a document with no attachments yet, so the single row checked later is
        ' the one this upload makes.
        Using ui As frmViewFiles = OpenMainWindow(PurchaseOrder(NewKey()))
            Dim picked As String = TempFile("bill.pdf", AllBytes())
            Dim offered As String = Nothing, fileType As Object = Nothing
            ' FileToPick is the path the Person gives when Import asks for a file, before the
            ' upload dialog opens.
            Using person As New Person With {.FileToPick = picked}
                ' The handler reads the dialog before changing anything and then saves, so the
                ' values captured are the ones the dialog filled in by itself.
                person.OnDialog(Of frmUploadFile)(Sub(dialog)
                                                      offered = dialog.txtDesc.Text
                                                      fileType = dialog.cboFileType.SelectedValue
                                                      dialog.mnuSave.PerformClick()
                                                  End Sub)
                ui.mnuImport.PerformClick()
                ' The description defaults to the picked file's name without its folder, here
                ' bill.pdf.
                Assert.Equal(Path.GetFileName(picked), offered)
                ' The file type is preset from the extension, so .pdf selects the value PDF.
                Assert.Equal("PDF", fileType)
                ' Single() also proves that exactly one row was added, and the success message
                ' must name that row's DocID.
                Assert.Equal("Attachment was added. DOC ID: " & Column(ui, "DocID").Single(), person.Messages.Single())
            End Using
            Assert.Equal({Path.GetFileName(picked)}, Column(ui, "Description"))
            ' Reading the attachment back must give every original byte, so nothing is lost on the
            ' way up or down.
            Assert.Equal(AllBytes(), Fetched(ui))
        End Using
    End Sub

    <Fact>
    Public Sub UploadRefusesABlankTypeOrDescription()
        Using ui As frmViewFiles = OpenMainWindow(PurchaseOrder(NewKey()))
            Using person As New Person With {.FileToPick = TempFile("bill.pdf", AllBytes())}
                person.OnDialog(Of frmUploadFile)(Sub(dialog)
                                                      ' A description of one space is treated as blank and
                                                      ' refused, which gives the first message.
                                                      dialog.txtDesc.Text = " "
                                                      dialog.mnuSave.PerformClick()
                                                      dialog.txtDesc.Text = "Bill"
                                                      ' With the description now valid, the blank file
                                                      ' type is the only fault left, which gives the
                                                      ' second message.
                                                      dialog.cboFileType.SelectedValue = " "
                                                      dialog.mnuSave.PerformClick()
                                                      ' Closing after two refused saves stores nothing, so
                                                      ' the list stays empty.
                                                      dialog.Close()
                                                  End Sub)
                ui.mnuImport.PerformClick()
                ' The messages follow the order of the two refused saves, and no other message
                ' appears.
                Assert.Equal({"A description must be entered.", "A file type must be selected."}, person.Messages)
            End Using
            Assert.Equal(0, ui.grdMain.RowCount)
        End Using
    End Sub

    <Fact>
    Public Sub SizeLimitFollowsTheDocumentType()
        ' ATTFSRQ allows 1 KB for requisitions, ATTFSVN 4 KB for vendors, and purchase orders keep
        ' the 2048 KB of ATTFS since ATTFSPO is zero.
        For Each limitCase In {New With {.Argument = "1.1", .Size = 2000, .Taken = False},
                               New With {.Argument = "1.2", .Size = 5000, .Taken = True},
                               New With {.Argument = "2.0", .Size = 5000, .Taken = False}}
            ' The first two fields, read against AttachmentAppID and AttachmentDocType, are: 1.1 a
            ' requisition, 1.2 a purchase order, and 2.0 the vendor lookup with no document type.
            ' So 2000 is over the 1 KB requisition limit, 5000 fits within the 2048 KB of a
            ' purchase order, and 5000 is over the 4 KB vendor limit.
            Using ui As frmViewFiles = OpenMainWindow(limitCase.Argument & "." & NewKey() & ".010.24.Purchasing")
                ' AttachFile returns the message texts shown while attaching, and the last
                ' assertion searches them for the refusal.
                Dim messages As List(Of String) = AttachFile(ui, TempFile("scan.txt", AllBytes(limitCase.Size - 256)))
                ' A refused file adds no row, and an accepted one adds exactly one.
                Assert.Equal(limitCase.Taken, ui.grdMain.RowCount = 1)
                Assert.Equal(Not limitCase.Taken, messages.Contains("The file length exceeds the maximum allowed size."))
            End Using
        Next
    End Sub

    <Fact>
    Public Sub RecordsComeBackWholeAtAndPastAFullBatchOf50()
        ' 50 pieces of 128 characters fill one batch exactly; one more character starts a second.
        For Each size As Integer In {50 * 128, 50 * 128 + 1}
            Using ui As frmViewFiles = OpenMainWindow(PurchaseOrder(NewKey()))
                Dim content() As Byte = AllBytes(size - 256)
                AttachFile(ui, TempFile("batch.txt", content))
                ' Cut by RecordAsArray, 6400 characters make 50 pieces of 128 and 6401 make 51,
                ' the last holding one character. Both must come back byte for byte, so neither
                ' the full batch nor the one-character remainder may be dropped.
                Assert.Equal(content, Fetched(ui))
            End Using
        Next
    End Sub

    <Fact>
    Public Sub ByteArrayToStringKeepsBytesAbove127()
        Dim bytes() As Byte = {65, 128, 150, 233, 255}
        ' Decoding with ByteArrayToString and encoding again with Encoding.Default must give back
        ' all five bytes, so a value from 128 to 255 may not turn into a question mark as 7-bit
        ' ASCII would make it.
        Assert.Equal(bytes, Encoding.Default.GetBytes(ByteArrayToString(bytes)))
        ' Nothing gives an empty string; the Person scope answers any message box this case
        ' raises, so the test is not left waiting.
        Using person As New Person
            Assert.Equal("", ByteArrayToString(Nothing))
        End Using
    End Sub

    <Fact>
    Public Sub AttachReferenceStoresAUrlRow()
        Using ui As frmViewFiles = OpenMainWindow(PurchaseOrder(NewKey()))
            ' enabledBlank starts True, so finding it False proves the handler ran and read the
            ' Save button.
            Dim fileType As Object = Nothing, enabledBlank As Boolean = True, enabledTyped As Boolean
            Using person As New Person
                person.OnDialog(Of frmUploadFile)(Sub(dialog)
                                                      ' A reference dialog is preset to the URL type
                                                      ' before anything is typed.
                                                      fileType = dialog.cboFileType.SelectedValue
                                                      ' Save stays off while the reference is blank and
                                                      ' turns on as soon as text is set.
                                                      enabledBlank = dialog.mnuSave.Enabled
                                                      dialog.txtURL.Text = "https://example.org/contract"
                                                      enabledTyped = dialog.mnuSave.Enabled
                                                      dialog.txtDesc.Text = "Contract"
                                                      dialog.mnuSave.PerformClick()
                                                  End Sub)
                ui.mnuURL.PerformClick()
            End Using
            Assert.Equal("URL", fileType)
            Assert.False(enabledBlank)
            Assert.True(enabledTyped)
            ' The stored row keeps URL as its type and the typed description, not the address.
            Assert.Equal({"URL"}, Column(ui, "FileType"))
            Assert.Equal({"Contract"}, Column(ui, "Description"))
        End Using
        ' Payroll has no document types to pick from.
        Using ui As frmViewFiles = OpenMainWindow("3.0." & NewKey() & ".010.24.Payroll")
            AttachReference(ui, "https://example.org/payslip", "Payslip")
            Assert.Equal({"Payslip"}, Column(ui, "Description"))
        End Using
    End Sub

    <Fact>
    Public Sub ChangeReferenceLoadsAndSavesTheReference()
        Using ui As frmViewFiles = OpenMainWindow(PurchaseOrder(NewKey()))
            AttachReference(ui, "https://example.org/v1", "Version 1")
            ' enabledLoaded starts True, so finding it False shows the handler read Save right
            ' after the dialog loaded.
            Dim loaded As String = Nothing, enabledLoaded As Boolean = True
            Using person As New Person
                ' The handler tries four saves in turn: blank description, blank reference, a good
                ' one while the service is cut, then the good one again; each of the first three
                ' adds one message.
                person.OnDialog(Of frmUploadFileChange)(Sub(dialog)
                                                            loaded = dialog.txtURL.Text & "|" & dialog.txtDesc.Text
                                                            ' Save is off while the dialog shows only the stored
                                                            ' values, before anything has changed.
                                                            enabledLoaded = dialog.mnuSave.Enabled
                                                            dialog.txtDesc.Text = ""
                                                            dialog.mnuSave.PerformClick()
                                                            dialog.txtDesc.Text = "Version 2"
                                                            dialog.txtURL.Text = ""
                                                            dialog.mnuSave.PerformClick()
                                                            dialog.txtURL.Text = "https://example.org/v2"
                                                            ' With the service cut, the save fails and reports
                                                            ' it as the third message; the dialog stays usable,
                                                            ' so the next click stores v2.
                                                            WhileServiceIsCut(Sub() dialog.mnuSave.PerformClick())
                                                            dialog.mnuSave.PerformClick()
                                                        End Sub)
                ui.mnuChangeURL.PerformClick()
                Assert.Equal({"A description must be entered.", "A reference must be entered."}, person.Messages.Take(2))
                ' Three messages in all, since the successful save adds none.
                Assert.Equal(3, person.Messages.Count)
            End Using
            Assert.Equal("https://example.org/v1|Version 1", loaded)
            Assert.False(enabledLoaded)
            Assert.Equal({"Version 2"}, Column(ui, "Description"))
            ' The reference is read straight from the service, where FileAsString holds the stored
            ' address of a reference row. This shows that the save reached the service and not
            ' only the grid.
            Dim reference As New TELTANORSystem.WCFServices.Services.AttachmentObjects.AttachmentsRetrieveFileData With {.DocID = Column(ui, "DocID").Single()}
            Assert.Equal("https://example.org/v2", ServiceProxy.RetrieveFileCommand(reference).FileAsString)
        End Using
    End Sub

    <Fact>
    Public Sub ChangeDescriptionSavesAndShowsAtOnce()
        Dim key As String = NewKey()
        Using ui As frmViewFiles = OpenMainWindow(PurchaseOrder(key))
            AttachReference(ui, "https://example.org/q", "Old words")
            Dim shown As String = Nothing
            Using person As New Person
                person.OnDialog(Of frmUploadChgDesc)(Sub(dialog)
                                                         ' The dialog opens showing the stored description,
                                                         ' captured before anything is changed.
                                                         shown = dialog.txtDesc.Text
                                                         ' Two spaces count as blank and are refused.
                                                         dialog.txtDesc.Text = "  "
                                                         dialog.mnuSave.PerformClick()
                                                         dialog.txtDesc.Text = "New words"
                                                         ' A save while the service is cut gives the second
                                                         ' message and changes nothing; the click that
                                                         ' follows saves.
                                                         WhileServiceIsCut(Sub() dialog.mnuSave.PerformClick())
                                                         dialog.mnuSave.PerformClick()
                                                     End Sub)
                ui.mnuChangeDesc.PerformClick()
                Assert.Equal("A description must be entered.", person.Messages.First())
                Assert.Equal(2, person.Messages.Count)
            End Using
            Assert.Equal("Old words", shown)
            ' This window's grid shows the new description without a refresh.
            Assert.Equal({"New words"}, Column(ui, "Description"))
        End Using
        ' A fresh window on the same key proves that the service stored the change.
        Using ui As frmViewFiles = OpenMainWindow(PurchaseOrder(key))
            Assert.Equal({"New words"}, Column(ui, "Description"))
        End Using
    End Sub

    <Fact>
    Public Sub DialogsNameTheDistrictAndKeepTheirPlace()
        Using ui As frmViewFiles = OpenMainWindow(PurchaseOrder(NewKey()))
            ' A reference row gives Change Reference and Change Description a row to act on.
            AttachReference(ui, "https://example.org/p", "Placed")
            Dim captions As New List(Of String), places As New List(Of Rectangle)
            ' In two passes, the bounds set in pass one must be what each dialog opens with in
            ' pass two.
            For Each open As Integer In {1, 2}
                Using person As New Person
                    person.OnDialog(Of frmUploadFile)(Sub(dialog)
                                                          captions.Add(dialog.Text)
                                                          ' places gets one entry per opening of the two
                                                          ' reference dialogs: indexes 0 and 1 in pass one, 2
                                                          ' and 3 in pass two.
                                                          places.Add(dialog.Bounds)
                                                          dialog.Bounds = New Rectangle(30, 40, 700, 330)
                                                          dialog.Close()
                                                      End Sub)
                    person.OnDialog(Of frmUploadFileChange)(Sub(dialog)
                                                                captions.Add(dialog.Text)
                                                                places.Add(dialog.Bounds)
                                                                dialog.Bounds = New Rectangle(50, 60, 640, 260)
                                                                dialog.Close()
                                                            End Sub)
                    ' For the description dialog only the caption is checked; its bounds are not
                    ' recorded.
                    person.OnDialog(Of frmUploadChgDesc)(Sub(dialog)
                                                             captions.Add(dialog.Text)
                                                             dialog.Close()
                                                         End Sub)
                    ui.mnuURL.PerformClick()
                    ui.mnuChangeURL.PerformClick()
                    ui.mnuChangeDesc.PerformClick()
                End Using
            Next
            ' All six captions, three per pass, must name district 010 from the argument.
            Assert.All(captions, Sub(caption) Assert.Contains("010 - VELLE UNIFIED SCHOOL DISTRICT", caption))
            Assert.Equal(New Rectangle(30, 40, 700, 330), places(2))
            Assert.Equal(New Rectangle(50, 60, 640, 260), places(3))
        End Using
    End Sub

End Class
