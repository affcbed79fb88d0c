' Stand-in for the TELTANORSystem library (GUI controls) and the QSSNETControls library: the
' standard Windows Forms controls with the properties the designers set.
Imports TELTANORSystem.ConstantsAndStructures.TELTANOREnumerations

Namespace TELTANORSystem.GUI.Controls

    Public Class TELTANORGridNET
        Inherits DataGridView

        Public Enum GridColumnType
            Normal
        End Enum

        Public Property AllowAddNew As Boolean
        Public Property AutoTabInReadOnlyCell As Boolean
        Public Property ChangeCellOnRightClick As Boolean
        Public Property ColumnType As GridColumnType
        Public Property FileSaveLocation As String = ""
        Public Property GlobalGLDSYSDistrict As Databases.GLDSYS.DISTRICT
        Public Property GridBold As Boolean
        Public Property GrowingCombo As Boolean
        Public Property HeaderBold As Boolean
        Public Property ImportAllowFixedLengthFile As Boolean
        Public Property ImportAppendData As Boolean
        Public Property ImportBypassRowsWithDuplicateData As Boolean
        Public Property ImportColumns As Short
        Public Property ImportFileLocation As String
        Public Property ImportFixedLengthFileFilter As String
        Public Property ImportFixedLengthFileFilterCol As Integer
        Public Property ImportMaximumRows As Integer
        Public Property ImportProcessEveryAcctLine As Boolean
        Public Property ImportRemoveHeader As Boolean
        Public Property ImportReturnFixedLengthFileRow As Boolean
        Public Property InterceptTabs As Boolean
        Public Property JustCalculateNoOfPages As Boolean
        Public Property Persistence As Boolean
        Public Property PresetNewAccountClassColumnWithWildCards As Boolean
        Public Property ProcessBackTabKeyPressed As Boolean
        Public Property SmartCombo As Boolean
        Public Property WordWrap As Boolean

        Public Property Editable As Boolean
            Get
                Return Not [ReadOnly]
            End Get
            Set(ByVal value As Boolean)
                [ReadOnly] = Not value
            End Set
        End Property

        Public Property GridFont As Font
            Get
                Return DefaultCellStyle.Font
            End Get
            Set(ByVal value As Font)
                DefaultCellStyle.Font = value
            End Set
        End Property

        Public Property HeaderFont As Font
            Get
                Return ColumnHeadersDefaultCellStyle.Font
            End Get
            Set(ByVal value As Font)
                ColumnHeadersDefaultCellStyle.Font = value
            End Set
        End Property

        Public Property RowHeight As Integer
            Get
                Return RowTemplate.Height
            End Get
            Set(ByVal value As Integer)
                RowTemplate.Height = value
            End Set
        End Property

        ''' <summary>Every assignment binds anew, so columns find their fields in a list that had none before.</summary>
        Public Shadows Property DataSource As Object
            Get
                Return MyBase.DataSource
            End Get
            Set(ByVal value As Object)
                MyBase.DataSource = Nothing
                MyBase.DataSource = value
            End Set
        End Property

        Public Function GetCellValue(ByVal col As Integer, ByVal row As Integer) As Object
            Return Rows(row).Cells(col).Value
        End Function

        Public Sub SetCellValue(ByVal col As Integer, ByVal row As Integer, ByVal value As Object)
            Rows(row).Cells(col).Value = value
        End Sub

        ''' <summary>The index of the current row, -1 with none.</summary>
        Public Function GetCurrentRow() As Integer
            If CurrentRow Is Nothing Then Return -1
            Return CurrentRow.Index
        End Function

        ''' <summary>Writes the visible columns and rows, tab separated, into a text file in FileSaveLocation.</summary>
        Public Function OutputGrid() As String
            Directory.CreateDirectory(FileSaveLocation)
            Dim fileName As String = FileSaveLocation & Name & ".txt"
            Dim visibleColumns As New List(Of DataGridViewColumn)
            For Each column As DataGridViewColumn In Columns
                If column.Visible Then visibleColumns.Add(column)
            Next
            Using writer As New StreamWriter(fileName)
                writer.WriteLine(String.Join(vbTab, visibleColumns.ConvertAll(Function(c) c.HeaderText)))
                For Each gridRow As DataGridViewRow In Rows
                    writer.WriteLine(String.Join(vbTab, visibleColumns.ConvertAll(Function(c) Convert.ToString(gridRow.Cells(c.Index).Value))))
                Next
            End Using
            Return fileName
        End Function

    End Class

    Public Class TELTANORTextBox
        Inherits TextBox

        Public Property AllowNegativeNumbers As Boolean
        Public Property AssociateLabel As Label
        Public Property AssociateLabelAutoSize As Boolean
        Public Property AssociateLabelHighlightOnFocus As Boolean
        Public Property AssociateLabelPadding As Integer
        Public Property AssociateLabelPosition As TELTANORCaptionlabelPosition
        Public Property AssociateLabelText As String
        Public Property BackColorOnFocus As Color
        Public Property BackColorOnUnEditable As Color
        Public Property ChangeBackColorOnFocus As Boolean
        Public Property ContentSpec As TELTANORTextSpec
        Public Property EnforceLowerCase As Boolean
        Public Property EnforceNormalCase As Boolean
        Public Property EnforceUpperCase As Boolean
        Public Property HasAssociateLabel As Boolean
        Public Property MoneyPrecision As Integer
        Public Property StripTabsAndNewlinesFromClipboardText As Boolean
        Public Property StripTabsFromClipboardText As Boolean

        Public Property Editable As Boolean
            Get
                Return Not [ReadOnly]
            End Get
            Set(ByVal value As Boolean)
                [ReadOnly] = Not value
            End Set
        End Property

    End Class

    Public Class TELTANORComboBox
        Inherits ComboBox

        Public Property AssociateLabel As Label
        Public Property AssociateLabelAutoSize As Boolean
        Public Property AssociateLabelHighlightOnFocus As Boolean
        Public Property AssociateLabelPadding As Integer
        Public Property AssociateLabelPosition As TELTANORCaptionlabelPosition
        Public Property AssociateLabelText As String
        Public Property BackColorOnUnEditable As Color
        Public Property GrowOnGotFocus As Boolean
        Public Property GrowToFit As TELTANORControlGrowToFitSpecs
        Public Property HasAssociateLabel As Boolean
        Public Property IsMasterFile As Boolean

        ''' <summary>A combo box has no read-only state, so one that isn't editable is disabled.</summary>
        Public Property Editable As Boolean
            Get
                Return Enabled
            End Get
            Set(ByVal value As Boolean)
                Enabled = value
            End Set
        End Property

    End Class

    Public Class TELTANORDateTimePicker2
        Public Const ZERO_DATE As Date = #12/31/1899#
    End Class

End Namespace

Namespace QSSNETControls

    Public Class TELTANORCommandButton
        Inherits Button
        Public Property [Default] As Boolean
    End Class

    Public Class TELTANORTabControl
        Inherits TabControl
    End Class

    Public Class TELTANORToolTipMO
        Inherits ToolTip
        Public Property Font As Font
        Public Property MaximumSize As Size
    End Class

    ''' <summary>Named lists of key and text items, for binding to combo boxes.</summary>
    Public Class ListDictionaryMO

        Public Class Item
            Public Property Key As String
            Public Property Text As String
        End Class

        Private ReadOnly _Lists As New Dictionary(Of String, List(Of Item))

        Public Sub AddItem(ByVal listName As String, ByVal key As String, ByVal text As String)
            _List(listName).Add(New Item With {.Key = key, .Text = text})
        End Sub

        Public Function _List(ByVal listName As String) As List(Of Item)
            If Not _Lists.ContainsKey(listName) Then _Lists(listName) = New List(Of Item)
            Return _Lists(listName)
        End Function

    End Class

End Namespace
