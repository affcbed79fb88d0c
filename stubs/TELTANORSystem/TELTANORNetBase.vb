' Stand-in for the TELTANORSystem library (TELTANORNetBase): the company library can't be had, so
' these are small working replacements with only the members VelleRel calls.
Namespace TELTANORSystem.TELTANORNetBase

    Public Module TELTANORGlobal

        ''' <summary>The signed-in user's data folder; the attachment service hands it over.</summary>
        Public TELTANORPathDataQCCUser As String = ""

        ''' <summary>One blank placeholder icon serves every name.</summary>
        Public Function GetTELTANORIcon(ByVal name As String) As Icon
            Using blank As New Bitmap(24, 24)
                Return Icon.FromHandle(blank.GetHicon())
            End Using
        End Function

        ''' <summary>A folder of this library's own under the user's local application data.</summary>
        Friend Function LocalFolder(ByVal name As String) As String
            Dim folder As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "TELTANOR", name)
            Directory.CreateDirectory(folder)
            Return folder
        End Function

    End Module

    Public Class TELTANORClass
        Public Shared UserYear As String = ""
        Public Shared UserDiNo As String = ""
    End Class

    Public Class CoreRoutines

        ''' <summary>"24" gives "2024"; a four-digit year stays; anything else throws.</summary>
        Public Shared Function getFullYear(ByVal value As String) As String
            If value IsNot Nothing AndAlso IsNumeric(value) Then
                If value.Length = 2 Then Return "20" & value
                If value.Length = 4 Then Return value
            End If
            Throw New ArgumentException("Not a two or four digit year: " & value)
        End Function

        Public Shared Sub SetupFormCaption(ByVal theForm As Form, ByVal title As String, ByVal detail As String, ByVal product As String)
            theForm.Text = title & " - " & detail & " (" & product & ")"
        End Sub

    End Class

    ''' <summary>Docks a status strip with a message label and a progress bar to a form.</summary>
    Public Class TELTANORStatusStripManager

        Private Const StripName As String = "TELTANORStatusStrip"
        Private ReadOnly _Message As New ToolStripStatusLabel With {.Spring = True, .TextAlign = ContentAlignment.MiddleLeft}
        Public ReadOnly ProgressbarPanel As New ToolStripProgressBar With {.Visible = False}

        Public Sub New(ByVal theForm As Form)
            Dim strip As New StatusStrip With {.Name = StripName}
            strip.Items.AddRange(New ToolStripItem() {_Message, ProgressbarPanel})
            theForm.Controls.Add(strip)
        End Sub

        ''' <summary>The first flag shows the message panel; the others name panels this stand-in lacks.</summary>
        Public Sub SetUpStatusStrips(ByVal showMessage As Boolean, ByVal showDate As Boolean, ByVal showTime As Boolean, ByVal showUser As Boolean,
                                     ByVal showCaps As Boolean, ByVal showNum As Boolean, ByVal showIns As Boolean, ByVal showDistrict As Boolean,
                                     ByVal showYear As Boolean, ByVal stripMode As ConstantsAndStructures.TELTANOREnumerations.TELTANORStatusStripMode,
                                     ByVal formMode As ConstantsAndStructures.TELTANOREnumerations.DATA_FORM_MODE)
            _Message.Visible = showMessage
        End Sub

        Public Shared Sub setStatusMessage(ByVal theForm As Form, ByVal message As String)
            Dim strip As StatusStrip = TryCast(theForm.Controls(StripName), StatusStrip)
            If strip IsNot Nothing Then strip.Items(0).Text = message
        End Sub

    End Class

    Public Class TELTANORExceptionManager

        ''' <summary>Type, message and stack of the exception and of each inner one.</summary>
        Public Shared Function GetExceptionDetail(ByVal ex As Exception) As String
            Dim detail As New System.Text.StringBuilder
            Do While ex IsNot Nothing
                detail.AppendLine(ex.GetType().FullName & ": " & ex.Message)
                detail.AppendLine(ex.StackTrace)
                ex = ex.InnerException
            Loop
            Return detail.ToString()
        End Function

        Public Shared Sub LogException(ByVal ex As Exception, ByVal showMessage As Boolean)
            File.AppendAllText(Path.Combine(LocalFolder("log"), "exceptions.log"), Now.ToString("s") & " " & GetExceptionDetail(ex) & Environment.NewLine)
            If showMessage Then MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Sub

        ''' <summary>No mail can be sent from here, so the report goes into an outbox folder.</summary>
        Public Shared Sub EmailException(ByVal ex As Exception)
            File.WriteAllText(Path.Combine(LocalFolder("outbox"), "exception-" & Now.ToString("yyyyMMdd-HHmmss-fff") & ".txt"), GetExceptionDetail(ex))
        End Sub

    End Class

    Public Class TELTANORFormPrinter

        ''' <summary>No printer here: the form as it shows on the screen is saved as a PNG in a print folder.</summary>
        Public Shared Function PrintForm(ByVal theForm As Form, ByVal landscape As Boolean, ByVal fitToPage As Boolean) As String
            Dim fileName As String = Path.Combine(LocalFolder("print"), theForm.Name & "-" & Now.ToString("yyyyMMdd-HHmmss-fff") & ".png")
            ' Mono's DrawToBitmap paints only the form's own background, so the screen is copied once all is painted.
            theForm.Refresh()
            Application.DoEvents()
            ' Only the part of the form that lies on the screen can be copied.
            Dim shown As Rectangle = Rectangle.Intersect(theForm.Bounds, Screen.FromControl(theForm).Bounds)
            Using image As New Bitmap(theForm.Width, theForm.Height), canvas As Graphics = Graphics.FromImage(image)
                canvas.CopyFromScreen(shown.Location, New Point(shown.X - theForm.Left, shown.Y - theForm.Top), shown.Size)
                image.Save(fileName, Imaging.ImageFormat.Png)
            End Using
            Return fileName
        End Function

    End Class

    ''' <summary>Keeps each form's size and place; QSSXDSProxy.UpdateSettings writes them for the next start.</summary>
    Public Class SaveCustomSettings

        Friend Shared ReadOnly Kept As New Dictionary(Of String, Rectangle)(QSSXDSProxy.ReadSettings())

        Public Shared Sub LoadFormSettings(ByVal theForm As Form, ByVal width As Integer, ByVal height As Integer, Optional ByVal suffix As String = "")
            Dim bounds As Rectangle
            If Kept.TryGetValue(theForm.Name & suffix, bounds) Then
                theForm.StartPosition = FormStartPosition.Manual
                theForm.Bounds = bounds
            Else
                theForm.Size = New Size(width, height)
            End If
        End Sub

        Public Shared Sub SaveFormSettings(ByVal theForm As Form, Optional ByVal suffix As String = "")
            Kept(theForm.Name & suffix) = theForm.Bounds
        End Sub

    End Class

    Public Class QSSXDSProxy

        Private Shared ReadOnly Property SettingsFile As String
            Get
                Return Path.Combine(LocalFolder("settings"), "formsettings.txt")
            End Get
        End Property

        ''' <summary>One line a form: name, left, top, width and height, tab separated.</summary>
        Public Shared Sub UpdateSettings()
            Dim lines As New List(Of String)
            For Each kept As KeyValuePair(Of String, Rectangle) In SaveCustomSettings.Kept
                lines.Add(String.Join(vbTab, kept.Key, kept.Value.X, kept.Value.Y, kept.Value.Width, kept.Value.Height))
            Next
            File.WriteAllLines(SettingsFile, lines)
        End Sub

        Friend Shared Function ReadSettings() As Dictionary(Of String, Rectangle)
            Dim settings As New Dictionary(Of String, Rectangle)
            If File.Exists(SettingsFile) Then
                For Each line As String In File.ReadAllLines(SettingsFile)
                    Dim parts() As String = line.Split(CChar(vbTab))
                    If parts.Length = 5 Then settings(parts(0)) = New Rectangle(CInt(parts(1)), CInt(parts(2)), CInt(parts(3)), CInt(parts(4)))
                Next
            End If
            Return settings
        End Function

    End Class

    ''' <summary>The socket client of the older server calls; only its message types are used.</summary>
    Public Class TELTANORSocketProxy

        Public Structure MessageHeaderNET
            Public strCmd As String
            Public strOption As String
        End Structure

        Public Enum ServerRequestStatus
            Completed
            TimedOut
            Failed
        End Enum

    End Class

End Namespace
