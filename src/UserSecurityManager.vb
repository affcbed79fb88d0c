''' <summary>
''' Fetches per-user security strings by key and turns characters at fixed positions into flags that
''' the rest of the program queries. Each nested class loads its strings once, in its shared
''' constructor, through GetUsersec, which passes the key to ServiceProxy. After that the values
''' stay fixed for the life of the process; SuperUser is the exception, because it has a public
''' setter. Strings are right-padded before parsing so that reads at fixed offsets always have
''' characters to read. Most parse failures are caught, which leaves the default values in place.
''' </summary>
Friend Class UserSecurityManager

    ''' <summary>
    ''' Every nested class fetches its security strings through this method; it passes the key
    ''' straight to ServiceProxy and does no caching or checking of its own.
    ''' </summary>
    Friend Shared Function GetUsersec(ByVal usersecKey As String) As String
        Return ServiceProxy.GetUsersec(usersecKey)
    End Function

#Region " USERSEC_ATTACH class"

    ''' <summary>
    ''' Holds three one-character flags for each of the RQ, PO, PM and VN areas, taken from the
    ''' first three characters of the ATTCHRQ, ATTCHPO, ATTCHPM and ATTCHVN strings. Only the
    ''' processing flag is read by the properties: 1 or 2 makes an area viewable, and only 2 lifts
    ''' the view-only restriction.
    ''' </summary>
    Friend Class USERSEC_ATTACH

        'Private during Dev
        Private Shared _theBuffer As String

        ''' <summary>
        ''' These fields stay Nothing until they are parsed. In VB, Nothing compares unequal to "1"
        ''' and "2", so an unparsed area reads as not viewable and view-only.
        ''' </summary>
        Private Shared _RQProcessingFlag As String
        Private Shared _RQTermEm As String
        Private Shared _RQDeleteFlag As String

        Private Shared _POProcessingFlag As String
        Private Shared _POTermEm As String
        Private Shared _PODeleteFlag As String

        Private Shared _PMProcessingFlag As String
        Private Shared _PMTermEm As String
        Private Shared _PMDeleteFlag As String

        Private Shared _VNProcessingFlag As String
        Private Shared _VNTermEm As String
        Private Shared _VNDeleteFlag As String

        ''' <summary>
        ''' The private constructor prevents instances; every member is Shared.
        ''' </summary>
        Private Sub New()
        End Sub

        ''' <summary>
        ''' Runs once, before the first use of any shared member, so the service is queried the
        ''' first time one of the properties is read.
        ''' </summary>
        Shared Sub New()
            Initialize()
        End Sub

        Private Shared Sub Initialize()

            ' With Resume Next, a failed fetch leaves _theBuffer as Nothing (for example, when
            ' PadRight throws on a Nothing result) and execution goes on. The parse method then
            ' trims that to an empty string and exits, so that area's flags stay unset.
            On Error Resume Next

            ' SetDefaults has an empty body, so every flag starts as Nothing.
            Call SetDefaults()

            ' Clearing the buffer first means that a failed fetch cannot leave the previous key's
            ' string behind to be parsed as this key.
            _theBuffer = Nothing
            ' Padding to 72 characters ensures that the Substring reads at offsets 0 to 2 never
            ' run past the end, even when the stored string has fewer than three characters.
            _theBuffer = GetUsersec("ATTCHRQ").PadRight(72, " "c)
            Call RQFromString(_theBuffer)

            _theBuffer = Nothing
            _theBuffer = GetUsersec("ATTCHPO").PadRight(72, " "c)
            Call POFromString(_theBuffer)

            _theBuffer = Nothing
            _theBuffer = GetUsersec("ATTCHPM").PadRight(72, " "c)
            Call PMFromString(_theBuffer)

            _theBuffer = Nothing
            _theBuffer = GetUsersec("ATTCHVN").PadRight(72, " "c)
            Call VNFromString(_theBuffer)

        End Sub

        Private Shared Sub SetDefaults()

        End Sub

        ''' <summary>
        ''' Copies characters 0, 1 and 2 into the processing, TermEm and delete flags. An all-blank
        ''' string exits early and leaves the flags as they were. Example: "2N" padded sets
        ''' processing to 2, TermEm to N and delete to a space.
        ''' </summary>
        Private Shared Sub RQFromString(ByVal theString As String)

            Try
                If String.IsNullOrEmpty(Trim(theString)) Then Exit Sub
                _RQProcessingFlag = theString.Substring(0, 1)
                _RQTermEm = theString.Substring(1, 1)
                _RQDeleteFlag = theString.Substring(2, 1)
            Catch ex As Exception
            End Try

        End Sub

        ''' <summary>
        ''' Same layout as RQFromString, filling the PO flags.
        ''' </summary>
        Private Shared Sub POFromString(ByVal theString As String)

            Try
                If String.IsNullOrEmpty(Trim(theString)) Then Exit Sub
                _POProcessingFlag = theString.Substring(0, 1)
                _POTermEm = theString.Substring(1, 1)
                _PODeleteFlag = theString.Substring(2, 1)
            Catch ex As Exception
            End Try

        End Sub
        ''' <summary>
        ''' Same layout as RQFromString, filling the PM flags.
        ''' </summary>
        Private Shared Sub PMFromString(ByVal theString As String)

            Try
                If String.IsNullOrEmpty(Trim(theString)) Then Exit Sub
                _PMProcessingFlag = theString.Substring(0, 1)
                _PMTermEm = theString.Substring(1, 1)
                _PMDeleteFlag = theString.Substring(2, 1)
            Catch ex As Exception
            End Try

        End Sub
        ''' <summary>
        ''' Same layout as RQFromString, filling the VN flags.
        ''' </summary>
        Private Shared Sub VNFromString(ByVal theString As String)

            Try
                If String.IsNullOrEmpty(Trim(theString)) Then Exit Sub
                _VNProcessingFlag = theString.Substring(0, 1)
                _VNTermEm = theString.Substring(1, 1)
                _VNDeleteFlag = theString.Substring(2, 1)
            Catch ex As Exception
            End Try

        End Sub

        ''' <summary>
        ''' True as soon as any one of the four areas has processing flag 1 or 2. Example: with RQ
        ''' blank and PO set to 1, the second test returns True.
        ''' </summary>
        Friend Shared ReadOnly Property AttachmentsEnabled() As Boolean
            Get
                Try
                    If _RQProcessingFlag = "1" Or _RQProcessingFlag = "2" Then Return True
                    If _POProcessingFlag = "1" Or _POProcessingFlag = "2" Then Return True
                    If _PMProcessingFlag = "1" Or _PMProcessingFlag = "2" Then Return True
                    If _VNProcessingFlag = "1" Or _VNProcessingFlag = "2" Then Return True
                    Return False
                Catch ex As Exception
                    Return False
                End Try
            End Get
        End Property

        ''' <summary>
        ''' View-only unless the flag is exactly 2, so flag 1, a blank flag and an unset flag all
        ''' give True.
        ''' </summary>
        Friend Shared ReadOnly Property ReqViewOnly() As Boolean
            Get
                Try
                    If _RQProcessingFlag = "2" Then Return False
                    Return True
                Catch ex As Exception
                    Return True
                End Try
            End Get
        End Property

        ''' <summary>
        ''' Same rule as ReqViewOnly, applied to the PO processing flag.
        ''' </summary>
        Friend Shared ReadOnly Property POViewOnly() As Boolean
            Get
                Try
                    If _POProcessingFlag = "2" Then Return False
                    Return True
                Catch ex As Exception
                    Return True
                End Try
            End Get
        End Property

        ''' <summary>
        ''' Same rule as ReqViewOnly, applied to the PM processing flag.
        ''' </summary>
        Friend Shared ReadOnly Property PMViewOnly() As Boolean
            Get
                Try
                    If _PMProcessingFlag = "2" Then Return False
                    Return True
                Catch ex As Exception
                    Return True
                End Try
            End Get
        End Property

        ''' <summary>
        ''' Same rule as ReqViewOnly, applied to the VN processing flag.
        ''' </summary>
        Friend Shared ReadOnly Property VenViewOnly() As Boolean
            Get
                Try
                    If _VNProcessingFlag = "2" Then Return False
                    Return True
                Catch ex As Exception
                    Return True
                End Try
            End Get
        End Property

        ''' <summary>
        ''' Viewable for flag 1 or 2. Read together with ReqViewOnly, flag 1 means viewable and
        ''' view-only, and flag 2 means viewable and not view-only.
        ''' </summary>
        Friend Shared ReadOnly Property ReqVeiwable() As Boolean
            Get
                If _RQProcessingFlag = "1" Or _RQProcessingFlag = "2" Then Return True
                Return False
            End Get
        End Property

        Friend Shared ReadOnly Property POVeiwable() As Boolean
            Get
                If _POProcessingFlag = "1" Or _POProcessingFlag = "2" Then Return True
                Return False
            End Get
        End Property

        Friend Shared ReadOnly Property PMVeiwable() As Boolean
            Get
                If _PMProcessingFlag = "1" Or _PMProcessingFlag = "2" Then Return True
                Return False
            End Get
        End Property

        Friend Shared ReadOnly Property VenVeiwable() As Boolean
            Get
                If _VNProcessingFlag = "1" Or _VNProcessingFlag = "2" Then Return True
                Return False
            End Get
        End Property

    End Class

