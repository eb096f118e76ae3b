Imports System.Windows.Forms

Namespace InovarMais.Core.Bus

    ''' <summary>
    ''' Delivers published messages to the handlers registered for their type whose Identity is the
    ''' message's Source. Handlers are held weakly: a collected or disposed handler is dropped.
    ''' </summary>
    Public Class MessageBus

        ''' <summary>
        ''' Each subscription holds the message type the handler registered for, a weak reference to
        ''' the handler and a delegate that casts both back to IHandle(Of T) and T, since one list
        ''' holds subscriptions for many types.
        ''' </summary>
        Private Class Subscription
            Public MessageType As Type
            Public Handler As WeakReference
            Public Deliver As Action(Of Object, MessageBase)
        End Class

        ''' <summary>
        ''' Shared by every MessageBus instance, so Instance and any other instance reach the same
        ''' handlers; every read or change of the list happens under _Lock.
        ''' </summary>
        Private Shared ReadOnly _Subscriptions As New List(Of Subscription)
        Private Shared ReadOnly _Lock As New Object

        Public Shared ReadOnly Property Instance As New MessageBus

        Public Sub Register(Of T As MessageBase)(ByVal handler As IHandle(Of T))
            If handler Is Nothing Then Return
            SyncLock _Lock
                ' Dead entries are pruned first; a handler already registered for the same T is
                ' not added again, so it still gets each message once.
                _Subscriptions.RemoveAll(Function(s) IsDead(s))
                If _Subscriptions.Any(Function(s) s.MessageType Is GetType(T) AndAlso s.Handler.Target Is handler) Then Return
                _Subscriptions.Add(New Subscription With {
                    .MessageType = GetType(T),
                    .Handler = New WeakReference(handler),
                    .Deliver = Sub(h, m) DirectCast(h, IHandle(Of T)).React(DirectCast(m, T))})
            End SyncLock
        End Sub

        Public Sub Unregister(Of T As MessageBase)(ByVal handler As IHandle(Of T))
            SyncLock _Lock
                _Subscriptions.RemoveAll(Function(s) IsDead(s) OrElse (s.MessageType Is GetType(T) AndAlso s.Handler.Target Is handler))
            End SyncLock
        End Sub

        Public Sub Publish(Of T As MessageBase)(ByVal message As T)
            If message Is Nothing Then Return
            Dim msgType As Type = message.GetType()
            ' Targets are gathered under the lock and called after it is released, so a handler
            ' that registers or unregisters from React does not change the list while it is being
            ' walked; the strong references also keep each target alive until it is called.
            Dim targets As New List(Of KeyValuePair(Of Object, Subscription))
            SyncLock _Lock
                _Subscriptions.RemoveAll(Function(s) IsDead(s))
                For Each s In _Subscriptions
                    ' IsAssignableFrom lets a handler registered for a base type receive derived
                    ' messages; one registered for MessageBase gets every message.
                    If Not s.MessageType.IsAssignableFrom(msgType) Then Continue For
                    Dim h = s.Handler.Target
                    If h IsNot Nothing Then targets.Add(New KeyValuePair(Of Object, Subscription)(h, s))
                Next
            End SyncLock
            For Each target In targets
                Dim ident = DirectCast(target.Key, IIdentityible).Identity
                ' Delivered when Identity equals Source under an ordinal, case-sensitive
                ' comparison, or when either is Nothing; e.g. Source "A" reaches handlers with
                ' Identity "A" or Nothing, but not "B" or "a".
                If message.Source Is Nothing OrElse ident Is Nothing OrElse String.Equals(ident, message.Source) Then
                    ' Checked again because a control can be disposed after the snapshot, for
                    ' example by a handler that ran earlier in this loop.
                    If IsDisposed(target.Key) Then Continue For
                    target.Value.Deliver(target.Key, message)
                End If
            Next
        End Sub

        Private Shared Function IsDead(ByVal s As Subscription) As Boolean
            Dim h = s.Handler.Target
            Return h Is Nothing OrElse IsDisposed(h)
        End Function

        ''' <summary>
        ''' Only Windows Forms controls can count as disposed; any other handler stays subscribed
        ''' until it is collected or unregistered.
        ''' </summary>
        Private Shared Function IsDisposed(ByVal target As Object) As Boolean
            Dim c = TryCast(target, Control)
            Return c IsNot Nothing AndAlso c.IsDisposed
        End Function

    End Class

End Namespace
