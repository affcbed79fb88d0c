Imports TELTANORSystem.TELTANORNetBase
Imports TELTANORSystem.ConstantsAndStructures.TELTANOREnumerations
Imports TELTANORSystem.WCFServices.Services
Imports System.IO
Imports System.Text
Imports System.Data.SqlClient
Imports TELTANORSystem.WCFServices.Services.AttachmentObjects
Imports TELTANORSystem.GUI.Controls
Imports TELTANORSystem.ConstantsAndStructures
Imports TELTANORSystem.WCFServices

''' <summary>
''' Shows the attachments stored for one record context (application, document type, key, district,
''' year) in a grid, and lets the user open, upload, relink, redescribe, delete and restore them
''' through the service proxy. On load the form fetches the attachment list into _holdLookupData and
''' binds its "Table1" table to grdMain. Uploads, deletes and restores all end in RefreshData, which
''' refetches, rebinds, reports PO and REQ presence to the caller through RecordsChanged and re-runs
''' EnableDisableFields. Handlers read grid cells by column position, so the column order set in
''' FormatMainGrid is shared state for all of them. GetAttachmentData writes the Current* context
''' values, and the dialogs, captions and permission checks read them.
''' </summary>
Public Class frmViewFiles

#Region " Private Variables "

    ''' <summary>
    ''' Created in the Load handler, so it is Nothing until the form loads; the Mode setter guards
    ''' its use with a swallowed exception.
    ''' </summary>
    Private _SSManager As TELTANORStatusStripManager
    ''' <summary>
    ''' Gate for EnableDisableFields in the Mode setter and on cell change; while True, those two
    ''' paths skip the button updates. RefreshData calls EnableDisableFields regardless of this
    ''' flag.
    ''' </summary>
    Private _InitialLoad As Boolean = False
    ''' <summary>
    ''' Backing field for Mode; it is passed to the status strip setup on load and on each change.
    ''' </summary>
    Private _Mode As DATA_FORM_MODE
    ''' <summary>
    ''' Holds both the lookup request (district, year, app, doc type, key) and the service's reply,
    ''' including the DataSet bound to the grid. RefreshData and GetAttachmentData replace it with a
    ''' new instance, so the grid must be rebound after each lookup.
    ''' </summary>
    Private _holdLookupData As New AttachmentObjects.AttachmentLookupData
    ''' <summary>
    ''' Request and reply object for fetching one attachment's content; it is recreated before each
    ''' fetch and then overwritten by the service's reply.
    ''' </summary>
    Private _holdRetrieveFileData As New AttachmentObjects.AttachmentsRetrieveFileData
    ''' <summary>
    ''' Request and reply for delete, permanent delete and undelete; it is recreated per operation
    ''' so flags from an earlier call do not carry over.
    ''' </summary>
    Private _holdDeleteFileData As New AttachmentObjects.AttachmentsDeleteFileData

    ''' <summary>
    ''' Result of the last lookup; reset to False at the start of every GetAttachmentData call,
    ''' including calls that return early.
    ''' </summary>
    Private _HasFiles As Boolean = False
#End Region

#Region " Event Handlers "
    ''' <summary>
    ''' Raised after refreshes and deletes. HasPO is True when any grid row's doc type is "PO" or
    ''' "*PO", and HasRQ when any is "REQ" or "*REQ".
    ''' </summary>
    Public Event RecordsChanged(ByVal HasPO As Boolean, ByVal HasRQ As Boolean)

#End Region

#Region " Public Properties "

    ''' <summary>
    ''' Returns the object currently held. Each refresh swaps in a new instance, so a reference
    ''' taken earlier keeps the older results.
    ''' </summary>
    Public ReadOnly Property AttachmentData() As AttachmentObjects.AttachmentLookupData
        Get
            Return _holdLookupData
        End Get
    End Property

    ''' <summary>
    ''' Setting the mode reconfigures the status strip and, unless _InitialLoad is set, recomputes
    ''' the button states.
    ''' </summary>
    Public Property Mode() As TELTANOREnumerations.DATA_FORM_MODE
        Get
            Return _Mode
        End Get
        Set(ByVal Value As TELTANOREnumerations.DATA_FORM_MODE)
            _Mode = Value

            Try
                ' Before Load creates _SSManager it is Nothing, so setting Mode early throws here
                ' and the empty Catch ignores it; Load later passes the stored Mode to the same
                ' setup.
                _SSManager.SetUpStatusStrips(True, True, True, True, False, True, True, True, True, TELTANORStatusStripMode.ssmNONE, Mode)
            Catch ex As Exception

            End Try

            Try
                ' A separate Try, so a status strip failure does not stop the button refresh.
                If _InitialLoad = False Then EnableDisableFields()
            Catch ex As Exception

            End Try

        End Set
    End Property

    ''' <summary>
    ''' True only when the last lookup reported files. It stays False when the lookup was skipped
    ''' for a blank or "000000" key or for missing view rights.
    ''' </summary>
    Public ReadOnly Property HasFiles() As Boolean
        Get
            Return _HasFiles
        End Get
    End Property

#End Region

#Region " Class Constructor "
    ''' <summary>
    ''' Sets the icon, toolbar images and grid columns before any data exists; binding and the first
    ''' fetch wait for Load.
    ''' </summary>
    Public Sub New()
        ' This call is required by the Windows Form Designer.
        Me.InitializeComponent()

        ' Each failing statement is skipped, so a missing icon does not stop SetupIcons or
        ' FormatMainGrid from running.
        On Error Resume Next
        Me.Icon = TELTANORGlobal.GetTELTANORIcon("icoFOLDER24")
        SetupIcons()
        FormatMainGrid()

    End Sub
#End Region

#Region " Form Events "

    Private Sub frmViewFiles_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        Try
        Catch ex As Exception
        End Try
    End Sub

    Private Sub frmViewFiles_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Errors are ignored so the form still closes when the service connection is already gone.
        On Error Resume Next
        ServiceProxy.DisconnectService()
        QSSXDSProxy.UpdateSettings()
    End Sub


    ''' <summary>
    ''' Order matters here. The status strip manager must exist before later Mode changes can update
    ''' it. The grid's save folder is pointed at the same user temp folder that DisplaySelectedFile
    ''' writes into. The first BindDataToGrid binds the still-empty lookup object, and RefreshData
    ''' then fetches and rebinds.
    ''' </summary>
    Private Sub frmViewFiles_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' Reads the Current* context, so that context must already describe the record being
        ' viewed.
        SetupCaption()

        ' set up the status strip manager for this form
        _SSManager = New TELTANORStatusStripManager(Me)
        _SSManager.SetUpStatusStrips(True, True, True, True, False, True, True, True, True, TELTANORStatusStripMode.ssmNONE, Mode)

        'set attachments root path
        grdMain.FileSaveLocation = TELTANORGlobal.TELTANORPathDataQCCUser & "\temp\"
        BindDataToGrid()
        RefreshData()

    End Sub

    ''' <summary>
    ''' Opens the description dialog for the current row's DocID (column 1) and description (column
    ''' 4). A new description is written straight into the grid by DescriptionChanged instead of
    ''' through a refetch.
    ''' </summary>
    Private Sub tsbChangeDesc_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsbChangeDesc.Click, mnuChangeDesc.Click


        ' A wait cursor means an earlier request is still being handled; returning here stops a
        ' repeated click from opening a second dialog.
        If Me.Cursor = Cursors.WaitCursor Then Exit Sub

        Try
            Me.Cursor = Cursors.WaitCursor

            Dim locGenericUpload As frmUploadChgDesc
            locGenericUpload = New frmUploadChgDesc(grdMain.GetCellValue(1, grdMain.GetCurrentRow).ToString,
                                                    grdMain.GetCellValue(4, grdMain.GetCurrentRow).ToString,
                                                    CurrentDistrict,
                                                    CurrentYear,
                                                    CurrentAppId)
            AddHandler locGenericUpload.DescriptionChanged, AddressOf DescriptionChanged
            Try
                locGenericUpload.ShowDialog(Me)
            Catch ex As Exception
            End Try

        Catch ex As Exception
        Finally
            ' Finally restores the cursor even when building or showing the dialog fails.
            Me.Cursor = Cursors.Default
        End Try


    End Sub

    ''' <summary>
    ''' Opens the replace-attachment dialog prefilled with the current row's DocID, doc type and
    ''' description. A successful change raises AttachmentAdded, which refetches the list.
    ''' </summary>
    Private Sub mnuChangeURL_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbChangeURL.Click, mnuChangeURL.Click

        Dim DocID As String
        Dim DocType As String
        Dim Description As String
        ' Column indices follow the order in FormatMainGrid: 0 is DocType, 1 is DocID and 4 is
        ' Description.
        DocID = grdMain.GetCellValue(1, grdMain.GetCurrentRow).ToString
        DocType = grdMain.GetCellValue(0, grdMain.GetCurrentRow).ToString
        Description = grdMain.GetCellValue(4, grdMain.GetCurrentRow).ToString


        Dim locGenericUpload As New frmUploadFileChange(CurrentDistrict,
                                                        DocID,
                                                        DocType,
                                                        Description,
                                                        CurrentYear,
                                                        CurrentAppId)
        AddHandler locGenericUpload.AttachmentAdded, AddressOf AttachmentAdded
        Try
            locGenericUpload.ShowDialog(Me)
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Disabling the whole form blocks input while the service call runs, and Finally re-enables it
    ''' even after a failure.
    ''' </summary>
    Private Sub mnuRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbRefresh.Click, mnuRefresh.Click
        Try
            Me.Enabled = False
            RefreshData()
        Catch ex As Exception
        Finally
            Me.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' The final False opens the upload dialog for a file, while the URL handler passes True to the
    ''' same dialog. Both attach the upload to the Current* context and refetch when AttachmentAdded
    ''' fires.
    ''' </summary>
    Private Sub tsmImport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbImport.Click, mnuImport.Click

        Dim locGenericUpload As New frmUploadFile(CurrentDistrict, CurrentYear, CurrentAppId, CurrentDocType, CurrentKey, False)
        AddHandler locGenericUpload.AttachmentAdded, AddressOf AttachmentAdded
        Try
            locGenericUpload.ShowDialog(Me)
        Catch ex As Exception
        End Try

    End Sub

    Private Sub mnuURL_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbURL.Click, mnuURL.Click

        ' True selects the URL form of the upload dialog.
        Dim locGenericUpload As New frmUploadFile(CurrentDistrict, CurrentYear, CurrentAppId, CurrentDocType, CurrentKey, True)
        AddHandler locGenericUpload.AttachmentAdded, AddressOf AttachmentAdded
        Try
            locGenericUpload.ShowDialog(Me)
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' DeleteSelectedFile chooses between a normal and a permanent delete and refreshes afterwards;
    ''' the form stays disabled for the whole round trip.
    ''' </summary>
    Private Sub tsbDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbDelete.Click,
                    mnuDelete.Click
        Me.Enabled = False
        DeleteSelectedFile()
        Me.Enabled = True
    End Sub

    ''' <summary>
    ''' Restores a soft-deleted attachment. Only super users get past the access check, and only
    ''' rows whose Deleted column (12) holds "Y" are sent to the service.
    ''' </summary>
    Private Sub mnuUnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuUnDelete.Click, tsbUnDelete.Click

        Try

            Me.Enabled = False

            'check access
            If UserSecurityManager.USERSEC_ATCHSU.SuperUser = False Then Exit Sub

            Dim gDeleted As Boolean = False
            Try
                Dim strgDeleted As String = ""
                Try
                    ' A failed read leaves the flag empty, which counts as not deleted and skips
                    ' the service call.
                    strgDeleted = grdMain.GetCellValue(12, grdMain.GetCurrentRow).ToString
                Catch ex As Exception
                End Try
                If strgDeleted = "Y" Then
                    gDeleted = True
                End If

            Catch ex As Exception
            End Try

            If gDeleted = True Then
                _holdDeleteFileData = New AttachmentObjects.AttachmentsDeleteFileData
                With _holdDeleteFileData
                    .DocID = grdMain.GetCellValue(1, grdMain.GetCurrentRow).ToString
                    ' UnDelete is the only flag set. DeleteFile sends the request and returns
                    ' False on a service error, and that error's message is then shown.
                    .UnDelete = True
                End With
                If DeleteFile() = False Then
                    MsgBox(_holdDeleteFileData.DBErrorMessage, , "View Attachments")
                End If

            End If

        Catch ex As Exception
        Finally
            '12/21/09 removing docid from attachments table... therefore permanently deleted attachments should be
            'removed from attachments table when update is called thereby removing them from the grid
            RefreshData()
            ' Runs after the refetch so the PO and REQ flags reported to the caller match the rows
            ' now in the grid.
            RefreshCallingScreen()
            Me.Enabled = True
        End Try


    End Sub

    Private Sub tsbPrintGrid_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbPrintGrid.Click, mnuPrintGrid.Click
        grdMain.OutputGrid()
    End Sub

    Private Sub tsbPrintForm_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbPrintForm.Click, mnuPrint.Click
        TELTANORFormPrinter.PrintForm(Me, True, True)
    End Sub

    Private Sub tsmClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbClose.Click, mnuClose.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Same re-entry guard as the description change: a wait cursor means a download is already
    ''' running.
    ''' </summary>
    Private Sub mnuDisplayFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDisplayFile.Click, tsbDisplayFile.Click
        If Me.Cursor = Cursors.WaitCursor Then Exit Sub
        Try
            Me.Cursor = Cursors.WaitCursor
            DisplaySelectedFile()
        Catch ex As Exception
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub grdMain_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles grdMain.CellDoubleClick
        If Me.Cursor = Cursors.WaitCursor Then Exit Sub
        Try
            Me.Cursor = Cursors.WaitCursor
            ' Header row clicks arrive with RowIndex -1 and are ignored; Exit Sub inside Try still
            ' restores the cursor in Finally.
            If e.RowIndex < 0 Then Exit Sub
            DisplaySelectedFile()
        Catch ex As Exception
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub grdMain_CurrentCellChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdMain.CurrentCellChanged
        ' Button states depend on the current row's doc type and file type, so they are recomputed
        ' whenever the selection moves.
        If _InitialLoad = False Then EnableDisableFields()
    End Sub

#End Region

#Region " Local Methods "

    ''' <summary>
    ''' Points the binding source at the DataSet of the current _holdLookupData. It must run after
    ''' each lookup because the lookup object is replaced, not updated in place.
    ''' </summary>
    Public Sub BindDataToGrid()
        _AttachmentsBindingSource.DataSource() = _holdLookupData.Attachment_DataSet
        ' The service's rows are read from a table named "Table1"; grid columns map to its fields
        ' through the DataPropertyName values set in FormatMainGrid.
        _AttachmentsBindingSource.DataMember = "Table1"
        grdMain.DataSource = _AttachmentsBindingSource
        ' Overrides the editable settings in FormatMainGrid, so users cannot change cells
        ' directly; descriptions change through the dialog instead.
        grdMain.ReadOnly = True

    End Sub

    ''' <summary>
    ''' Opens the attachment in rowIdx, or in the current row when rowIdx is -1. URL attachments are
    ''' fetched and opened in the browser. Other files are looked for in the user's temp folder as
    ''' "&lt;DocID&gt;.&lt;FileType&gt;", downloaded there when needed, and opened: PDFs through
    ''' pdfReader and anything else through the shell's default handler.
    ''' </summary>
    Public Sub DisplaySelectedFile(Optional ByVal rowIdx As Integer = -1)
        ' Refreshes the user data path from the service before any file path is built from it.
        TELTANORGlobal.TELTANORPathDataQCCUser = ServiceProxy.GetTELTANORPathDataQCCUser
        If rowIdx = -1 Then
            rowIdx = grdMain.GetCurrentRow()
        End If

        ' A negative index means no row is current, so there is nothing to open.
        If rowIdx < 0 Then
            Exit Sub
        End If

        Dim strFilePath As String
        Dim strFileName As String


        'if URL just display in browser
        Dim DESCRIPTION As String
        Try
            strFilePath = grdMain.GetCellValue(5, rowIdx).ToString 'FileType
            ' FileType "URL" marks an attachment whose stored content is a web address rather than
            ' a file.
            If strFilePath.Trim = "URL" Then
                _holdRetrieveFileData = New AttachmentObjects.AttachmentsRetrieveFileData
                With _holdRetrieveFileData
                    .District = grdMain.GetCellValue(11, rowIdx).ToString
                    .DocID = grdMain.GetCellValue(1, rowIdx).ToString
                End With
                ' False is passed as DisplayProgress; RetrieveFile returns True only when the
                ' service reported no error.
                If RetrieveFile(False) = True Then
                    Try
                        DESCRIPTION = _holdRetrieveFileData.FileAsString.Trim
                        Dim refUri As Uri = Nothing
                        ' Only absolute http or https addresses reach Process.Start. Anything
                        ' else, such as a bare file path or a "mailto:" address, is shown to the
                        ' user instead of being launched.
                        If Uri.TryCreate(DESCRIPTION, UriKind.Absolute, refUri) AndAlso
                           (refUri.Scheme = Uri.UriSchemeHttp OrElse refUri.Scheme = Uri.UriSchemeHttps) Then
                            System.Diagnostics.Process.Start(refUri.AbsoluteUri)
                        Else
                            MsgBox("The reference is not a web address and cannot be opened. (" & DESCRIPTION & ")", , "Attachments")
                        End If
                    Catch ex As Exception
                        MsgBox(ex.Message, , "Attachments")
                    End Try
                End If
                ' A URL attachment whose fetch returns, with or without a reported error, ends
                ' here instead of falling through to the download.
                Exit Sub
            End If
        Catch ex As Exception
        End Try


        Dim gDocID As String
        Dim gFileType As String

        'see if file already exists in file location
        Try
            gDocID = grdMain.GetCellValue(1, rowIdx).ToString
            gFileType = grdMain.GetCellValue(5, rowIdx).ToString
            ' The cache name comes from the DocID and FileType cells; for example, DocID "1042"
            ' with type "pdf" gives "...\temp\1042.pdf".
            strFileName = TELTANORGlobal.TELTANORPathDataQCCUser & "\temp\" & gDocID & "." & gFileType

            If File.Exists(strFileName) Then 'already exists file
                ' Yes deletes the cached copy so a fresh one is downloaded; No opens the cached
                ' copy and skips the service call.
                Dim intAnswer As MsgBoxResult = MsgBox("Overwrite aleady existing file? (" & strFileName & ")", MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton1, "Download File")
                If intAnswer = MsgBoxResult.No Then
                    'show file here
                    If gFileType.ToUpper.Trim = "PDF" Then
                        pdfReader.FormTop = 1
                        pdfReader.FormLeft = 1
                        pdfReader.FormWidth = 500
                        pdfReader.FormHeight = 600
                        pdfReader.MaximizeWindow = True
                        ' pdfReader takes the file name and the folder separately, along with the
                        ' window placement set just above.
                        pdfReader.ShowPDFFile(gDocID & "." & gFileType, TELTANORGlobal.TELTANORPathDataQCCUser & "\temp\", __UseQSSPDFReader)
                    Else
                        ' The final 1 asks the shell to show the window normally; the file opens
                        ' in whatever program the system associates with its extension.
                        ShellExecuteA(Me.Handle, "open", strFileName, "", "", 1) ' SW_SHOWNORMAL = 1
                    End If

                    Exit Sub
                Else
                    ' Removing the old copy first matters because the writer below opens its file
                    ' in append mode.
                    File.Delete(strFileName)
                End If
            End If

        Catch ex As Exception
        End Try


        'get file and save to path
        _holdRetrieveFileData = New AttachmentObjects.AttachmentsRetrieveFileData
        With _holdRetrieveFileData
            .District = grdMain.GetCellValue(11, rowIdx).ToString
            .DocID = grdMain.GetCellValue(1, rowIdx).ToString
        End With
        ' True is passed as DisplayProgress; on a service error nothing is written or opened.
        If RetrieveFile(True) = True Then

            ' The written file's name comes from the service reply (GetFileName), not from the
            ' grid cells used for the cache check above.
            strFilePath = TELTANORGlobal.TELTANORPathDataQCCUser & "\temp\" & _holdRetrieveFileData.GetFileName

            Dim blnWrite As Boolean
            Try
                ' Opened in append mode with the system's default encoding, so the content string
                ' is written out as text in that encoding.
                Dim objWriter As New System.IO.StreamWriter(strFilePath, True, Encoding.Default)
                objWriter.Write(_holdRetrieveFileData.FileAsString)
                objWriter.Close()
                blnWrite = True
            Catch ex As Exception
                ' A write failure is swallowed and simply leaves the file unopened.
                blnWrite = False
            End Try

            'now load that file
            Try
                If blnWrite = True Then
                    '06/13/2011 if pdf use the pdf reader
                    strFileName = grdMain.GetCellValue(5, rowIdx).ToString
                    If strFileName.ToUpper.Trim = "PDF" Then
                        pdfReader.FormTop = 1
                        pdfReader.FormLeft = 1
                        pdfReader.FormWidth = 500
                        pdfReader.FormHeight = 600
                        pdfReader.MaximizeWindow = True
                        pdfReader.ShowPDFFile(_holdRetrieveFileData.GetFileName, TELTANORGlobal.TELTANORPathDataQCCUser & "\temp\", __UseQSSPDFReader)
                    Else
                        ShellExecuteA(Me.Handle, "open", strFilePath, "", "", 1) ' SW_SHOWNORMAL = 1
                    End If
                End If
            Catch ex As Exception
            End Try

        End If

    End Sub

    ''' <summary>
    ''' Handler for the description dialog. It writes the new text into column 4 of the current row,
    ''' so the grid shows it without a service round trip.
    ''' </summary>
    Private Sub DescriptionChanged(ByVal NewDesc As String)
        'adding this 06/30/2011 directly on grid
        Try
            grdMain.SetCellValue(4, grdMain.GetCurrentRow(), NewDesc)
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Handler for the upload dialogs; it refetches the list with the form disabled so the new
    ''' attachment appears.
    ''' </summary>
    Private Sub AttachmentAdded()
        Try
            Me.Enabled = False
            RefreshData()
        Catch ex As Exception
        Finally
            Me.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' Deletes the current row's attachment. A super user on a row already marked deleted ("Y" in
    ''' column 12) is asked to confirm: Yes turns the request into a permanent delete, and No
    ''' returns without any service call or refresh. Every other user or row gets a normal delete
    ''' request.
    ''' </summary>
    Private Sub DeleteSelectedFile()
        Dim gDeleted As Boolean = False

        Try
            'check access
            If UserSecurityManager.USERSEC_ATCHSU.SuperUser = True Then
                Dim strgDeleted As String = ""
                Try
                    strgDeleted = grdMain.GetCellValue(12, grdMain.GetCurrentRow).ToString
                Catch ex As Exception
                End Try
                If strgDeleted = "Y" Then
                    If MsgBox("Are you sure you want to permanently delete this attachment?", MsgBoxStyle.YesNo, "Attachments") = MsgBoxResult.Yes Then
                        gDeleted = True
                    Else
                        ' Exit Sub inside Try leaves the method entirely, so the refresh below is
                        ' skipped too.
                        Exit Sub
                    End If

                End If

            End If
        Catch ex As Exception
        End Try

        ' A new request each time, so a PermanentlyDelete flag from a previous delete is not
        ' reused.
        _holdDeleteFileData = New AttachmentObjects.AttachmentsDeleteFileData
        With _holdDeleteFileData
            .DocID = grdMain.GetCellValue(1, grdMain.GetCurrentRow).ToString
            If gDeleted = True Then
                .PermanentlyDelete = True
            End If
        End With
        ' DeleteFile returns False on a service error, and the reply's error text is shown; the
        ' list is refreshed either way.
        If DeleteFile() = False Then
            MsgBox(_holdDeleteFileData.DBErrorMessage, , "View Attachments")
        End If

        '12/21/09 removing docid from attachments table... therefore permanently deleted attachments should be
        'removed from attachments table when update is called thereby removing them from the grid
        RefreshData()
        RefreshCallingScreen()

    End Sub


    ''' <summary>
    ''' Tells the parent form which document kinds have attachments in the grid so it can set its
    ''' buttons. For example, rows with doc types "*PO" and "W9" raise RecordsChanged(True, False).
    ''' </summary>
    Private Sub RefreshCallingScreen()
        'tell calling program attachments have been added
        'so it can setbuttons accordingly
        Try
            Dim blnPO As Boolean = False
            Dim blnRQ As Boolean = False

            Dim locDocType As String

            Try
                ' Scans every row the last refetch put in the grid; the Deleted column is not
                ' checked.
                For intRow As Integer = 0 To grdMain.RowCount - 1
                    locDocType = grdMain.GetCellValue(0, intRow).ToString.Trim
                    ' A starred "*PO" counts the same as "PO"; Or evaluates both comparisons.
                    If locDocType = "PO" Or locDocType = "*PO" Then
                        blnPO = True
                    End If
                    If locDocType = "REQ" Or locDocType = "*REQ" Then
                        blnRQ = True
                    End If
                Next
            Catch ex As Exception
            End Try

            RaiseEvent RecordsChanged(blnPO, blnRQ)

        Catch ex As Exception
        End Try
    End Sub

#Region " Data Access Methods "

    ''' <summary>
    ''' Rebuilds everything from the service in a fixed order. It fetches for the Current* context,
    ''' rebinds, notifies the caller and recomputes buttons. The last two steps read the freshly
    ''' bound rows, so they must come after the rebind.
    ''' </summary>
    Private Sub RefreshData()

        Try

            ' Errors anywhere in the sequence are swallowed, so a failing step leaves the later
            ' steps unrun.
            _holdLookupData = Nothing
            _holdLookupData = New AttachmentObjects.AttachmentLookupData
            GetAttachmentData(CurrentAppId, CurrentDocType, CurrentKey, CurrentDistrict, CurrentYear)

            BindDataToGrid()
            RefreshCallingScreen()
            EnableDisableFields()

        Catch ex As Exception
        End Try
    End Sub

