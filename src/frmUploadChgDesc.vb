' Form that edits an attachment's description and sends the new text to the attachment service.
' The constructor stores the document id, current description, district, year and application id,
' and Load uses them to build the caption, set up the status strips and fill the text box. A save
' click runs SaveData, which checks the text, fills an update request and hands it to
' DescriptionUpdated for the service call. On success, DescriptionChanged is raised and the form
' closes. On failure, the service's error message is shown. While a click is being handled, the
' wait cursor blocks any other save or close click.
Imports TELTANORSystem
Imports TELTANORSystem.ConstantsAndStructures
Imports TELTANORSystem.TELTANORNetBase

''' <summary>
''' interface to upload and change the description for an attachment
''' </summary>
Public Class frmUploadChgDesc
    ''' <summary>
    ''' Created only in Load. If Mode is set before Load, this field is still Nothing, and the
    ''' setter's catch swallows the resulting exception. Load later applies the stored mode.
    ''' </summary>
    Private _SSManager As TELTANORStatusStripManager
    Private _InitialLoad As Boolean = False
    Private _Mode As TELTANOREnumerations.DATA_FORM_MODE
    Private _DocID As String = ""
    Private _Description As String = ""
    ''' <summary>
    ''' Raised only after the service reports no database error. It carries the text exactly as
    ''' typed, untrimmed.
    ''' </summary>
    Public Event DescriptionChanged(ByVal NewDescription As String)

    ''' <summary>
    ''' Holds the outgoing request and is then replaced by the service's reply, so after a save it
    ''' carries the reply's error fields.
    ''' </summary>
    Private _holdUpdateDescData As New TELTANORSystem.WCFServices.Services.AttachmentObjects.AttachmentsUpdateDescData

    ''' <summary>
    ''' Chooses which district-name lookup setupFormCaption uses.
    ''' </summary>
    Private _AppId As WCFServices.Services.IAttachService.AttachmentAppID

    ''' <summary>
    ''' District and year are used only to build the caption.
    ''' </summary>
    Private _District As String = ""
    Private _Year As String = ""

    ''' <summary>
    ''' default constructor
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Use this overload. The parameterless constructor leaves the document id empty, the app id at
    ''' its default and the icon unset.
    ''' </summary>
    Public Sub New(ByVal pDocID As String, ByVal pDesc As String, ByVal pDistrict As String, ByVal pYear As String, ByVal pAppID As WCFServices.Services.IAttachService.AttachmentAppID)
        InitializeComponent()
        Me.Icon = TELTANORGlobal.GetTELTANORIcon("icoFOLDER24")

        _DocID = pDocID
        _Description = pDesc
        _AppId = pAppID

        _District = pDistrict
        _Year = pYear

    End Sub

    ''' <summary>
    ''' gets or sets the form mode
    ''' </summary>
    Public Property Mode() As TELTANOREnumerations.DATA_FORM_MODE
        Get
            Return _Mode
        End Get
        Set(ByVal Value As TELTANOREnumerations.DATA_FORM_MODE)
            _Mode = Value
            Try
                ' Passes the same switches as Load, so changing the mode after load only
                ' reconfigures the strips for the new mode.
                _SSManager.SetUpStatusStrips(True, True, True, True, False, True, True, True, True, TELTANOREnumerations.TELTANORStatusStripMode.FullTools, Mode)
            Catch ex As Exception

            End Try

        End Set
    End Property

    ''' <summary>
    ''' fires on form load. setup various form elements and show
    ''' the current description
    ''' </summary>
    Private Sub frmUploadChgDesc_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        With Me
            Try

                .SetupIcons()
                .setupFormCaption()

                ' Status Strips
                '**************************************************************
                _SSManager = New TELTANORStatusStripManager(Me)
                ' Reads Mode, which is the enum's default value unless a caller set it before
                ' showing the form.
                _SSManager.SetUpStatusStrips(True, True, True, True, False, True, True, True, True, TELTANOREnumerations.TELTANORStatusStripMode.FullTools, Mode)

                ' Load Form
                .LoadSettings()

                ' Shows the description passed to the constructor.
                .txtDesc.Text = _Description


            Catch ex As Exception

            End Try
        End With
    End Sub

    ''' <summary>
    ''' fires when the form is closing. save form settings
    ''' </summary>
    Private Sub frmUploadChgDesc_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        With Me
            .SaveSettings()
        End With
    End Sub

    ''' <summary>
    ''' fires when the save toolbar button is clicked. saves the
    ''' description through the attachment service
    ''' </summary>
    Private Sub tsbSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsbSave.Click, mnuSave.Click
        ' The wait cursor doubles as a re-entry guard: a second click during a save returns at
        ' once.
        If (Me.Cursor Is Cursors.WaitCursor) Then Return
        Try
            Me.Cursor = Cursors.WaitCursor
            ' SaveData reports its own errors, so this catch sees only what escapes it.
            SaveData()
        Catch ex As Exception

        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' called when the close button on the toolbar is clicked
    ''' </summary>
    Private Sub tsmClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuClose.Click, tsbClose.Click
        If (Me.Cursor Is Cursors.WaitCursor) Then Return
        Try
            Me.Cursor = Cursors.WaitCursor
            ' Closing raises FormClosing, which runs SaveSettings before the form goes away.
            Me.Close()
        Catch ex As Exception

        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' saves the current form settings
    ''' </summary>
    Private Sub SaveSettings()
        With Me
        End With
    End Sub

    ''' <summary>
    ''' loads any existing form settings
    ''' </summary>
    Private Sub LoadSettings()
        With Me
        End With
    End Sub

    ''' <summary>
    ''' saves the current data to the database
    ''' </summary>
    Private Sub SaveData()
        Try
            ' A blank or spaces-only entry is rejected. Valid text is sent untrimmed, so "
            ' Invoice " is saved with its spaces.
            If Me.txtDesc.Text.Trim() = "" Then
                MsgBox("A description must be entered.", MsgBoxStyle.OkOnly, "Upload File")
                Exit Sub
            End If
            ' Stops edits and further clicks during the service call. The Finally re-enables the
            ' form on every path, including the early exit above.
            Me.Enabled = False

            ' A fresh object per save drops error state left over from an earlier failed attempt.
            _holdUpdateDescData = New TELTANORSystem.WCFServices.Services.AttachmentObjects.AttachmentsUpdateDescData
            With _holdUpdateDescData
                .DocID = _DocID
                .Description = Me.txtDesc.Text
            End With

            If DescriptionUpdated() Then
                RaiseEvent DescriptionChanged(Me.txtDesc.Text)
                Me.Enabled = True

                Me.Close()
            Else
                Me.Enabled = True
                ' The message comes from the service's reply, which DescriptionUpdated stored in
                ' this field.
                MsgBox(_holdUpdateDescData.DBErrorMessage, MsgBoxStyle.OkOnly, "Change Description")
            End If

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, "Change Description")

        Finally
            Me.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' display a message to the user
    ''' </summary>
    ''' <param name="msg">the message to show</param>
    Private Sub DisplayStatus(ByVal msg As String)
        ' Writes to this form's status strip rather than opening a dialog.
        TELTANORStatusStripManager.setStatusMessage(Me, msg)
    End Sub

    ''' <summary>
    ''' Add Icons to buttons
    ''' </summary>
    Private Sub SetupIcons()
        With Me
            ' Menus
            .mnuClose.ToolTipText = "Close this Form"
            ' Icons are looked up by name and converted to bitmaps for the menu and toolbar items.
            .mnuClose.Image = TELTANORGlobal.GetTELTANORIcon("icoEXITS24").ToBitmap()

            .mnuSave.ToolTipText = "Upload File"
            .mnuSave.Image = TELTANORGlobal.GetTELTANORIcon("icoDISJ24").ToBitmap()

            .tsbClose.ToolTipText = "Close [F12]"
            .tsbClose.Image = TELTANORGlobal.GetTELTANORIcon("icoEXITS24").ToBitmap()

            .tsbSave.ToolTipText = "Upload File [F9]"
            .tsbSave.Image = TELTANORGlobal.GetTELTANORIcon("icoDISJ24").ToBitmap()

        End With
    End Sub

    Private Sub setupFormCaption()
        Try


            ' GLDS-year lookups name the district for the passed year, vendor lookups use the
            ' user's year, and the other three use the year-independent name. Any other app id
            ' leaves the caption unset.
            Select Case _AppId

                Case WCFServices.Services.IAttachService.AttachmentAppID.GLDSYearAPAttachmentLookup
                    CoreRoutines.SetupFormCaption(Me, "Manage Attachments", _District & " - " & CurrentGLDSYSDistRecordName(_District, _Year), "TELTANOR/OASIS")

                Case WCFServices.Services.IAttachService.AttachmentAppID.VendorAttachmentLookup
                    CoreRoutines.SetupFormCaption(Me, "Manage Attachments", _District & " - " & CurrentGLDSYSDistRecordName(_District, TELTANORClass.UserYear), "TELTANOR/OASIS")

                Case WCFServices.Services.IAttachService.AttachmentAppID.FixedAssetsAttachmentLookup
                    CoreRoutines.SetupFormCaption(Me, "Manage Attachments", _District & " - " & CurrentPerpayDistRecordName(_District), "TELTANOR/OASIS")

                Case WCFServices.Services.IAttachService.AttachmentAppID.VehicleAttachmentLookup

                    CoreRoutines.SetupFormCaption(Me, "Manage Attachments", _District & " - " & CurrentPerpayDistRecordName(_District), "TELTANOR/OASIS")

                Case WCFServices.Services.IAttachService.AttachmentAppID.WorkorderAttachmentLookup

                    CoreRoutines.SetupFormCaption(Me, "Manage Attachments", _District & " - " & CurrentPerpayDistRecordName(_District), "TELTANOR/OASIS")
            End Select
        Catch ex As Exception
            ' If a name lookup throws, the caption still shows the district with a placeholder
            ' name.
            CoreRoutines.SetupFormCaption(Me, "Manage Attachments", _District & " - NO NAME", "TELTANOR/OASIS")
        End Try
    End Sub

    ''' <summary>
    ''' Calls the service and reports whether the update succeeded. On failure, the error is also
    ''' written to the status strip.
    ''' </summary>
    Private Function DescriptionUpdated() As Boolean

        ' Cleared before the call so an empty message means the service set none.
        _holdUpdateDescData.DBErrorMessage = ""

        ' The reply replaces the request, so the caller's later reads of DBErrorMessage see the
        ' service's result.
        _holdUpdateDescData = ServiceProxy.UpdateDescCommand(_holdUpdateDescData)

        If _holdUpdateDescData.HadDBError Then
            DisplayStatus(_holdUpdateDescData.DBErrorMessage)

        End If

        ' True exactly when the reply does not flag a database error.
        Return Not _holdUpdateDescData.HadDBError

    End Function

End Class
