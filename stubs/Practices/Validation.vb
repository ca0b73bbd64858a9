' Stand-in for Microsoft.Practices.EnterpriseLibrary.Validation (no registry serves it):
' self-validation only, the members that the project calls.
Imports System.Reflection

Namespace Microsoft.Practices.EnterpriseLibrary.Validation

    ''' <summary>
    ''' One broken rule: a message, the object it is about, and the key of the broken member.
    ''' </summary>
    Public Class ValidationResult
        Private ReadOnly _message As String
        Private ReadOnly _target As Object
        Private ReadOnly _key As String
        Private ReadOnly _tag As String
        Private ReadOnly _validator As Object

        Public Sub New(ByVal message As String, ByVal target As Object, ByVal key As String, ByVal tag As String, ByVal validator As Object)
            _message = message
            _target = target
            _key = key
            _tag = tag
            _validator = validator
        End Sub

        Public ReadOnly Property Message() As String
            Get
                Return _message
            End Get
        End Property

        Public ReadOnly Property Target() As Object
            Get
                Return _target
            End Get
        End Property

        Public ReadOnly Property Key() As String
            Get
                Return _key
            End Get
        End Property

        Public ReadOnly Property Tag() As String
            Get
                Return _tag
            End Get
        End Property

        Public ReadOnly Property Validator() As Object
            Get
                Return _validator
            End Get
        End Property
    End Class

    Public Class ValidationResults
        Implements IEnumerable(Of ValidationResult)

        Private ReadOnly _results As New List(Of ValidationResult)

        Public Sub AddResult(ByVal result As ValidationResult)
            _results.Add(result)
        End Sub

        Public ReadOnly Property IsValid() As Boolean
            Get
                Return _results.Count = 0
            End Get
        End Property

        Public ReadOnly Property Count() As Integer
            Get
                Return _results.Count
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator(Of ValidationResult) Implements IEnumerable(Of ValidationResult).GetEnumerator
            Return _results.GetEnumerator()
        End Function

        Private Function GetEnumeratorUntyped() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _results.GetEnumerator()
        End Function
    End Class

    ''' <summary>
    ''' Marks a class whose SelfValidation methods Validation.Validate runs.
    ''' </summary>
    <AttributeUsage(AttributeTargets.Class, Inherited:=True)> _
    Public NotInheritable Class HasSelfValidationAttribute
        Inherits Attribute
    End Class

    ''' <summary>
    ''' Marks a method taking (ValidationResults) that adds a result for each rule it finds broken.
    ''' </summary>
    <AttributeUsage(AttributeTargets.Method, Inherited:=True)> _
    Public NotInheritable Class SelfValidationAttribute
        Inherits Attribute
    End Class

    Public NotInheritable Class Validation
        Private Sub New()
        End Sub

        ''' <summary>
        ''' Only self-validation runs in this stub: SelfValidation methods of a class marked
        ''' HasSelfValidation. The Enterprise Library's Validate also applies validator attributes
        ''' and configured rules, and none of those are checked here.
        ''' </summary>
        Public Shared Function Validate(Of T)(ByVal target As T) As ValidationResults
            Dim results As New ValidationResults
            If target Is Nothing Then Return results
            Dim targetType As Type = target.GetType()
            If Not targetType.IsDefined(GetType(HasSelfValidationAttribute), True) Then Return results
            For Each method As MethodInfo In targetType.GetMethods(BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic)
                If method.IsDefined(GetType(SelfValidationAttribute), True) Then
                    method.Invoke(target, New Object() {results})
                End If
            Next
            Return results
        End Function
    End Class

End Namespace
