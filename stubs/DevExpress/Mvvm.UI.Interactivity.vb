' Stand-in for DevExpress MVVM behaviours (DevExpress.Mvvm.UI.Interactivity), which are not served: the
' base of the library's behaviours, with the element they are attached to and the steps they override,
' and the attached Interaction.Behaviors collection that host XAML adds them to.
Imports System.Collections.Specialized
Imports System.Windows
Imports System.Windows.Markup

<Assembly: XmlnsDefinition("http://schemas.devexpress.com/winfx/2008/xaml/mvvm", "DevExpress.Mvvm.UI.Interactivity")>

Namespace DevExpress.Mvvm.UI.Interactivity
    ''' <summary>
    ''' A behaviour: Attach keeps the element and runs OnAttached, Detach runs OnDetaching and lets
    ''' the element go.
    ''' </summary>
    Public MustInherit Class Behavior
        Inherits Freezable

        Friend Property Associated As DependencyObject

        Public Sub Attach(ByVal obj As DependencyObject)
            Me.Associated = obj
            Me.OnAttached()
        End Sub

        Public Sub Detach()
            Me.OnDetaching()
            Me.Associated = Nothing
        End Sub

        Protected Overridable Sub OnAttached()
        End Sub

        Protected Overridable Sub OnDetaching()
        End Sub

        Protected Overrides Function CreateInstanceCore() As Freezable
            Return DirectCast(Activator.CreateInstance(Me.GetType()), Freezable)
        End Function
    End Class

    Public MustInherit Class Behavior(Of T As DependencyObject)
        Inherits Behavior

        Public ReadOnly Property AssociatedObject As T
            Get
                Return DirectCast(Me.Associated, T)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' The behaviours of an element, made on first read: what is added is attached to the element,
    ''' what is removed is detached.
    ''' </summary>
    Public NotInheritable Class Interaction
        Private Sub New()
        End Sub

        Private Shared ReadOnly BehaviorsProperty As DependencyProperty = DependencyProperty.RegisterAttached("ShadowBehaviors", GetType(FreezableCollection(Of Behavior)), GetType(Interaction))

        Public Shared Function GetBehaviors(ByVal obj As DependencyObject) As FreezableCollection(Of Behavior)
            Dim behaviors = DirectCast(obj.GetValue(BehaviorsProperty), FreezableCollection(Of Behavior))
            If behaviors Is Nothing Then
                behaviors = New FreezableCollection(Of Behavior)()
                obj.SetValue(BehaviorsProperty, behaviors)
                AddHandler DirectCast(behaviors, INotifyCollectionChanged).CollectionChanged,
                    Sub(sender, e)
                        For Each leaving As Behavior In If(e.OldItems, New Behavior() {})
                            leaving.Detach()
                        Next
                        For Each arriving As Behavior In If(e.NewItems, New Behavior() {})
                            arriving.Attach(obj)
                        Next
                    End Sub
            End If
            Return behaviors
        End Function
    End Class
End Namespace
