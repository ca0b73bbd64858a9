''' <summary>
''' A combo box with two lists: MyList holds every entry, so that a saved but inactive value still
''' shows, and MyActiveList holds what may be picked. While ReadOnly it is locked and shows MyList;
''' otherwise it shows MyActiveList. The bound SelectedValue stays as it was when the list changes.
''' </summary>
Public Class WICComboBox
    Inherits ComboBox

#Region "Private fields"
    Private _myList As Object
    Private _myActiveList As Object
    Private _readOnly As Boolean
    Private _displayMember As String = String.Empty
    Private _valueMember As String = String.Empty
#End Region

#Region "Properties"
    ''' <summary>Every entry (shown while ReadOnly).</summary>
    Public Property MyList() As Object
        Get
            Return _myList
        End Get
        Set(ByVal value As Object)
            _myList = value
            ShowList()
        End Set
    End Property

    ''' <summary>The entries that may be picked (shown while not ReadOnly).</summary>
    Public Property MyActiveList() As Object
        Get
            Return _myActiveList
        End Get
        Set(ByVal value As Object)
            _myActiveList = value
            ShowList()
        End Set
    End Property

    ''' <summary>Locks the combo so the user cannot change it, and shows MyList.</summary>
    Public Property [ReadOnly]() As Boolean
        Get
            Return _readOnly
        End Get
        Set(ByVal value As Boolean)
            _readOnly = value
            Enabled = Not value
            ShowList()
        End Set
    End Property

    ''' <summary>A list set directly serves as both lists.</summary>
    Public Shadows Property DataSource() As Object
        Get
            Return MyBase.DataSource
        End Get
        Set(ByVal value As Object)
            _myList = value
            _myActiveList = value
            ShowList()
        End Set
    End Property

    Public Property AllowNull() As Boolean

    Public Property Type() As AcceptedType
#End Region

    ''' <summary>
    ''' The user's pick goes to the bound property at once, before the screen's handlers read it.
    ''' </summary>
    Protected Overrides Sub OnSelectedIndexChanged(ByVal e As EventArgs)
        Dim b As Binding = DataBindings("SelectedValue")
        If Focused AndAlso Not _readOnly AndAlso b IsNot Nothing AndAlso b.IsBinding AndAlso b.DataSourceUpdateMode <> DataSourceUpdateMode.Never Then b.WriteValue()
        MyBase.OnSelectedIndexChanged(e)
    End Sub

    ''' <summary>
    ''' Shows the list that fits ReadOnly. The SelectedValue binding does not write while the list
    ''' changes; afterwards it rereads the bound value (unbound, the former value is selected again).
    ''' DisplayMember and ValueMember are kept, though a Nothing list clears them.
    ''' </summary>
    Private Sub ShowList()
        Dim list As Object = If(_readOnly, _myList, _myActiveList)
        If list Is MyBase.DataSource Then Return
        If DisplayMember <> String.Empty Then _displayMember = DisplayMember
        If ValueMember <> String.Empty Then _valueMember = ValueMember
        Dim value As Object = SelectedValue
        Dim b As Binding = DataBindings("SelectedValue")
        Dim mode As DataSourceUpdateMode
        If b IsNot Nothing Then
            mode = b.DataSourceUpdateMode
            b.DataSourceUpdateMode = DataSourceUpdateMode.Never
        End If
        Try
            MyBase.DataSource = list
            If list IsNot Nothing Then
                DisplayMember = _displayMember
                ValueMember = _valueMember
            End If
            If b IsNot Nothing AndAlso b.IsBinding Then
                b.ReadValue()
            ElseIf b IsNot Nothing Then
                SelectedIndex = -1      ' bound, but no item to read: .NET shows none, Mono the list's first
            ElseIf value IsNot Nothing AndAlso list IsNot Nothing Then
                SelectedValue = value
            End If
        Finally
            If b IsNot Nothing Then b.DataSourceUpdateMode = mode
        End Try
    End Sub

End Class
