Imports System.ComponentModel
Imports System.Reflection
Imports System.Runtime.CompilerServices
Imports System.Runtime.Serialization

Namespace TALMEBEX.Infrastructure.Interface.BusinessEntities

    ''' <summary>
    ''' A list that finds items by a filter of property names (any case) and values, and sorts by a
    ''' property. An item matches when every key's property equals its value (a Nullable by its
    ''' value); an empty filter matches nothing.
    ''' </summary>
    Public Class ClientList(Of T)
        Inherits List(Of T)

        Private Const PropertyFlags As BindingFlags = BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.IgnoreCase

        Public Function FindIntheList(ByVal filter As Hashtable) As ClientList(Of T)
            Dim result As New ClientList(Of T)
            FindIntheList(filter, result)
            Return result
        End Function

        ''' <summary>
        ''' Adds the matching items to result.
        ''' </summary>
        Public Sub FindIntheList(ByVal filter As Hashtable, ByVal result As ClientList(Of T))
            result.AddRange(Me.Where(Matcher(filter)))
        End Sub

        ''' <summary>
        ''' The first matching item, Nothing when none matches.
        ''' </summary>
        Public Function FindFirstInTheList(ByVal filter As Hashtable) As T
            Return Me.FirstOrDefault(Matcher(filter))
        End Function

        ''' <summary>
        ''' Puts the first matching item in result; result stays as it is when none matches.
        ''' </summary>
        Public Sub FindFirstInTheList(ByVal filter As Hashtable, ByRef result As T)
            Dim test As Func(Of T, Boolean) = Matcher(filter)
            For Each item As T In Me
                If test(item) Then
                    result = item
                    Return
                End If
            Next
        End Sub

        ''' <summary>
        ''' Sorts in place by the named property (stable; Nothing first when ascending).
        ''' </summary>
        Public Sub SortList(ByVal propertyName As String, ByVal direction As ListSortDirection)
            Dim prop As PropertyInfo = GetType(T).GetProperty(propertyName, PropertyFlags)
            Dim key As Func(Of T, Object) = Function(item) prop.GetValue(item, Nothing)
            Dim sorted As List(Of T) = If(direction = ListSortDirection.Descending, Me.OrderByDescending(key), Me.OrderBy(key)).ToList()
            Clear()
            AddRange(sorted)
        End Sub

        Private Shared Function Matcher(ByVal filter As Hashtable) As Func(Of T, Boolean)
            Dim tests As New List(Of KeyValuePair(Of PropertyInfo, Object))
            For Each entry As DictionaryEntry In filter
                tests.Add(New KeyValuePair(Of PropertyInfo, Object)(GetType(T).GetProperty(CStr(entry.Key), PropertyFlags), entry.Value))
            Next
            Return Function(item) tests.Count > 0 AndAlso tests.All(Function(c) c.Key IsNot Nothing AndAlso Object.Equals(c.Key.GetValue(item, Nothing), c.Value))
        End Function
    End Class

    ''' <summary>
    ''' Base of the family entities: identity, new/changed state and change notification.
    ''' </summary>
    Public MustInherit Class cBusinessEntity
        Implements INotifyPropertyChanged

        Private _id As Guid
        Private _isNew As Boolean
        Private _isChanged As Boolean

        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

        ''' <summary>
        ''' A clean entity (JSON loading).
        ''' </summary>
        Protected Sub New()
        End Sub

        ''' <summary>
        ''' A new entity gets a new ID.
        ''' </summary>
        Protected Sub New(ByVal isNew As Boolean)
            _isNew = isNew
            If isNew Then _id = Guid.NewGuid()
        End Sub

        Public Property ID() As Guid
            Get
                Return _id
            End Get
            Set(ByVal value As Guid)
                _id = value
            End Set
        End Property

        Public Property isNew() As Boolean
            Get
                Return _isNew
            End Get
            Set(ByVal value As Boolean)
                _isNew = value
            End Set
        End Property

        Public Property isChanged() As Boolean
            Get
                Return _isChanged
            End Get
            Set(ByVal value As Boolean)
                _isChanged = value
            End Set
        End Property

        Public Sub SetClean()
            _isNew = False
            _isChanged = False
        End Sub

        ''' <summary>
        ''' Sets a field; a different value marks the entity changed and raises PropertyChanged.
        ''' </summary>
        Protected Sub SetValue(Of TValue)(ByRef field As TValue, ByVal value As TValue, <CallerMemberName()> Optional ByVal propertyName As String = Nothing)
            If EqualityComparer(Of TValue).Default.Equals(field, value) Then Return
            field = value
            _isChanged = True
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
        End Sub

        ''' <summary>
        ''' Setting the loaded values is no change: a loaded entity is clean.
        ''' </summary>
        <OnDeserialized()> _
        Private Sub OnDeserialized(ByVal context As StreamingContext)
            SetClean()
        End Sub
    End Class

End Namespace
