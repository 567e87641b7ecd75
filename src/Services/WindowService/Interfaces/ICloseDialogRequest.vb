Namespace Services.WindowService.Interfaces
    ''' <summary>
    ''' Reprezentuje zamysł widoku/VM zamknięcia okna modalengo bez pośrednictwa usługi. 
    ''' Celem interfejsu jest zapewnienie metod kompatybilności z PopoverImageEdit
    ''' </summary>
    Friend Interface ICloseDialogRequest
        ''' <summary>
        ''' Declares only the close-request delegate and has no members to implement.
        ''' </summary>
        Delegate Sub CloseRequestedEventHandler()
    End Interface

End Namespace
