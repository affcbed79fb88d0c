Imports System.Windows.Forms
Imports TELTANORSystem.TELTANORNetBase

''' <summary>
''' All shared members work on one shared progress window, recreated whenever it has been closed or
''' disposed.
''' </summary>
Public Class frmProgress

#Region "Public Delegates"

    '   Thread safe functions to update the progress status
    Public Delegate Sub ProgressUpdater(ByVal Percent As Integer)
    ''' <summary>
    ''' Takes the form so the overload that receives a form can pass itself to Invoke.
    ''' </summary>
    Public Delegate Sub CaptionUpdater(ByVal theForm As frmProgress, ByVal Caption As String)

#End Region


#Region "Private Class Level Variables"
    '   This is the form created by this function
    Private Shared frm As New frmProgress
#End Region

#Region "Public Functions"

    ''' <summary>
    ''' Centers the given form on the given theForm
    ''' </summary>
    ''' <param name="frm">The form to be centered on "theForm". This form will be moved.</param>
    ''' <param name="theForm">The form that will receive the centering behaviour. NOT modified.</param>
    ''' <remarks></remarks>
    Public Shared Sub CenterForm(ByVal frm As frmProgress, ByRef theForm As Form)

        Try
            '   Should be no need to reload the form when centering to a new form

            Dim windowWidth As Integer
            Dim windowHeight As Integer
            Dim formStartX As Integer
            Dim formStartY As Integer

            ' Border and caption size. Example: a form 800 wide with client width 784 gives 16; a
            ' progress window 456 wide then starts (800 - 16 - 456) / 2 = 164 from theForm.Left.
            ' The offset is added to the outer window's Left and Top, not the client origin.
            windowWidth = theForm.Width - theForm.ClientSize.Width
            windowHeight = theForm.Height - theForm.ClientSize.Height

            formStartX = CInt(Math.Round((theForm.Width - windowWidth - frm.Width) / 2, 0, MidpointRounding.AwayFromZero))

            formStartY = CInt(Math.Round((theForm.Height - windowHeight - frm.Height) / 2, 0, MidpointRounding.AwayFromZero))

            frm.Left = theForm.Left + formStartX
            frm.Top = theForm.Top + formStartY
        Catch ex As Exception

        End Try
    End Sub

    Public Shared Sub CenterForm(ByRef theForm As Form)

        Try
            ' Recreated here so that a later Show acts on a live form.
            If frm Is Nothing OrElse frm.IsDisposed Then
                frm = New frmProgress
            End If

            Dim windowWidth As Integer
            Dim windowHeight As Integer
            Dim formStartX As Integer
            Dim formStartY As Integer

            windowWidth = theForm.Width - theForm.ClientSize.Width
            windowHeight = theForm.Height - theForm.ClientSize.Height

            formStartX = CInt(Math.Round((theForm.Width - windowWidth - frm.Width) / 2, 0, MidpointRounding.AwayFromZero))

            formStartY = CInt(Math.Round((theForm.Height - windowHeight - frm.Height) / 2, 0, MidpointRounding.AwayFromZero))

            frm.Left = theForm.Left + formStartX
            frm.Top = theForm.Top + formStartY
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Thread safe function to update the Progress form with a Caption
    ''' </summary>
    ''' <param name="Caption"></param>
    ''' <remarks></remarks>
    Public Shared Sub SetFormCaption(ByVal theForm As frmProgress, ByVal Caption As String)
        Try
            With theForm
                '   Call this function on the UI thread if InvokeRequired
                If .InvokeRequired Then
                    ' Invoke blocks until the UI thread runs the call, where InvokeRequired is
                    ' False; if the UI thread is waiting on this caller, neither proceeds.
                    Dim d As New CaptionUpdater(AddressOf SetFormCaption)
                    .Invoke(d, New Object() {theForm, Caption})
                Else
                    .Text = Caption
                End If
            End With
        Catch ex As Exception

        End Try
    End Sub

    Public Shared Sub SetFormCaption(ByVal Caption As String)
        Try
            ' A just-created form has no window handle, so InvokeRequired is False and the caption
            ' is set on the calling thread.
            If frm Is Nothing OrElse frm.IsDisposed Then
                frm = New frmProgress
            End If

            With frm
                '   Call this function on the UI thread if InvokeRequired
                If .InvokeRequired Then
                    Dim d As New CaptionUpdater(AddressOf SetFormCaption)
                    .Invoke(d, New Object() {frm, Caption})
                Else
                    .Text = Caption
                End If
            End With
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Updates the progress bar to the given value. If it is not visible, it 
    ''' makes it visible
    ''' </summary>
    ''' <param name="Percent"></param>
    ''' <remarks></remarks>
    Public Shared Sub UpdateStatusPercent(ByVal Percent As Integer)
        Try
            If frm Is Nothing OrElse frm.IsDisposed Then
                frm = New frmProgress
            End If

            With frm

                '   Call this function on the UI thread if InvokeRequired
                If .ProgressBar1.InvokeRequired Then
                    Dim d As New ProgressUpdater(AddressOf UpdateStatusPercent)
                    .Invoke(d, New Object() {Percent})

                Else
                    ' ProgressBar1 keeps the default range 0 to 100; a value outside it throws,
                    ' and the Catch drops the whole update.
                    .ProgressBar1.Value = Percent
                    .Percent.Text = Percent.ToString & "%"

                    ' The first update shows the window, so callers need not call ShowForm first.
                    If frm.Visible Then
                        frm.Activate()
                    Else
                        frm.Show()
                        frm.Activate()
                    End If

                    .ProgressBar1.Refresh()
                    ' Lets the window repaint while the caller keeps the UI thread busy; other
                    ' queued input is also handled here, so callers may be re-entered.
                    System.Windows.Forms.Application.DoEvents()
                End If

            End With
        Catch ex As Exception

        End Try

    End Sub

    Public Shared Sub ShowForm()
        On Error Resume Next

        If frm Is Nothing OrElse frm.IsDisposed Then
            '   Must reload the form if it has been closed. You get trash on the form if you don't,
            '   such as the progress bar ;-)
            frm = New frmProgress
        End If

        With frm
            ' Already shown: bring it to the front without showing it again.
            If .Visible Then
                .Activate()
                Exit Sub
            End If

            .Show()
            .Activate()
        End With
    End Sub

    Public Shared Sub CloseForm()
        On Error Resume Next

        If frm Is Nothing OrElse frm.IsDisposed Then
            Exit Sub
        End If

        ' Closing a modeless form disposes it, so the next ShowForm or update builds a new one.
        frm.Close()
    End Sub

#End Region

#Region "Constructor"

    ''' <summary>
    ''' Hide.... since we want this centered to whatever form is current, we should know who called the form.
    ''' So, we allow ourselves to be "setup" from inside the other form.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Each recreated window loads its icon again.
        Me.Icon = TELTANORGlobal.GetTELTANORIcon("icoFOLDER24")
    End Sub

#End Region
End Class
