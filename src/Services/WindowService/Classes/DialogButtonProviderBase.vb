' Holds the buttons a dialog shows, in a bindable collection, plus a flag for showing a close
' control. The constructor copies the given buttons in order into a new collection. Disposing the
' provider disposes every button held at that moment and then empties the collection, so the
' provider owns the buttons given to it.
Imports IxbeDor.Classes
Imports IxbeDor.Interfaces
Imports IxbeDor.Services.WindowService.Interfaces

Namespace Services.WindowService.Classes

    Public Class DialogButtonProviderBase
        Inherits ViewModelBase
        Implements IDialogButtonProvider

        Public Sub New(
            Optional buttons As IEnumerable(Of IDialogButton) = Nothing,
            Optional showClose As Boolean = False)

            _buttons = New BindableCollection(Of IDialogButton)()

            ' Passing Nothing gives an empty button collection rather than a null one.
            If buttons IsNot Nothing Then

                For Each button As IDialogButton In buttons

                    _buttons.Add(button, False)

                Next

            End If

            _showClose = showClose

        End Sub

        Public ReadOnly Property Buttons As IBindableCollection(Of IDialogButton) Implements IDialogButtonProvider.Buttons

            Get
                Return _buttons
            End Get

        End Property

        Public ReadOnly Property ShowClose As Boolean Implements IDialogButtonProvider.ShowClose

            Get
                Return _showClose
            End Get

        End Property

        Private _buttons As BindableCollection(Of IDialogButton)
        Private _showClose As Boolean

        Private disposedValue As Boolean ' To detect redundant calls

        Protected Overridable Sub Dispose(disposing As Boolean)

            If Not Me.disposedValue Then

                If disposing Then

                    ' Iterates the live Buttons collection, so buttons added through the exposed
                    ' property after construction are disposed too.
                    For Each button As IDialogButton In Buttons

                        button.Dispose()

                    Next

                    ' Cleared only after each button is disposed, so disposed buttons are not left
                    ' in the collection.
                    Buttons.Clear()

                End If

            End If

            Me.disposedValue = True

        End Sub

        ' This code added by Visual Basic to correctly implement the disposable pattern.
        Public Sub Dispose() Implements IDisposable.Dispose

            Me.Dispose(True)

        End Sub

    End Class

End Namespace