#End Region

#Region " USERSEC_ATTFS class "

    ''' <summary>
    ''' Holds optional file size limits in bytes for each area. The ATTFS string sets all four areas
    ''' first. Then ATTFSRQ, ATTFSPO, ATTFSPM and ATTFSVN can each replace the limit for their own
    ''' area. A zero, negative or unreadable value leaves the earlier setting in place.
    ''' </summary>
    Friend Class USERSEC_ATTFS

        Private Shared _theBuffer As String = ""
        ''' <summary>
        ''' With these defaults there is no limit until a positive size is parsed.
        ''' </summary>
        Private Shared _RQFileSizeLimited As Boolean = False
        Private Shared _RQFileSize As Integer = 0
        Private Shared _POFileSizeLimited As Boolean = False
        Private Shared _POFileSize As Integer = 0
        Private Shared _PMFileSizeLimited As Boolean = False
        Private Shared _PMFileSize As Integer = 0
        Private Shared _VNFileSizeLimited As Boolean = False
        Private Shared _VNFileSize As Integer = 0

        ''' <summary>
        ''' Order matters: the global string is applied before the area strings, so an area's own
        ''' value replaces the global one and not the other way round.
        ''' </summary>
        Shared Sub New()
            _theBuffer = Nothing
            _theBuffer = GetUsersec("ATTFS").PadRight(72, " "c)
            Call GlobalString(_theBuffer)

            _theBuffer = Nothing
            _theBuffer = GetUsersec("ATTFSRQ").PadRight(72, " "c)
            Call RQFromString(_theBuffer)

            _theBuffer = Nothing
            _theBuffer = GetUsersec("ATTFSPO").PadRight(72, " "c)
            Call POFromString(_theBuffer)

            _theBuffer = Nothing
            _theBuffer = GetUsersec("ATTFSPM").PadRight(72, " "c)
            Call PMFromString(_theBuffer)

            _theBuffer = Nothing
            _theBuffer = GetUsersec("ATTFSVN").PadRight(72, " "c)
            Call VNFromString(_theBuffer)
        End Sub


        ''' <summary>
        ''' Reads the first six characters as a number of kilobytes and multiplies it by 1024.
        ''' Example: "000500" gives 500 * 1024 = 512000 bytes for all four areas. If the text is not
        ''' numeric, CInt throws, the Catch absorbs the exception, and nothing changes.
        ''' </summary>
        Private Shared Sub GlobalString(ByVal theString As String)

            Try
                If String.IsNullOrEmpty(Trim(theString)) Then Exit Sub

                Dim fs As Int32 = 0
                ' The largest six-digit value, 999999 * 1024 = 1023998976, still fits in Int32, so
                ' the multiplication cannot overflow.
                If IsNumeric(CInt(Mid(theString, 1, 6))) Then fs = CInt(Mid(theString, 1, 6)) * 1024


                ' Only a positive size sets a limit. Zero or a negative value such as "-99999"
                ' leaves the defaults unchanged.
                If fs > 0 Then
                    _RQFileSizeLimited = True
                    _RQFileSize = fs
                    _POFileSizeLimited = True
                    _POFileSize = fs
                    _PMFileSizeLimited = True
                    _PMFileSize = fs
                    _VNFileSizeLimited = True
                    _VNFileSize = fs
                End If
            Catch ex As Exception
            End Try

        End Sub

        ''' <summary>
        ''' Same six-character kilobyte field as GlobalString, applied only to RQ; a positive value
        ''' replaces the global limit for RQ.
        ''' </summary>
        Private Shared Sub RQFromString(ByVal theString As String)

            Try
                If String.IsNullOrEmpty(Trim(theString)) Then Exit Sub

                Dim fs As Int32 = 0
                If IsNumeric(CInt(Mid(theString, 1, 6))) Then fs = CInt(Mid(theString, 1, 6)) * 1024

                If fs > 0 Then
                    _RQFileSizeLimited = True
                    _RQFileSize = fs
                End If
            Catch ex As Exception
            End Try

        End Sub
        ''' <summary>
        ''' Same as RQFromString, applied to the PO limit.
        ''' </summary>
        Private Shared Sub POFromString(ByVal theString As String)

            Try
                If String.IsNullOrEmpty(Trim(theString)) Then Exit Sub

                Dim fs As Int32 = 0
                If IsNumeric(CInt(Mid(theString, 1, 6))) Then fs = CInt(Mid(theString, 1, 6)) * 1024

                If fs > 0 Then
                    _POFileSizeLimited = True
                    _POFileSize = fs
                End If
            Catch ex As Exception
            End Try

        End Sub
        ''' <summary>
        ''' Same as RQFromString, applied to the PM limit.
        ''' </summary>
        Private Shared Sub PMFromString(ByVal theString As String)

            Try
                If String.IsNullOrEmpty(Trim(theString)) Then Exit Sub

                Dim fs As Int32 = 0
                If IsNumeric(CInt(Mid(theString, 1, 6))) Then fs = CInt(Mid(theString, 1, 6)) * 1024

                If fs > 0 Then
                    _PMFileSizeLimited = True
                    _PMFileSize = fs
                End If
            Catch ex As Exception
            End Try

        End Sub
        ''' <summary>
        ''' Same as RQFromString, applied to the VN limit.
        ''' </summary>
        Private Shared Sub VNFromString(ByVal theString As String)

            Try
                If String.IsNullOrEmpty(Trim(theString)) Then Exit Sub

                Dim fs As Int32 = 0
                If IsNumeric(CInt(Mid(theString, 1, 6))) Then fs = CInt(Mid(theString, 1, 6)) * 1024

                If fs > 0 Then
                    _VNFileSizeLimited = True
                    _VNFileSize = fs
                End If
            Catch ex As Exception
            End Try

        End Sub

        ''' <summary>
        ''' Callers should check the Limited flag first, because the size stays 0 when no limit was
        ''' parsed.
        ''' </summary>
        Friend Shared ReadOnly Property RQFileSizeLimited() As Boolean
            Get
                Return _RQFileSizeLimited
            End Get
        End Property
        Friend Shared ReadOnly Property RQFileSize() As Integer
            Get
                Return _RQFileSize
            End Get
        End Property
        Friend Shared ReadOnly Property POFileSizeLimited() As Boolean
            Get
                Return _POFileSizeLimited
            End Get
        End Property
        Friend Shared ReadOnly Property POFileSize() As Integer
            Get
                Return _POFileSize
            End Get
        End Property
        Friend Shared ReadOnly Property PMFileSizeLimited() As Boolean
            Get
                Return _PMFileSizeLimited
            End Get
        End Property
        Friend Shared ReadOnly Property PMFileSize() As Integer
            Get
                Return _PMFileSize
            End Get
        End Property
        Friend Shared ReadOnly Property VNFileSizeLimited() As Boolean
            Get
                Return _VNFileSizeLimited
            End Get
        End Property
        Friend Shared ReadOnly Property VNFileSize() As Integer
            Get
                Return _VNFileSize
            End Get
        End Property

    End Class

