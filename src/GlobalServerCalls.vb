' Builds fixed-width request strings for attachment and district lookups and keeps the results in
' shared fields. AttachmentData carries the district, fiscal year, requisition and purchase-order
' numbers with their attachment flags, paths and comments, each comment split into two
' 60-character halves. GetAttachments lays out a 39-character key and returns the shared
' attachements object. GetDistrictRecord clears the shared district record, lays out a 7-character
' key and returns that record. The Process handlers share one callback signature: sender, message
' header, payload string and request status.
Imports TELTANORSystem, TELTANORSystem.TELTANORNetBase, ServiceProxy, System.ServiceModel, algorithms, TELTANORSystem.TELTANORNetServiceCalls, System.Configuration
Imports TELTANORSystem.WCFServices
Public Class GlobalServerCalls


#Region " Data Structures "

    Public Class AttachmentData
        Private _DistrictNumber As String
        Private _FiscalYear As String
        Private _ReqNumber As String
        Private _ReqHasAttachment As Boolean
        Private _ReqAttachmentPath As String
        ''' <summary>
        ''' Declared with upper bound 1, so it has two slots: the first and second 60-character
        ''' halves of the comment.
        ''' </summary>
        Private _ReqAttachmentComment(1) As String
        Private _PONumber As String
        Private _POHasAttachment As Boolean
        Private _POAttachmentPath As String
        Private _POAttachmentComment(1) As String

        ''' <summary>
        ''' Every string starts empty and both comment slots are filled, so the comment getters can
        ''' call Trim without meeting Nothing.
        ''' </summary>
        Public Sub New()
            _DistrictNumber = ""
            _FiscalYear = ""
            _ReqNumber = ""
            _ReqHasAttachment = False
            _ReqAttachmentPath = ""
            _ReqAttachmentComment(0) = ""
            _ReqAttachmentComment(1) = ""
            _PONumber = ""
            _POHasAttachment = False
            _POAttachmentPath = ""
            _POAttachmentComment(0) = ""
            _POAttachmentComment(1) = ""
        End Sub

        Friend Property DistrictNumber() As String
            Get
                Return _DistrictNumber
            End Get
            Set(ByVal Value As String)
                _DistrictNumber = Value
            End Set
        End Property

        Friend Property FiscalYear() As String
            Get
                Return _FiscalYear
            End Get
            Set(ByVal Value As String)
                _FiscalYear = Value
            End Set
        End Property

        Friend Property ReqNumber() As String
            Get
                Return _ReqNumber
            End Get
            Set(ByVal Value As String)
                _ReqNumber = Value
            End Set
        End Property

        Friend Property ReqHasAttachment() As Boolean
            Get
                Return _ReqHasAttachment
            End Get
            Set(ByVal Value As Boolean)
                _ReqHasAttachment = Value
            End Set
        End Property

        Friend Property ReqAttachmentPath() As String
            Get
                Return _ReqAttachmentPath
            End Get
            Set(ByVal Value As String)
                _ReqAttachmentPath = Value
            End Set
        End Property

        ''' <summary>
        ''' When the second half is non-blank, the stored two-element array itself is returned, so
        ''' writes to it change this object; otherwise a new one-element array holds only the first
        ''' half.
        ''' </summary>
        Friend ReadOnly Property ReqAttachmentComment() As String()
            Get
                If _ReqAttachmentComment(1).Trim() <> "" Then
                    Return _ReqAttachmentComment
                Else
                    Dim theComment(0) As String
                    theComment(0) = _ReqAttachmentComment(0)

                    Return theComment
                End If
            End Get

        End Property

        Friend Property PONumber() As String
            Get
                Return _PONumber
            End Get
            Set(ByVal Value As String)
                _PONumber = Value
            End Set
        End Property

        Friend Property POHasAttachment() As Boolean
            Get
                Return _POHasAttachment
            End Get
            Set(ByVal Value As Boolean)
                _POHasAttachment = Value
            End Set
        End Property

        Friend Property POAttachmentPath() As String
            Get
                Return _POAttachmentPath
            End Get
            Set(ByVal Value As String)
                _POAttachmentPath = Value
            End Set
        End Property

        Friend ReadOnly Property POAttachmentComment() As String()
            Get
                If _POAttachmentComment(1).Trim() <> "" Then
                    Return _POAttachmentComment
                Else
                    Dim theComment(0) As String
                    theComment(0) = _POAttachmentComment(0)

                    Return theComment
                End If
            End Get

        End Property

        ''' <summary>
        ''' Padding to 120 gives both Mid calls text to read. A 70-character comment yields its
        ''' first 60 characters and its last 10, each trimmed, and anything past 120 characters is
        ''' dropped. Nothing throws on PadRight.
        ''' </summary>
        Friend Sub SetReqAttachmentComment(ByVal comment As String)
            comment = comment.PadRight(120, " ")
            _ReqAttachmentComment(0) = Mid(comment, 1, 60).Trim()
            _ReqAttachmentComment(1) = Mid(comment, 61, 60).Trim()

        End Sub

        Friend Sub SetPOAttachmentComment(ByVal comment As String)
            comment = comment.PadRight(120, " ")
            _POAttachmentComment(0) = Mid(comment, 1, 60).Trim()
            _POAttachmentComment(1) = Mid(comment, 61, 60).Trim()
        End Sub

    End Class

