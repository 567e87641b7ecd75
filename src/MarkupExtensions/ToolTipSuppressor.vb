' Attached ContentSource property that turns off a control's tooltip when the watched value is
' Nothing or an empty string at the time the control loads. Setting a non-null value hooks Loaded
' and Unloaded, and the check runs only in the load handler.
Imports System.Windows
Imports System.Windows.Controls

Namespace MarkupExtensions
Public Class ToolTipSuppressor
    Public Shared ReadOnly ContentSourceProperty As DependencyProperty = DependencyProperty.RegisterAttached("ContentSource", GetType(Object), GetType(ToolTipSuppressor), New PropertyMetadata(AddressOf ContentSourceChanged))

    Public Shared Function GetContentSource(dp As DependencyObject) As Object
        Return dp.GetValue(ContentSourceProperty)
    End Function

    Public Shared Sub SetContentSource(dp As DependencyObject, value As Object)
        dp.SetValue(ContentSourceProperty, value)
    End Sub

    Private Shared Sub ContentSourceChanged(dp As DependencyObject, e As DependencyPropertyChangedEventArgs)
        ' The callback runs only on a change, so a value that is Nothing from the start never
        ' hooks the handlers. An empty string is non-null, so it does hook them, and it then
        ' disables the tooltip on load.
        If e.NewValue IsNot Nothing Then
            ' Targets that are not a Control are ignored.
            Dim ctrl As Control = TryCast(dp, Control)
            If ctrl IsNot Nothing Then
                RemoveHandler ctrl.Loaded, AddressOf ControlLoadedHandler
                AddHandler ctrl.Loaded, AddressOf ControlLoadedHandler

                RemoveHandler ctrl.Unloaded, AddressOf ControlUnloadedHandler
                AddHandler ctrl.Unloaded, AddressOf ControlUnloadedHandler
            End If
        End If
    End Sub

    Private Shared Sub ControlLoadedHandler(sender As Object, e As EventArgs)
        Dim ctrl As Control = DirectCast(sender, Control)
        Dim val = ctrl.GetValue(ContentSourceProperty)

        ' Tooltips are only ever disabled here, never enabled again. A value that later becomes
        ' non-empty leaves IsEnabled False.
        If val Is Nothing OrElse (TypeOf (val) Is String AndAlso String.IsNullOrEmpty(DirectCast(val, String))) Then
            ctrl.SetValue(ToolTipService.IsEnabledProperty, False)
        End If
    End Sub

    Private Shared Sub ControlUnloadedHandler(sender As Object, e As EventArgs)
        ' Only the unload handler is removed; the load handler stays so the check runs again on
        ' the next load.
        RemoveHandler DirectCast(sender, Control).Unloaded, AddressOf ControlUnloadedHandler
    End Sub
End Class
End Namespace