#End Region

    ''' <summary>
    ''' Superuser switch taken from the first character of the ATCHSU string.
    ''' </summary>
    Public Class USERSEC_ATCHSU
        Private Const holdID As String = "ATCHSU"
        Private Shared holdBuffer As String = Nothing
        Private Shared holdSuperUser As Boolean = False

        Private Sub New()
        End Sub

        Shared Sub New()
            ' Padding to 60 characters gives Mid and Trim a string of known length to work on when
            ' the stored value is short.
            holdBuffer = GetUsersec(holdID).PadRight(60, " "c)
            FromString(holdBuffer)
        End Sub

        Private Shared Sub FromString(ByVal str As String)

            If String.IsNullOrEmpty(Trim(str)) Then Exit Sub
            Try
                ' ToUpper makes both Y and y count. Any other character leaves holdSuperUser at
                ' False, because this line can only set it to True.
                If Mid(str, 1, 1).ToUpper = "Y" Then holdSuperUser = True
            Catch ex As Exception

            End Try

        End Sub

        ''' <summary>
        ''' The public setter lets other code override the loaded value for the rest of the process,
        ''' because nothing in this class loads it again.
        ''' </summary>
        Public Shared Property SuperUser() As Boolean
            Get
                Return holdSuperUser
            End Get
            Set(ByVal Value As Boolean)
                holdSuperUser = Value
            End Set
        End Property

    End Class


    ''' <summary>
    ''' Builds a 99-character map of Y and blank characters in which position N stands for district
    ''' N. CHGDIS0 fills positions 1 to 50, and CHGDIS1 fills positions 51 to 99.
    ''' </summary>
    Public Class USERSEC_CHGDIS
        Private Const holdID0 As String = "CHGDIS0"
        Private Const holdID1 As String = "CHGDIS1"
        Private Shared holdBuffer As String = Nothing
        Private Shared holdAccess As String = ""

        Private Sub New()
        End Sub

        Shared Sub New()
            Try
                ' Padding to 99 characters has to come first, because the Mid statement only
                ' overwrites existing characters and never makes the string longer.
                holdAccess = holdAccess.PadRight(99, " "c)

                holdBuffer = GetUsersec(holdID0).PadRight(60, " "c)
                ' Copies the first 50 characters of CHGDIS0 into positions 1 to 50.
                Mid(holdAccess, 1, 50) = Mid(holdBuffer, 1, 50)

                holdBuffer = GetUsersec(holdID1).PadRight(60, " "c)
                ' Copies the first 49 characters of CHGDIS1 into positions 51 to 99. If either
                ' fetch throws, the remaining steps in this Try are skipped and those positions
                ' stay blank.
                Mid(holdAccess, 51, 49) = Mid(holdBuffer, 1, 49)
            Catch ex As Exception
            End Try

            Try
                ' Sets the current user's own district position to Y. It has its own Try so that
                ' it still runs when loading failed. Example: UserDiNo 7 sets position 7, so
                ' HasAccess(7) returns True.
                Mid(holdAccess, CInt(TELTANORSystem.TELTANORNetBase.TELTANORClass.UserDiNo), 1) = "Y"

            Catch ex As Exception
            End Try

        End Sub

        ''' <summary>
        ''' Returns the last buffer fetched, which after construction is the padded CHGDIS1 string,
        ''' not the combined map.
        ''' </summary>
        Public Shared Property Buffer() As String
            Get
                Return holdBuffer
            End Get
            Private Set(ByVal Value As String)
                holdBuffer = Value
            End Set
        End Property

        ''' <summary>
        ''' Reads one position of the map. A District below 1 makes Mid throw, and the Catch returns
        ''' False. A District above 99 reads past the end, gets an empty string, and also returns
        ''' False.
        ''' </summary>
        Public Shared ReadOnly Property HasAccess(ByVal District As Integer) As Boolean
            Get
                Try
                    If Mid(holdAccess, District, 1) = "Y" Then Return True
                    Return False
                Catch ex As Exception
                    Return False
                End Try
            End Get
        End Property

    End Class

End Class
