Imports System.ComponentModel

''' <summary>
''' Reports a property change of a source's current item as the source's ItemChanged, as .NET's
''' BindingSource does; Mono's does not.
''' </summary>
Friend Class CurrentItemReporter

    Private _source As BindingSource
    Private _watched As INotifyPropertyChanged

    ''' <summary>Watches the source's current item (none for Nothing); called whenever it may have changed.</summary>
    Public Sub Watch(ByVal source As BindingSource)
        _source = source
        ' Mono's BindingSource.Current throws while a child list is being reset to a shorter list.
        Dim current As Object = If(source IsNot Nothing AndAlso source.Position >= 0 AndAlso source.Position < source.Count, source(source.Position), Nothing)
        If current Is _watched Then Return
        If _watched IsNot Nothing Then RemoveHandler _watched.PropertyChanged, AddressOf CurrentItemChanged
        _watched = TryCast(current, INotifyPropertyChanged)
        If _watched IsNot Nothing Then AddHandler _watched.PropertyChanged, AddressOf CurrentItemChanged
    End Sub

    Private Sub CurrentItemChanged(ByVal sender As Object, ByVal e As PropertyChangedEventArgs)
        If _source.Position >= 0 AndAlso _source.Position < _source.Count Then _source.ResetCurrentItem()
    End Sub

End Class
