Option Explicit On

Imports TELTANORSystem, TELTANORSystem.TELTANORNetBase, ServiceProxy, algorithms, TELTANORSystem.TELTANORNetServiceCalls, System.ServiceModel, System.Configuration
Imports System.Runtime.InteropServices
Imports TELTANORSystem.WCFServices
Imports TELTANORSystem.GUI.Controls
Imports System.IO
Imports System.Threading

Public Module modGlobal

#Region " Global Variables "

    Friend __globalSecurityFlag As String

    '*****************************
    '* The flag for the use of the new TELTANOR Pdf Reader Project....
    Friend __UseQSSPDFReader As Boolean

    Friend CurrentDistRecordName As String = "Test Dist"

    Friend CurrentDistRecord As TELTANORSystem.Databases.GLDSYS.DISTRICT = Nothing
    Friend CurrentAppId As TELTANORSystem.WCFServices.Services.IAttachService.AttachmentAppID
    Friend CurrentDocType As TELTANORSystem.WCFServices.Services.IAttachService.AttachmentDocType

    ''' <summary>
    ''' Ansi marshals the string arguments as ANSI to match the A entry point.
    ''' </summary>
    Friend Declare Ansi Function ShellExecuteA Lib "shell32.dll" (ByVal hWnd As IntPtr, ByVal lpOperation As String, ByVal lpFile As String, ByVal lpParameters As String, ByVal lpDirectory As String, ByVal nShowCmd As Integer) As IntPtr

    Friend CallingAppName As String = String.Empty
    Public Function CurrentPerpayDistRecordName(ByVal Dist As String) As String
        Return ServiceProxy.CurrentPerpayDistRecordName(Dist)
    End Function
    Public Function CurrentGLDSYSDistRecordName(ByVal Dist As String, ByVal Year As String) As String
        Return ServiceProxy.CurrentGLDSYSDistRecordName(Dist, Year)
    End Function

    Friend CurrentKey As String = ""
    Friend CurrentDistrict As String = ""
    Friend CurrentYear As String = ""

    Friend pdfReader As New TELTANORSystem.QSSPDFReader

#End Region

#Region " Logging "

    ''' <summary>
    ''' With APPDATA unset, Nothing joins as an empty string and the result is the rooted path
    ''' \teltanor\log\ on the current drive.
    ''' </summary>
    Private Function GetLogPath() As String
        Dim logPath As String = String.Empty
        Try
            logPath = System.Environment.GetEnvironmentVariable("APPDATA") + "\teltanor\log\"
        Catch ex As Exception

        End Try
        Return logPath

    End Function

    ''' <summary>
    ''' Serializes AddToLog(strText) so concurrent callers don't interleave lines or race on the
    ''' counter.
    ''' </summary>
    Private _logFileLock As New Object

    ''' <summary>
    ''' strText is ByRef and comes back stamped as yyMMdd-HHmmss.fff&lt;L&gt;counter&lt;M&gt;text,
    ''' with the counter padded to 8 digits (42 becomes 00000042). One file per day. Every error is
    ''' swallowed, so a failed write is silently lost.
    ''' </summary>
    Friend Sub AddToLog(ByRef strText As String)
        Static log As Integer
        Dim lockTaken As Boolean = False
        Try

            '  This procedure will assume that the global log file has been
            '  opened and perform a write line with the passed string

            Monitor.Enter(_logFileLock, lockTaken)
            Dim logTimeStamp As String = Format(Now, "yyyyMMdd")

            Dim logFileName As String = "qssnetwcfservices" & "_" & logTimeStamp & ".txt"
            'File logging 
            Dim logPath As String = GetLogPath()
            If Not Directory.Exists(logPath) Then
                Directory.CreateDirectory(logPath)
            End If

            logPath &= logFileName
            log += 1 'log is not reinitialized on change of day.
            strText = Format(Now, "yyMMdd") & "-" & Format(Now, "HHmmss.fff") & "<L>" & log.ToString("D8") & "<M>" & strText

            If Not File.Exists(logPath) Then
                Dim logWriter As StreamWriter = File.CreateText(logPath)
                Using (logWriter)
                    logWriter.WriteLine(strText)
                End Using
            Else
                Dim logWriter As StreamWriter = File.AppendText(logPath)
                Using (logWriter)
                    logWriter.WriteLine(strText)
                End Using
            End If

        Catch ex As Exception
            ' Ignore errors in log, sometimes people delete it
        Finally
            ' Release only when Enter succeeded, since exiting a monitor that isn't held throws.
            If lockTaken Then
                Monitor.Exit(_logFileLock)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Three sentinels count as an empty date: 1/1/1900, Date.MinValue and the picker's ZERO_DATE.
    ''' </summary>
    Public Function isZeroDate(ByVal myDate As Date) As Boolean
        If myDate = #1/1/1900# _
            Or myDate = Date.MinValue _
            Or myDate = TELTANORDateTimePicker2.ZERO_DATE Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Any text IsDate rejects, including empty or Nothing, counts as a zero date.
    ''' </summary>
    Public Function isZeroDate(ByVal myString As String) As Boolean
        Dim myDate As Date

        Try

            If IsDate(myString) Then
                myDate = CDate(myString)
            Else
                Return True
            End If

        Catch ex As Exception
            Return True
        End Try

        Return isZeroDate(myDate)

    End Function

    ''' <summary>
    ''' Returns Nothing on any failure, so callers must check before using the result.
    ''' </summary>
    Friend Function getFullYear(ByVal value As String) As String
        Try
            Return TELTANORNetBase.CoreRoutines.getFullYear(value)
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    Friend Function getMMDDYYYYDateFromDate(ByVal theDate As Date) As String
        ' Ten spaces keep the same width as MM/dd/yyyy for a 12/31/1899 date.
        If theDate.CompareTo(CDate("12/31/1899")) = 0 Then Return Space(10)

        Return theDate.ToString("MM/dd/yyyy")
    End Function


    ''' <summary>
    ''' Two-digit pivot: a first digit below 5 gives 20xx, otherwise 19xx ("04" becomes "2004", "87"
    ''' becomes "1987"). The prefix is added to any input, and a non-numeric first character reads
    ''' as 0.
    ''' </summary>
    Friend Function GetFourDigitYear(ByVal Year As String) As String
        If Val(Mid(Year, 1, 1)) < 5 Then
            Return "20" & Year
        Else
            Return "19" & Year
        End If
    End Function

    ''' <summary>
    ''' Cuts each buffer into RecordLen-wide records and keeps only those whose first character is
    ''' not a space. Returns Nothing when no record is kept.
    ''' </summary>
    Public Function SplitRecords(ByVal RecordBuffers() As String, ByVal RecordLen As Integer) As String()
        Dim NumRecords As Integer = 0
        Dim SplitBuffers() As String = Nothing

        For Buffer As Integer = LBound(RecordBuffers) To UBound(RecordBuffers)
            Dim iPos As Integer = 1
            ' Integer division drops a trailing partial record: 250/100 and 350/100 give 2 and 3.
            Dim iMax As Integer = RecordBuffers(Buffer).Length \ RecordLen
            For Occurances As Integer = 0 To iMax - 1
                If RecordBuffers(Buffer).Substring(iPos - 1, 1) <> Space(1) Then
                    NumRecords += 1
                    ReDim Preserve SplitBuffers(NumRecords - 1)
                    SplitBuffers(NumRecords - 1) = Mid(RecordBuffers(Buffer), iPos, RecordLen)
                End If
                iPos += RecordLen
            Next
        Next

        Return SplitBuffers

    End Function
    ''' <summary>
    ''' Splits a string into consecutive pieces of a fixed length.
    ''' </summary>
    ''' <param name="theString">The string to split</param>
    ''' <param name="theSize">The length of each piece</param>
    ''' <returns>An array of strings of the given length; the last element holds
    ''' whatever remains.</returns>
    ''' <remarks></remarks>
    Friend Function SplitStringIntoFixedSizeStringArray(ByVal theString As String, ByVal theSize As Integer) As String()
        If theString Is Nothing Then Return Nothing

        Dim theArrayCount As Integer

        Dim theArray() As String

        Dim i As Integer
        Dim lengthOfString As Integer
        Dim startIndex As Integer

        ' A size of zero returns the whole string as one element instead of dividing by zero.
        If theSize = 0 Then
            Dim ar(0) As String
            ar(0) = theString
            Return ar
        End If
        ' A size at least the length returns the input as its only element. With any positive
        ' size, an empty string comes back as one empty element.
        If (theSize >= theString.Length) Then
            Dim ar(0) As String
            ar(0) = theString
            Return ar
        End If

        theArray = Nothing

        ' "ABCDEFG" with size 3 gives Ceiling(7/3) = 3 pieces: "ABC", "DEF" and "G".
        theArrayCount = Math.Ceiling(theString.Length / theSize)


        lengthOfString = theString.Length

        ReDim theArray(theArrayCount - 1)

        startIndex = 0
        For i = 0 To theArrayCount - 1
            If lengthOfString - startIndex >= theSize Then

                theArray(i) = theString.Substring(startIndex, theSize)
            Else
                theArray(i) = theString.Substring(startIndex)
            End If
            startIndex += theSize
        Next
        Return theArray

    End Function

