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
    End Sub

    Public Sub New(ByVal propertyName As String, ByVal dataSource As Object, ByVal dataMember As String, ByVal formattingEnabled As Boolean, ByVal dataSourceUpdateMode As DataSourceUpdateMode)
        MyBase.New(propertyName, dataSource, dataMember, formattingEnabled, dataSourceUpdateMode)
    End Sub

End Class
