' Starts a Windows Forms app and guards it with a last-chance error dialog. Main first attaches
' two exception handlers. It then makes three ServiceProxy calls, builds frmViewFiles, parses the
' first command-line argument into shared values, labels the form with CallingAppName and runs the
' message loop. Both handlers log the exception and offer to email it, to show its detail and to
' close the program with EXIT_ABNORMAL. If a handler itself fails, it exits at once with that
' code.
Imports TELTANORSystem.TELTANORNetBase
Imports Microsoft.VisualBasic
Imports System.Threading

Public Class Entrypoint

    ''' <summary>
    ''' Process exit codes for Environment.Exit; the handlers here pass EXIT_ABNORMAL.
    ''' </summary>
    Public Const EXIT_NORMAL As Integer = 0
    Public Const EXIT_ABORTIVE As Integer = -1
    Public Const EXIT_ABNORMAL As Integer = -2

    Private Const STR_Entrypoint As String = "Entrypoint"


    ''' <summary>
    ''' Handles exceptions that no code caught, on any thread of the AppDomain.
    ''' </summary>
    Private Shared Sub TELTANORUnhandledExceptionHandler(sender As System.Object, e As System.UnhandledExceptionEventArgs)
        Try

            Dim strException As String
            Dim ex As Exception

            ' DirectCast throws if ExceptionObject is not an Exception; the Catch below then ends
            ' the process with -2.
            ex = DirectCast(e.ExceptionObject, Exception)

            strException = TELTANORExceptionManager.GetExceptionDetail(ex)

            '  show a message to the user saying an error has occurred
            Dim strMsg As String = "An exception has occurred in the program. " & vbNewLine & _
                    vbNewLine & _
                    "Would you like to let TELTANOR know about this?" & vbNewLine & vbNewLine

            ' Logging runs before any prompt, so the exception is recorded whatever the user
            ' answers.
            TELTANORExceptionManager.LogException(ex, False)

            If MsgBox(strMsg, vbYesNo + vbCritical) = vbYes Then
                TELTANORExceptionManager.EmailException(ex)

                If MsgBox("Would you like to see the exception information?", vbYesNo + vbInformation) = vbYes Then
                    strMsg = "Exception Information:" & vbNewLine & vbNewLine & strException & vbNewLine

                    MsgBox(strMsg, vbOKOnly + vbInformation)
                End If
            End If

            ' Answering No just returns from the handler.
            If MsgBox("Would you like to close the program? (Recommended)", vbYesNo + vbInformation) = vbYes Then
                Environment.Exit(EXIT_ABNORMAL)
            End If


        Catch ex As Exception
            Environment.Exit(EXIT_ABNORMAL)
        End Try

    End Sub

    ''' <summary>
    ''' Handle processing when a Thread Exception occurs.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Shared Sub TELTANORThreadExceptionHandler(sender As System.Object, e As System.Threading.ThreadExceptionEventArgs)
        ' Application.ThreadException reports UI-thread exceptions; returning from here lets the
        ' message loop keep running.
        Try

            Dim strException As String
            Dim ex As Exception

            ex = e.Exception

            strException = TELTANORExceptionManager.GetExceptionDetail(ex)

            '  show a message to the user saying an error has occurred
            Dim strMsg As String = "An exception has occurred in the program. " & vbNewLine & _
                    vbNewLine & _
                    "Would you like to let TELTANOR know about this?" & vbNewLine & vbNewLine

            TELTANORExceptionManager.LogException(ex, False)

            If MsgBox(strMsg, vbYesNo + vbCritical) = vbYes Then

                TELTANORExceptionManager.EmailException(ex)

                If MsgBox("Would you like to see the exception information?", vbYesNo + vbInformation) = vbYes Then
                    strMsg = "Exception Information:" & vbNewLine & vbNewLine & strException & vbNewLine

                    MsgBox(strMsg, vbOKOnly + vbInformation)
                End If
            End If

            If MsgBox("Would you like to close the program? (Recommended)", vbYesNo + vbInformation) = vbYes Then
                Environment.Exit(EXIT_ABNORMAL)
            End If

        Catch ex As Exception
            Environment.Exit(EXIT_ABNORMAL)
        End Try
    End Sub

    <STAThread()> _
    Public Shared Sub Main(ByVal cmdArgs() As String)
        '   Assign our exception handlers
        AddHandler AppDomain.CurrentDomain.UnhandledException, AddressOf TELTANORUnhandledExceptionHandler
        ' Both handlers are attached before any other startup work, so failures in the service
        ' calls and form setup reach them.
        AddHandler Application.ThreadException, AddressOf TELTANORThreadExceptionHandler
        '   *********************************************************

        '   Setup the TELTANORNetBase
        Call ServiceProxy.PushGlobalInfoToNetBase()
        '   Do we show the hidden stuff?
        Call ServiceProxy.GetTELTANORPathDataQCCUser()
        Call ServiceProxy.GetUsersec("ATTCHRQ")
        '   *****************************************************

        '   Load the form
        Dim ui As frmViewFiles
        ui = New frmViewFiles

        ' Must run before the label is set, because that step reads CallingAppName, which is
        ' filled here.
        Call Entrypoint.ProcessCommandArgs(cmdArgs)

        ' An empty Catch keeps a failed label assignment from stopping startup.
        Try
            With ui
                .lblAppName.Text = CallingAppName
            End With
        Catch ex As Exception

        End Try

        ' Blocks until the form closes.
        Application.Run(ui)

    End Sub

    ''' <summary>
    ''' Copied from SimpleOne v1
    ''' </summary>
    ''' <param name="cmdArgs"></param>
    ''' <remarks></remarks>
    Private Shared Sub ProcessCommandArgs(cmdArgs() As String)

        ' Any failing step is skipped. For "12.3.ABC", CurrentAppId becomes 12, CurrentDocType 3
        ' and CurrentKey "ABC". The out-of-range reads for fields 3 to 5 are ignored, so those
        ' values stay unchanged. A non-numeric first field likewise leaves CurrentAppId as it was.
        On Error Resume Next


        If cmdArgs Is Nothing Then Exit Sub
        If cmdArgs.Length <= 0 Then Exit Sub

        Dim strArray() As String
        ' Only the first argument is read, as up to six dot-separated fields in a fixed order.
        strArray = Split(cmdArgs(0), ".")

        CurrentAppId = CInt(strArray(0))
        CurrentDocType = CInt(strArray(1))
        CurrentKey = strArray(2)
        CurrentDistrict = strArray(3)
        CurrentYear = strArray(4)
        CallingAppName = strArray(5)
    End Sub

End Class
