Imports System.Windows
Imports System.Windows.Data
Imports System.Windows.Markup

''' <summary>
''' This class is intended to allow bindable Term Sheet cell templates to properly obtain data
''' from their GridControl ancestor. For example, if you bind the ItemSource like this:
''' ItemSource="{my:BindableResource Binding={Binding AncestorType={x:Type dxg:GridControl},
''' Path=DataContext.CurrencyDate}}"
''' Note that the current viewmodel "Currency Date" property, for example, can be found.
''' This approach is used because the BindingProxy does not work here.
''' </summary>
Public Class BindableStaticResource
    Inherits DynamicResourceExtension

    Public Property Binding As Binding

    Public Sub New()
    End Sub
    Public Sub New(binding As Binding)
        Me.Binding = binding
    End Sub

    ''' <summary>
    ''' The attached property exists only so the target itself can host the binding and hand back
    ''' its value.
    ''' </summary>
    Private Shared ReadOnly DummyProperty As DependencyProperty = DependencyProperty.RegisterAttached("Dummy", GetType(Object), GetType(DependencyObject), New UIPropertyMetadata(Nothing))
    ''' <summary>
    ''' The binding is evaluated once it has a value: when the markup is loaded, or else when the
    ''' target is loaded. Its value at that moment becomes the resource key, so later changes to the
    ''' bound property do not change which resource is looked up.
    ''' </summary>
    Public Overrides Function ProvideValue(ByVal serviceProvider As System.IServiceProvider) As Object
        ' Inside a template the target is a placeholder, not an element: returning the extension
        ' itself makes WPF call again for each element the template builds.
        Dim target As IProvideValueTarget = DirectCast(serviceProvider.GetService(GetType(IProvideValueTarget)), IProvideValueTarget)
        Dim targetObject As FrameworkElement = TryCast(target.TargetObject, FrameworkElement)
        If targetObject Is Nothing Then Return Me
        ' The binding itself is left unchanged (it may name its own source or be in use already);
        ' hosted on the target, it reads the target's DataContext and finds the target's ancestors.
        BindingOperations.SetBinding(targetObject, DummyProperty, Me.Binding)
        Dim key As Object = targetObject.GetValue(DummyProperty)
        If key Is Nothing Then
            ' While the markup loads the target has no ancestors yet: the resource is looked up once
            ' the target is loaded and the binding gives a key.
            Dim targetProperty As DependencyProperty = TryCast(target.TargetProperty, DependencyProperty)
            Dim onLoaded As RoutedEventHandler = Nothing
            onLoaded = Sub()
                           BindingOperations.SetBinding(targetObject, DummyProperty, Me.Binding)
                           Dim loadedKey As Object = targetObject.GetValue(DummyProperty)
                           If loadedKey Is Nothing OrElse targetProperty Is Nothing Then Return
                           RemoveHandler targetObject.Loaded, onLoaded
                           targetObject.SetResourceReference(targetProperty, loadedKey)
                       End Sub
            AddHandler targetObject.Loaded, onLoaded
            Return DependencyProperty.UnsetValue
        End If
        Me.ResourceKey = key
        Return MyBase.ProvideValue(serviceProvider)
    End Function
End Class
