Imports IxbeDor.Services.CommandService.Interfaces
Imports System.Windows.Input
Imports System.Collections.Concurrent
Imports System.Collections.Generic

Namespace Services.CommandService
    ''' <summary>
    ''' Service for handling commands
    ''' </summary>
    Public Class CommandService
        Implements ICommandService

        ''' <summary>
        ''' Dictionary that stores the commands
        ''' </summary>
        Private ReadOnly _commands As ConcurrentDictionary(Of Guid, ICommand)


        ''' <summary>
        ''' Creates a new <see cref="CommandService" />
        ''' </summary>
        Public Sub New()
            _commands = New ConcurrentDictionary(Of Guid, ICommand)
        End Sub


        ''' <summary>
        ''' Creates a new <see cref="CommandService" /> with the specified commands
        ''' </summary>
        ''' <param name="commands">
        '''     The commands to add to the command service.
        '''     Cannot be <see langword="null" /> and the keys cannot be <see langword="null" />.
        '''     The values cannot be <see langword="null" />.
        ''' </param>
        Public Sub New(commands As IEnumerable(Of KeyValuePair(Of Guid, ICommand)))
            ' Throws ArgumentNullException if commands is Nothing and ArgumentException on
            ' duplicate keys. Guid.Empty keys and Nothing commands are not rejected here.
            _commands = New ConcurrentDictionary(Of Guid, ICommand)(commands)
        End Sub


        ''' <summary>
        ''' Adds a command to the command service, or updates an existing command if the
        ''' specified key already exists.
        ''' </summary>
        ''' <param name="key">The key of the new command in the command service</param>
        ''' <param name="command">The command to add</param>
        Public Sub AddOrUpdateCommand(key As Guid, command As ICommand) Implements ICommandService.AddOrUpdateCommand
            ' For a Guid, Nothing is Guid.Empty, so this rejects the empty guid rather than a null
            ' reference. The same holds for every key check below.
            If key = Nothing Then
                Throw New ArgumentNullException("key", "Cannot register a command with a null key.")
            End If
            If command Is Nothing Then
                Throw New ArgumentNullException("command", "Registering a null command is not allowed. Use the Remove method if you wish to remove a command.")
            End If

            ' The update function ignores the existing command, so the last writer wins.
            _commands.AddOrUpdate(key, command, Function(existingKey, existingCommand) command)
        End Sub


        ''' <summary>
        ''' Adds a command to the command service if a command with the provided key does 
        ''' not already exist
        ''' </summary>
        ''' <param name="key">The key of the new command to add</param>
        ''' <param name="command">The command to add</param>
        ''' <returns><see langword="true" /> if the command was successfully added</returns>
        Public Function TryAddComand(key As Guid, command As ICommand) As Boolean Implements ICommandService.TryAddComand
            If key = Nothing Then
                Throw New ArgumentNullException("key", "Cannot register a command with a null key.")
            End If
            If command Is Nothing Then
                Throw New ArgumentNullException("command", "Registering a null command is not allowed. Use the Remove method if you wish to remove a command.")
            End If

            ' Returns False and keeps the existing command when the key is already present.
            Return _commands.TryAdd(key, command)
        End Function


        ''' <summary>
        ''' Returns the number of commands that have been added to the command service
        ''' </summary>
        ''' <returns>
        ''' The number of commands that have been added to the command service
        ''' </returns>
        Public Function Count() As Integer Implements ICommandService.Count
            ' A point-in-time value; concurrent adds or removes can change it right after.
            Return _commands.Count
        End Function


        ''' <summary>
        ''' Determines whether a command with the specified key exists in the command service
        ''' </summary>
        ''' <param name="key">The key of the potentially existing command</param>
        ''' <returns>
        ''' <see langword="true" /> if the command exists; <see langword="false" /> otherwise
        ''' </returns>
        Public Function Exists(key As Guid) As Boolean Implements ICommandService.Exists
            If key = Nothing Then
                Throw New ArgumentNullException("key", "Cannot check for a command with a null key.")
            End If

            Return _commands.ContainsKey(key)
        End Function


        ''' <summary>
        ''' Gets the <see cref="ICommand" /> for the specified key
        ''' from the command service.
        ''' </summary>
        ''' <exception cref="CommandNotFoundException">
        ''' Thrown when a command for the specified key is not found.
        ''' </exception>
        ''' <exception cref="ArgumentNullException">
        ''' Thrown when the key provided is null.
        ''' </exception>
        ''' <param name="key">The key of the command to get</param>
        ''' <returns>
        ''' The specified <see cref="ICommand" />
        ''' </returns>
        Public Function GetCommand(key As Guid) As ICommand Implements ICommandService.GetCommand
            If key = Nothing Then
                Throw New ArgumentNullException("key", "Cannot get a command with a null key.")
            End If

            Dim command As ICommand = Nothing
            ' A missing key is an exception here; use TryGetCommand to test without throwing.
            If Not _commands.TryGetValue(key, command) Then
                Throw New CommandNotFoundException(key)
            End If
            Return command
        End Function


        ''' <summary>
        ''' Gets the <see cref="ICommand" /> for the specified key
        ''' from the command service.
        ''' </summary>
        ''' <exception cref="ArgumentNullException">
        ''' Thrown when the key provided is null.
        ''' </exception>
        ''' <param name="key">The key of the command to get</param>
        ''' <param name="command">
        ''' The associated command if it is found, otherwise the default value of <see cref="ICommand" />
        ''' </param>
        ''' <returns><see langword="true" /> if the command is found, <see langword="false" /> otherwise</returns>
        Public Function TryGetCommand(key As Guid, ByRef command As ICommand) As Boolean Implements ICommandService.TryGetCommand
            If key = Nothing Then
                Throw New ArgumentNullException("key", "Cannot get a command with a null key.")
            End If

            ' On a miss, command is set to Nothing.
            Return _commands.TryGetValue(key, command)
        End Function


        ''' <summary>
        ''' Gets the <see cref="ICommand" /> for the specified key
        ''' from the command service.
        ''' </summary>
        ''' <exception cref="CommandNotFoundException">
        ''' Thrown when a command for the specified key is not found.
        ''' </exception>
        ''' <exception cref="ArgumentNullException">
        ''' Thrown when the key provided is null.
        ''' </exception>
        ''' <param name="key">The key of the command to get</param>
        ''' <returns>
        ''' The specified <see cref="ICommand" />
        ''' </returns>
        Default Public ReadOnly Property Item(key As Guid) As ICommand
            Get
                ' Same exceptions as GetCommand.
                Return GetCommand(key)
            End Get
        End Property


        ''' <summary>
        ''' Removes the command for a specified key
        ''' </summary>
        ''' <param name="key">The key of the command to remove</param>
        Public Sub Remove(key As Guid) Implements ICommandService.Remove
            ' A missing key is ignored, and Guid.Empty is accepted here without a throw.
            Dim command As ICommand = Nothing
            _commands.TryRemove(key, command)
        End Sub


        ''' <summary>
        ''' Removes all commands from the command service
        ''' </summary>
        Public Sub RemoveAll() Implements ICommandService.RemoveAll
            _commands.Clear()
        End Sub

    End Class
End Namespace
