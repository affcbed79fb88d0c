''' <summary>The forms that need no service: the attachments display and the progress window.</summary>
Public Class BuildTests

    <Fact>
    Public Sub AttachmentsDisplayOpensOnTheRequisitionTabAndExitCloses()
        Using display As New FrmAttachmentsDisplay
            display.Show()
            Assert.Same(display.ReqAttachmentsTabPage, display.AttachmentsTabControl.SelectedTab)
            display.TeltanorCmdExit.PerformClick()
            Assert.False(display.Visible)
        End Using
    End Sub

    <Fact>
    Public Sub ProgressWindowShowsTheBarAndThePercent()
        frmProgress.UpdateStatusPercent(40)
        Dim shown As frmProgress = Application.OpenForms.OfType(Of frmProgress)().Single()
        Assert.True(shown.Visible)
        Assert.Equal(40, shown.ProgressBar1.Value)
        Assert.Equal("40%", shown.Percent.Text)
        frmProgress.CloseForm()
        Assert.Empty(Application.OpenForms.OfType(Of frmProgress)())
        ' After a close the next update goes to the window it shows again.
        frmProgress.UpdateStatusPercent(60)
        Assert.Equal(60, Application.OpenForms.OfType(Of frmProgress)().Single().ProgressBar1.Value)
        frmProgress.CloseForm()
    End Sub

End Class
