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
    Private _dataMember As String = String.Empty
    Private ReadOnly _currentItemReporter As New CurrentItemReporter()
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

    ''' <summary>
    ''' Mono moves the current cell off a removed row only after its item has left the source, so
    ''' rows and items then stand at different indexes: the row's open edit is cancelled instead of
    ''' written into the item that took its place, and no edit begins until the row is gone.
    ''' </summary>
    Protected Overrides Function SetCurrentCellAddressCore(ByVal columnIndex As Integer, ByVal rowIndex As Integer, ByVal setAnchorCellAddress As Boolean, ByVal validateCurrentCell As Boolean, ByVal throughMouseClick As Boolean) As Boolean
        If IsCurrentCellInEditMode AndAlso RemovingRow() Then CancelEdit()
        Return MyBase.SetCurrentCellAddressCore(columnIndex, rowIndex, setAnchorCellAddress, validateCurrentCell, throughMouseClick)
    End Function

    Public Overrides Function BeginEdit(ByVal selectAll As Boolean) As Boolean
        Return Not RemovingRow() AndAlso MyBase.BeginEdit(selectAll)
    End Function

    ''' <summary>Combo columns get the combo cell that maps values to their display texts.</summary>
    Protected Overrides Sub OnColumnAdded(ByVal e As DataGridViewColumnEventArgs)
        If TypeOf e.Column Is DataGridViewComboBoxColumn AndAlso Not TypeOf e.Column.CellTemplate Is ComboBoxCell Then e.Column.CellTemplate = New ComboBoxCell()
        MyBase.OnColumnAdded(e)
    End Sub

    ''' <summary>
    ''' A combo editor starts on the cell's entry, and keeps it when the screen gives the editor
    ''' another list that holds it (Mono's editor starts on, and keeps, the list's first entry).
    ''' </summary>
    Protected Overrides Sub OnEditingControlShowing(ByVal e As DataGridViewEditingControlShowingEventArgs)
        Dim editor As ComboBox = TryCast(e.Control, ComboBox)
        Dim value As Object = CurrentCell.Value
        If editor IsNot Nothing AndAlso value IsNot Nothing AndAlso editor.ValueMember <> String.Empty Then editor.SelectedValue = value
        MyBase.OnEditingControlShowing(e)
        If editor Is Nothing OrElse value Is Nothing OrElse editor.ValueMember = String.Empty Then Return
        Dim picked As Integer = editor.SelectedIndex
        editor.SelectedValue = value
        If editor.SelectedIndex < 0 Then editor.SelectedIndex = picked
    End Sub

    Protected Overrides Sub OnDataSourceChanged(ByVal e As EventArgs)
        If _source IsNot Nothing Then
            RemoveHandler _source.ListChanged, AddressOf SourceListChanged
            RemoveHandler _source.CurrentChanged, AddressOf SourceCurrentChanged
            RemoveHandler _source.DataMemberChanged, AddressOf SourceDataMemberChanged
        End If
        _source = TryCast(DataSource, BindingSource)
        If _source IsNot Nothing Then
            AddHandler _source.ListChanged, AddressOf SourceListChanged
            AddHandler _source.CurrentChanged, AddressOf SourceCurrentChanged
            AddHandler _source.DataMemberChanged, AddressOf SourceDataMemberChanged
        End If
        _currentItemReporter.Watch(_source)
        MyBase.OnDataSourceChanged(e)
    End Sub
