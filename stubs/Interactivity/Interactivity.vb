' Stand-in for System.Windows.Interactivity (the Blend SDK behaviours and triggers), which is not
' served: behaviours and triggers that attach to and detach from the element holding them.
Imports System.Collections.Specialized
Imports System.Windows

Namespace System.Windows.Interactivity
    Public Interface IAttachedObject
        ReadOnly Property AssociatedObject As DependencyObject
        Sub Attach(dependencyObject As DependencyObject)
        Sub Detach()
    End Interface

    ''' <summary>
    ''' Base of behaviours and triggers: remembers the element it is attached to.
    ''' </summary>
    Public MustInherit Class AttachedObjectBase
        Inherits Freezable
        Implements IAttachedObject

        Private ReadOnly _associatedType As Type
        Private _associatedObject As DependencyObject

        Friend Sub New(associatedType As Type)
            _associatedType = associatedType
        End Sub

        Protected ReadOnly Property AssociatedDependencyObject As DependencyObject Implements IAttachedObject.AssociatedObject
            Get
                Return _associatedObject
            End Get
        End Property

        Public Sub Attach(dependencyObject As DependencyObject) Implements IAttachedObject.Attach
            If dependencyObject Is _associatedObject Then Return
            If _associatedObject IsNot Nothing Then Throw New InvalidOperationException("Already attached to another object.")
            If dependencyObject IsNot Nothing AndAlso Not _associatedType.IsInstanceOfType(dependencyObject) Then
                Throw New InvalidOperationException($"Can only attach to {_associatedType.Name}.")
            End If
            _associatedObject = dependencyObject
            OnAttached()
        End Sub

        Public Sub Detach() Implements IAttachedObject.Detach
            OnDetaching()
            _associatedObject = Nothing
        End Sub

        Protected Overridable Sub OnAttached()
        End Sub

        Protected Overridable Sub OnDetaching()
        End Sub

        Protected Overrides Function CreateInstanceCore() As Freezable
            Return DirectCast(Activator.CreateInstance(Me.GetType()), Freezable)
        End Function
    End Class

    Public MustInherit Class Behavior
        Inherits AttachedObjectBase

        Friend Sub New(associatedType As Type)
            MyBase.New(associatedType)
        End Sub
    End Class

    Public MustInherit Class Behavior(Of T As DependencyObject)
        Inherits Behavior

        Protected Sub New()
            MyBase.New(GetType(T))
        End Sub

        Protected ReadOnly Property AssociatedObject As T
            Get
                Return DirectCast(AssociatedDependencyObject, T)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Unlike the Blend SDK's TriggerBase, which holds an Actions collection and invokes those
    ''' actions when it fires, this stub keeps only the attachment, so a trigger here has no actions
    ''' and nothing to invoke.
    ''' </summary>
    Public MustInherit Class TriggerBase
        Inherits AttachedObjectBase

        Protected Sub New()
            MyBase.New(GetType(DependencyObject))
        End Sub

        Protected ReadOnly Property AssociatedObject As DependencyObject
            Get
                Return AssociatedDependencyObject
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Attaches every item it holds to its owner, and detaches items that leave it.
    ''' </summary>
    Public MustInherit Class AttachableCollection(Of T As AttachedObjectBase)
        Inherits FreezableCollection(Of T)

        Private ReadOnly _attached As New List(Of T)
        Private _owner As DependencyObject

        Friend Sub New()
            AddHandler DirectCast(Me, INotifyCollectionChanged).CollectionChanged, Sub(sender, e) Synchronize()
        End Sub

        ''' <summary>
        ''' The Blend SDK's collection is itself an attached object whose Detach detaches every
        ''' item; this stub only takes an owner, and an item is detached only by removing it from
        ''' the collection.
        ''' </summary>
        Friend Sub AttachTo(owner As DependencyObject)
            _owner = owner
            Synchronize()
        End Sub

        Private Sub Synchronize()
            If _owner Is Nothing Then Return
            For Each leaving In _attached.Where(Function(i) Not Contains(i)).ToList()
                leaving.Detach()
                _attached.Remove(leaving)
            Next
            For Each arriving In Me.Where(Function(i) Not _attached.Contains(i)).ToList()
                arriving.Attach(_owner)
                _attached.Add(arriving)
            Next
        End Sub
    End Class

    Public NotInheritable Class TriggerCollection
        Inherits AttachableCollection(Of TriggerBase)

        Protected Overrides Function CreateInstanceCore() As Freezable
            Return New TriggerCollection()
        End Function
    End Class

    Public NotInheritable Class BehaviorCollection
        Inherits AttachableCollection(Of Behavior)

        Protected Overrides Function CreateInstanceCore() As Freezable
            Return New BehaviorCollection()
        End Function
    End Class

    ''' <summary>
    ''' The attached trigger and behaviour collections; each is made and attached on first read.
    ''' </summary>
    Public NotInheritable Class Interaction
        Private Sub New()
        End Sub

        Private Shared ReadOnly TriggersProperty As DependencyProperty = DependencyProperty.RegisterAttached("ShadowTriggers", GetType(TriggerCollection), GetType(Interaction))
        Private Shared ReadOnly BehaviorsProperty As DependencyProperty = DependencyProperty.RegisterAttached("ShadowBehaviors", GetType(BehaviorCollection), GetType(Interaction))

        Public Shared Function GetTriggers(obj As DependencyObject) As TriggerCollection
            Dim triggers = DirectCast(obj.GetValue(TriggersProperty), TriggerCollection)
            If triggers Is Nothing Then
                triggers = New TriggerCollection()
                obj.SetValue(TriggersProperty, triggers)
                triggers.AttachTo(obj)
            End If
            Return triggers
        End Function

        Public Shared Function GetBehaviors(obj As DependencyObject) As BehaviorCollection
            Dim behaviors = DirectCast(obj.GetValue(BehaviorsProperty), BehaviorCollection)
            If behaviors Is Nothing Then
                behaviors = New BehaviorCollection()
                obj.SetValue(BehaviorsProperty, behaviors)
                behaviors.AttachTo(obj)
            End If
            Return behaviors
        End Function
    End Class
End Namespace
