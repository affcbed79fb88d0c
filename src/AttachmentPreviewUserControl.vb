''' <summary>
''' The preview area on each tab of FrmAttachmentsDisplay.
''' </summary>
Public Class AttachmentPreviewUserControl
    Inherits System.Windows.Forms.UserControl
End Class
