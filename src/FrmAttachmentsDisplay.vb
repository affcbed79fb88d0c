' Shows a form whose tab control opens on the requisition attachments page and whose exit button
' closes it. Private helpers bind a sorted string list to a combo box through a ListDictionaryMO
' keyed by the control's name, and set up a bold balloon tooltip that pops up briefly over the
' exit button.
Imports TELTANORSystem, algorithms, TELTANORSystem.GUI.Controls, QSSNETControls
Imports System.Windows.Forms

Public Class FrmAttachmentsDisplay
    Inherits System.Windows.Forms.Form

#Region " Variables "
    Private FormLoaded As Boolean

#End Region

#Region " Initialization "

#Region " FormLoad "
    ''' <summary>
    ''' Sorts the caller's own list in place, then adds each string as both key and text under the
    ''' control's name; ctrl must be a ComboBox or DirectCast throws InvalidCastException.
    ''' </summary>
    Private Sub createComboDataSource(ByVal customList As List(Of String), ByVal ctrl As System.Windows.Forms.Control)
        Dim itemSource As New ListDictionaryMO

        customList.Sort()

        For Each item As String In customList
            itemSource.AddItem(ctrl.Name, item, item)
        Next

        Dim cmb As ComboBox
        cmb = DirectCast(ctrl, ComboBox)
        cmb.DataSource = itemSource._List(ctrl.Name)
        cmb.DisplayMember = "Text"
        cmb.ValueMember = "Key"

    End Sub

#End Region

#End Region

#Region " Methods "
#Region " Non-Event "

#End Region

#End Region

#Region " Events "
#Region "TELTANOR Security Event Overrides"

    Public Sub HandleExitButton(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TeltanorCmdExit.Click
        Me.Close()
    End Sub


#End Region


    Private Sub FrmAttachmentsDisplay_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Me.AttachmentsTabControl.SelectedTab = Me.ReqAttachmentsTabPage

    End Sub



    Private Sub ApplyToAllControls()
        Me.SuspendLayout()
        ' A width of 9999 puts practically no limit on tooltip width, so only the height is
        ' capped, at 300.
        Dim size As New System.Drawing.Size(9999, 300)
        Me.ClarificationToolTips.MaximumSize = size
        Me.ClarificationToolTips.Font = New Font("Microsoft Sans Serif", 9, FontStyle.Bold)
        Me.ClarificationToolTips.IsBalloon = True
        Me.ClarificationToolTips.Show("Hello " & vbCrLf & "How are you?", Me.TeltanorCmdExit, 200)

        Me.ResumeLayout(False)

    End Sub
    ''' <summary>
    ''' The value goes in before the text, the same key-then-text order that createComboDataSource
    ''' uses.
    ''' </summary>
    Private Sub addComboSourceItem(ByVal itemText As String, itemValue As String, ByVal cboName As String, ByVal itemSource As ListDictionaryMO)
        itemSource.AddItem(cboName, itemValue, itemText)
        'Callers must free up memory themselves if they want to
    End Sub

    Private Sub SetupFormDisplay()

    End Sub

    Private Sub SetUpFormTitle()


    End Sub

#End Region

End Class
