Imports System.ComponentModel

''' <summary>
''' A record navigator over a BindingSource: shows the current record by DisplayMember and its
''' position, moves to the previous or next record, and offers Add, Edit and Delete. Navigators
''' chain from parent to child (participant, pregnancy, pump).
''' </summary>
Public Class NavigatorUserControl
    Inherits UserControl

#Region "Events"
    ''' <summary>Raised before the navigator moves or adds, so the screen can commit its entry.</summary>
    Public Event DoValidation As EventHandler
    Public Event MovePreviousItemClick As EventHandler
    Public Event MoveNextItemClick As EventHandler
    Public Event AddNewItemClick As EventHandler
    Public Event EditItemClick As EventHandler
    Public Event DeleteItemClick As EventHandler
#End Region

#Region "Private fields"
    Private ReadOnly _lblText As New Label With {.AutoSize = True, .Anchor = AnchorStyles.Left}
    Private ReadOnly _btnPrevious As Button = NewButton("<", 25)
    Private ReadOnly _txtCurrent As New TextBox With {.ReadOnly = True, .Width = 150, .TabStop = False}
    Private ReadOnly _btnNext As Button = NewButton(">", 25)
    Private ReadOnly _lblPosition As New Label With {.AutoSize = True, .Anchor = AnchorStyles.Left}
    Private ReadOnly _btnAdd As Button = NewButton("&Add", 60)
    Private ReadOnly _btnEdit As Button = NewButton("&Edit", 60)
    Private ReadOnly _btnDelete As Button = NewButton("&Delete", 60)
    Private _bindingSource As BindingSource
    Private _displayMember As String = String.Empty
    Private _child As NavigatorUserControl
    Private ReadOnly _currentItemReporter As New CurrentItemReporter()
    Private _enableNavigation As Boolean = True
    Private _addUsed As Boolean = True, _editUsed As Boolean = True, _deleteUsed As Boolean = True
    Private _addEnabled As Boolean = True, _editEnabled As Boolean = True, _deleteEnabled As Boolean = True
    Private _canAdd As Boolean = True, _canEdit As Boolean = True, _canDelete As Boolean = True
#End Region

    Public Sub New()
        Dim panel As New FlowLayoutPanel With {.Dock = DockStyle.Fill, .WrapContents = False, .Margin = Padding.Empty}
        panel.Controls.AddRange(New System.Windows.Forms.Control() {_lblText, _btnPrevious, _txtCurrent, _btnNext, _lblPosition, _btnAdd, _btnEdit, _btnDelete})
        For Each ctl As System.Windows.Forms.Control In panel.Controls
            ctl.Margin = New Padding(2, 1, 2, 1)
        Next
        Controls.Add(panel)
        Size = New Size(600, 25)
        AddHandler _btnPrevious.Click, Sub() MoveBy(-1)
        AddHandler _btnNext.Click, Sub() MoveBy(1)
        AddHandler _btnAdd.Click, AddressOf AddClick
        AddHandler _btnEdit.Click, AddressOf EditClick
        AddHandler _btnDelete.Click, Sub() RaiseEvent DeleteItemClick(Me, EventArgs.Empty)
        ResetCurrent()
    End Sub

    Private Shared Function NewButton(ByVal text As String, ByVal width As Integer) As Button
        Return New Button With {.Text = text, .Width = width, .Height = 23}
    End Function