#End Region

#Region " Form Display Helpers "

    Public Sub SetFormDisplayStatus(ByVal theForm As System.Windows.Forms.Form, ByVal theMessage As String)
        TELTANORNetBase.TELTANORStatusStripManager.setStatusMessage(theForm, theMessage)
    End Sub

#End Region


#Region " AddToLog "

    Friend Const teltanorPath As String = "C:\TELTANOR\QSSCONTROLCENTER\"
    Friend glngLogFile As Integer
    Friend glngloggingLevel As Integer
#Disable Warning BC42105 ' Function doesn't return a value on all code paths

    ''' <summary>
    ''' Very useful log routine
    ''' uses logging levels and logs to a dated log file in teltanorPath when its set-up
    ''' </summary>
    ''' <param name="lngMessLogLevel"></param>
    ''' <param name="strText"></param>
    ''' <remarks>The existence of DEBUG&lt;program name&gt;x.LVL in teltanorPath
    ''' sets the logging level to x.  1, 2, 4, 6 and 8 work.</remarks>
    Friend Sub AddToLog(ByRef lngMessLogLevel As Integer, ByRef strText As String)
        'lngMessLogLevel is the message-specific logging level.  It is compared
        '   with the module logging level to determine whether it should be printed.
        'The module logging level is set by the existence of a file
        '   named DEBUG<program name><module level>.LVL.
        '   With the program name BLIB lvl=4, it would be 'DEBUGBLIB4.LVL'.  Deleting the
        '   file would eliminate the low level debugging logging.
        Static log As Integer
        Static timer1 As Integer
        Static strTempTimer As String
        Static strFileName As String

        Try

            'If logging is not on, don't waste time -- get out
            '  NOTE:  When long delays occur after logging is turned off, turn the log
            '         back on and then off to re-initialize the log vars
            If glngloggingLevel = 9 Then Exit Sub

            ' 0 means the level has not been read yet, and 9 means logging is off. The files are
            ' checked in ascending order, so with both DEBUG...2.LVL and DEBUG...6.LVL present the
            ' level is 6. Once set, the level is not read again unless glngloggingLevel is reset
            ' to 0.
            If glngloggingLevel = 0 Then
                glngloggingLevel = 9
                ' Dir returns an empty string when no file matches.
                If Len(RTrim(Dir(teltanorPath & UCase("DEBUG" & My.Application.Info.AssemblyName & "1.LVL")))) > 0 Then glngloggingLevel = 1
                If Len(RTrim(Dir(teltanorPath & UCase("DEBUG" & My.Application.Info.AssemblyName & "2.LVL")))) > 0 Then glngloggingLevel = 2
                If Len(RTrim(Dir(teltanorPath & UCase("DEBUG" & My.Application.Info.AssemblyName & "4.LVL")))) > 0 Then glngloggingLevel = 4
                If Len(RTrim(Dir(teltanorPath & UCase("DEBUG" & My.Application.Info.AssemblyName & "6.LVL")))) > 0 Then glngloggingLevel = 6
                If Len(RTrim(Dir(teltanorPath & UCase("DEBUG" & My.Application.Info.AssemblyName & "8.LVL")))) > 0 Then glngloggingLevel = 8
                If glngloggingLevel = 9 Then Exit Sub

                ' Timer * 1000 is milliseconds since midnight (10:00:00 gives 36000000), so
                ' processes that open a log at different moments of the same day get different
                ' file names.
                strFileName = teltanorPath & My.Application.Info.AssemblyName & "LOG" & Format(Now, "yyMMdd") & Trim(Str(CInt(DateAndTime.Timer * 1000))) & ".txt"
                '  Get the next file handle to be used
                glngLogFile = FreeFile()
                'If an Error occurred, Clear it and continue...
                If Err.Number <> 0 Then Err.Clear()
                'Opens the log file for Sequential Output with Write Access and Shared Lock...
                FileOpen(glngLogFile, strFileName, OpenMode.Append, OpenAccess.Write, OpenShare.Shared, 300)
                ' If the Open failed, retry with a different file
                If Err.Number <> 0 Then
                    '  Usually happens when two processes both try to start the log file at the same time
                    strFileName = teltanorPath & My.Application.Info.AssemblyName & "LOG" & Format(Now, "yyMMdd") & Trim(Str(CInt(DateAndTime.Timer * 1000))) & ".txt"
                    glngLogFile = FreeFile()
                    '  If an Error occurred, Clear it and continue...
                    If Err.Number <> 0 Then Err.Clear()
                    'Opens the log file for Sequential Output with Write Access and Shared Lock...
                    FileOpen(glngLogFile, strFileName, OpenMode.Append, OpenAccess.Write, OpenShare.Shared, 300)
                End If

            End If

            'If the message-specific logging level is greater than the module level, get out
            If lngMessLogLevel > glngloggingLevel Then Exit Sub

            '  Variable strTempTimer has to be reset to blanks first or some info from the tail end 
            '     of the previous log string will be left over in the otherwise unused right end 
            '     part of the string -- hence the first statement
            strTempTimer = Space(300)
            log = log + 1
            'The time is taken in milliseconds
            timer1 = CInt(DateAndTime.Timer * 1000)
            'Reinitialize strTempTimer again ....
            strTempTimer = Space(300)
            ' 09/18/2003 Log is exported to a log table and should be readable.


            Dim theLogEntry As String = log.ToString.PadLeft(4, "0") & " " & Today & " " & TimeOfDay & " " & Right(Format(timer1 / 1000, "0000.0000"), 9) & "    " & strText & Space(300)

            ' Each entry is padded with 300 spaces and cut to exactly 300 characters, so longer
            ' text is truncated. WriteLine also encloses the string in quotation marks.
            strTempTimer = Left(theLogEntry, 300)
            'Write to the log file...
            WriteLine(glngLogFile, strTempTimer)

        Catch ex As Exception
        End Try


    End Sub
    ''' <summary>
    ''' Any failure both shows a message box and throws ApplicationException.
    ''' </summary>
    Public Function ByteArrayToString(ByVal byteArray() As Byte) As String
        Try
            If (byteArray Is Nothing) Then Return ""

            ' Get a string builder buffer
            ' [Bug Fix 2007092400020] Adjusted var name for clarity.
            Dim builder As New System.Text.StringBuilder

            ' Add each character to the buffer
            For Each character As Byte In byteArray
                ' Chr maps byte values above 127 through the system ANSI code page.
                builder.Append(Chr(character))
            Next character


            Return builder.ToString

        Catch ex As Exception
            MsgBox("Error in ByteArrayToString.  Class>BDEVOL and structure>D_ACCOUNT." & "  message>" & ex.Message & "<stacktrace>" & ex.StackTrace)
            ' 05/13/2009 [Bug Fix 2008030600060] Added throw to propagate the error out of this function.
            Throw New ApplicationException("Error in ByteArrayToString.  Class>BDEVOL and structure>D_ACCOUNT." & "  message>" & ex.Message & "<stacktrace>" & ex.StackTrace)
        End Try


    End Function

#Enable Warning BC42105 ' Function doesn't return a value on all code paths
#End Region

End Module