#End Region


    ''' <summary>
    ''' Defines the grid columns by hand (AutoGenerateColumns is False) and binds each to a
    ''' "g"-prefixed field of the service table. The order of adding fixes the indices that every
    ''' GetCellValue call uses: 0 DocType, 1 DocID, 4 Description, 5 FileType, 11 District and 12
    ''' Deleted. Inserting or moving a column here shifts all of them.
    ''' </summary>
    Private Sub FormatMainGrid()
        With grdMain
            .AutoGenerateColumns = False
            .AutoTabInReadOnlyCell = True
            .GridFont = New System.Drawing.Font("Courier New", 9.0!, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
            .HeaderFont = New System.Drawing.Font("Courier New", 9.0!, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
            ' These editable settings are overridden by BindDataToGrid, which sets ReadOnly to
            ' True.
            .Editable = True
            .ReadOnly = False
            .AllowUserToOrderColumns = True
            .RowHeadersWidth = 25
            .RowHeadersWidthSizeMode = DataGridViewRowHeadersWidthSizeMode.DisableResizing


            '12/21/09 converted to just use datasource from stored procedure
            'no longer using switch methods to load appropriate data from correct
            'table... stored procedure now handles this
            .Columns.Add("DocType", "DocType")
            .Columns("DocType").HeaderText = "Doc Type"
            .Columns("DocType").Width = 50
            .Columns("DocType").ReadOnly = True
            .Columns("DocType").Visible = True
            .Columns("DocType").SortMode = DataGridViewColumnSortMode.Automatic
            .Columns("DocType").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
            .Columns("DocType").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleLeft
            .Columns("DocType").DataPropertyName = "gDocType"

            .Columns.Add("DocID", "DocID")
            .Columns("DocID").HeaderText = "Doc ID"
            .Columns("DocID").Width = 90
            .Columns("DocID").ReadOnly = True
            .Columns("DocID").Visible = True
            .Columns("DocID").SortMode = DataGridViewColumnSortMode.Automatic
            .Columns("DocID").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
            .Columns("DocID").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleLeft
            .Columns("DocID").DataPropertyName = "gDocID"

            .Columns.Add("DocDate", "DocDate")
            .Columns("DocDate").HeaderText = "Doc Date"
            .Columns("DocDate").Width = 80
            .Columns("DocDate").ReadOnly = True
            .Columns("DocDate").Visible = True
            .Columns("DocDate").SortMode = DataGridViewColumnSortMode.Automatic
            .Columns("DocDate").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
            .Columns("DocDate").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleLeft
            .Columns("DocDate").DataPropertyName = "gDocDate"

            .Columns.Add("Key", "Key")
            .Columns("Key").HeaderText = "Key"
            .Columns("Key").Width = 150
            .Columns("Key").ReadOnly = True
            ' Hidden, but it still holds position 3 for the index-based reads.
            .Columns("Key").Visible = False
            .Columns("Key").SortMode = DataGridViewColumnSortMode.Automatic
            .Columns("Key").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
            .Columns("Key").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleLeft
            .Columns("Key").DataPropertyName = "gKey"

            .Columns.Add("Description", "Description")
            .Columns("Description").HeaderText = "Description"
            .Columns("Description").Width = 150
            .Columns("Description").ReadOnly = True
            .Columns("Description").Visible = True
            .Columns("Description").SortMode = DataGridViewColumnSortMode.Automatic
            .Columns("Description").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
            .Columns("Description").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleLeft
            .Columns("Description").DataPropertyName = "gDescription"

            .Columns.Add("FileType", "FileType")
            .Columns("FileType").HeaderText = "Type"
            .Columns("FileType").Width = 40
            .Columns("FileType").ReadOnly = True
            .Columns("FileType").Visible = True
            .Columns("FileType").SortMode = DataGridViewColumnSortMode.Automatic
            .Columns("FileType").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
            .Columns("FileType").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleLeft
            .Columns("FileType").DataPropertyName = "gFileType"

            .Columns.Add("UploadDate", "UploadDate")
            .Columns("UploadDate").HeaderText = "Upload Date"
            .Columns("UploadDate").Width = 80
            .Columns("UploadDate").ReadOnly = True
            .Columns("UploadDate").Visible = True
            .Columns("UploadDate").SortMode = DataGridViewColumnSortMode.Automatic
            .Columns("UploadDate").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            .Columns("UploadDate").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleLeft
            .Columns("UploadDate").DataPropertyName = "gUploadDate"

            .Columns.Add("TimesViewed", "TimesViewed")
            .Columns("TimesViewed").HeaderText = "Times Viewed"
            .Columns("TimesViewed").Width = 55
            .Columns("TimesViewed").ReadOnly = True
            .Columns("TimesViewed").Visible = True
            .Columns("TimesViewed").SortMode = DataGridViewColumnSortMode.Automatic
            .Columns("TimesViewed").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
            .Columns("TimesViewed").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleLeft
            .Columns("TimesViewed").DataPropertyName = "gTimesViewed"

            .Columns.Add("LastUser", "LastUser")
            .Columns("LastUser").HeaderText = "Last User"
            .Columns("LastUser").Width = 100
            .Columns("LastUser").ReadOnly = True
            .Columns("LastUser").Visible = True
            .Columns("LastUser").SortMode = DataGridViewColumnSortMode.Automatic
            .Columns("LastUser").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
            .Columns("LastUser").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleLeft
            .Columns("LastUser").DataPropertyName = "gLastUser"

            .Columns.Add("LastUserDate", "LastUserDate")
            .Columns("LastUserDate").HeaderText = "Last Date"
            .Columns("LastUserDate").Width = 80
            .Columns("LastUserDate").ReadOnly = True
            .Columns("LastUserDate").Visible = True
            .Columns("LastUserDate").SortMode = DataGridViewColumnSortMode.Automatic
            .Columns("LastUserDate").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
            .Columns("LastUserDate").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleLeft
            .Columns("LastUserDate").DataPropertyName = "gLastUserDate"

            .Columns.Add("LastUserTime", "LastUserTime")
            .Columns("LastUserTime").HeaderText = "Last Time"
            .Columns("LastUserTime").Width = 50
            .Columns("LastUserTime").ReadOnly = True
            .Columns("LastUserTime").Visible = True
            .Columns("LastUserTime").SortMode = DataGridViewColumnSortMode.Automatic
            .Columns("LastUserTime").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            .Columns("LastUserTime").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleLeft
            .Columns("LastUserTime").DataPropertyName = "gLastUserTime"

            .Columns.Add("District", "District")
            .Columns("District").HeaderText = "Dist"
            .Columns("District").Width = 40
            .Columns("District").ReadOnly = True
            .Columns("District").Visible = True
            .Columns("District").SortMode = DataGridViewColumnSortMode.Automatic
            .Columns("District").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
            .Columns("District").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleLeft
            .Columns("District").DataPropertyName = "gDistrict"

            .Columns.Add("Deleted", "Deleted")
            .Columns("Deleted").HeaderText = "Deleted"
            .Columns("Deleted").Width = 65
            .Columns("Deleted").ReadOnly = True
            ' Only super users see the Deleted flag, but the column exists for everyone, so index
            ' 12 can be read even when it is hidden.
            If UserSecurityManager.USERSEC_ATCHSU.SuperUser = True Then
                .Columns("Deleted").Visible = True
            Else
                .Columns("Deleted").Visible = False
            End If
            .Columns("Deleted").SortMode = DataGridViewColumnSortMode.Automatic
            .Columns("Deleted").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            .Columns("Deleted").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleLeft
            .Columns("Deleted").DataPropertyName = "gDeleted"
        End With
    End Sub

    ''' <summary>
    ''' Writes to this form's status strip through the shared manager; used for progress text and
    ''' service errors.
    ''' </summary>
    Private Sub DisplayStatus(ByVal msg As String)
        TELTANORStatusStripManager.setStatusMessage(Me, msg)
    End Sub

    ''' <summary>
    ''' Recomputes which actions are available from the row count, CurrentAppId, CurrentDocType, and
    ''' the user's view-only and super-user rights. Row actions also use the current row's doc type
    ''' and file type. App IDs other than the AP-year and vendor lookups leave the import and URL
    ''' buttons unchanged, and, when rows exist, the row-action buttons too.
    ''' </summary>
    Private Sub EnableDisableFields()

        ' Displaying needs a row to open.
        If grdMain.RowCount < 1 Then
            mnuDisplayFile.Enabled = False
            tsbDisplayFile.Enabled = False
        Else
            mnuDisplayFile.Enabled = True
            tsbDisplayFile.Enabled = True
        End If

        ' determine if entry user can view no PO or PO requisitions for import or URL attachments
        If CurrentAppId = IAttachService.AttachmentAppID.GLDSYearAPAttachmentLookup Then
            Select Case CurrentDocType
                Case IAttachService.AttachmentDocType.GLDSYearPaymentMemo
                    If UserSecurityManager.USERSEC_ATTACH.PMViewOnly = True Then
                        mnuImport.Enabled = False
                        tsbImport.Enabled = False
                        mnuURL.Enabled = False
                        tsbURL.Enabled = False
                    Else
                        mnuImport.Enabled = True
                        tsbImport.Enabled = True
                        mnuURL.Enabled = True
                        tsbURL.Enabled = True
                    End If

                Case IAttachService.AttachmentDocType.GLDSYearPurchaseOrder
                    If UserSecurityManager.USERSEC_ATTACH.POViewOnly = True Then
                        mnuImport.Enabled = False
                        tsbImport.Enabled = False
                        mnuURL.Enabled = False
                        tsbURL.Enabled = False
                    Else
                        mnuImport.Enabled = True
                        tsbImport.Enabled = True
                        mnuURL.Enabled = True
                        tsbURL.Enabled = True
                    End If

                Case IAttachService.AttachmentDocType.GLDSYearRequisition
                    If UserSecurityManager.USERSEC_ATTACH.ReqViewOnly = True Then
                        mnuImport.Enabled = False
                        tsbImport.Enabled = False
                        mnuURL.Enabled = False
                        tsbURL.Enabled = False
                    Else
                        mnuImport.Enabled = True
                        tsbImport.Enabled = True
                        mnuURL.Enabled = True
                        tsbURL.Enabled = True
                    End If
                ' Other document types keep their current upload button state.
                Case Else
            End Select
        End If

        If CurrentAppId = IAttachService.AttachmentAppID.VendorAttachmentLookup Then
            If UserSecurityManager.USERSEC_ATTACH.VenViewOnly = True Then
                mnuImport.Enabled = False
                tsbImport.Enabled = False
                mnuURL.Enabled = False
                tsbURL.Enabled = False
            Else
                mnuImport.Enabled = True
                tsbImport.Enabled = True
                mnuURL.Enabled = True
                tsbURL.Enabled = True
            End If
        End If

        ' Undelete is hidden from users who are not super users; the Enabled settings below only
        ' matter when it is visible.
        If UserSecurityManager.USERSEC_ATCHSU.SuperUser = True Then
            mnuUnDelete.Visible = True
            tsbUnDelete.Visible = True
        Else
            mnuUnDelete.Visible = False
            tsbUnDelete.Visible = False
        End If


        Try
            ' With no rows, every row action is disabled regardless of rights.
            If grdMain.RowCount < 1 Then
                mnuUnDelete.Enabled = False
                tsbUnDelete.Enabled = False
                mnuDelete.Enabled = False
                tsbDelete.Enabled = False
                mnuChangeURL.Enabled = False
                tsbChangeURL.Enabled = False
                mnuChangeDesc.Enabled = False
                tsbChangeDesc.Enabled = False
            Else
                Select Case CurrentAppId
                    Case IAttachService.AttachmentAppID.GLDSYearAPAttachmentLookup
                        Dim strLookup As String
                        ' Row actions follow the selected row's trimmed doc type. "*PO", "*REQ"
                        ' and anything other than "REQ", "PO" or "PM" fall to the last branch,
                        ' where all row actions are disabled.
                        strLookup = grdMain.GetCellValue(0, grdMain.GetCurrentRow).ToString.Trim
                        If strLookup = "REQ" Then
                            ' The requisition view-only right disables delete, undelete and
                            ' description change. Otherwise delete and description change are on,
                            ' and undelete follows the super-user right.
                            If UserSecurityManager.USERSEC_ATTACH.ReqViewOnly = True Then
                                mnuUnDelete.Enabled = False
                                tsbUnDelete.Enabled = False
                                mnuDelete.Enabled = False
                                tsbDelete.Enabled = False
                                mnuChangeDesc.Enabled = False
                                tsbChangeDesc.Enabled = False
                            Else
                                'check access
                                If UserSecurityManager.USERSEC_ATCHSU.SuperUser = True Then
                                    mnuUnDelete.Enabled = True
                                    tsbUnDelete.Enabled = True
                                Else
                                    mnuUnDelete.Enabled = False
                                    tsbUnDelete.Enabled = False
                                End If

                                mnuDelete.Enabled = True
                                tsbDelete.Enabled = True
                                mnuChangeDesc.Enabled = True
                                tsbChangeDesc.Enabled = True
                            End If

                            Dim locfileType As String = grdMain.GetCellValue(5, grdMain.GetCurrentRow).ToString.Trim
                            'allow change of filetype only if URL
                            If locfileType = "URL" Then
                                If UserSecurityManager.USERSEC_ATTACH.ReqViewOnly = True Then
                                    mnuChangeURL.Enabled = False
                                    tsbChangeURL.Enabled = False
                                Else
                                    mnuChangeURL.Enabled = True
                                    tsbChangeURL.Enabled = True
                                End If
                            Else
                                mnuChangeURL.Enabled = False
                                tsbChangeURL.Enabled = False
                            End If

                        ElseIf strLookup = "PO" Then
                            If UserSecurityManager.USERSEC_ATTACH.POViewOnly = True Then
                                mnuUnDelete.Enabled = False
                                tsbUnDelete.Enabled = False
                                mnuDelete.Enabled = False
                                tsbDelete.Enabled = False
                                mnuChangeDesc.Enabled = False
                                tsbChangeDesc.Enabled = False
                            Else
                                'check access
                                If UserSecurityManager.USERSEC_ATCHSU.SuperUser = True Then
                                    mnuUnDelete.Enabled = True
                                    tsbUnDelete.Enabled = True
                                Else
                                    mnuUnDelete.Enabled = False
                                    tsbUnDelete.Enabled = False
                                End If

                                mnuDelete.Enabled = True
                                tsbDelete.Enabled = True
                                mnuChangeDesc.Enabled = True
                                tsbChangeDesc.Enabled = True
                            End If

                            Dim locfileType As String = grdMain.GetCellValue(5, grdMain.GetCurrentRow).ToString.Trim
                            'allow change of filetype only if URL
                            If locfileType = "URL" Then
                                If UserSecurityManager.USERSEC_ATTACH.POViewOnly = True Then
                                    mnuChangeURL.Enabled = False
                                    tsbChangeURL.Enabled = False
                                Else
                                    mnuChangeURL.Enabled = True
                                    tsbChangeURL.Enabled = True
                                End If
                            Else
                                mnuChangeURL.Enabled = False
                                tsbChangeURL.Enabled = False
                            End If

                        ElseIf strLookup = "PM" Then
                            If UserSecurityManager.USERSEC_ATTACH.PMViewOnly = True Then
                                mnuUnDelete.Enabled = False
                                tsbUnDelete.Enabled = False
                                mnuDelete.Enabled = False
                                tsbDelete.Enabled = False
                                mnuChangeDesc.Enabled = False
                                tsbChangeDesc.Enabled = False
                            Else
                                'check access
                                If UserSecurityManager.USERSEC_ATCHSU.SuperUser = True Then
                                    mnuUnDelete.Enabled = True
                                    tsbUnDelete.Enabled = True
                                Else
                                    mnuUnDelete.Enabled = False
                                    tsbUnDelete.Enabled = False
                                End If

                                mnuDelete.Enabled = True
                                tsbDelete.Enabled = True
                                mnuChangeDesc.Enabled = True
                                tsbChangeDesc.Enabled = True
                            End If

                            Dim locfileType As String = grdMain.GetCellValue(5, grdMain.GetCurrentRow).ToString.Trim
                            'allow change of filetype only if URL
                            If locfileType = "URL" Then
                                If UserSecurityManager.USERSEC_ATTACH.PMViewOnly = True Then
                                    mnuChangeURL.Enabled = False
                                    tsbChangeURL.Enabled = False
                                Else
                                    mnuChangeURL.Enabled = True
                                    tsbChangeURL.Enabled = True
                                End If
                            Else
                                mnuChangeURL.Enabled = False
                                tsbChangeURL.Enabled = False
                            End If

                        Else
                            mnuUnDelete.Enabled = False
                            tsbUnDelete.Enabled = False
                            mnuDelete.Enabled = False
                            tsbDelete.Enabled = False
                            mnuChangeDesc.Enabled = False
                            tsbChangeDesc.Enabled = False
                            mnuChangeURL.Enabled = False
                            tsbChangeURL.Enabled = False
                        End If

                    ' Vendor attachments use a single view-only right for all rows, whatever their
                    ' doc type.
                    Case IAttachService.AttachmentAppID.VendorAttachmentLookup
                        If UserSecurityManager.USERSEC_ATTACH.VenViewOnly = True Then
                            mnuUnDelete.Enabled = False
                            tsbUnDelete.Enabled = False
                            mnuDelete.Enabled = False
                            tsbDelete.Enabled = False
                            mnuChangeDesc.Enabled = False
                            tsbChangeDesc.Enabled = False
                        Else
                            'check access
                            If UserSecurityManager.USERSEC_ATCHSU.SuperUser = True Then
                                mnuUnDelete.Enabled = True
                                tsbUnDelete.Enabled = True
                            Else
                                mnuUnDelete.Enabled = False
                                tsbUnDelete.Enabled = False
                            End If

                            mnuDelete.Enabled = True
                            tsbDelete.Enabled = True
                            mnuChangeDesc.Enabled = True
                            tsbChangeDesc.Enabled = True
                        End If

                        Dim locfileType As String = grdMain.GetCellValue(5, grdMain.GetCurrentRow).ToString.Trim
                        'allow change of filetype only if URL
                        If locfileType = "URL" Then
                            If UserSecurityManager.USERSEC_ATTACH.VenViewOnly = True Then
                                mnuChangeURL.Enabled = False
                                tsbChangeURL.Enabled = False
                            Else
                                mnuChangeURL.Enabled = True
                                tsbChangeURL.Enabled = True
                            End If
                        Else
                            mnuChangeURL.Enabled = False
                            tsbChangeURL.Enabled = False
                        End If

                End Select

            End If
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Assigns menu and toolbar images and tool tips; the shortcut keys shown in the tool tips are
    ''' text only. It runs from the constructor under On Error Resume Next, so a missing icon skips
    ''' only that one statement.
    ''' </summary>
    Private Sub SetupIcons()
        With Me
            .mnuPrint.ToolTipText = "Print this Form"
            .mnuPrint.Image = TELTANORGlobal.GetTELTANORIcon("icoPRINTSCREEN24").ToBitmap
            .mnuClose.ToolTipText = "Close this Form"
            .mnuClose.Image = TELTANORGlobal.GetTELTANORIcon("icoEXITS24").ToBitmap
            .mnuPrintGrid.ToolTipText = "Grid Output"
            .mnuPrintGrid.Image = TELTANORGlobal.GetTELTANORIcon("icoGRIDOUTPUT24").ToBitmap

            .mnuDisplayFile.ToolTipText = "Display File"
            .mnuDisplayFile.Image = TELTANORGlobal.GetTELTANORIcon("icoDOC24").ToBitmap
            .mnuDelete.ToolTipText = "Delete File"
            .mnuDelete.Image = TELTANORGlobal.GetTELTANORIcon("icoDELETE24").ToBitmap
            .mnuUnDelete.ToolTipText = "UnDelete File"
            .mnuUnDelete.Image = TELTANORGlobal.GetTELTANORIcon("icoWIZARD24").ToBitmap

            .mnuImport.ToolTipText = "Upload File"
            .mnuImport.Image = TELTANORGlobal.GetTELTANORIcon("icoQUICKADD24").ToBitmap
            .mnuURL.ToolTipText = "Upload Attachment"
            .mnuURL.Image = TELTANORGlobal.GetTELTANORIcon("icoWORLD24").ToBitmap
            .mnuRefresh.ToolTipText = "Refresh"
            .mnuRefresh.Image = TELTANORGlobal.GetTELTANORIcon("icoREFRESH24").ToBitmap
            .mnuChangeURL.ToolTipText = "Change Attachment"
            .mnuChangeURL.Image = TELTANORGlobal.GetTELTANORIcon("icoUP24").ToBitmap
            .mnuChangeDesc.ToolTipText = "Change Description"
            .mnuChangeDesc.Image = TELTANORGlobal.GetTELTANORIcon("icoHEADING124").ToBitmap

            .tsbChangeDesc.ToolTipText = "Change Description [F7]"
            .tsbChangeDesc.Image = TELTANORGlobal.GetTELTANORIcon("icoHEADING124").ToBitmap

            .tsbImport.ToolTipText = "Upload File"
            .tsbImport.Image = TELTANORGlobal.GetTELTANORIcon("icoQUICKADD24").ToBitmap

            .tsbURL.ToolTipText = "Upload URL"
            .tsbURL.Image = TELTANORGlobal.GetTELTANORIcon("icoWORLD24").ToBitmap

            .tsbClose.ToolTipText = "Close [F12]"
            .tsbClose.Image = TELTANORGlobal.GetTELTANORIcon("icoEXITS24").ToBitmap


            .tsbPrintForm.ToolTipText = "Print this Form [F11]"
            .tsbPrintForm.Image = TELTANORGlobal.GetTELTANORIcon("icoPRINTSCREEN24").ToBitmap
            .tsbPrintGrid.ToolTipText = "Grid Output [Shift + F11]"
            .tsbPrintGrid.Image = TELTANORGlobal.GetTELTANORIcon("icoGRIDOUTPUT24").ToBitmap

            .tsbDisplayFile.Image = TELTANORGlobal.GetTELTANORIcon("icoDOC24").ToBitmap
            .tsbDisplayFile.ToolTipText = "Display File [Alt + F11]"


            .tsbDelete.Image = TELTANORGlobal.GetTELTANORIcon("icoDELETE24").ToBitmap
            .tsbDelete.ToolTipText = "Delete File [Ctrl + F8]"

            .tsbUnDelete.Image = TELTANORGlobal.GetTELTANORIcon("icoWIZARD24").ToBitmap
            .tsbUnDelete.ToolTipText = "Undelete File [Ctrl + Shift + F8]"
            .tsbRefresh.ToolTipText = "Refresh [F3]"
            .tsbRefresh.Image = TELTANORGlobal.GetTELTANORIcon("icoREFRESH24").ToBitmap

            .tsbChangeURL.ToolTipText = "Change Attachment [F6]"
            .tsbChangeURL.Image = TELTANORGlobal.GetTELTANORIcon("icoUP24").ToBitmap


        End With


    End Sub

    ''' <summary>
    ''' Builds the caption from the district and its record name. AP-year uses CurrentYear, vendor
    ''' uses TELTANORClass.UserYear, and the fixed-asset, vehicle and work-order lookups use a name
    ''' without a year. Any other app ID leaves the caption unchanged.
    ''' </summary>
    Private Sub SetupCaption()

        Try
            Select Case CurrentAppId
                Case IAttachService.AttachmentAppID.GLDSYearAPAttachmentLookup
                    CoreRoutines.SetupFormCaption(Me, "Manage Attachments", CurrentDistrict & " - " & CurrentGLDSYSDistRecordName(CurrentDistrict, CurrentYear), "TELTANOR/OASIS")
                Case IAttachService.AttachmentAppID.VendorAttachmentLookup
                    CoreRoutines.SetupFormCaption(Me, "Manage Attachments", CurrentDistrict & " - " & CurrentGLDSYSDistRecordName(CurrentDistrict, TELTANORClass.UserYear), "TELTANOR/OASIS")
                Case IAttachService.AttachmentAppID.FixedAssetsAttachmentLookup
                    CoreRoutines.SetupFormCaption(Me, "Manage Attachments", CurrentDistrict & " - " & CurrentPerpayDistRecordName(CurrentDistrict), "TELTANOR/OASIS")
                Case IAttachService.AttachmentAppID.VehicleAttachmentLookup
                    CoreRoutines.SetupFormCaption(Me, "Manage Attachments", CurrentDistrict & " - " & CurrentPerpayDistRecordName(CurrentDistrict), "TELTANOR/OASIS")
                Case IAttachService.AttachmentAppID.WorkorderAttachmentLookup
                    CoreRoutines.SetupFormCaption(Me, "Manage Attachments", CurrentDistrict & " - " & CurrentPerpayDistRecordName(CurrentDistrict), "TELTANOR/OASIS")

            End Select
        Catch ex As Exception
            ' If the name lookup throws, the caption still shows the district, followed by "NO
            ' NAME".
            CoreRoutines.SetupFormCaption(Me, "Manage Attachments", CurrentDistrict & " - NO NAME", "TELTANOR/OASIS")
        End Try
    End Sub

#End Region

#Region " Service Methods "

    ''' <summary>
    ''' Records the requested context in the Current* values, then fills a lookup request and sends
    ''' it. A blank key, the key "000000", or a user without ReqVeiwable returns before the request,
    ''' leaving _HasFiles False and an empty lookup object for BindDataToGrid.
    ''' </summary>
    Private Sub GetAttachmentData(ByVal pAppID As IAttachService.AttachmentAppID, ByVal pDocType As IAttachService.AttachmentDocType, ByVal pKey As String, ByVal pDistrict As String, ByVal pYear As String)

        'set globals
        CurrentAppId = pAppID
        CurrentDocType = pDocType
        CurrentKey = pKey
        CurrentDistrict = pDistrict
        ' A year that is not blank goes through getFullYear; a blank year is stored as it is.
        If pYear.Trim <> "" Then
            CurrentYear = getFullYear(pYear)
        Else
            CurrentYear = pYear
        End If

        _HasFiles = False
        Try
            _holdLookupData = Nothing
            _holdLookupData = New AttachmentObjects.AttachmentLookupData
            ' These exits still keep the Current* values just set and the new empty lookup object.
            If pKey.Trim = "" Then Exit Sub
            If pKey = "000000" Then Exit Sub
            If UserSecurityManager.USERSEC_ATTACH.ReqVeiwable = False Then Exit Sub
            With _holdLookupData
                .District = pDistrict
                If pYear.Trim <> "" Then
                    .Year = getFullYear(pYear)
                Else
                    .Year = pYear
                End If
                ' Only the AP-year and vendor app IDs get an AppID code; other app IDs leave the
                ' property as the new object starts it.
                Select Case pAppID
                    Case IAttachService.AttachmentAppID.GLDSYearAPAttachmentLookup
                        .AppID = "APY"
                    Case IAttachService.AttachmentAppID.VendorAttachmentLookup
                        .AppID = "VND"
                End Select
                ' Enum values become the service's doc type codes; for example,
                ' GLDSYearPurchaseOrder becomes "PO" and NONE becomes "".
                Select Case pDocType
                    Case IAttachService.AttachmentDocType.NONE
                        .DocumentType = ""
                    Case IAttachService.AttachmentDocType.GLDSYearRequisition
                        .DocumentType = "REQ"
                    Case IAttachService.AttachmentDocType.GLDSYearPurchaseOrder
                        .DocumentType = "PO"
                    Case IAttachService.AttachmentDocType.GLDSYearPaymentMemo
                        .DocumentType = "PM"
                    Case IAttachService.AttachmentDocType.GLDSYearContract
                        .DocumentType = "CNTRCT"
                    Case IAttachService.AttachmentDocType.GLDSYearW9
                        .DocumentType = "W9"
                    Case IAttachService.AttachmentDocType.OTHER
                        .DocumentType = "OTHER"
                End Select
                .Key = pKey
            End With

            ' The reply replaces _holdLookupData, so HasFiles is read from the service's answer,
            ' not from the request.
            CheckForAttachments()

            If _holdLookupData.HasFiles = True Then
                _HasFiles = True
            End If

        Catch ex As Exception
            ' Errors go to the status strip instead of a dialog, and _HasFiles stays False.
            DisplayStatus(ex.Message)
        End Try

    End Sub

#End Region

#Region " Core Methods "

    ''' <summary>
    ''' Sends the lookup and keeps the reply as _holdLookupData. It returns True when the service
    ''' reported an error, the reverse of RetrieveFile and DeleteFile.
    ''' </summary>
    Private Function CheckForAttachments() As Boolean
        _holdLookupData.DBErrorMessage = ""
        _holdLookupData = ServiceProxy.SendLookupCommand(_holdLookupData)
        If _holdLookupData.HadDBError = True Then

            DisplayStatus(_holdLookupData.DBErrorMessage)
        End If
        Return _holdLookupData.HadDBError
    End Function
    ''' <summary>
    ''' Sends _holdRetrieveFileData, which the caller fills with District and DocID first, and
    ''' replaces it with the reply that carries the content and file name. It returns True when no
    ''' error was reported.
    ''' </summary>
    Private Function RetrieveFile(ByVal DisplayProgress As Boolean) As Boolean
        _holdRetrieveFileData.DBErrorMessage = ""
        DisplayStatus("Loading File...")
        _holdRetrieveFileData = ServiceProxy.RetrieveFileCommand(_holdRetrieveFileData)
        If _holdRetrieveFileData.HadDBError = True Then
            DisplayStatus(_holdRetrieveFileData.DBErrorMessage)
        End If
        DisplayStatus("")
        Return Not _holdRetrieveFileData.HadDBError
    End Function
    ''' <summary>
    ''' Sends _holdDeleteFileData, which the caller fills with DocID and the PermanentlyDelete or
    ''' UnDelete flag. It keeps the reply so the caller can show DBErrorMessage, and returns True
    ''' when no error was reported.
    ''' </summary>
    Private Function DeleteFile() As Boolean
        _holdDeleteFileData.DBErrorMessage = ""
        DisplayStatus("Deleting File...")
        _holdDeleteFileData = ServiceProxy.DeleteFileCommand(_holdDeleteFileData)
        If _holdDeleteFileData.HadDBError = True Then
            DisplayStatus(_holdDeleteFileData.DBErrorMessage)
        End If
        DisplayStatus("")
        Return Not _holdDeleteFileData.HadDBError
    End Function


#End Region

End Class