#End Region


#Region " Server Calls "

    ''' <summary>
    ''' Shared by every caller; GetAttachments returns this object, not a new one.
    ''' </summary>
    Private Shared attachements As AttachmentData

    Friend Shared Function GetAttachments(ByRef mySocket As TELTANORSocketProxy, ByVal District As String, ByVal FiscalYear As String, ByVal ReqNo As String, ByVal PONo As String) As AttachmentData

        Dim __sendData As String = ""

        ' Fixed layout: district zero-padded into columns 1-3 ("10" becomes "010"), year 4-7,
        ' requisition 8-13, purchase order 14-19; columns 20-39 stay blank.
        __sendData = __sendData.PadRight(39, " ")

        'Position on screen 1	   AGK0    " Dist:       010  District Info for Purchasing 
        'Position on screen 15	   AGK0   " Fiscal Year: 1999 
        'Position on screen 28    AGK0   " Requisition:  000000 Purchase Order:  040598
        'Third line Qualifiers
        'Hit return to Page/Search
        'Position on screen 9	   AGK1   " Requisition:  000001 
        'Position on screen 9	   AGK1   " Requis ser:  200205359 
        'Position on screen 9	   AGK1   " Purchase order number:   100109 10/09/02 
        'Receiver number 000000 Shipper list 3 0    000 Vendor:    12335      

        Mid(__sendData, 1, 3) = District.PadLeft(3, "0")

        ' A two-digit year is expanded by getFourDigitYear, so "03" becomes "2003" and "98"
        ' becomes "1998". Any other value is copied as is, and the Mid statement keeps at most
        ' four characters.
        If FiscalYear.Length = 2 Then
            Mid(__sendData, 4, 4) = getFourDigitYear(FiscalYear)
        Else
            Mid(__sendData, 4, 4) = FiscalYear
        End If

        ' The Mid statement replaces at most six characters, so a shorter number leaves trailing
        ' blanks and a longer one is cut to six.
        Mid(__sendData, 8, 6) = ReqNo

        ' A purchase order of "000000" leaves columns 14-19 as spaces.
        If PONo <> "000000" Then Mid(__sendData, 14, 6) = PONo

        Return attachements

    End Function

    Private Shared Sub ProcessGetAttachments(ByVal sender As Object, ByRef MH As TELTANORSocketProxy.MessageHeaderNET, ByVal strInfo As String, ByVal ServerReqStatus As TELTANORSocketProxy.ServerRequestStatus)

        ' Reacts only to command "07" with option "01"; And evaluates both comparisons.
        If MH.strCmd = "07" And MH.strOption = "01" Then

        End If

    End Sub

    Private Shared Sub HandleTimeout(ByVal sender As Object)

    End Sub
    Private Shared _DistrictRec As TELTANORSystem.Databases.GLDSYS.DISTRICT

    ''' <summary>
    ''' Clearing _DistrictRec first keeps a record from an earlier call from being returned. Any
    ''' exception while the key is built is swallowed, and Nothing comes back.
    ''' </summary>
    Friend Shared Function GetDistrictRecord(ByVal District As String, ByVal Year As String) As TELTANORSystem.Databases.GLDSYS.DISTRICT
        _DistrictRec = Nothing

        Dim __sendData As String = ""

        Try

            __sendData = __sendData.PadRight(7, " ")

            Mid(__sendData, 1, 3) = District.PadLeft(3, "0")
            ' Year always goes through getFourDigitYear, so a two-digit year is expected: "03"
            ' becomes "2003".
            Mid(__sendData, 4, 4) = getFourDigitYear(Year)

        Catch ex As Exception

        End Try

        Return _DistrictRec
    End Function

    Private Shared Sub ProcessGetDistrictRecord(ByVal sender As Object, ByRef MH As TELTANORSocketProxy.MessageHeaderNET, ByVal strInfo As String, ByVal ServerReqStatus As TELTANORSocketProxy.ServerRequestStatus)

    End Sub

    Private Shared _Districts() As TELTANORSystem.Databases.GLDSYS.DISTRICT
    ''' <summary>
    ''' Returns the shared array reference as stored.
    ''' </summary>
    Friend Shared Function GetDistrictRecords() As TELTANORSystem.Databases.GLDSYS.DISTRICT()

        Return _Districts

    End Function

    Private Shared Sub ProcessGetDistrictRecords(ByVal sender As Object, ByRef MH As TELTANORSocketProxy.MessageHeaderNET, ByVal strInfo As String, ByVal ServerReqStatus As TELTANORSocketProxy.ServerRequestStatus)

    End Sub


#End Region

End Class
