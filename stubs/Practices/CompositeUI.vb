' Stand-in for Microsoft.Practices.CompositeUI and Microsoft.Practices.CompositeUI.SmartParts (no registry serves them):
' a work item with its services, the objects it builds and its event topics; the members that the project calls.
Imports System.Reflection
Imports System.Runtime.ExceptionServices
Imports Microsoft.Practices.CompositeUI.EventBroker
Imports Microsoft.Practices.ObjectBuilder

Namespace Microsoft.Practices.CompositeUI

    ''' <summary>
    ''' Marks a constructor parameter or a property whose value the builder takes from the work item's services.
    ''' </summary>
    <AttributeUsage(AttributeTargets.Parameter Or AttributeTargets.Property, Inherited:=True)> _
    Public NotInheritable Class ServiceDependencyAttribute
        Inherits Attribute
    End Class

    ''' <summary>
    ''' Holds services, built items and smart parts, and event topics. It is itself registered as the WorkItem service.
    ''' </summary>
    Public Class WorkItem
        Private ReadOnly _services As New ServiceCollection
        Private ReadOnly _items As ManagedObjectCollection
        Private ReadOnly _smartParts As ManagedObjectCollection
        Private ReadOnly _eventTopics As New EventTopicCollection

        Public Sub New()
            _items = New ManagedObjectCollection(Me)
            _smartParts = New ManagedObjectCollection(Me)
            _services.Add(Of WorkItem)(Me)
        End Sub

        Public ReadOnly Property Services() As ServiceCollection
            Get
                Return _services
            End Get
        End Property

        Public ReadOnly Property Items() As ManagedObjectCollection
            Get
                Return _items
            End Get
        End Property

        Public ReadOnly Property SmartParts() As ManagedObjectCollection
            Get
                Return _smartParts
            End Get
        End Property

        Public ReadOnly Property EventTopics() As EventTopicCollection
            Get
                Return _eventTopics
            End Get
        End Property

        ''' <summary>
        ''' Constructs the object (ServiceDependency constructor parameters from the services), sets its ServiceDependency
        ''' properties, builds and sets its CreateNew properties, then registers its event publications and subscriptions.
        ''' </summary>
        Friend Function Build(ByVal type As Type) As Object
            Dim target As Object = Nothing
            Invoker.Run(Sub()
                            Dim ctor As ConstructorInfo = type.GetConstructors().FirstOrDefault( _
                                Function(c) c.GetParameters().Any(Function(p) p.IsDefined(GetType(ServiceDependencyAttribute), False)))
                            If ctor Is Nothing Then
                                target = Activator.CreateInstance(type)
                            Else
                                target = ctor.Invoke(ctor.GetParameters().Select(Function(p) _services.Get(p.ParameterType, False)).ToArray())
                            End If
                            For Each prop As PropertyInfo In type.GetProperties(BindingFlags.Instance Or BindingFlags.Public)
                                If prop.IsDefined(GetType(ServiceDependencyAttribute), True) Then
                                    Dim service As Object = _services.Get(prop.PropertyType, False)
                                    If service IsNot Nothing Then prop.SetValue(target, service, Nothing)
                                End If
                            Next
                            For Each prop As PropertyInfo In type.GetProperties(BindingFlags.Instance Or BindingFlags.Public)
                                If prop.IsDefined(GetType(CreateNewAttribute), True) Then prop.SetValue(target, Build(prop.PropertyType), Nothing)
                            Next
                        End Sub)
            _eventTopics.Register(target, Me)
            Return target
        End Function
    End Class

    ''' <summary>
    ''' Services of a work item, one instance per registered type.
    ''' </summary>
    Public Class ServiceCollection
        Private ReadOnly _services As New Dictionary(Of Type, Object)

        Public Sub Add(Of TService)(ByVal serviceInstance As TService)
            _services(GetType(TService)) = serviceInstance
        End Sub

        ''' <summary>
        ''' The service registered as TService, or Nothing.
        ''' </summary>
        Public Function [Get](Of TService)() As TService
            Return CType([Get](GetType(TService), False), TService)
        End Function

        ''' <summary>
        ''' The service registered as TService; when missing, Nothing, or an exception when ensureExists is True.
        ''' </summary>
        Public Function [Get](Of TService)(ByVal ensureExists As Boolean) As TService
            Return CType([Get](GetType(TService), ensureExists), TService)
        End Function

        Friend Function [Get](ByVal serviceType As Type, ByVal ensureExists As Boolean) As Object
            Dim service As Object = Nothing
            If Not _services.TryGetValue(serviceType, service) AndAlso ensureExists Then
                Throw New InvalidOperationException("No service of type " & serviceType.FullName & " is registered.")
            End If
            Return service
        End Function
    End Class

    ''' <summary>
    ''' Objects that a work item builds (its items, its smart parts).
    ''' </summary>
    Public Class ManagedObjectCollection
        Private ReadOnly _workItem As WorkItem

        Friend Sub New(ByVal workItem As WorkItem)
            _workItem = workItem
        End Sub

        ''' <summary>
        ''' Builds a new T with the work item's services and topics and returns it.
        ''' </summary>
        Public Function AddNew(Of T)() As T
            Return CType(_workItem.Build(GetType(T)), T)
        End Function
    End Class

    ''' <summary>
    ''' Runs reflection calls so that the exception a called member throws reaches the caller as itself.
    ''' </summary>
    Friend Module Invoker
        Friend Sub Run(ByVal action As Action)
            Try
                action()
            Catch ex As TargetInvocationException When ex.InnerException IsNot Nothing
                ExceptionDispatchInfo.Capture(ex.InnerException).Throw()
            End Try
        End Sub
    End Module

End Namespace

Namespace Microsoft.Practices.CompositeUI.SmartParts

    ''' <summary>
    ''' Marks a view class as a smart part.
    ''' </summary>
    <AttributeUsage(AttributeTargets.Class, Inherited:=True)> _
    Public NotInheritable Class SmartPartAttribute
        Inherits Attribute
    End Class

End Namespace
