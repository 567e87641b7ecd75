Namespace Services.WindowService.Interfaces
    ''' <summary>
    ''' Reprezentuje zamysł widoku/VM zamknięcia okna modalengo bez pośrednictwa usługi. 
    ''' Celem interfejsu jest zapewnienie metod kompatybilności z PopoverImageEdit
    ''' </summary>
    Friend Interface ICloseDialogRequest
        ''' <summary>
        ''' The close-request delegate; the host window handles CloseRequested.
        ''' </summary>
        Delegate Sub CloseRequestedEventHandler()
        Event CloseRequested As CloseRequestedEventHandler
    End Interface

End Namespace
