' Contracts for entries of a search menu. A disposable searchable base has display text, an
' optional icon value and visibility flags. Families hold searchable children and can expand.
' Results add keywords, a command and a tag. Small helper interfaces expose a top-level parent, a
' Type, a count and extra results, so implementers can combine them with the main contracts.
Imports System.ComponentModel
Imports System.Collections.ObjectModel
Imports System.Windows.Input
Imports IxbeDor.Classes

Namespace Controls.SearchMenu.Interfaces

    Public Interface ISearchable
        Inherits IDisposable

        ReadOnly Property DisplayText As String
        ''' <summary>
        ''' Nullable, so an entry may have no icon.
        ''' </summary>
        ReadOnly Property IconValue As Integer?

        Property IsVisible As Boolean
        Property IsSelected As Boolean
        Property IsDisplaySearchable As Boolean
        Property IsDisplayedOnlyWhenSearched As Boolean

    End Interface

    Public Interface ISearchableFamily

        ReadOnly Property Children As BindableCollection(Of ISearchable)
        Property IsExpanded As Boolean

    End Interface

    Friend Interface ISearchableChild

        Property TopLevelParent As ISearchable
    End Interface

    Public Interface ISearchableResult
        Inherits ISearchable

        ReadOnly Property Keywords As ObservableCollection(Of String)
        ReadOnly Property Command As ICommand
        ReadOnly Property Tag As Object

    End Interface

    Friend Interface ITypeProvider

        ReadOnly Property Type As Type
    End Interface

    ''' <summary>
    ''' A result that the menu always lists apart from the searchable tree.
    ''' </summary>
    Public Interface ISearchableStatic
        Inherits ISearchableResult

    End Interface

    Public Interface ICountProvider

        ReadOnly Property Count As Integer
    End Interface

    Public Interface IExtendSearchables

        ReadOnly Property ExtendedSearchResults As List(Of ISearchableResult)
    End Interface
End Namespace
