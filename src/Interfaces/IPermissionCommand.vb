Namespace Interfaces
    ''' <summary>
    ''' Otwiera mozliwosc sprawdzania uprawnien
    ''' </summary>
    Public Interface IPermissionCommand
        Inherits System.Windows.Input.ICommand

        ''' <summary>
        ''' Sprawdza czy użytkownik ma prawo wykonywać komendę
        ''' </summary>
        Function MayExecute(parameter As Object) As Boolean

        ''' <summary>
        ''' Zwraca informację czy metoda <see cref="MayExecute"/> może zwracać wartość inną niż <code>true</code> 
        ''' </summary>
        ReadOnly Property MayExecuteChanges() As Boolean

    End Interface
End Namespace
