' Stand-in for the Infragistics UltraGrid, built on Windows Forms' DataGridView. It shows the
' DataSource's rows, raises InitializeLayout when data is bound, applies each column's width,
' format, hidden flag and caption, shows a group-by column by sorting on it and gives the current
' row as ActiveRow. Appearance and behaviour settings are kept and otherwise ignored.
Imports Infragistics.Win

Namespace Infragistics.Win.UltraWinGrid

    Public Enum AllowAddNew
        [Default]
        No
    End Enum

    Public Enum CellClickAction
        [Default]
        EditAndSelectText
    End Enum

    Public Enum HeaderClickAction
        [Default]
        SortMulti
    End Enum

    Public Enum SelectType
        [Default]
        None
        [Single]
    End Enum

    Public Enum ScrollBounds
        [Default]
        ScrollToFill
    End Enum

    Public Enum ScrollStyle
        [Default]
        Immediate
    End Enum

    Public Enum ViewStyleBand
        [Default]
        OutlookGroupBy
    End Enum

    Public Enum AutoFitStyle
        [Default]
        ExtendLastColumn
    End Enum

    Public Class UltraGridOverride
        Public Property ActiveCellAppearance As Appearance
        Public Property ActiveRowAppearance As Appearance
        Public Property AllowAddNew As AllowAddNew
        Public Property AllowDelete As DefaultableBoolean
        Public Property AllowUpdate As DefaultableBoolean
        Public Property BorderStyleCell As UIElementBorderStyle
        Public Property BorderStyleRow As UIElementBorderStyle
        Public Property CardAreaAppearance As Appearance
        Public Property CellAppearance As Appearance
        Public Property CellClickAction As CellClickAction
        Public Property CellPadding As Integer
        Public Property GroupByRowAppearance As Appearance
        Public Property HeaderAppearance As Appearance
        Public Property HeaderClickAction As HeaderClickAction
        Public Property HeaderStyle As HeaderStyle
        Public Property RowAppearance As Appearance
        Public Property RowSelectors As DefaultableBoolean
        Public Property SelectTypeCell As SelectType
        Public Property SelectTypeCol As SelectType
        Public Property SelectTypeRow As SelectType
        Public Property TemplateAddRowAppearance As Appearance
    End Class

    Public Class GroupByBox
        Public Property Appearance As Appearance
        Public Property BandLabelAppearance As Appearance
        Public Property BorderStyle As UIElementBorderStyle
        Public Property PromptAppearance As Appearance
    End Class

    Public Class ColumnHeader
        Private ReadOnly m_dgvColumn As DataGridViewColumn

        Friend Sub New(ByVal dgvColumn As DataGridViewColumn)
            m_dgvColumn = dgvColumn
        End Sub

        Public Property Caption As String
            Get
                Return m_dgvColumn.HeaderText
            End Get
            Set(value As String)
                m_dgvColumn.HeaderText = value
            End Set
        End Property
    End Class

    Public Class UltraGridColumn
        Private ReadOnly m_dgvColumn As DataGridViewColumn

        Friend Sub New(ByVal dgvColumn As DataGridViewColumn)
            m_dgvColumn = dgvColumn
        End Sub

        Public Property Width As Integer
            Get
                Return m_dgvColumn.Width
            End Get
            Set(value As Integer)
                m_dgvColumn.Width = value
            End Set
        End Property

        Public Property Format As String
            Get
                Return m_dgvColumn.DefaultCellStyle.Format
            End Get
            Set(value As String)
                m_dgvColumn.DefaultCellStyle.Format = value
            End Set
        End Property

        Public Property Hidden As Boolean
            Get
                Return Not m_dgvColumn.Visible
            End Get
            Set(value As Boolean)
                m_dgvColumn.Visible = Not value
            End Set
        End Property

        Public ReadOnly Property Header As ColumnHeader
            Get
                Return New ColumnHeader(m_dgvColumn)
            End Get
        End Property
    End Class

    Public Class ColumnsCollection
        Private ReadOnly m_dgvGrid As DataGridView

        Friend Sub New(ByVal dgvGrid As DataGridView)
            m_dgvGrid = dgvGrid
        End Sub

        Default Public ReadOnly Property Item(ByVal strKey As String) As UltraGridColumn
            Get
                Return New UltraGridColumn(m_dgvGrid.Columns(strKey))
            End Get
        End Property
    End Class

    Public Class SortedColumnsCollection
        Private ReadOnly m_dgvGrid As DataGridView

        Friend Sub New(ByVal dgvGrid As DataGridView)
            m_dgvGrid = dgvGrid
        End Sub

        ''' <summary>
        ''' Sorts the rows on the column; a group-by column is shown by that sort. Adding the same
        ''' column again sorts again and changes nothing.
        ''' </summary>
        Public Function Add(ByVal strKey As String, ByVal blnDescending As Boolean, ByVal blnGroupBy As Boolean) As UltraGridColumn
            Dim dgvColumn As DataGridViewColumn = m_dgvGrid.Columns(strKey)
            ' The blnGroupBy argument is never read here, so this stub only sorts the rows; in
            ' Infragistics, passing True also groups the rows under group-by rows for that column.
            m_dgvGrid.Sort(dgvColumn, If(blnDescending, System.ComponentModel.ListSortDirection.Descending, System.ComponentModel.ListSortDirection.Ascending))
            Return New UltraGridColumn(dgvColumn)
        End Function
    End Class

    Public Class UltraGridBand
        Public ReadOnly Property Columns As ColumnsCollection
        Public ReadOnly Property SortedColumns As SortedColumnsCollection
        Public Property IndentationGroupByRow As Integer

        Friend Sub New(ByVal dgvGrid As DataGridView)
            Columns = New ColumnsCollection(dgvGrid)
            SortedColumns = New SortedColumnsCollection(dgvGrid)
        End Sub
    End Class

    Public Class UltraGridLayout
        Private ReadOnly m_ugbBand As UltraGridBand

        Friend Sub New(ByVal dgvGrid As DataGridView)
            m_ugbBand = New UltraGridBand(dgvGrid)
        End Sub

        Public Property Appearance As Appearance
        Public Property AutoFitStyle As AutoFitStyle
        Public Property BorderStyle As UIElementBorderStyle
        Public Property CaptionVisible As DefaultableBoolean
        Public ReadOnly Property GroupByBox As New GroupByBox
        Public Property MaxColScrollRegions As Integer
        Public Property MaxRowScrollRegions As Integer
        Public ReadOnly Property Override As New UltraGridOverride
        Public Property ScrollBounds As ScrollBounds
        Public Property ScrollStyle As ScrollStyle
        Public Property ViewStyleBand As ViewStyleBand

        ''' <summary>
        ''' The grid has one band, the DataSource's table.
        ''' </summary>
        Public ReadOnly Property Bands(ByVal intIndex As Integer) As UltraGridBand
            Get
                Return m_ugbBand
            End Get
        End Property
    End Class

    Public Class UltraGridRow
        Public ReadOnly Property Cells As DataGridViewCellCollection

        Friend Sub New(ByVal dgvRow As DataGridViewRow)
            Cells = dgvRow.Cells
        End Sub
    End Class

    ''' <summary>
    ''' ExpandAll has an empty body in this stub, unlike Infragistics, where it expands the grid's
    ''' rows so that group-by rows show their child rows.
    ''' </summary>
    Public Class RowsCollection
        ''' <summary>
        ''' Sorted rows are shown flat, so every group is already open.
        ''' </summary>
        Public Sub ExpandAll(ByVal blnRecursive As Boolean)
        End Sub
    End Class

    Public Class InitializeLayoutEventArgs
        Inherits EventArgs

        Public ReadOnly Property Layout As UltraGridLayout

        Public Sub New(ByVal ugLayout As UltraGridLayout)
            Layout = ugLayout
        End Sub
    End Class

    Public Class UltraGrid
        Inherits DataGridView

        Public Event InitializeLayout As EventHandler(Of InitializeLayoutEventArgs)

        Public ReadOnly Property DisplayLayout As UltraGridLayout
        Public Shadows ReadOnly Property Rows As New RowsCollection

        Public Sub New()
            DisplayLayout = New UltraGridLayout(Me)
            AllowUserToAddRows = False
            AllowUserToDeleteRows = False
            [ReadOnly] = True
            SelectionMode = DataGridViewSelectionMode.FullRowSelect
            MultiSelect = False
        End Sub

        ''' <summary>
        ''' Binds the data, then raises InitializeLayout so the form can set up the columns.
        ''' </summary>
        Public Shadows Property DataSource As Object
            Get
                Return MyBase.DataSource
            End Get
            Set(value As Object)
                MyBase.DataSource = value
                RaiseEvent InitializeLayout(Me, New InitializeLayoutEventArgs(DisplayLayout))
            End Set
        End Property

        Public ReadOnly Property ActiveRow As UltraGridRow
            Get
                If CurrentRow Is Nothing Then Return Nothing
                Return New UltraGridRow(CurrentRow)
            End Get
        End Property
    End Class

End Namespace
