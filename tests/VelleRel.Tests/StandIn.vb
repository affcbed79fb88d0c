Imports System.Reflection

''' <summary>
''' Starts the attachment service's stand-in (stubs/AttachService) for the test run, with its own
''' App.config, and stops it when the run ends.
''' </summary>
Public Class StandInService
    Implements IDisposable

    Private ReadOnly _Process As Process

    Public Sub New()
        Dim testFolder As New DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory)
        Dim configuration As String = testFolder.Parent.Name
        Dim root As DirectoryInfo = testFolder.Parent.Parent.Parent.Parent.Parent
        Dim standIn As String = Path.Combine(root.FullName, "stubs", "AttachService", "bin", configuration, "net48", "AttachService.exe")
        _Process = Process.Start(New ProcessStartInfo("mono", """" & standIn & """") With {.UseShellExecute = False, .RedirectStandardOutput = True})
        Dim firstLine As String = _Process.StandardOutput.ReadLine()
        If firstLine Is Nothing OrElse Not firstLine.Contains("listening") Then Throw New InvalidOperationException("The stand-in did not start: " & firstLine)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Try
            ServiceProxy.DisconnectService()
        Finally
            _Process.Kill()
            _Process.WaitForExit()
        End Try
    End Sub

End Class

<CollectionDefinition("Attachment service")>
Public Class AttachmentServiceCollection
    Implements ICollectionFixture(Of StandInService)
End Class

''' <summary>
''' The person at the screen: answers each message box with the next reply given (OK when none is
''' left) and keeps its text, picks the given file in the file picker, and hands each dialog that
''' opens to the step given for its type.
''' </summary>
Public Class Person
    Implements IDisposable

    Private WithEvents _Timer As New Timer With {.Interval = 50}
    Private ReadOnly _Replies As Queue(Of DialogResult)
    Private ReadOnly _Steps As New Dictionary(Of Type, Action(Of Form))
    Private ReadOnly _Seen As New HashSet(Of Form)
    Public ReadOnly Messages As New List(Of String)
    Public Property FileToPick As String

    Public Sub New(ParamArray replies() As DialogResult)
        _Replies = New Queue(Of DialogResult)(replies)
        _Timer.Start()
    End Sub

    Public Sub OnDialog(Of T As Form)(ByVal [step] As Action(Of T))
        _Steps(GetType(T)) = Sub(dialog) [step](DirectCast(dialog, T))
    End Sub

    Private Shared Function Field(ByVal owner As Object, ByVal name As String, Optional ByVal declaringType As Type = Nothing) As Object
        Return If(declaringType, owner.GetType()).GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(owner)
    End Function

    Private Sub Answer(ByVal sender As Object, ByVal e As EventArgs) Handles _Timer.Tick
        Dim waiting As List(Of Form) = Application.OpenForms.Cast(Of Form)().Where(Function(open) open.Visible AndAlso Not _Seen.Contains(open)).ToList()
        ' A message box or file picker comes first: a dialog behind one is still loading or busy.
        Dim modal As Form = waiting.FirstOrDefault(Function(open) open.GetType().Name = "MessageBoxForm" OrElse open.GetType().Name = "DialogForm")
        If modal IsNot Nothing Then
            _Seen.Add(modal)
            If modal.GetType().Name = "MessageBoxForm" Then
                Messages.Add(CStr(Field(modal, "msgbox_text")))
                modal.DialogResult = If(_Replies.Count > 0, _Replies.Dequeue(), DialogResult.OK)
            Else
                Dim picker As Object = Field(modal, "owner")
                CType(Field(picker, "fileNameComboBox", picker.GetType().BaseType), ComboBox).Text = FileToPick
                CType(Field(picker, "openSaveButton", picker.GetType().BaseType), Button).PerformClick()
            End If
            Exit Sub
        End If
        For Each dialog As Form In waiting.Where(Function(open) _Steps.ContainsKey(open.GetType()))
            _Seen.Add(dialog)
            ' Posted, so that message boxes the step brings up are answered by later ticks.
            Dim shown As Form = dialog
            shown.BeginInvoke(New MethodInvoker(Sub() _Steps(shown.GetType())(shown)))
        Next
    End Sub

    ''' <summary>Also disposes the dialogs it met, which the program leaves to the finalizer.</summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        _Timer.Dispose()
        For Each seen As Form In _Seen
            seen.Dispose()
        Next
    End Sub

End Class

''' <summary>The program's own ways in, as Entrypoint and the main window join them.</summary>
Friend Module Screens

    Private _LastKey As Integer = 100000

    ''' <summary>A document key no other test of this run uses.</summary>
    Friend Function NewKey() As String
        _LastKey += 1
        Return _LastKey.ToString()
    End Function

    ''' <summary>The start argument of a purchase order of district 010 with this key.</summary>
    Friend Function PurchaseOrder(ByVal key As String) As String
        Return "1.2." & key & ".010.24.Purchasing"
    End Function

    ''' <summary>The temp subfolder of the user's data folder, where View Attachment fetches to.</summary>
    Friend Function TempFolder() As String
        Return Path.Combine(TELTANORSystem.TELTANORNetBase.TELTANORGlobal.TELTANORPathDataQCCUser, "temp")
    End Function

    ''' <summary>What Entrypoint.Main does before Application.Run, then the main window is shown.</summary>
    Friend Function OpenMainWindow(ByVal argument As String) As frmViewFiles
        ServiceProxy.PushGlobalInfoToNetBase()
        Dim ui As New frmViewFiles
        GetType(Entrypoint).GetMethod("ProcessCommandArgs", BindingFlags.NonPublic Or BindingFlags.Static).Invoke(Nothing, New Object() {New String() {argument}})
        ui.lblAppName.Text = CallingAppName
        ui.Show()
        Return ui
    End Function

    ''' <summary>Runs the steps with the program's channel to the service cut, as when the network drops; the next call after them connects again.</summary>
    Friend Sub WhileServiceIsCut(ByVal steps As Action)
        Dim channel As FieldInfo = GetType(ServiceProxy).GetField("_Service", BindingFlags.NonPublic Or BindingFlags.Static)
        CType(channel.GetValue(Nothing), ServiceModel.ICommunicationObject).Abort()
        Try
            steps()
        Finally
            channel.SetValue(Nothing, Nothing)
        End Try
    End Sub

    ''' <summary>Attach Reference in the main window, typed in and saved as a person would.</summary>
    Friend Sub AttachReference(ByVal ui As frmViewFiles, ByVal reference As String, ByVal description As String)
        Using person As New Person
            person.OnDialog(Of frmUploadFile)(Sub(dialog)
                                                  dialog.txtURL.Text = reference
                                                  dialog.txtDesc.Text = description
                                                  dialog.mnuSave.PerformClick()
                                                  ' A save that fails leaves the dialog open; closing it lets the test go on.
                                                  If dialog.Visible Then dialog.Close()
                                              End Sub)
            ui.mnuURL.PerformClick()
        End Using
    End Sub

    ''' <summary>Attach/Upload File in the main window: the file is picked, then uploaded as described.</summary>
    Friend Function AttachFile(ByVal ui As frmViewFiles, ByVal fileName As String) As List(Of String)
        Using person As New Person With {.FileToPick = fileName}
            person.OnDialog(Of frmUploadFile)(Sub(dialog)
                                                  If dialog.mnuSave.Enabled Then dialog.mnuSave.PerformClick() Else dialog.Close()
                                              End Sub)
            ui.mnuImport.PerformClick()
            Return person.Messages
        End Using
    End Function

    ''' <summary>A file of these bytes, named as given, in a folder of the test run's own.</summary>
    Friend Function TempFile(ByVal name As String, ByVal content() As Byte) As String
        Dim folder As String = Directory.CreateDirectory(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "files", NewKey())).FullName
        Dim fileName As String = Path.Combine(folder, name)
        File.WriteAllBytes(fileName, content)
        Return fileName
    End Function

    ''' <summary>Every byte value, 0 to 255, then the given count of letters.</summary>
    Friend Function AllBytes(Optional ByVal letters As Integer = 0) As Byte()
        Return Enumerable.Range(0, 256).Select(Function(b) CByte(b)).Concat(Enumerable.Repeat(CByte(65), letters)).ToArray()
    End Function

    ''' <summary>The grid's column of that header for each row.</summary>
    Friend Function Column(ByVal ui As frmViewFiles, ByVal name As String) As List(Of String)
        Return ui.grdMain.Rows.Cast(Of DataGridViewRow)().Select(Function(row) Convert.ToString(row.Cells(name).Value)).ToList()
    End Function

End Module
