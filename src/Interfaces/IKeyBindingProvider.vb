' Supplies a set of WPF key bindings.
Imports System.Windows.Input

Namespace Interfaces
    Public Interface IKeyBindingProvider
        ReadOnly Property KeyBindings As IEnumerable(Of KeyBinding)
    End Interface
End Namespace
