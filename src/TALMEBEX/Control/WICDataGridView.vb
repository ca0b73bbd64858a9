Imports System.ComponentModel

''' <summary>
''' A grid that holds its Add Row and Remove Row buttons, tracks the row being edited, and makes a
''' row added to its BindingSource the current row.
''' </summary>
Public Class WICDataGridView
    Inherits DataGridView

#Region "Private fields"
    Private _source As BindingSource
    Private _addRowButton As Button
    Private _removeRowButton As Button
    Private _rowValid As Boolean = True
#End Region

#Region "Properties"
    ''' <summary>Enabled while the grid is editable and the current row is valid.</summary>
    Public Property AddRowButton() As Button
        Get
            Return _addRowButton
        End Get
        Set(ByVal value As Button)
            _addRowButton = value
            UpdateButtons()
        End Set
    End Property

    ''' <summary>Enabled while the grid is editable and has rows.</summary>
    Public Property RemoveRowButton() As Button
        Get
            Return _removeRowButton
        End Get
        Set(ByVal value As Button)
            _removeRowButton = value
            UpdateButtons()
        End Set
    End Property

    ''' <summary>The index of the row being edited, -1 for none; kept until another row becomes current.</summary>
    Public Property RowEditing() As Integer = -1

    ''' <summary>Whether the current row is valid; a new row may be added only then.</summary>
    Public Property RowValid() As Boolean
        Get
            Return _rowValid
        End Get
        Set(ByVal value As Boolean)
            _rowValid = value
            UpdateButtons()
        End Set
    End Property
#End Region

    ''' <summary>The plain look of the product's grids.</summary>
    Public Sub SetGridStyle()
        BackgroundColor = SystemColors.Window
        EnableHeadersVisualStyles = False
        ColumnHeadersDefaultCellStyle.BackColor = SystemColors.Control
        AlternatingRowsDefaultCellStyle.BackColor = Color.WhiteSmoke
    End Sub

#Region "Overrides"
    Protected Overrides Sub OnReadOnlyChanged(ByVal e As EventArgs)
        UpdateButtons()
        MyBase.OnReadOnlyChanged(e)
    End Sub

    Protected Overrides Sub OnCellBeginEdit(ByVal e As DataGridViewCellCancelEventArgs)
        RowEditing = e.RowIndex
        MyBase.OnCellBeginEdit(e)
    End Sub

    Protected Overrides Sub OnCurrentCellChanged(ByVal e As EventArgs)
        If CurrentCell Is Nothing OrElse CurrentCell.RowIndex <> RowEditing Then RowEditing = -1
        MyBase.OnCurrentCellChanged(e)
    End Sub

    Protected Overrides Sub OnDataSourceChanged(ByVal e As EventArgs)
        If _source IsNot Nothing Then RemoveHandler _source.ListChanged, AddressOf SourceListChanged
        _source = TryCast(DataSource, BindingSource)
        If _source IsNot Nothing Then AddHandler _source.ListChanged, AddressOf SourceListChanged
        MyBase.OnDataSourceChanged(e)
    End Sub
#End Region

    ''' <summary>
    ''' Makes an added row current (source Position and CurrentCell), so that CurrentRow is the new
    ''' row as soon as AddNew returns; Mono's BindingSource.AddNew does not move Position itself.
    ''' </summary>
    Private Sub SourceListChanged(ByVal sender As Object, ByVal e As ListChangedEventArgs)
        If e.ListChangedType <> ListChangedType.ItemAdded OrElse e.NewIndex < 0 OrElse e.NewIndex >= RowCount Then Return
        _source.Position = e.NewIndex
        ' Mono's Columns.GetFirstColumn(Visible) finds no column, so the first shown one is sought here.
        Dim column As DataGridViewColumn = Columns.Cast(Of DataGridViewColumn)().Where(Function(c) c.Visible).OrderBy(Function(c) c.DisplayIndex).FirstOrDefault()
        If column IsNot Nothing Then CurrentCell = Rows(e.NewIndex).Cells(column.Index)
    End Sub

    Private Sub UpdateButtons()
        If _addRowButton IsNot Nothing Then _addRowButton.Enabled = Not [ReadOnly] AndAlso _rowValid
        If _removeRowButton IsNot Nothing Then _removeRowButton.Enabled = Not [ReadOnly] AndAlso RowCount > 0
    End Sub

End Class
