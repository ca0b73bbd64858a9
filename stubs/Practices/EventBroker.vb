' Stand-in for Microsoft.Practices.CompositeUI.EventBroker (no registry serves it): topics that published events
' and subscribed methods meet on; the members that the project calls.
Imports System.Reflection
Imports System.Runtime.ExceptionServices
Imports System.Threading

Namespace Microsoft.Practices.CompositeUI.EventBroker

    Public Enum PublicationScope
        [Global]
    End Enum

    Public Enum ThreadOption
        Publisher
        UserInterface
    End Enum

    ''' <summary>
    ''' Marks an event whose raising fires the topic.
    ''' </summary>
    <AttributeUsage(AttributeTargets.Event, AllowMultiple:=True, Inherited:=True)> _
    Public NotInheritable Class EventPublicationAttribute
        Inherits Attribute
        Private ReadOnly _topic As String
        Private ReadOnly _scope As PublicationScope

        Public Sub New(ByVal topic As String, ByVal scope As PublicationScope)
            _topic = topic
            _scope = scope
        End Sub

        Public ReadOnly Property Topic() As String
            Get
                Return _topic
            End Get
        End Property

        Public ReadOnly Property Scope() As PublicationScope
            Get
                Return _scope
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Marks a method (sender, e) that firing the topic calls, on the thread that Thread names.
    ''' </summary>
    <AttributeUsage(AttributeTargets.Method, AllowMultiple:=True, Inherited:=True)> _
    Public NotInheritable Class EventSubscriptionAttribute
        Inherits Attribute
        Private ReadOnly _topic As String
        Private _thread As ThreadOption = ThreadOption.Publisher

        Public Sub New(ByVal topic As String)
            _topic = topic
        End Sub

        Public ReadOnly Property Topic() As String
            Get
                Return _topic
            End Get
        End Property

        Public Property Thread() As ThreadOption
            Get
                Return _thread
            End Get
            Set(ByVal value As ThreadOption)
                _thread = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' A work item's topics by name; a topic is made when first asked for.
    ''' </summary>
    Public Class EventTopicCollection
        Private ReadOnly _topics As New Dictionary(Of String, EventTopic)

        Default Public ReadOnly Property Item(ByVal topicName As String) As EventTopic
            Get
                Dim topic As EventTopic = Nothing
                If Not _topics.TryGetValue(topicName, topic) Then
                    topic = New EventTopic
                    _topics.Add(topicName, topic)
                End If
                Return topic
            End Get
        End Property

        ''' <summary>
        ''' Hooks the target's EventPublication events to their topics and adds its EventSubscription methods (any
        ''' visibility, whole type hierarchy) as subscribers, each method once per topic.
        ''' </summary>
        Friend Sub Register(ByVal target As Object, ByVal workItem As WorkItem)
            For Each ev As EventInfo In target.GetType().GetEvents(BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic)
                For Each pub As EventPublicationAttribute In ev.GetCustomAttributes(GetType(EventPublicationAttribute), True)
                    Dim publisher As New Publisher(Me(pub.Topic), workItem, pub.Scope)
                    Dim handler As [Delegate] = [Delegate].CreateDelegate(ev.EventHandlerType, publisher, GetType(Publisher).GetMethod("Raise"))
                    ev.GetAddMethod(True).Invoke(target, New Object() {handler})
                Next
            Next
            Dim registered As New HashSet(Of Object)
            Dim type As Type = target.GetType()
            While type IsNot Nothing
                For Each method As MethodInfo In type.GetMethods(BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.DeclaredOnly)
                    Dim baseMethod As MethodInfo = method.GetBaseDefinition()
                    For Each subscription As EventSubscriptionAttribute In method.GetCustomAttributes(GetType(EventSubscriptionAttribute), False)
                        If registered.Add(Tuple.Create(subscription.Topic, baseMethod.Module, baseMethod.MetadataToken)) Then
                            Me(subscription.Topic).AddSubscriber(New Subscriber(target, method, subscription.Thread))
                        End If
                    Next
                Next
                type = type.BaseType
            End While
        End Sub

        ''' <summary>
        ''' The handler hooked to a published event: it fires the topic with the event's sender and args.
        ''' </summary>
        Private Class Publisher
            Private ReadOnly _topic As EventTopic
            Private ReadOnly _workItem As WorkItem
            Private ReadOnly _scope As PublicationScope

            Public Sub New(ByVal topic As EventTopic, ByVal workItem As WorkItem, ByVal scope As PublicationScope)
                _topic = topic
                _workItem = workItem
                _scope = scope
            End Sub

            Public Sub Raise(ByVal sender As Object, ByVal e As EventArgs)
                _topic.Fire(sender, e, _workItem, _scope)
            End Sub
        End Class
    End Class

    ''' <summary>
    ''' One topic: firing it calls each subscriber with (sender, e).
    ''' </summary>
    Public Class EventTopic
        Private ReadOnly _subscribers As New List(Of Subscriber)

        Friend Sub AddSubscriber(ByVal subscriber As Subscriber)
            _subscribers.Add(subscriber)
        End Sub

        ''' <summary>
        ''' Calls every subscriber (Global scope). An exception that a subscriber throws reaches the firer.
        ''' </summary>
        Public Sub Fire(ByVal sender As Object, ByVal e As EventArgs, ByVal workItem As WorkItem, ByVal scope As PublicationScope)
            For Each subscriber As Subscriber In _subscribers.ToArray()
                subscriber.Invoke(sender, e)
            Next
        End Sub
    End Class

    ''' <summary>
    ''' A subscribed method and its object. A UserInterface subscriber keeps the synchronization context of the
    ''' thread it was registered on and is sent there when fired from another thread.
    ''' </summary>
    Friend Class Subscriber
        Private ReadOnly _target As Object
        Private ReadOnly _method As MethodInfo
        Private ReadOnly _thread As ThreadOption
        Private ReadOnly _context As SynchronizationContext = SynchronizationContext.Current
        Private ReadOnly _threadId As Integer = Thread.CurrentThread.ManagedThreadId

        Public Sub New(ByVal target As Object, ByVal method As MethodInfo, ByVal thread As ThreadOption)
            _target = target
            _method = method
            _thread = thread
        End Sub

        Public Sub Invoke(ByVal sender As Object, ByVal e As EventArgs)
            Dim invokeMethod As Action = Sub() Invoker.Run(Sub() _method.Invoke(_target, New Object() {sender, e}))
            If _thread = ThreadOption.UserInterface AndAlso _context IsNot Nothing AndAlso Thread.CurrentThread.ManagedThreadId <> _threadId Then
                Dim failure As ExceptionDispatchInfo = Nothing
                _context.Send(Sub(state)
                                  Try
                                      invokeMethod()
                                  Catch ex As Exception
                                      failure = ExceptionDispatchInfo.Capture(ex)
                                  End Try
                              End Sub, Nothing)
                If failure IsNot Nothing Then failure.Throw()
            Else
                invokeMethod()
            End If
        End Sub
    End Class

End Namespace
