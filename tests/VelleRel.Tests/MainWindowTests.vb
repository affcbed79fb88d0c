''' <summary>The main window's commands, started as Entrypoint starts it, against the stand-in.</summary>
<Collection("Attachment service")>
Public Class MainWindowTests

    <Fact>
    Public Sub StartListsTheDocumentsAttachments()
        ' The first two windows share this key, so the second sees what the first stored.
        Dim key As String = NewKey()
        Using ui As frmViewFiles = OpenMainWindow(PurchaseOrder(key))
            ' The caption names district 010 from the argument, and the label shows the argument's
            ' last field, Purchasing.
            Assert.Contains("010 - VELLE UNIFIED SCHOOL DISTRICT", ui.Text)
            Assert.Equal("Purchasing", ui.lblAppName.Text)
            Assert.Equal(0, ui.grdMain.RowCount)
            AttachReference(ui, "https://example.org/quote", "Quote")
        End Using
        ' A new window on the same key reads the stored list: DocType PO for a purchase order and
        ' FileType URL for a reference.
        Using ui As frmViewFiles = OpenMainWindow(PurchaseOrder(key))
            Assert.Equal({"Quote"}, Column(ui, "Description"))
            Assert.Equal({"PO"}, Column(ui, "DocType"))
            Assert.Equal({"URL"}, Column(ui, "FileType"))
        End Using
        ' A key with nothing attached opens with an empty list.
        Using ui As frmViewFiles = OpenMainWindow(PurchaseOrder("000000"))
            Assert.Equal(0, ui.grdMain.RowCount)
        End Using
    End Sub

    <Fact>
    Public Sub RefreshReloadsTheList()
        Dim key As String = NewKey()
        ' Each window loads its list when it opens, so what one adds stays unseen in the other
        ' until Refresh.
        Using ui As frmViewFiles = OpenMainWindow(PurchaseOrder(key)), other As frmViewFiles = OpenMainWindow(PurchaseOrder(key))
            AttachReference(other, "https://example.org/a", "Added elsewhere")
            Assert.Equal(0, ui.grdMain.RowCount)
            ui.mnuRefresh.PerformClick()
            Assert.Equal({"Added elsewhere"}, Column(ui, "Description"))
        End Using
    End Sub

    <Fact>
    Public Sub ViewHandsWebAddressesOnAndRefusesOtherReferences()
        Using ui As frmViewFiles = OpenMainWindow(PurchaseOrder(NewKey()))
            ' One reference is not a web address and the other is.
            AttachReference(ui, "cabinet 4, drawer 2", "Paper copy")
            AttachReference(ui, "https://example.org/invoice", "Invoice")
            For Each row As Integer In {0, 1}
                ' Setting CurrentCell selects the row that View acts on.
                ui.grdMain.CurrentCell = ui.grdMain.Rows(row).Cells(1)
                Using person As New Person
                    ui.mnuDisplayFile.PerformClick()
                    Dim refused As Boolean = person.Messages.Any(Function(m) m.Contains("is not a web address"))
                    ' The row is identified by its description, so the check holds whatever order
                    ' the list uses; only the Paper copy row is refused.
                    Assert.Equal(Column(ui, "Description")(row) = "Paper copy", refused)
                End Using
            Next
        End Using
    End Sub

    <Fact>
    Public Sub ViewFetchesAPdfByteForByteAndAsksBeforeOverwriting()
        Using ui As frmViewFiles = OpenMainWindow(PurchaseOrder(NewKey()))
            AttachFile(ui, TempFile("scan.pdf", AllBytes()))
            Dim docID As String = Column(ui, "DocID").Single()
            ' The file lands in the temp folder as DocID.PDF, using the stored upper-case type
            ' rather than the .pdf of the picked file.
            Dim fetched As String = Path.Combine(TempFolder(), docID & ".PDF")
            ' Deleting first means the first View finds no file and asks nothing, which the empty
            ' message list checks.
            File.Delete(fetched)
            ' Console output is captured to read the line that View writes about the saved file.
            Dim reader As New StringWriter
            Dim console As TextWriter = System.Console.Out
            System.Console.SetOut(reader)
            Try
                Using person As New Person
                    ui.mnuDisplayFile.PerformClick()
                    Assert.Empty(person.Messages)
                End Using
                Assert.Equal(AllBytes(), File.ReadAllBytes(fetched))
                ' The console line gives the full path and the length, 256 bytes for AllBytes().
                Assert.Contains(Path.GetFullPath(fetched) & " 256 bytes", reader.ToString())

                ' A file already present makes View ask before overwriting.
                File.WriteAllText(fetched, "kept")
                ' Answering No keeps the existing file.
                Using person As New Person(DialogResult.No)
                    ui.mnuDisplayFile.PerformClick()
                    Assert.Contains("Overwrite", person.Messages.Single())
                End Using
                Assert.Equal("kept", File.ReadAllText(fetched))

                ' Answering Yes replaces it with the fetched bytes.
                Using person As New Person(DialogResult.Yes)
                    ui.mnuDisplayFile.PerformClick()
                    Assert.Contains("Overwrite", person.Messages.Single())
                End Using
                Assert.Equal(AllBytes(), File.ReadAllBytes(fetched))
            Finally
                ' Console output is shared by the whole process, so it is restored even when an
                ' assertion fails.
                System.Console.SetOut(console)
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub DeleteMarksTheRowAndASuperUserRemovesItForGood()
        Using ui As frmViewFiles = OpenMainWindow(PurchaseOrder(NewKey()))
            AttachReference(ui, "https://example.org/old", "Old quote")
            ' Delete on an unmarked row asks nothing and only marks it; the row stays listed with
            ' Deleted Y.
            ui.mnuDelete.PerformClick()
            Assert.Equal({"Y"}, Column(ui, "Deleted"))
            ' Delete on a row already marked asks whether to remove it permanently, and Yes takes
            ' it off the list; this needs the super user right, which is on by default here.
            Using person As New Person(DialogResult.Yes)
                ui.mnuDelete.PerformClick()
                Assert.Contains("permanently delete", person.Messages.Single())
            End Using
            Assert.Equal(0, ui.grdMain.RowCount)
        End Using
    End Sub

    <Fact>
    Public Sub UndeleteClearsTheMarkForASuperUserOnly()
        Using ui As frmViewFiles = OpenMainWindow(PurchaseOrder(NewKey()))
            AttachReference(ui, "https://example.org/old", "Old quote")
            ui.mnuDelete.PerformClick()
            ' Undelete turns on once the row is marked.
            Assert.True(ui.mnuUnDelete.Enabled)
            ui.mnuUnDelete.PerformClick()
            Assert.Equal({"N"}, Column(ui, "Deleted"))
        End Using
        ' SuperUser is shared state, so Try/Finally puts it back to True for other tests; sharing
        ' one xUnit collection keeps those tests from running at the same time as this one.
        UserSecurityManager.USERSEC_ATCHSU.SuperUser = False
        Try
            Using ui As frmViewFiles = OpenMainWindow(PurchaseOrder(NewKey()))
                ' A window opened without super user rights hides the Deleted column and both
                ' Undelete commands.
                Assert.False(ui.grdMain.Columns("Deleted").Visible)
                Assert.False(ui.mnuUnDelete.Available)
                Assert.False(ui.tsbUnDelete.Available)
            End Using
        Finally
            UserSecurityManager.USERSEC_ATCHSU.SuperUser = True
        End Try
    End Sub

    <Fact>
    Public Sub GridOutputWritesTheListToTheSaveLocation()
        Using ui As frmViewFiles = OpenMainWindow(PurchaseOrder(NewKey()))
            AttachReference(ui, "https://example.org/list", "Listed quote")
            ui.mnuPrintGrid.PerformClick()
            Dim lines() As String = File.ReadAllLines(Path.Combine(TempFolder(), "grdMain.txt"))
            Assert.StartsWith("Doc Type" & vbTab & "Doc ID", lines(0))
            Assert.Contains("Listed quote", lines(1))
        End Using
    End Sub

    <Fact>
    Public Sub PrintSavesTheFormsImageAsItShows()
        Dim printFolder As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "TELTANOR", "print")
        ' Printed images build up in this folder, so the count is taken first and the test checks
        ' for exactly one new file.
        Dim before As Integer = If(Directory.Exists(printFolder), Directory.GetFiles(printFolder, "frmViewFiles-*.png").Length, 0)
        Using ui As frmViewFiles = OpenMainWindow(PurchaseOrder(NewKey()))
            AttachReference(ui, "https://example.org/printed", "Printed quote")
            ui.mnuPrint.PerformClick()
        End Using
        Dim printed() As String = Directory.GetFiles(printFolder, "frmViewFiles-*.png")
        Assert.Equal(before + 1, printed.Length)
        ' A blank page has the form's background colour alone; the commands, label and rows bring many.
        Using image As New Bitmap(printed.Max())
            Dim colours As New HashSet(Of Integer)
            ' Sampling every second pixel each way reads a quarter of the image, enough to count
            ' colours; more than 50 distinct values means the form was drawn with its content.
            For y As Integer = 0 To image.Height - 1 Step 2
                For x As Integer = 0 To image.Width - 1 Step 2
                    colours.Add(image.GetPixel(x, y).ToArgb())
                Next
            Next
            Assert.True(colours.Count > 50, colours.Count & " colours")
        End Using
    End Sub

    <Fact>
    Public Sub CloseDisconnectsAndSavesTheSettings()
        Dim settings As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "TELTANOR", "settings", "formsettings.txt")
        ' Going back one second allows for file time stamps that are rounded, so a write made
        ' during this test still counts.
        Dim before As Date = Date.UtcNow.AddSeconds(-1)
        ' No Using block is needed, because Close is expected to dispose the window.
        Dim ui As frmViewFiles = OpenMainWindow(PurchaseOrder(NewKey()))
        ui.mnuClose.PerformClick()
        Assert.True(ui.IsDisposed)
        ' The settings file's write time shows that it was saved while the window closed.
        Assert.True(File.GetLastWriteTimeUtc(settings) >= before)
    End Sub

    <Fact>
    Public Sub CommandsFollowTheUsersecOfTheDocumentTypeAndRow()
        For Each docType As String In {"1", "2", "3"}
            ' Document types 1, 2 and 3 are requisition, purchase order and payment memo in
            ' AttachmentDocType.
            Using ui As frmViewFiles = OpenMainWindow("1." & docType & "." & NewKey() & ".010.24.Purchasing")
                ' ATTCHRQ and ATTCHPO are "2" (may edit), ATTCHPM is "1" (view only).
                Assert.Equal(docType <> "3", ui.mnuImport.Enabled)
                Assert.Equal(docType <> "3", ui.mnuURL.Enabled)
            End Using
        Next
        ' With no rows there is no current row, so View and Delete are off.
        Using ui As frmViewFiles = OpenMainWindow(PurchaseOrder(NewKey()))
            Assert.False(ui.mnuDisplayFile.Enabled)
            Assert.False(ui.mnuDelete.Enabled)
            ' A file row turns on View, Delete and Change Description, but not Change Reference,
            ' which needs a URL row.
            AttachFile(ui, TempFile("note.txt", AllBytes()))
            Assert.True(ui.mnuDisplayFile.Enabled)
            Assert.True(ui.mnuDelete.Enabled)
            Assert.True(ui.mnuChangeDesc.Enabled)
            Assert.False(ui.mnuChangeURL.Enabled)
            AttachReference(ui, "https://example.org/ref", "Reference")
            ' Moving between the file row and the reference row turns Change Reference on and off with no refresh.
            For Each row As Integer In {0, 1, 0}
                ui.grdMain.CurrentCell = ui.grdMain.Rows(row).Cells(1)
                Assert.Equal(Column(ui, "FileType")(row) = "URL", ui.mnuChangeURL.Enabled)
            Next
        End Using
    End Sub

End Class
