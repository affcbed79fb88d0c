' Lets the user attach either a local file or, in URL mode, a typed reference to a record
' identified by district, year, application and key, then uploads it through the attachment
' service. The constructor stores the record's identity. Load then builds the dropdowns and
' caption and, outside URL mode, opens the file picker at once through ImportFile, which checks
' per-document-type size limits and reads the chosen file into _holdFileString. SaveData validates
' the inputs, fills an AttachmentsUploadFileData and hands it to AttachemntUpdated, which makes a
' test call, sends the data in batches of 50 fixed-width records and makes a completion call, each
' through UpdateAttachments. _holdFileString is the shared state that EnableDisableFields reads to
' decide whether Save is available.
Imports TELTANORSystem.TELTANORNetBase
Imports TELTANORSystem.ConstantsAndStructures.TELTANOREnumerations
Imports TELTANORSystem.GUI.Forms
Imports System.Windows.Forms
Imports TELTANORSystem.WCFServices.Services
Imports TELTANORSystem.WCFServices.Services.AttachmentObjects

''' <summary>
''' Opened by a caller with the record's identity and closed by SaveData after a successful upload;
''' callers handle AttachmentAdded to learn that an attachment was stored.
''' </summary>
Public Class frmUploadFile

    '-----------------------------------------------------------------------------
    '
    '       frmUploadFileGeneric class
    '
    '       Program:    Attachments Manager
    '
    '       Purpose:    This class encapsulates the functions and variables
    '                   needed to Entry New Record(s).  
    '
    '       $Header:  $
    '       $NoKeywords$
    '
    '-----------------------------------------------------------------------------
    '   Revision History
    '
    '   $Log:  $
    '
    '-----------------------------------------------------------------------------

#Region "Internal Variables"
    ''' <summary>
    ''' Created in Load, so status strip and progress bar calls only work once the form has loaded.
    ''' </summary>
    Dim _SSManager As TELTANORStatusStripManager

    ''' <summary>
    ''' Stays False everywhere in this class, so every assignment to Mode also refreshes the Save
    ''' and Import buttons.
    ''' </summary>
    Dim _InitialLoad As Boolean = False
    Dim _Mode As DATA_FORM_MODE
    ''' <summary>
    ''' Holds what will be uploaded: the converted file contents from ImportFile, or the typed text
    ''' in URL mode. While it is blank, EnableDisableFields keeps Save disabled.
    ''' </summary>
    Dim _holdFileString As String = ""
    ''' <summary>
    ''' _AppId through _URLMode are set once by the parameterized constructor and drive the
    ''' dropdowns, caption, size limits and service codes.
    ''' </summary>
    Dim _AppId As IAttachService.AttachmentAppID
    Dim _DocType As IAttachService.AttachmentDocType
    Dim _Key As String = ""
    Dim _District As String = ""
    Dim _Year As String = ""
    Dim _URLMode As Boolean = False
    ''' <summary>
    ''' Raised by SaveData only after every step of the upload has succeeded, and before the form
    ''' closes.
    ''' </summary>
    Public Event AttachmentAdded()
    ''' <summary>
    ''' Replaced by a new instance in each SaveData call and again by the reply of each
    ''' UpdateAttachments call.
    ''' </summary>
    Dim _holdUploadFileData As AttachmentsUploadFileData = New AttachmentsUploadFileData()
#End Region

#Region " Windows Form Designer generated code "
    Public Sub New()
        MyBase.New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Stores the record identity that every later step uses; nothing is loaded until the form's
    ''' Load event.
    ''' </summary>
    Public Sub New(pDistrict As String, pYear As String, pAppID As IAttachService.AttachmentAppID, pDocType As IAttachService.AttachmentDocType, pKey As String, pURLMode As Boolean)
        MyBase.New()
        Try

        Catch ex As Exception

        End Try
        'This call is required by the Windows Form Designer.

        InitializeComponent()
        Me.Icon = TELTANORGlobal.GetTELTANORIcon("icoFOLDER24")

        _District = pDistrict
        ' An empty pYear falls back to the signed-in user's year, so callers without a year may
        ' pass "".
        If pYear = ("") Then
            _Year = TELTANORClass.UserYear
        Else
            _Year = pYear
        End If
        _AppId = pAppID
        _DocType = pDocType
        _Key = pKey
        _URLMode = pURLMode
    End Sub

    Public Property Mode() As DATA_FORM_MODE
        Get
            Return _Mode
        End Get
        Set(ByVal Value As DATA_FORM_MODE)
            ' The status strip call below fails before Load has created _SSManager, and the empty
            ' Catch swallows that failure.
            _Mode = Value
            Try
                ' setup the status strip
                _SSManager.SetUpStatusStrips(True, True, True, True, False, True, True, True, True, TELTANORStatusStripMode.ShowStatusPanels, Mode)
            Catch ex As Exception

            End Try

            If Not _InitialLoad Then
                EnableDisableFields()
            End If
        End Set
    End Property

#End Region

#Region "Form Events"

    Private Sub frmUploadFile_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed

    End Sub

    ''' <summary>
    ''' The order matters: the dropdowns must exist before URL mode selects "URL" and before
    ''' ImportFile sets the file type, and _SSManager must be created before the status strip is set
    ''' up.
    ''' </summary>
    Private Sub frmUploadFile_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' setup the icons
        SetupIcons()
        'load the dropdown boxes
        LoadDropdowns()
        'SetUp the Form Caption
        setupFormCaption()
        ' create the status strip manager
        _SSManager = New TELTANORStatusStripManager(Me)

        ' setup the status strip
        _SSManager.SetUpStatusStrips(True, True, True, True, False, True, True, True, True, TELTANORStatusStripMode.ShowStatusPanels, Mode)
        LoadSettings()
        EnableDisableFields()
        ' URL mode relabels the form for a typed reference and shows the text box in place of the
        ' file name label.
        If _URLMode Then
            lblFile.Text = "Reference :"
            lblType.Text = "Reference Type:"
            lblFileName.Visible = False
            txtURL.Visible = True
            ' LoadDropdowns added only a "URL" row in this mode; this line replaces its default
            ' selection of " ".
            cboFileType.SelectedValue = "URL"
        Else
            txtURL.Visible = False
            lblFileName.Visible = True
            ' The picker opens straight away. If the user cancels, the form stays empty with Save
            ' disabled until Import is used again.
            ImportFile()
        End If

    End Sub

    ''' <summary>
    ''' The form's placement is saved on every close, including the Close call that follows a
    ''' successful upload.
    ''' </summary>
    Private Sub frmUploadFile_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        SaveSettings()
    End Sub

    Private Sub tsbSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbSave.Click, mnuSave.Click
        SaveData()
    End Sub

    Private Sub tsmImport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbImport.Click, mnuImport.Click
        ImportFile()
    End Sub

    Private Sub tsmClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbClose.Click, mnuClose.Click
        Close()
    End Sub

