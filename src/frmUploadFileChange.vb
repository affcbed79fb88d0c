' Lets a user change the reference (a URL) and description of an existing attachment. On load the
' form builds its fixed dropdowns, caption and status strip, then asks the service proxy for the
' stored reference by district and document number and fills the fields. Typing in either text box
' marks the form dirty, and only a dirty form has Save enabled. Saving checks that both fields are
' non-blank and sends the document number, description and reference through the proxy. On success
' it raises AttachmentAdded and closes; otherwise it shows the service's error message and stays
' open.
Imports System.IO
Imports TELTANORSystem.TELTANORNetBase
Imports TELTANORSystem.ConstantsAndStructures
Imports TELTANORSystem.WCFServices.Services
Imports TELTANORSystem.WCFServices.Services.AttachmentObjects
Imports TELTANORSystem.TELTANORNetBase.CoreRoutines

Public Class frmUploadFileChange


    Private _SSManager As TELTANORStatusStripManager

    ''' <summary>
    ''' While True, the Mode setter skips EnableDisableFields.
    ''' </summary>
    Private _InitialLoad As Boolean = False
    Private _Mode As TELTANOREnumerations.DATA_FORM_MODE
    ''' <summary>
    ''' RetrieveFile replaces this field with the object the service proxy returns, so results must
    ''' be read from the field after the call, not from a reference taken before it.
    ''' </summary>
    Private _holdRetrieveFileData As New AttachmentsRetrieveFileData
    Private _holdUpdateURLData As New AttachmentsUpdateURLData
    ''' <summary>
    ''' Set by the text box handlers and cleared once LoadData has filled the fields; it alone
    ''' decides whether Save is enabled.
    ''' </summary>
    Private _booDirty As Boolean = False

    Private _FileNumber As String = ""
    Private _District As String = ""
    Private _DocNum As String = ""
    Private _DocType As String = ""
    Private _Desc As String = ""
    Private _AppId As IAttachService.AttachmentAppID
    Private _Year As String = ""


    ''' <summary>
    ''' Raised only after UpdateURL succeeds and before the form closes, so handlers run while the
    ''' form is still open.
    ''' </summary>
    Public Event AttachmentAdded()



    ''' <summary>
    ''' pYear is read only when building the caption for GLDSYearAPAttachmentLookup; the other app IDs ignore it.
    ''' </summary>
    Public Sub New(ByVal pDistrict As String, ByVal pDocNum As String, ByVal pDocType As String, ByVal pDesc As String, ByVal pYear As String, ByVal pAppID As IAttachService.AttachmentAppID)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        Icon = GetTELTANORIcon("icoFOLDER24")

        ' Values are only stored here; nothing is fetched until the Load handler runs.
        _District = pDistrict
        _DocNum = pDocNum
        _DocType = pDocType
        _Desc = pDesc
        _Year = pYear
        _AppId = pAppID

    End Sub

    Public Property Mode() As TELTANOREnumerations.DATA_FORM_MODE
        Get
            Return _Mode
        End Get

        Set(ByVal Value As TELTANOREnumerations.DATA_FORM_MODE)
            _Mode = Value
            ' The status strip manager is created in the Load handler, so setting Mode before the
            ' form loads makes this call fail; the empty Catch lets the assignment to _Mode stand.
            Try
                _SSManager.SetUpStatusStrips( _
                                                True, _
                                                True, _
                                                True, _
                                                True, _
                                                False, _
                                                True, _
                                                True, _
                                                True, _
                                                True, _
                                        TELTANOREnumerations.TELTANORStatusStripMode.LedStyle, _
                                                Mode)
            Catch ex As Exception

            End Try
            If Not _InitialLoad Then
                EnableDisableFields()
            End If

        End Set

    End Property
    Private Sub frmUploadFileChange_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        SetupIcons()

        LoadDropdowns()

        setupFormCaption()
        ' Created only here, after the caption is set; Mode changes made before this point cannot
        ' reach the status strip.
        _SSManager = New TELTANORStatusStripManager(Me)
        _SSManager.SetUpStatusStrips( _
                                        True, _
                                        True, _
                                        True, _
                                        True, _
                                        False, _
                                        True, _
                                        True, _
                                        True, _
                                        True, _
                                TELTANOREnumerations.TELTANORStatusStripMode.LedStyle, _
                                        Mode)

        LoadSettings()

        EnableDisableFields()

        lblFile.Text = "Reference :"
        lblType.Text = "Reference Type:"
        txtURL.Visible = True
        ' Picks the only row LoadDropdowns puts in this combo, replacing the blank selection made
        ' there.
        cboFileType.SelectedValue = "URL"
        cboFileType.Editable = False
        cboDocType.Editable = False

        ' Runs last so the dropdowns are bound and the status strip exists for DisplayStatus. The
        ' text assignments it makes fire the TextChanged handlers, which is why it resets the
        ' dirty flag afterwards.
        LoadData()


    End Sub

    Private Sub frmUploadFileChange_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing

        SaveSettings()
    End Sub
    Private Sub tsbSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbSave.Click, mnuSave.Click
        SaveData()
    End Sub

    Private Sub tsmClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuClose.Click, tsbClose.Click

        Me.Close()

    End Sub

    Private Sub txtURL_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtURL.TextChanged
        ' Any change, including the fill done in LoadData, marks the form dirty.
        _booDirty = True
        EnableDisableFields()
    End Sub

    Private Sub txtDesc_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtDesc.TextChanged
        _booDirty = True
        EnableDisableFields()
    End Sub

    Private Sub LoadDropdowns()

        Try
            Dim holdDataTable As New DataTable("holdDataSet")
            holdDataTable.Columns.Add("Value", Type.GetType("System.String"))
            holdDataTable.Columns.Add("Description", Type.GetType("System.String"))
            Dim holdDataRow As DataRow
            holdDataRow = holdDataTable.NewRow
            holdDataRow.Item("Value") = "URL"
            holdDataRow.Item("Description") = "URL"
            holdDataTable.Rows.Add(holdDataRow)

            Dim strSortColumn As String = "Description"
            Dim strSortDirection As String = " ASC"
            Dim strSortFormat As String = "{0} {1}"
            ' The format yields "Description  ASC", with two spaces coming from the leading space
            ' in strSortDirection; DataView accepts this as an ascending sort.
            holdDataTable.DefaultView.Sort = String.Format(strSortFormat, strSortColumn, strSortDirection)

            cboFileType.DataSource = holdDataTable
            cboFileType.DisplayMember = "Description"
            cboFileType.ValueMember = "Value"
            ' " " matches no Value in the table, so this combo has no chosen entry until the Load
            ' handler picks "URL".
            cboFileType.SelectedValue = " "
        Catch ex As Exception

        End Try

        Try
            Dim holdDataTable As New DataTable("holdDataSet")
            holdDataTable.Columns.Add("Value", Type.GetType("System.String"))
            holdDataTable.Columns.Add("Description", Type.GetType("System.String"))
            Dim holdDataRow As DataRow
            holdDataRow = holdDataTable.NewRow
            holdDataRow.Item("Value") = "REQ"
            holdDataRow.Item("Description") = "REQ    - Requisition"
            holdDataTable.Rows.Add(holdDataRow)
            holdDataRow = holdDataTable.NewRow
            holdDataRow.Item("Value") = "PO"
            holdDataRow.Item("Description") = "PO     - Purchase Order"
            holdDataTable.Rows.Add(holdDataRow)


            Dim strSortColumn As String = "Description"
            Dim strSortDirection As String = " ASC"
            Dim strSortFormat As String = "{0} {1}"
            Try
                ' Sorting ascending by Description lists "PO     - Purchase Order" before "REQ
                ' - Requisition" because P sorts before R.
                holdDataTable.DefaultView.Sort = String.Format(strSortFormat, strSortColumn, strSortDirection)
            Catch ex As Exception

            End Try

            cboDocType.DataSource = holdDataTable
            cboDocType.DisplayMember = "Description"
            cboDocType.ValueMember = "Value"

        Catch ex As Exception

        End Try

    End Sub

    Private Sub SaveSettings()
        SaveCustomSettings.SaveFormSettings(Me, "")
    End Sub

    Private Sub LoadData()
        Try
            _holdRetrieveFileData = New AttachmentsRetrieveFileData
            With _holdRetrieveFileData
                ' Retrieval is keyed by district and document number only.
                .District = _District
                .DocID = _DocNum
                .ShowProgress = False
            End With
            ' On a service error, or when the call throws, the status strip shows the message and the
            ' fields stay blank.
            If RetrieveFile(False) Then
                Try
                    ' The stored reference comes back as FileAsString and is trimmed of
                    ' surrounding whitespace before it is shown.
                    txtURL.Text = _holdRetrieveFileData.FileAsString.Trim
                    txtDesc.Text = _Desc
                    ' The doc type is shown for context; SaveData sends no doc type.
                    cboDocType.SelectedValue = _DocType
                    ' This must follow the two text assignments above, since each fires its
                    ' TextChanged handler and sets the flag.
                    _booDirty = False
                    EnableDisableFields()
                Catch ex As Exception

                End Try
            End If
        Catch ex As Exception
            DisplayStatus(ex.Message)
        End Try
    End Sub


    Private Sub LoadSettings()
        ' Restores what SaveSettings stored when the form last closed.
        SaveCustomSettings.LoadFormSettings(Me, 579, 131, "")
    End Sub

    Private Sub SaveData()

        Try
            Try
                ' Blank or whitespace-only values are rejected before the form is disabled or
                ' anything is sent.
                If txtDesc.Text.Trim = "" Then
                    MsgBox("A description must be entered.", MsgBoxStyle.OkOnly, "Upload File")
                    Return
                End If
                If txtURL.Text.Trim = "" Then
                    MsgBox("A reference must be entered.", MsgBoxStyle.OkOnly, "Upload File")
                    Return
                End If

                ' Disabling the form during the service call blocks a second save; the Finally
                ' block enables it again on every path, including the early returns and
                ' exceptions.
                Me.Enabled = False

                _holdUpdateURLData = New AttachmentsUpdateURLData
                With _holdUpdateURLData
                    ' The update is keyed by document number alone. Desc and Path go as typed,
                    ' because the Trim above only decides whether a field counts as blank.
                    .DocID = _DocNum
                    .Desc = txtDesc.Text
                    .Path = txtURL.Text
                End With

                If UpdateURL() Then

                    ' The event fires before Close, so a handler can still read this form's
                    ' fields.
                    RaiseEvent AttachmentAdded()
                    Me.Enabled = True
                    Me.Close()
                Else
                    ' On a service error the form stays open with the user's edits so they can
                    ' retry; UpdateURL has already put the same message on the status strip.
                    MsgBox(_holdUpdateURLData.DBErrorMessage, MsgBoxStyle.OkOnly, "Change Attachment")
                    Me.Enabled = True
                End If
            Catch ex As Exception
                ' Exceptions from the proxy are shown here rather than passed to the caller; the
                ' Return still runs the Finally.
                MsgBox(ex.Message, MsgBoxStyle.OkOnly, "Change Attachment")
                Return
            End Try
        Finally
            Me.Enabled = True
        End Try

    End Sub

    Private Sub DisplayStatus(ByVal msg As String)
        TELTANORStatusStripManager.setStatusMessage(Me, msg)
    End Sub

    Private Sub EnableDisableFields()
        ' Only the dirty flag is consulted, so Save stays disabled after loading until the user
        ' edits a text box.
        If _booDirty Then
            mnuSave.Enabled = True
            tsbSave.Enabled = True
        Else
            mnuSave.Enabled = False
            tsbSave.Enabled = False
        End If
    End Sub

    Private Sub SetupIcons()

        With Me
            .mnuClose.ToolTipText = "Close this Form"
            .mnuClose.Image = GetTELTANORIcon("icoEXITS24").ToBitmap()
            .mnuSave.ToolTipText = "Save"
            .mnuSave.Image = GetTELTANORIcon("icoDISJ24").ToBitmap()

            .tsbClose.ToolTipText = "Close [F12]"
            .tsbClose.Image = GetTELTANORIcon("icoEXITS24").ToBitmap()
            .tsbSave.ToolTipText = "Save [F9]"
            .tsbSave.Image = GetTELTANORIcon("icoDISJ24").ToBitmap()
        End With

    End Sub
    Private Sub setupFormCaption()
        Try
            ' GLDSYearAPAttachmentLookup names the district for the passed year and VendorAttachmentLookup for the user's year.
            ' Any other app ID leaves the designer caption. Any lookup failure falls back to "NO
            ' NAME".
            Select Case _AppId
                Case IAttachService.AttachmentAppID.GLDSYearAPAttachmentLookup
                    ' This is the only case that uses the year passed to the constructor.
                    CoreRoutines.SetupFormCaption(Me, "Manage Attachments", _District & " - " & CurrentGLDSYSDistRecordName(_District, _Year), "TELTANOR/OASIS")
                Case IAttachService.AttachmentAppID.VendorAttachmentLookup
                    CoreRoutines.SetupFormCaption(Me, "Manage Attachments", _District & " - " & CurrentGLDSYSDistRecordName(_District, TELTANORClass.UserYear), "TELTANOR/OASIS")
                ' The three Perpay-based app IDs look up the name by district alone, with no year.
                Case IAttachService.AttachmentAppID.FixedAssetsAttachmentLookup
                    CoreRoutines.SetupFormCaption(Me, "Manage Attachments", _District & " - " & CurrentPerpayDistRecordName(_District), "TELTANOR/OASIS")
                Case IAttachService.AttachmentAppID.VehicleAttachmentLookup
                    CoreRoutines.SetupFormCaption(Me, "Manage Attachments", _District & " - " & CurrentPerpayDistRecordName(_District), "TELTANOR/OASIS")
                Case IAttachService.AttachmentAppID.WorkorderAttachmentLookup
                    CoreRoutines.SetupFormCaption(Me, "Manage Attachments", _District & " - " & CurrentPerpayDistRecordName(_District), "TELTANOR/OASIS")
                Case Else
                    Exit Sub
            End Select
        Catch ex As Exception
            ' The district code still appears in the caption when the name lookup throws.
            CoreRoutines.SetupFormCaption(Me, "Manage Attachments", _District & " - NO NAME", "TELTANOR/OASIS")

        End Try

    End Sub

    ''' <summary>
    ''' Shows or hides the progress panel, then sets its value whichever way ProgressBarOn goes, so
    ''' a value is written even to a hidden bar.
    ''' </summary>
    Private Sub UpdateProgressBar(ByVal Percent As Integer, ByVal ProgressBarOn As Boolean)
        If ProgressBarOn Then
            _SSManager.ProgressbarPanel.Visible = True
        Else
            _SSManager.ProgressbarPanel.Visible = False
        End If
        _SSManager.ProgressbarPanel.Value = Percent
    End Sub

#Region "Service Calls"

    Friend Function RetrieveFile(ByVal DisplayProgress As Boolean) As Boolean
        ' Clears any message left from an earlier call before sending. The field is then replaced
        ' with the proxy's response, whose HadDBError decides the result: True returned means no
        ' database error.
        _holdRetrieveFileData.DBErrorMessage = ""
        _holdRetrieveFileData = ServiceProxy.RetrieveFileCommand(_holdRetrieveFileData)
        If _holdRetrieveFileData.HadDBError Then
            DisplayStatus(_holdRetrieveFileData.DBErrorMessage)
        End If
        Return Not _holdRetrieveFileData.HadDBError
    End Function

    Friend Function UpdateURL() As Boolean
        _holdUpdateURLData.DBErrorMessage = ""
        ' Follows the same pattern as RetrieveFile. On a False return the message stays in
        ' DBErrorMessage, and SaveData shows it in a message box.
        _holdUpdateURLData = ServiceProxy.UpdateURLCommand(_holdUpdateURLData)
        If _holdUpdateURLData.HadDBError Then
            DisplayStatus(_holdUpdateURLData.DBErrorMessage)
        End If
        Return Not _holdUpdateURLData.HadDBError
    End Function

#End Region


End Class
