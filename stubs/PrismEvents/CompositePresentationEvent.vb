Imports System.Reflection

' Stand-in for Prism's CompositePresentationEvent(Of TPayload) (Microsoft.Practices.Prism.Events), which no
' registry serves: Subscribe, Unsubscribe and Publish as the files call them. As in Prism's default, a
' subscription holds its target weakly (a collected subscriber is dropped), and Publish calls the subscribers
' on the publishing thread.
Namespace Microsoft.Practices.Prism.Events

    ''' <summary>
    ''' An event carrying a payload of type TPayload to its subscribers.
    ''' </summary>
    Public Class CompositePresentationEvent(Of TPayload)
        Inherits EventBase

        Private ReadOnly _subscriptions As New List(Of _Subscription)

        Public Sub Subscribe(action As Action(Of TPayload))
            If action Is Nothing Then Throw New ArgumentNullException(NameOf(action))
            SyncLock _subscriptions
                _subscriptions.Add(New _Subscription(action))
            End SyncLock
        End Sub

        ''' <summary>
        ''' Removes the first subscription of the same method on the same target.
        ''' </summary>
        Public Sub Unsubscribe(subscriber As Action(Of TPayload))
            If subscriber Is Nothing Then Return
            SyncLock _subscriptions
                Dim index As Integer = _subscriptions.FindIndex(Function(s) s.Matches(subscriber))
                If index >= 0 Then _subscriptions.RemoveAt(index)
            End SyncLock
        End Sub

        Public Sub Publish(payload As TPayload)
            Dim actions As New List(Of Action(Of TPayload))
            SyncLock _subscriptions
                _subscriptions.RemoveAll(Function(s) Not s.IsAlive)
                For Each subscription In _subscriptions
                    Dim action As Action(Of TPayload) = subscription.GetAction()
                    If action IsNot Nothing Then actions.Add(action)
                Next
            End SyncLock
            For Each action In actions
                action(payload)
            Next
        End Sub

        Private Class _Subscription

            Private ReadOnly _target As WeakReference
            Private ReadOnly _method As MethodInfo
            Private ReadOnly _isStatic As Boolean

            Public Sub New(action As Action(Of TPayload))
                _method = action.Method
                _isStatic = action.Target Is Nothing
                If Not _isStatic Then _target = New WeakReference(action.Target)
            End Sub

            Public ReadOnly Property IsAlive As Boolean
                Get
                    Return _isStatic OrElse _target.IsAlive
                End Get
            End Property

            Public Function Matches(action As Action(Of TPayload)) As Boolean
                If action.Method <> _method Then Return False
                If _isStatic Then Return action.Target Is Nothing
                Return ReferenceEquals(action.Target, _target.Target)
            End Function

            Public Function GetAction() As Action(Of TPayload)
                If _isStatic Then Return DirectCast([Delegate].CreateDelegate(GetType(Action(Of TPayload)), _method), Action(Of TPayload))
                Dim target As Object = _target.Target
                If target Is Nothing Then Return Nothing
                Return DirectCast([Delegate].CreateDelegate(GetType(Action(Of TPayload)), target, _method), Action(Of TPayload))
            End Function

        End Class

    End Class

End Namespace
