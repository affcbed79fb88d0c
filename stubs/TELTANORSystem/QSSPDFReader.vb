' Stand-in for the TELTANORSystem library (QSSPDFReader): a PDF renderer isn't rebuilt, so the
' reader names the file it was handed, with its size.
Namespace TELTANORSystem

    Public Class QSSPDFReader

        Public Property FormTop As Integer
        Public Property FormLeft As Integer
        Public Property FormWidth As Integer
        Public Property FormHeight As Integer
        Public Property MaximizeWindow As Boolean

        ''' <summary>Prints one line: the file's full path and its size in bytes.</summary>
        Public Sub ShowPDFFile(ByVal fileName As String, ByVal folder As String, ByVal useQSSReader As Boolean)
            Dim pdf As New FileInfo(folder & fileName)
            Console.WriteLine("PDF " & pdf.FullName & " " & pdf.Length & " bytes")
        End Sub

    End Class

End Namespace

Namespace TELTANORSystem.ConstantsAndStructures

    Public Class TELTANOREnumerations

        Public Enum DATA_FORM_MODE
            VIEW
            ADD
            EDIT
        End Enum

        Public Enum TELTANORStatusStripMode
            ssmNONE
            ShowStatusPanels
            LedStyle
            FullTools
        End Enum

        Public Enum TELTANORCaptionlabelPosition
            LEFT
            LeftOfControl
        End Enum

        Public Enum TELTANORTextSpec
            Generic
            Alphanumeric
        End Enum

        Public Enum TELTANORControlGrowToFitSpecs
            None
        End Enum

    End Class

End Namespace

Namespace TELTANORSystem.Databases.GLDSYS

    ''' <summary>A district record of the GLDSYS database.</summary>
    Public Class DISTRICT
    End Class

End Namespace
