Imports IxbeDor.Integrations.Interfaces
Imports System.Windows.Input
Imports System.Collections.Generic

Namespace Integrations.Classes

''' <summary>
''' Class implementing a small part of an icon shortcut drop down list capable of rendering a Group
''' </summary>
Public Class ShortcutCommandGroup
    Implements IShortcutCommandGroup


#Region " Private Declarations "

    Private _text As String
    Private _children As IEnumerable(Of IShortcutItem)

#End Region ' Private Declarations


#Region " Public Properties "

    ''' <summary>
    ''' Children are typed as IShortcutCommand, so a group holds only commands and cannot nest other
    ''' groups. The sequence is kept by reference, so later changes to a mutable source show
    ''' through.
    ''' </summary>
    Public Sub New(text As String, children As IEnumerable(Of IShortcutCommand))
        _text = text
        _children = children
    End Sub

    Public ReadOnly Property Text As String Implements IShortcutItem.Text
        Get
            Return _text
        End Get
    End Property

    Public ReadOnly Property Children As IEnumerable(Of IShortcutItem) Implements IShortcutCommandGroup.Children
        Get
            Return _children
        End Get
    End Property

#End Region ' Public Properties

End Class

''' <summary>
''' Class implementing a small part of an icon shortcut drop down list capable of rendering a ShortcutCommand
''' </summary>
Public Class ShortcutCommand : Implements IShortcutCommand


#Region " Private Declarations "

    Private _text As String
    Private _command As ICommand

#End Region ' Private Declarations


#Region " Public Properties "

    ''' <summary>
    ''' Neither argument is checked, so Text and Command may be Nothing.
    ''' </summary>
    Public Sub New(text As String, command As ICommand)
        _text = text
        _command = command
    End Sub


    Public ReadOnly Property Text As String Implements IShortcutItem.Text
        Get
            Return _text
        End Get
    End Property

    Public ReadOnly Property Command As ICommand Implements IShortcutCommand.Command
        Get
            Return _command
        End Get
    End Property

#End Region ' Public Properties

End Class
End Namespace