#End Region

#Region "Private Functions"

    ''' <summary>
    ''' Every keystroke copies the reference into _holdFileString, so Save becomes available as soon
    ''' as the text box is not blank.
    ''' </summary>
    Private Sub txtURL_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtURL.TextChanged
        _holdFileString = txtURL.Text
        EnableDisableFields()
    End Sub

    ''' <summary>
    ''' Fills both dropdowns in two separate Try blocks, so a failure building the file types does
    ''' not stop the document types from loading.
    ''' </summary>
    Private Sub LoadDropdowns()
        ' populate the file type dropdown list

        Try
            Dim holdDataTable As DataTable
            Dim newRow As DataRow
            holdDataTable = New DataTable("holdDataSet")
            Dim sortExpression As String
            holdDataTable.Columns.Add("Value", Type.GetType("System.String"))
            holdDataTable.Columns.Add("Description", Type.GetType("System.String"))
            If _URLMode Then
                newRow = holdDataTable.NewRow()
                newRow("Value") = "URL"
                newRow("Description") = "URL"
                holdDataTable.Rows.Add(newRow)
            Else
                ' The blank first row lets the form start with no file type chosen; SaveData
                ' rejects that blank value.
                newRow = holdDataTable.NewRow()
                newRow("Value") = " "
                newRow("Description") = " "
                holdDataTable.Rows.Add(newRow)

                newRow = holdDataTable.NewRow()
                newRow("Value") = "PDF"
                newRow("Description") = "PDF"
                holdDataTable.Rows.Add(newRow)

                newRow = holdDataTable.NewRow()
                newRow("Value") = "JPG"
                newRow("Description") = "JPG"
                holdDataTable.Rows.Add(newRow)

                newRow = holdDataTable.NewRow()
                newRow("Value") = "XLS"
                newRow("Description") = "XLS"
                holdDataTable.Rows.Add(newRow)


                newRow = holdDataTable.NewRow()
                newRow("Value") = "XLSX"
                newRow("Description") = "XLSX"
                holdDataTable.Rows.Add(newRow)

                newRow = holdDataTable.NewRow()
                newRow("Value") = "DOC"
                newRow("Description") = "DOC"
                holdDataTable.Rows.Add(newRow)

                newRow = holdDataTable.NewRow()
                newRow("Value") = "DOCX"
                newRow("Description") = "DOCX"
                holdDataTable.Rows.Add(newRow)

                newRow = holdDataTable.NewRow()
                newRow("Value") = "TIF"
                newRow("Description") = "TIF"
                holdDataTable.Rows.Add(newRow)

                newRow = holdDataTable.NewRow()
                newRow("Value") = "TXT"
                newRow("Description") = "TXT"
                holdDataTable.Rows.Add(newRow)

            End If


            ' The format call yields a sort on Description ascending in the DefaultView, which the
            ' combo box shows. The blank row sorts ahead of the letter codes.
            sortExpression = "{0} {1}"
            sortExpression = String.Format(sortExpression, "Description", " ASC")
            holdDataTable.DefaultView.Sort = sortExpression
            cboFileType.DataSource = holdDataTable
            cboFileType.DisplayMember = "Description"
            cboFileType.ValueMember = "Value"
            ' Starts on the blank row; ImportFile later selects the picked file's extension.
            cboFileType.SelectedValue = " "
        Catch ex As Exception

        End Try

        ' Rows depend on the caller. An AP lookup gets the single row that matches _DocType, a
        ' vendor lookup gets three rows, and any other application gets an empty table, so
        ' SaveData then sends "" as the document type.
        Try
            Dim holdDataTable As DataTable
            Dim newRow As DataRow
            holdDataTable = New DataTable("holdDataSet")
            Dim sortExpression As String
            holdDataTable.Columns.Add("Value", Type.GetType("System.String"))
            holdDataTable.Columns.Add("Description", Type.GetType("System.String"))
            If _AppId = IAttachService.AttachmentAppID.GLDSYearAPAttachmentLookup Then
                If _DocType = IAttachService.AttachmentDocType.GLDSYearRequisition Then
                    newRow = holdDataTable.NewRow()
                    newRow("Value") = "REQ"
                    ' Descriptions pad each code to the same width so the dashes line up in the
                    ' dropdown.
                    newRow("Description") = "REQ    - Requisition"
                    holdDataTable.Rows.Add(newRow)
                End If
                If _DocType = IAttachService.AttachmentDocType.GLDSYearPurchaseOrder Then
                    newRow = holdDataTable.NewRow()
                    newRow("Value") = "PO"
                    newRow("Description") = "PO     - Purchase Order"
                    holdDataTable.Rows.Add(newRow)
                End If
                If _DocType = IAttachService.AttachmentDocType.GLDSYearPaymentMemo Then
                    newRow = holdDataTable.NewRow()
                    newRow("Value") = "PM"
                    newRow("Description") = "PM     - Payment"
                    holdDataTable.Rows.Add(newRow)
                End If
            End If
            If _AppId = IAttachService.AttachmentAppID.VendorAttachmentLookup Then

                newRow = holdDataTable.NewRow()
                newRow("Value") = "CNTRCT"
                newRow("Description") = "CNTRCT - Contract"
                holdDataTable.Rows.Add(newRow)

                newRow = holdDataTable.NewRow()
                newRow("Value") = "OTHER"
                newRow("Description") = "OTHER  - Other"
                holdDataTable.Rows.Add(newRow)

                newRow = holdDataTable.NewRow()
                newRow("Value") = "W9"
                newRow("Description") = "W9     - W9"
                holdDataTable.Rows.Add(newRow)

            End If

            sortExpression = "{0} {1}"
            sortExpression = String.Format(sortExpression, "Description", " ASC")
            Try
                holdDataTable.DefaultView.Sort = sortExpression
            Catch ex As Exception

            End Try
            cboDocType.DataSource = holdDataTable
            cboDocType.DisplayMember = "Description"
            cboDocType.ValueMember = "Value"
            ' Preselects the row added above so the user does not have to choose; ImportFile reads
            ' this value to pick a size limit.
            If _AppId = IAttachService.AttachmentAppID.GLDSYearAPAttachmentLookup Then
                If _DocType = IAttachService.AttachmentDocType.GLDSYearRequisition Then
                    cboDocType.SelectedValue = "REQ"
                End If
                If _DocType = IAttachService.AttachmentDocType.GLDSYearPurchaseOrder Then
                    cboDocType.SelectedValue = "PO"
                End If
                If _DocType = IAttachService.AttachmentDocType.GLDSYearPaymentMemo Then
                    cboDocType.SelectedValue = "PM"
                End If
            End If
            If _AppId = IAttachService.AttachmentAppID.VendorAttachmentLookup Then
                cboDocType.SelectedValue = "CNTRCT"
            End If
        Catch ex As Exception

        End Try

    End Sub
    ' the SaveSettings method saves the form settings
    Private Sub SaveSettings()
        SaveCustomSettings.SaveFormSettings(Me)
    End Sub

    ' the LoadSettings method loads the form settings
    Private Sub LoadSettings()
        SaveCustomSettings.LoadFormSettings(Me, 626, 298)
    End Sub
   
    ''' <summary>
    ''' Validates, builds the upload record and runs the upload. On success it raises
    ''' AttachmentAdded and closes; otherwise it shows the stored error.
    ''' </summary>
    Private Sub SaveData()
        Try
            ' Both checks run before the form is disabled, so a rejected save leaves the form
            ' usable as it was.
            If cboFileType.SelectedValue.ToString().Trim = "" Then
                MsgBox("A file type must be selected.", , "Upload File")
                Exit Sub
            End If
            If txtDesc.Text.Trim = "" Then
                MsgBox("A description must be entered.", , "Upload File")
                Exit Sub
            End If

            ' Disables the whole form while the service calls run so Save cannot be clicked again;
            ' the Finally below re-enables it on every path.
            Enabled = False

            _holdUploadFileData = New AttachmentsUploadFileData()
            With _holdUploadFileData
                .District = _District
                .Year = _Year
                ' Maps the caller's application to the three-letter code the service expects. Any
                ' application not listed leaves AppID at the new object's default.
                Select Case _AppId
                    Case IAttachService.AttachmentAppID.GLDSYearAPAttachmentLookup
                        .AppID = "APY"
                    Case IAttachService.AttachmentAppID.FixedAssetsAttachmentLookup
                        .AppID = "PAY"
                    Case IAttachService.AttachmentAppID.VehicleAttachmentLookup
                        .AppID = "PER"
                    Case IAttachService.AttachmentAppID.WorkorderAttachmentLookup
                        .AppID = "RET"
                    Case IAttachService.AttachmentAppID.VendorAttachmentLookup
                        .AppID = "VND"

                End Select
                ' Convert.ToString turns a missing selection into "", which happens when the
                ' document type table is empty.
                .DocumentType = Convert.ToString(cboDocType.SelectedValue)
                .Key = _Key
                .Description = txtDesc.Text
                .FileType = cboFileType.SelectedValue.ToString
                ' Every upload from this form is flagged "Y".
                .CompressedFlag = "Y"
                .FileData = _holdFileString
            End With
            ' The event is raised before Close, so its handlers run while this form is still open.
            If AttachemntUpdated() Then
                RaiseEvent AttachmentAdded()
                Enabled = True

                Close()
            Else
                Enabled = True
                ' The message comes either from the service reply or from the exception text that
                ' AttachemntUpdated stores.
                MsgBox(_holdUploadFileData.DBErrorMessage, , "Upload Attachment")
            End If
        Catch ex As Exception

        Finally

            Enabled = True

        End Try
    End Sub

    ' the ImportFile routine allows the user to import a file
    ' into the form

    Private Sub ImportFile()
        ' Lets the user pick one file, rejects files above the configured size for the current
        ' application and document type, then loads the contents and fills the type and
        ' description.
        Dim dataBytes As Byte()
        Dim fs As System.IO.Stream
        Dim fileName As String ' holds file name (for attachment description)
        Dim fileExt As String   'extension (type) of attachment
        Try
            ' reinit the file areas
            lblFile.Text = "File :"
            lblFileName.Text = ""
            lblType.Text = "Document Type:"
            _holdFileString = ""

            With OpenFileDialog1
                ' set up the open file dialog options

                ' file must exist
                .CheckFileExists = True

                ' don't open read-only
                .ShowReadOnly = False

                ' only allow one file at a time
                .Multiselect = False

                ' setup the possible file extensions we'll
                ' allow a user to pick from

                .Filter = "Select File|*.DOC;*.DOCX;*.JPG;*.PDF;*.TIF;*.TXT;*.XLS;*.XLSX"

                .FilterIndex = 2

                ' default to no filename selected
                .FileName = ""


                ' open the file dialog to get a file to open
                If .ShowDialog = DialogResult.OK Then
                    ' open the file
                    fs = .OpenFile
                    ' Size limits apply only to AP lookups (per REQ, PM or PO code) and to vendor
                    ' lookups, and only when the matching Limited flag is on. For example, with a
                    ' limit of 1000 bytes, a 1500-byte file is rejected.
                    Select Case _AppId
                        Case IAttachService.AttachmentAppID.GLDSYearAPAttachmentLookup
                            Dim holdDoc As String
                            holdDoc = Convert.ToString(cboDocType.SelectedValue).Trim
                            If holdDoc = "REQ" Then
                                If UserSecurityManager.USERSEC_ATTFS.RQFileSizeLimited Then
                                    If fs.Length > UserSecurityManager.USERSEC_ATTFS.RQFileSize Then
                                        MsgBox("The file length exceeds the maximum allowed size.", , "Upload Attachment")
                                        ' Exit Try skips reading the file; the Finally closes the
                                        ' stream and _holdFileString stays "", so Save stays
                                        ' disabled.
                                        Exit Try
                                    End If
                                End If

                            ElseIf holdDoc = "PM" Then
                                If UserSecurityManager.USERSEC_ATTFS.PMFileSizeLimited Then
                                    If fs.Length > UserSecurityManager.USERSEC_ATTFS.PMFileSize Then
                                        MsgBox("The file length exceeds the maximum allowed size.", , "Upload Attachment")
                                        Exit Try
                                    End If
                                End If

                            ElseIf holdDoc = "PO" Then
                                If UserSecurityManager.USERSEC_ATTFS.POFileSizeLimited Then
                                    If fs.Length > UserSecurityManager.USERSEC_ATTFS.POFileSize Then
                                        MsgBox("The file length exceeds the maximum allowed size.", , "Upload Attachment")
                                        Exit Try
                                    End If
                                End If
                            End If
                        Case IAttachService.AttachmentAppID.VendorAttachmentLookup
                            If UserSecurityManager.USERSEC_ATTFS.VNFileSizeLimited Then
                                If fs.Length > UserSecurityManager.USERSEC_ATTFS.VNFileSize Then
                                    MsgBox("The file length exceeds the maximum allowed size.", , "Upload Attachment")
                                    Exit Try
                                End If
                            End If
                    End Select
                    ' VB arrays take an upper bound, so Length - 1 gives exactly Length bytes: a
                    ' 1500-byte file gets dataBytes(1499), which has 1500 elements.
                    ReDim dataBytes(fs.Length - 1)
                    fs.Read(dataBytes, 0, fs.Length)
                    fs.Close()

                    ' convert the bytes to a string as
                    ' attachments are stored in the DB as strings
                    _holdFileString = ByteArrayToString(dataBytes)

                    ' get just the filename without the path
                    ' strip off the path
                    Dim holdFileString As String = ""
                    Dim I As Integer
                    holdFileString = .FileName
                    lblFileName.Text = .FileName
                    ' grab the extension (TXT, PDF, etc.)
                    I = holdFileString.LastIndexOf(".") + 1
                    fileExt = Mid(holdFileString, I + 1, Len(holdFileString) - I).Trim
                    ' Upper case matches the dropdown values such as "PDF", and the dialog filter
                    ' only offers those extensions.
                    cboFileType.SelectedValue = fileExt.ToUpper
                    ' get the filename
                    I = holdFileString.LastIndexOf(IO.Path.DirectorySeparatorChar) + 1
                    ' Same arithmetic with the last directory separator (a backslash on Windows): index 7 gives Mid(s, 9, 8) =
                    ' "bill.pdf", so the default description keeps the extension.
                    fileName = Mid(holdFileString, I + 1,
                                   Len(holdFileString) - I).Trim
                    ' The description defaults to the bare file name, and the user may edit it
                    ' before saving.
                    txtDesc.Text = fileName

                End If
            End With

        Catch ex As Exception
            ' Any failure while opening or reading is shown to the user; the fields were already
            ' cleared, so nothing partial is kept.
            MsgBox(ex.Message, , "Upload Attachment")
        Finally
            If fs IsNot Nothing Then fs.Close()
        End Try
        ' Runs after every outcome so Save reflects whether _holdFileString now holds data.
        EnableDisableFields()
    End Sub

    Private Sub DisplayStatus(msg As String)
        TELTANORSystem.TELTANORNetBase.TELTANORStatusStripManager.setStatusMessage(Me, msg)
    End Sub

    ''' <summary>
    ''' Save is enabled only while there is something to upload, and in URL mode Import is hidden
    ''' because no file is picked.
    ''' </summary>
    Private Sub EnableDisableFields()
        If _holdFileString.Trim = "" Then
            mnuSave.Enabled = False
            tsbSave.Enabled = False
        Else
            mnuSave.Enabled = True
            tsbSave.Enabled = True
        End If
        If _URLMode Then
            mnuImport.Visible = False
            tsbImport.Visible = False
            mnuSave.Text = "Attach Reference"
            tsbSave.Text = "Attach Reference"
        Else
            mnuImport.Visible = True
            tsbImport.Visible = True
            mnuSave.Text = "Upload File"
            tsbSave.Text = "Upload File"
        End If
    End Sub
    Private Sub SetupIcons()

        With Me
            ' close icon
            .mnuClose.ToolTipText = "Close this Form"
            .mnuClose.Image = TELTANORGlobal.GetTELTANORIcon("icoEXITS24").ToBitmap()
            'F4 Import
            .mnuImport.ToolTipText = "Select File to Upload"
            .mnuImport.Image = TELTANORGlobal.GetTELTANORIcon("icoQUICKADD24").ToBitmap()
            'F9 Save
            .mnuSave.ToolTipText = "Upload File"
            .mnuSave.Image = TELTANORGlobal.GetTELTANORIcon("icoDISJ24").ToBitmap()
            'F4 Import
            .tsbImport.ToolTipText = "Select File to Upload"
            .tsbImport.Image = TELTANORGlobal.GetTELTANORIcon("icoQUICKADD24").ToBitmap()
            'Close
            .tsbClose.ToolTipText = "Close [F12]"
            .tsbClose.Image = TELTANORGlobal.GetTELTANORIcon("icoEXITS24").ToBitmap()
            'Save
            .tsbSave.ToolTipText = "Upload File [F9]"
            .tsbSave.Image = TELTANORGlobal.GetTELTANORIcon("icoDISJ24").ToBitmap()

        End With
    End Sub
    ''' <summary>
    ''' AP lookups name the district for the form's year, vendor lookups use the user's year, and
    ''' the other applications use a lookup that takes no year.
    ''' </summary>
    Private Sub setupFormCaption()
        Try
            Select Case _AppId
                Case IAttachService.AttachmentAppID.GLDSYearAPAttachmentLookup
                    CoreRoutines.SetupFormCaption(Me, "Manage Attachments", _District & " - " &
                                                  CurrentGLDSYSDistRecordName(_District, _Year), "TELTANOR/OASIS")
                Case IAttachService.AttachmentAppID.VendorAttachmentLookup
                    CoreRoutines.SetupFormCaption(Me, "Manage Attachments", _District & " - " &
                                                 CurrentGLDSYSDistRecordName(_District, TELTANORClass.UserYear), "TELTANOR/OASIS")
                Case IAttachService.AttachmentAppID.FixedAssetsAttachmentLookup
                    CoreRoutines.SetupFormCaption(Me, "Manage Attachments", _District & " - " &
                                                 CurrentPerpayDistRecordName(_District), "TELTANOR/OASIS")
                Case IAttachService.AttachmentAppID.VehicleAttachmentLookup
                    CoreRoutines.SetupFormCaption(Me, "Manage Attachments", _District & " - " &
                                                 CurrentPerpayDistRecordName(_District), "TELTANOR/OASIS")
                Case IAttachService.AttachmentAppID.WorkorderAttachmentLookup
                    CoreRoutines.SetupFormCaption(Me, "Manage Attachments", _District & " - " &
                                                  CurrentPerpayDistRecordName(_District), "TELTANOR/OASIS")

            End Select

        Catch exp As Exception
            ' If looking up the district name fails, the caption still shows the district code,
            ' followed by "NO NAME".
            CoreRoutines.SetupFormCaption(Me, "Manage Attachments", _District & " - " & "NO NAME", "TELTANOR/OASIS")
        End Try

    End Sub
    ''' <summary>
    ''' Value is set even when hiding the bar, so the final call with 0 resets it for the next
    ''' upload.
    ''' </summary>
    Private Sub UpdateProgressBar(ByVal Percent As Integer, ByVal ProgressBarOn As Boolean)
        If ProgressBarOn = True Then
            ' show the progress bar in the status bar
            _SSManager.ProgressbarPanel.Visible = True
        Else
            ' hide the progress bar

            _SSManager.ProgressbarPanel.Visible = False
        End If

        ' adjust the % of completed operation
        _SSManager.ProgressbarPanel.Value = Percent
    End Sub

