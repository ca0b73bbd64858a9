Imports System.ComponentModel

''' <summary>
''' The kinds of value an entry field accepts.
''' </summary>
Public Enum AcceptedType
    Alpha
    Numeric
    AlphaNumeric
End Enum

''' <summary>
''' The binding that the product's screens use between a control property and a data property.
''' </summary>
Public Class WicBinding
    Inherits Binding

    Public Sub New(ByVal propertyName As String, ByVal dataSource As Object, ByVal dataMember As String, ByVal formattingEnabled As Boolean)
        MyBase.New(propertyName, dataSource, dataMember, formattingEnabled)
        WatchSource(dataSource)
    End Sub

    Public Sub New(ByVal propertyName As String, ByVal dataSource As Object, ByVal dataMember As String, ByVal formattingEnabled As Boolean, ByVal dataSourceUpdateMode As DataSourceUpdateMode)
        MyBase.New(propertyName, dataSource, dataMember, formattingEnabled, dataSourceUpdateMode)
        WatchSource(dataSource)
    End Sub

    Private Sub WatchSource(ByVal dataSource As Object)
        Dim source As BindingSource = TryCast(dataSource, BindingSource)
        If source IsNot Nothing Then AddHandler source.ListChanged, AddressOf SourceListChanged
    End Sub

    ''' <summary>
    ''' Does what .NET's binding does and Mono's does not: clears the control while the source has
    ''' no current item, and shows a change of the current item.
    ''' </summary>
    Private Sub SourceListChanged(ByVal sender As Object, ByVal e As ListChangedEventArgs)
        Dim source As BindingSource = CType(sender, BindingSource)
        If Control Is Nothing Then Return
        If source.Count = 0 AndAlso TypeOf Control Is ListControl Then
            CType(Control, ListControl).SelectedIndex = -1      ' Mono's SelectedValue takes no Nothing
        ElseIf source.Count = 0 Then
            TypeDescriptor.GetProperties(Control)(PropertyName).SetValue(Control, Nothing)
        ElseIf e.ListChangedType = ListChangedType.ItemChanged AndAlso e.NewIndex = source.Position AndAlso IsBinding Then
            ReadValue()
        End If
    End Sub

End Class
