''' <summary>
''' A date picker whose value may be empty (NullableValue Nothing shows blank). It is bound with
''' DataSourceUpdateMode.Never, so it writes its NullableValue binding itself when the user changes it.
''' </summary>
Public Class WICDateTimePicker
    Inherits DateTimePicker

#Region "Private fields"
    Private _isNull As Boolean
    Private _setting As Boolean
    Private _readOnly As Boolean
    Private _format As String = "MM/dd/yyyy"
#End Region

    Public Sub New()
        Format = DateTimePickerFormat.Custom
        ShowFormat()
    End Sub

#Region "Properties"
    ''' <summary>The date, or Nothing when empty.</summary>
    Public Property NullableValue() As Date?
        Get
            If _isNull Then Return Nothing
            Return MyBase.Value
        End Get
        Set(ByVal value As Date?)
            _setting = True
            Try
                _isNull = Not value.HasValue
                If value.HasValue Then MyBase.Value = value.Value
                ShowFormat()
            Finally
                _setting = False
            End Try
        End Set
    End Property

    ''' <summary>The date; Date.MinValue (or any date before the picker's range) when empty.</summary>
    Public Shadows Property Value() As Date
        Get
            Return If(_isNull, Date.MinValue, MyBase.Value)
        End Get
        Set(ByVal value As Date)
            NullableValue = If(value < MinimumDateTime, New Date?(), New Date?(value))
        End Set
    End Property

    Public Shadows Property CustomFormat() As String
        Get
            Return _format
        End Get
        Set(ByVal value As String)
            _format = value
            ShowFormat()
        End Set
    End Property

    ''' <summary>Locks the picker so the user cannot change it.</summary>
    Public Property [ReadOnly]() As Boolean
        Get
            Return _readOnly
        End Get
        Set(ByVal value As Boolean)
            _readOnly = value
            Enabled = Not value
        End Set
    End Property

    ''' <summary>The user may empty the date (Delete or Backspace).</summary>
    Public Property CanBeNull() As Boolean
    Public Property IncompleteDate() As Boolean
    Public Property SuppressValidation() As Boolean
    Public Property UseTime() As Boolean
    Public Property UseUTC() As Boolean
    Public Property UsingShortDate() As Boolean
#End Region

#Region "User changes"
    Protected Overrides Sub OnValueChanged(ByVal e As EventArgs)
        If Not _setting Then
            _isNull = False
            ShowFormat()
            WriteBack()
        End If
        MyBase.OnValueChanged(e)
    End Sub

    ''' <summary>Picking the date that lies under a blank picker changes no value, so it is taken here.</summary>
    Protected Overrides Sub OnCloseUp(ByVal e As EventArgs)
        If _isNull AndAlso Not _readOnly Then OnValueChanged(EventArgs.Empty)
        MyBase.OnCloseUp(e)
    End Sub

    Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
        If CanBeNull AndAlso Not _readOnly AndAlso (e.KeyCode = Keys.Delete OrElse e.KeyCode = Keys.Back) Then
            NullableValue = Nothing
            WriteBack()
            e.Handled = True
        End If
        MyBase.OnKeyDown(e)
    End Sub

    ''' <summary>Pushes NullableValue to the bound property (the binding never does so by itself).</summary>
    Private Sub WriteBack()
        Dim b As Binding = DataBindings("NullableValue")
        If b IsNot Nothing AndAlso b.IsBinding Then b.WriteValue()
    End Sub

    Private Sub ShowFormat()
        MyBase.CustomFormat = If(_isNull, " ", _format)
        Invalidate()        ' Mono does not repaint for a new format
    End Sub
#End Region

End Class
