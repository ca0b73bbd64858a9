Imports System.Runtime.CompilerServices
Imports Microsoft.Practices.EnterpriseLibrary.Validation

Namespace TALMEBEX.Infrastructure.Interface

    Public Class EventArgs(Of T)
        Inherits System.EventArgs

        Public Sub New(ByVal data As T)
            Me.Data = data
        End Sub

        Public Property Data() As T
    End Class

    Public Class EventArgs(Of T1, T2)
        Inherits System.EventArgs

        Public Sub New(ByVal first As T1, ByVal second As T2)
            Me.First = first
            Me.Second = second
        End Sub

        Public Property First() As T1
        Public Property Second() As T2
    End Class

    ''' <summary>
    ''' A broken rule whose Message is an error-message ID and whose Parameters fill that message's
    ''' placeholders.
    ''' </summary>
    Public Class WICValidationResult
        Inherits ValidationResult

        Private ReadOnly _parameters As String()

        ''' <summary>
        ''' The list is copied to an array, so later changes to the caller's list do not reach this
        ''' result; a Nothing list throws here.
        ''' </summary>
        Public Sub New(ByVal parameters As List(Of String), ByVal message As String, ByVal target As Object, ByVal key As String, ByVal tag As String, ByVal validator As Object)
            MyBase.New(message, target, key, tag, validator)
            _parameters = parameters.ToArray()
        End Sub

        Public ReadOnly Property Parameters() As String()
            Get
                ' Returns the stored array itself, so a change to an element is seen by every
                ' later reader.
                Return _parameters
            End Get
        End Property
    End Class

    ''' <summary>
    ''' GetUnitAccess returns Nothing when the staff member has no entry for the unit, so callers
    ''' test for Nothing before reading these flags.
    ''' </summary>
    Public Interface IUnitAccess
        ReadOnly Property CanAdd() As Boolean
        ReadOnly Property CanEdit() As Boolean
        ReadOnly Property CanDelete() As Boolean
    End Interface

End Namespace

Namespace TALMEBEX.Infrastructure.Interface.WICExtensions

    Public Module StringExtensions
        ''' <summary>
        ''' Case-insensitive compare of the trimmed strings.
        ''' </summary>
        <Extension()> _
        Public Function EqualsMe(ByVal value As String, ByVal other As String) As Boolean
            ' Works on a Nothing receiver: two Nothing strings are equal, Nothing never equals "",
            ' and " ab " equals "AB".
            Return String.Equals(value?.Trim(), other?.Trim(), StringComparison.OrdinalIgnoreCase)
        End Function
    End Module

End Namespace

Namespace TALMEBEX.Infrastructure.Interface.Services

    Public Interface IEntityTranslatorService
    End Interface

End Namespace
