<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmAttachmentsDisplay
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmAttachmentsDisplay))
        Me.TeltanorStatusStrip = New System.Windows.Forms.StatusStrip()
        Me.TeltanorStatusStripMessageLabel = New System.Windows.Forms.ToolStripStatusLabel()
        Me.FormCaptionPanel = New System.Windows.Forms.Panel()
        Me.lblFormCaption = New System.Windows.Forms.Label()
        Me.TeltanorCmdPrint = New QSSNETControls.TELTANORCommandButton()
        Me.CmdHelp = New QSSNETControls.TELTANORCommandButton()
        Me.TeltanorCmdExit = New QSSNETControls.TELTANORCommandButton()
        Me.AttachmentsTabControl = New QSSNETControls.TELTANORTabControl()
        Me.ReqAttachmentsTabPage = New System.Windows.Forms.TabPage()
        Me.ReqAttachmentPreviewUserControl = New VelleRel.AttachmentPreviewUserControl()
        Me.PoAttachmentsTabPage = New System.Windows.Forms.TabPage()
        Me.PoAttachmentPreviewUserControl = New VelleRel.AttachmentPreviewUserControl()
        Me.DeleteAttachmentCommandButton = New QSSNETControls.TELTANORCommandButton()
        Me.ClarificationToolTips = New QSSNETControls.TELTANORToolTipMO()
        Me.TeltanorStatusStrip.SuspendLayout()
        Me.FormCaptionPanel.SuspendLayout()
        Me.AttachmentsTabControl.SuspendLayout()
        Me.ReqAttachmentsTabPage.SuspendLayout()
        Me.PoAttachmentsTabPage.SuspendLayout()
        Me.SuspendLayout()
        '
        'TeltanorStatusStrip
        '
        Me.TeltanorStatusStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TeltanorStatusStripMessageLabel})
        Me.TeltanorStatusStrip.Location = New System.Drawing.Point(0, 729)
        Me.TeltanorStatusStrip.Name = "TeltanorStatusStrip"
        Me.TeltanorStatusStrip.Size = New System.Drawing.Size(1064, 22)
        Me.TeltanorStatusStrip.TabIndex = 0
        Me.TeltanorStatusStrip.Text = "TeltanorStatusStrip1"
        '
        'TeltanorStatusStripMessageLabel
        '
        Me.TeltanorStatusStripMessageLabel.AutoSize = False
        Me.TeltanorStatusStripMessageLabel.Name = "TeltanorStatusStripMessageLabel"
        Me.TeltanorStatusStripMessageLabel.Size = New System.Drawing.Size(0, 17)
        Me.TeltanorStatusStripMessageLabel.ToolTipText = "Status"
        '
        'FormCaptionPanel
        '
        Me.FormCaptionPanel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.FormCaptionPanel.Controls.Add(Me.lblFormCaption)
        Me.FormCaptionPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.FormCaptionPanel.Location = New System.Drawing.Point(0, 0)
        Me.FormCaptionPanel.Name = "FormCaptionPanel"
        Me.FormCaptionPanel.Size = New System.Drawing.Size(1064, 25)
        Me.FormCaptionPanel.TabIndex = 1
        '
        'lblFormCaption
        '
        Me.lblFormCaption.Location = New System.Drawing.Point(0, 5)
        Me.lblFormCaption.Name = "lblFormCaption"
        Me.lblFormCaption.Size = New System.Drawing.Size(1056, 16)
        Me.lblFormCaption.TabIndex = 300
        Me.lblFormCaption.Text = "ATTACHMENTS - Enter Requisition Number options"
        Me.lblFormCaption.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'TeltanorCmdPrint
        '
        Me.TeltanorCmdPrint.BackColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.TeltanorCmdPrint.Default = True
        Me.TeltanorCmdPrint.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold)
        Me.TeltanorCmdPrint.Image = CType(resources.GetObject("TeltanorCmdPrint.Image"), System.Drawing.Image)
        Me.TeltanorCmdPrint.Location = New System.Drawing.Point(280, 683)
        Me.TeltanorCmdPrint.Name = "TeltanorCmdPrint"
        Me.TeltanorCmdPrint.Size = New System.Drawing.Size(97, 32)
        Me.TeltanorCmdPrint.TabIndex = 781
        Me.TeltanorCmdPrint.Tag = ""
        Me.TeltanorCmdPrint.Text = "&Print"
        Me.TeltanorCmdPrint.UseVisualStyleBackColor = False
        '
        'CmdHelp
        '
        Me.CmdHelp.BackColor = System.Drawing.SystemColors.Control
        Me.CmdHelp.Default = True
        Me.CmdHelp.Enabled = False
        Me.CmdHelp.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold)
        Me.CmdHelp.ForeColor = System.Drawing.Color.Black
        Me.CmdHelp.Image = CType(resources.GetObject("CmdHelp.Image"), System.Drawing.Image)
        Me.CmdHelp.Location = New System.Drawing.Point(17, 683)
        Me.CmdHelp.Name = "CmdHelp"
        Me.CmdHelp.Size = New System.Drawing.Size(97, 32)
        Me.CmdHelp.TabIndex = 2
        Me.CmdHelp.Text = "&Help"
        Me.CmdHelp.UseVisualStyleBackColor = False
        '
        'TeltanorCmdExit
        '
        Me.TeltanorCmdExit.BackColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.TeltanorCmdExit.Default = True
        Me.TeltanorCmdExit.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold)
        Me.TeltanorCmdExit.Image = CType(resources.GetObject("TeltanorCmdExit.Image"), System.Drawing.Image)
        Me.TeltanorCmdExit.Location = New System.Drawing.Point(150, 683)
        Me.TeltanorCmdExit.Name = "TeltanorCmdExit"
        Me.TeltanorCmdExit.Size = New System.Drawing.Size(97, 32)
        Me.TeltanorCmdExit.TabIndex = 3
        Me.TeltanorCmdExit.Tag = ""
        Me.TeltanorCmdExit.Text = "&Exit"
        Me.TeltanorCmdExit.UseVisualStyleBackColor = False
        '
        'AttachmentsTabControl
        '
        Me.AttachmentsTabControl.Controls.Add(Me.ReqAttachmentsTabPage)
        Me.AttachmentsTabControl.Controls.Add(Me.PoAttachmentsTabPage)
        Me.AttachmentsTabControl.Location = New System.Drawing.Point(20, 36)
        Me.AttachmentsTabControl.Name = "AttachmentsTabControl"
        Me.AttachmentsTabControl.SelectedIndex = 1
        Me.AttachmentsTabControl.Size = New System.Drawing.Size(1027, 629)
        Me.AttachmentsTabControl.TabIndex = 4
        '
        'ReqAttachmentsTabPage
        '
        Me.ReqAttachmentsTabPage.BackColor = System.Drawing.SystemColors.ButtonHighlight
        Me.ReqAttachmentsTabPage.Controls.Add(Me.ReqAttachmentPreviewUserControl)
        Me.ReqAttachmentsTabPage.Location = New System.Drawing.Point(4, 22)
        Me.ReqAttachmentsTabPage.Name = "ReqAttachmentsTabPage"
        Me.ReqAttachmentsTabPage.Padding = New System.Windows.Forms.Padding(3)
        Me.ReqAttachmentsTabPage.Size = New System.Drawing.Size(1019, 603)
        Me.ReqAttachmentsTabPage.TabIndex = 0
        Me.ReqAttachmentsTabPage.Text = "Requisition Attachments"
        '
        'ReqAttachmentPreviewUserControl
        '
        Me.ReqAttachmentPreviewUserControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ReqAttachmentPreviewUserControl.Location = New System.Drawing.Point(3, 3)
        Me.ReqAttachmentPreviewUserControl.Name = "ReqAttachmentPreviewUserControl"
        Me.ReqAttachmentPreviewUserControl.Size = New System.Drawing.Size(1013, 597)
        Me.ReqAttachmentPreviewUserControl.TabIndex = 0
        '
        'PoAttachmentsTabPage
        '
        Me.PoAttachmentsTabPage.Controls.Add(Me.PoAttachmentPreviewUserControl)
        Me.PoAttachmentsTabPage.Location = New System.Drawing.Point(4, 22)
        Me.PoAttachmentsTabPage.Name = "PoAttachmentsTabPage"
        Me.PoAttachmentsTabPage.Padding = New System.Windows.Forms.Padding(3)
        Me.PoAttachmentsTabPage.Size = New System.Drawing.Size(1019, 603)
        Me.PoAttachmentsTabPage.TabIndex = 1
        Me.PoAttachmentsTabPage.Text = "Purchase Order Attachments"
        Me.PoAttachmentsTabPage.UseVisualStyleBackColor = True
        '
        'PoAttachmentPreviewUserControl
        '
        Me.PoAttachmentPreviewUserControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PoAttachmentPreviewUserControl.Location = New System.Drawing.Point(3, 3)
        Me.PoAttachmentPreviewUserControl.Name = "PoAttachmentPreviewUserControl"
        Me.PoAttachmentPreviewUserControl.Size = New System.Drawing.Size(1013, 597)
        Me.PoAttachmentPreviewUserControl.TabIndex = 0
        '
        'DeleteAttachmentCommandButton
        '
        Me.DeleteAttachmentCommandButton.BackColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.DeleteAttachmentCommandButton.Default = True
        Me.DeleteAttachmentCommandButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold)
        Me.DeleteAttachmentCommandButton.Image = CType(resources.GetObject("DeleteAttachmentCommandButton.Image"), System.Drawing.Image)
        Me.DeleteAttachmentCommandButton.Location = New System.Drawing.Point(544, 683)
        Me.DeleteAttachmentCommandButton.Name = "DeleteAttachmentCommandButton"
        Me.DeleteAttachmentCommandButton.Size = New System.Drawing.Size(97, 32)
        Me.DeleteAttachmentCommandButton.TabIndex = 782
        Me.DeleteAttachmentCommandButton.Tag = ""
        Me.DeleteAttachmentCommandButton.Text = "&Delete"
        Me.DeleteAttachmentCommandButton.UseVisualStyleBackColor = False
        '
        'FrmAttachmentsDisplay
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1064, 751)
        Me.Controls.Add(Me.DeleteAttachmentCommandButton)
        Me.Controls.Add(Me.AttachmentsTabControl)
        Me.Controls.Add(Me.TeltanorCmdExit)
        Me.Controls.Add(Me.CmdHelp)
        Me.Controls.Add(Me.TeltanorCmdPrint)
        Me.Controls.Add(Me.TeltanorStatusStrip)
        Me.Controls.Add(Me.FormCaptionPanel)
        Me.Name = "FrmAttachmentsDisplay"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Tag = "Attachments_Enter"
        Me.Text = "Attachments"
        Me.TeltanorStatusStrip.ResumeLayout(False)
        Me.TeltanorStatusStrip.PerformLayout()
        Me.FormCaptionPanel.ResumeLayout(False)
        Me.AttachmentsTabControl.ResumeLayout(False)
        Me.ReqAttachmentsTabPage.ResumeLayout(False)
        Me.PoAttachmentsTabPage.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Public WithEvents TeltanorStatusStrip As System.Windows.Forms.StatusStrip
    Public WithEvents TeltanorStatusStripMessageLabel As System.Windows.Forms.ToolStripStatusLabel
    Public WithEvents FormCaptionPanel As System.Windows.Forms.Panel
    Public WithEvents lblFormCaption As System.Windows.Forms.Label
    Public WithEvents TeltanorCmdPrint As QSSNETControls.TELTANORCommandButton
    Public WithEvents CmdHelp As QSSNETControls.TELTANORCommandButton
    Public WithEvents TeltanorCmdExit As QSSNETControls.TELTANORCommandButton
    Public WithEvents AttachmentsTabControl As QSSNETControls.TELTANORTabControl
    Public WithEvents ReqAttachmentsTabPage As System.Windows.Forms.TabPage
    Public WithEvents ReqAttachmentPreviewUserControl As VelleRel.AttachmentPreviewUserControl
    Public WithEvents PoAttachmentsTabPage As System.Windows.Forms.TabPage
    Public WithEvents PoAttachmentPreviewUserControl As VelleRel.AttachmentPreviewUserControl
    Public WithEvents DeleteAttachmentCommandButton As QSSNETControls.TELTANORCommandButton
    Public WithEvents ClarificationToolTips As QSSNETControls.TELTANORToolTipMO
End Class