#End Region


#Region "Internal Functions"

    ' the AttachemntUpdated method sends attachments to the server
    Friend Function AttachemntUpdated() As Boolean

        Dim holdCount As Integer
        Dim pAttachArray() As String
        Dim i As Integer
        Dim strlen As String
        Dim holdData As String
        Dim percent As Integer

        ' The upload runs in three phases on the same record: a test call, the data in batches,
        ' then a completion call. A failed reply at any phase returns False at once.
        Try

            ' The test call goes first, so nothing is sent if the service rejects the attachment.
            _holdUploadFileData.Mode = AttachmentsUploadFileData.UpdateMode.TestAttachment
            If UpdateAttachments() = False Then
                Return False
            End If
            DisplayStatus("Sending File...")
            UpdateProgressBar(0, True)
            _holdUploadFileData.Mode = AttachmentsUploadFileData.UpdateMode.Attachment
            ' The record is split once, before RecordCount and RecordValue are reset for the
            ' batches.
            pAttachArray = _holdUploadFileData.RecordAsArray()
            _holdUploadFileData.RecordCount = 0
            _holdUploadFileData.RecordValue = ""
            ' UBound gives the last index, so the loop below visits every element.
            holdCount = UBound(pAttachArray)
            For i = 0 To holdCount
                _holdUploadFileData.RecordCount += 1
                ' The prefix is the record length padded to four digits: a 37-character record
                ' gives "0037".
                strlen = Len(pAttachArray(i)).ToString.PadLeft(4, "0")
                holdData = ""
                ' Each record fills a 132-character slot: four digits of length, then the data
                ' padded to 128. A Mid statement never changes the string's length.
                holdData = holdData.PadRight(132, " ")
                Mid(holdData, 1, 4) = strlen
                Mid(holdData, 5, 128) = pAttachArray(i).PadRight(128, " ")

                _holdUploadFileData.RecordValue = _holdUploadFileData.RecordValue & holdData

                ' send 50 records at a time
                If _holdUploadFileData.RecordCount = 50 Then
                    percent = CInt((i / holdCount) * 100)
                    UpdateProgressBar(percent, True)
                    If UpdateAttachments() = False Then
                        Return False
                    End If
                    _holdUploadFileData.RecordCount = 0
                    _holdUploadFileData.RecordValue = ""
                End If
            Next

            ' send any remaining attachment data
            If _holdUploadFileData.RecordValue.Trim <> "" Then
                If UpdateAttachments() = False Then
                    Return False
                End If
            End If

            ' The completion call's reply supplies the FileNumber shown in the message below.
            _holdUploadFileData.Mode = AttachmentsUploadFileData.UpdateMode.AttachmentComplete
            If UpdateAttachments() = False Then
                Return False
            End If

            UpdateProgressBar(0, False)
            DisplayStatus("")
            MsgBox("Attachment was added. DOC ID: " & _holdUploadFileData.FileNumber, , "Upload Attachment")
            
        Catch ex As Exception
            ' SaveData shows the exception's message as the DBErrorMessage, and its Finally
            ' re-enables the form.
            _holdUploadFileData.DBErrorMessage = ex.Message
            Return False
        End Try
        Return True
    End Function


    ' the UpdateAttachments method handles update
    ' attachments to the server

    Friend Function UpdateAttachments() As Boolean

        ' The error is cleared before each call, so a message from an earlier phase cannot be read
        ' as this call's result.
        _holdUploadFileData.DBErrorMessage = ""
        ' The field is replaced by the reply, so the next phase, and SaveData on failure, work
        ' with what the service returned.
        _holdUploadFileData = ServiceProxy.UpdateFileCommand(_holdUploadFileData)
        Return Not _holdUploadFileData.HadDBError
    End Function

#End Region


  
End Class