#Region "Properties"
    ''' <summary>The records navigated.</summary>
    Public Property BindingSource() As BindingSource
        Get
            Return _bindingSource
        End Get
        Set(ByVal value As BindingSource)
            If _bindingSource IsNot Nothing Then
                RemoveHandler _bindingSource.ListChanged, AddressOf SourceChanged
                RemoveHandler _bindingSource.PositionChanged, AddressOf SourceChanged
                RemoveHandler _bindingSource.CurrentChanged, AddressOf SourceChanged
                RemoveHandler _bindingSource.CurrencyManager.MetaDataChanged, AddressOf SourceListReplaced
            End If
            _bindingSource = value
            If value IsNot Nothing Then
                AddHandler value.ListChanged, AddressOf SourceChanged
                AddHandler value.PositionChanged, AddressOf SourceChanged
                AddHandler value.CurrentChanged, AddressOf SourceChanged
                AddHandler value.CurrencyManager.MetaDataChanged, AddressOf SourceListReplaced
            End If
            ResetCurrent()
        End Set
    End Property

    ''' <summary>The record property shown for the current record.</summary>
    Public Property DisplayMember() As String
        Get
            Return _displayMember
        End Get
        Set(ByVal value As String)
            _displayMember = value
            ResetCurrent()
        End Set
    End Property

    ''' <summary>The record property that is the record's key.</summary>
    Public Property ValueMember() As String = String.Empty

    Public Property NavigatorLabelText() As String
        Get
            Return _lblText.Text
        End Get
        Set(ByVal value As String)
            _lblText.Text = value
        End Set
    End Property

    ''' <summary>Enables the moves to the previous and next record.</summary>
    Public Property EnableNavigation() As Boolean
        Get
            Return _enableNavigation
        End Get
        Set(ByVal value As Boolean)
            _enableNavigation = value
            UpdateButtons()
        End Set
    End Property

    Public Property NavigatorAddIsUsed() As Boolean
        Get
            Return _addUsed
        End Get
        Set(ByVal value As Boolean)
            _addUsed = value
            UpdateButtons()
        End Set
    End Property

    Public Property NavigatorEditIsUsed() As Boolean
        Get
            Return _editUsed
        End Get
        Set(ByVal value As Boolean)
            _editUsed = value
            UpdateButtons()
        End Set
    End Property

    Public Property NavigatorDeleteIsUsed() As Boolean
        Get
            Return _deleteUsed
        End Get
        Set(ByVal value As Boolean)
            _deleteUsed = value
            UpdateButtons()
        End Set
    End Property

    Public Property NavigatorAddIsEnabled() As Boolean
        Get
            Return _addEnabled
        End Get
        Set(ByVal value As Boolean)
            _addEnabled = value
            UpdateButtons()
        End Set
    End Property

    Public Property NavigatorEditIsEnabled() As Boolean
        Get
            Return _editEnabled
        End Get
        Set(ByVal value As Boolean)
            _editEnabled = value
            UpdateButtons()
        End Set
    End Property

    Public Property NavigatorDeleteIsEnabled() As Boolean
        Get
            Return _deleteEnabled
        End Get
        Set(ByVal value As Boolean)
            _deleteEnabled = value
            UpdateButtons()
        End Set
    End Property

    Public Property CurrentlyAdding() As Boolean
    Public Property CurrentlyEditing() As Boolean

    ''' <summary>The navigator of the records under the current one; it gets this one as its parent.</summary>
    Public Property MychildNavigator() As NavigatorUserControl
        Get
            Return _child
        End Get
        Set(ByVal value As NavigatorUserControl)
            _child = value
            If value IsNot Nothing Then value.MyParentNavigator = Me
        End Set
    End Property

    Public Property MyParentNavigator() As NavigatorUserControl

    Public Property AnyError() As Boolean
    Public Property DateValue() As Date
    Public Property PenEnabled() As Boolean
    Public Property PenVisible() As Boolean
#End Region

#Region "Methods"
    ''' <summary>Enables the buttons by the user's rights (each button also needs its own enabled flag).</summary>
    Public Sub SetSecurity(ByVal canAdd As Boolean, ByVal canEdit As Boolean, ByVal canDelete As Boolean)
        _canAdd = canAdd
        _canEdit = canEdit
        _canDelete = canDelete
        UpdateButtons()
    End Sub

    ''' <summary>Shows the current record and its position again, here and down the chain.</summary>
    Public Sub ResetCurrent()
        ' Mono's BindingSource.Current throws while a child list is being reset to a shorter list.
        Dim position As Integer = If(_bindingSource Is Nothing, -1, _bindingSource.Position)
        Dim current As Object = If(position >= 0 AndAlso position < _bindingSource.Count, _bindingSource(position), Nothing)
        Dim text As String = String.Empty
        If current IsNot Nothing Then
            Dim prop As PropertyDescriptor = TypeDescriptor.GetProperties(current).Find(_displayMember, True)
            text = Convert.ToString(If(prop Is Nothing, current, prop.GetValue(current)))
        End If
        _txtCurrent.Text = text
        _currentItemReporter.Watch(_bindingSource)
        _lblPosition.Text = If(current Is Nothing, String.Empty, String.Format("{0} of {1}", position + 1, _bindingSource.Count))
        UpdateButtons()
        If _child IsNot Nothing Then _child.ResetCurrent()
    End Sub
#End Region

#Region "Button actions"
    Private Sub MoveBy(ByVal direction As Integer)
        RaiseEvent DoValidation(Me, EventArgs.Empty)
        If _bindingSource Is Nothing Then Return
        CurrentlyAdding = False
        CurrentlyEditing = False
        _bindingSource.Position += direction
        If direction < 0 Then
            RaiseEvent MovePreviousItemClick(Me, EventArgs.Empty)
        Else
            RaiseEvent MoveNextItemClick(Me, EventArgs.Empty)
        End If
    End Sub

    ''' <summary>
    ''' Adds a record and makes it current. Mono's AddNew adds the object that an AddingNew handler
    ''' supplies even when the handler added it itself, and leaves Position: one copy is kept here.
    ''' </summary>
    Private Sub AddClick(ByVal sender As Object, ByVal e As EventArgs)
        RaiseEvent DoValidation(Me, EventArgs.Empty)
        If _bindingSource Is Nothing Then Return
        Dim item As Object = _bindingSource.AddNew()
        Dim index As Integer = _bindingSource.IndexOf(item)
        For i As Integer = _bindingSource.Count - 1 To index + 1 Step -1
            If _bindingSource(i) Is item Then _bindingSource.RemoveAt(i)
        Next
        _bindingSource.Position = index
        CurrentlyAdding = True
        ResetCurrent()
        RaiseEvent AddNewItemClick(Me, EventArgs.Empty)
    End Sub

    Private Sub EditClick(ByVal sender As Object, ByVal e As EventArgs)
        CurrentlyEditing = True
        RaiseEvent EditItemClick(Me, EventArgs.Empty)
    End Sub

    Private Sub SourceChanged(ByVal sender As Object, ByVal e As EventArgs)
        ' Mono leaves the position past the end after a removal; .NET moves it back into the list.
        If _bindingSource.Count > 0 AndAlso _bindingSource.Position >= _bindingSource.Count Then _bindingSource.Position = _bindingSource.Count - 1
        ResetCurrent()
    End Sub

    ''' <summary>
    ''' Mono keeps the old position when a source gets a new list, and tells the sources chained to
    ''' it before it moves; they then read a current item outside the list. As on .NET, the new
    ''' list's first item becomes current. The navigator is set before the chain is bound, so it
    ''' is told first.
    ''' </summary>
    Private Sub SourceListReplaced(ByVal sender As Object, ByVal e As EventArgs)
        If _bindingSource.Count > 0 AndAlso (_bindingSource.Position < 0 OrElse _bindingSource.Position >= _bindingSource.Count) Then _bindingSource.Position = 0
    End Sub

    Private Sub UpdateButtons()
        Dim position As Integer = If(_bindingSource Is Nothing, -1, _bindingSource.Position)
        Dim count As Integer = If(_bindingSource Is Nothing, 0, _bindingSource.Count)
        _btnPrevious.Enabled = _enableNavigation AndAlso position > 0
        _btnNext.Enabled = _enableNavigation AndAlso position >= 0 AndAlso position < count - 1
        _btnAdd.Visible = _addUsed
        _btnEdit.Visible = _editUsed
        _btnDelete.Visible = _deleteUsed
        _btnAdd.Enabled = _addEnabled AndAlso _canAdd
        _btnEdit.Enabled = _editEnabled AndAlso _canEdit
        _btnDelete.Enabled = _deleteEnabled AndAlso _canDelete
    End Sub
#End Region

End Class