#End Region

    ''' <summary>
    ''' Makes an added row current (source Position and CurrentCell), so that CurrentRow is the new
    ''' row as soon as AddNew returns; Mono's BindingSource.AddNew does not move Position itself.
    ''' </summary>
    Private Sub SourceListChanged(ByVal sender As Object, ByVal e As ListChangedEventArgs)
        ' Mono binds the columns only when DataSource is set, so columns set while the source had no
        ' item type stay unbound: the source is set again once its items have their properties.
        If e.ListChangedType = ListChangedType.Reset Then
            If _source.DataMember = String.Empty AndAlso _dataMember <> String.Empty AndAlso _
                ListBindingHelper.GetListItemProperties(_source.DataSource).Find(_dataMember, False) IsNot Nothing Then
                _source.DataMember = _dataMember
                Return
            End If
            Dim properties As PropertyDescriptorCollection = _source.GetItemProperties(Nothing)
            If Columns.Cast(Of DataGridViewColumn)().Any(Function(c) Not c.IsDataBound AndAlso properties.Find(c.DataPropertyName, False) IsNot Nothing) Then
                Dim source As BindingSource = _source
                DataSource = Nothing
                DataSource = source
            End If
            Return
        End If
        If e.ListChangedType <> ListChangedType.ItemAdded OrElse e.NewIndex < 0 OrElse e.NewIndex >= RowCount Then Return
        _source.Position = e.NewIndex
        ' Mono's Columns.GetFirstColumn(Visible) finds no column, so the first shown one is sought here.
        Dim column As DataGridViewColumn = Columns.Cast(Of DataGridViewColumn)().Where(Function(c) c.Visible).OrderBy(Function(c) c.DisplayIndex).FirstOrDefault()
        If column IsNot Nothing Then CurrentCell = Rows(e.NewIndex).Cells(column.Index)
    End Sub

    ''' <summary>
    ''' Mono drops the source's DataMember while the source it is chained to holds an empty stand-in
    ''' list, typed by the member's list type instead of its item type; the grid then lists that
    ''' source's items. The member is set again (above) once that source's items have it.
    ''' </summary>
    Private Sub SourceDataMemberChanged(ByVal sender As Object, ByVal e As EventArgs)
        If _source.DataMember <> String.Empty Then _dataMember = _source.DataMember
    End Sub

    Private Sub SourceCurrentChanged(ByVal sender As Object, ByVal e As EventArgs)
        _currentItemReporter.Watch(_source)
    End Sub

    ''' <summary>Whether the source has dropped an item whose row the grid still holds.</summary>
    Private Function RemovingRow() As Boolean
        Return _source IsNot Nothing AndAlso _source.Count < RowCount
    End Function

    Private Sub UpdateButtons()
        If _addRowButton IsNot Nothing Then _addRowButton.Enabled = Not [ReadOnly] AndAlso _rowValid
        If _removeRowButton IsNot Nothing Then _removeRowButton.Enabled = Not [ReadOnly] AndAlso RowCount > 0
    End Sub

    ''' <summary>
    ''' The combo cell as .NET has it; Mono's shows and stores the picked text. It shows the
    ''' DisplayMember of the item whose ValueMember is the cell's value, and a pick stores the
    ''' picked item's ValueMember.
    ''' </summary>
    Private Class ComboBoxCell
        Inherits DataGridViewComboBoxCell

        Protected Overrides Function GetFormattedValue(ByVal value As Object, ByVal rowIndex As Integer, ByRef cellStyle As DataGridViewCellStyle, ByVal valueTypeConverter As TypeConverter, ByVal formattedValueTypeConverter As TypeConverter, ByVal context As DataGridViewDataErrorContexts) As Object
            Dim list As IList = TryCast(DataSource, IList)
            If list IsNot Nothing AndAlso value IsNot Nothing AndAlso ValueMember <> String.Empty Then
                For Each item As Object In list
                    Dim properties As PropertyDescriptorCollection = TypeDescriptor.GetProperties(item)
                    If value.Equals(properties(ValueMember).GetValue(item)) Then Return Convert.ToString(properties(DisplayMember).GetValue(item))
                Next
            End If
            Return MyBase.GetFormattedValue(value, rowIndex, cellStyle, valueTypeConverter, formattedValueTypeConverter, context)
        End Function

        Public Overrides Function ParseFormattedValue(ByVal formattedValue As Object, ByVal cellStyle As DataGridViewCellStyle, ByVal formattedValueTypeConverter As TypeConverter, ByVal valueTypeConverter As TypeConverter) As Object
            Dim editor As ComboBox = TryCast(DataGridView.EditingControl, ComboBox)
            If editor IsNot Nothing AndAlso editor.ValueMember <> String.Empty Then Return editor.SelectedValue
            Return MyBase.ParseFormattedValue(formattedValue, cellStyle, formattedValueTypeConverter, valueTypeConverter)
        End Function
    End Class

End Class
