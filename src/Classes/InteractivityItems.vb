' Lets XAML attach a set of interactivity triggers to any element through a template. Setting the
' attached Template property seals the template and builds its content, which must be an
' InteractivityItems. The triggers listed on that content are then added to the target's trigger
' collection from System.Windows.Interactivity. Setting the property to Nothing adds and removes
' nothing.
Imports System.Collections.Generic
Imports System.Windows
Imports System.Windows.Interactivity

Namespace Classes
Public Class InteractivityItems
    Inherits FrameworkElement

    ''' <summary>
    ''' The attached property defaults to Nothing, and OnTemplateChanged runs on every change of
    ''' value.
    ''' </summary>
    Public Shared ReadOnly TemplateProperty As DependencyProperty = DependencyProperty.RegisterAttached("Template", GetType(InteractivityTemplate), GetType(InteractivityItems), New PropertyMetadata(Nothing, AddressOf OnTemplateChanged))

    ''' <summary>
    ''' The list is created on first read, so XAML can add triggers to it without a setter, and it
    ''' is never Nothing.
    ''' </summary>
    Public ReadOnly Property Triggers As List(Of System.Windows.Interactivity.TriggerBase)
        Get

            If Me._triggers Is Nothing Then
                Me._triggers = New List(Of System.Windows.Interactivity.TriggerBase)()
            End If

            Return Me._triggers
        End Get
    End Property
    Private _triggers As List(Of System.Windows.Interactivity.TriggerBase)

    Public Shared Function GetTemplate(ByVal obj As DependencyObject) As InteractivityTemplate
        Return DirectCast(obj.GetValue(TemplateProperty), InteractivityTemplate)
    End Function
    Public Shared Sub SetTemplate(ByVal obj As DependencyObject, ByVal value As InteractivityTemplate)
        obj.SetValue(TemplateProperty, value)
    End Sub

    Private Shared Sub OnTemplateChanged(ByVal d As DependencyObject, ByVal e As DependencyPropertyChangedEventArgs)
        If e.NewValue IsNot Nothing Then
            Dim template As InteractivityTemplate = DirectCast(e.NewValue, InteractivityTemplate)
            ' Sealing locks the template against further changes before its content is built.
            template.Seal()

            ' Each call builds a new InteractivityItems, so each target gets its own trigger
            ' objects; a root of any other type makes the cast throw.
            Dim iis As InteractivityItems = DirectCast(template.LoadContent(), InteractivityItems)
            Dim ic As System.Windows.Interactivity.TriggerCollection = System.Windows.Interactivity.Interaction.GetTriggers(d)

            For Each trigger As System.Windows.Interactivity.TriggerBase In iis.Triggers
                ic.Add(trigger)
            Next
        End If
    End Sub

End Class
End Namespace
