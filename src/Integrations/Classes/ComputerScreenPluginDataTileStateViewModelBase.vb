' Provides a concrete base for a tile's per-state view model. It keeps the object id the state
' shows, a loading flag and a data timestamp. DataAccessDate and IsLoading notify through
' SetProperty, while ObjectId changes silently through the constructor or ChangeContext. Tile view
' models read IsLoading to decide whether to forward Tick, and they compare ObjectId before
' calling ChangeContext.
Imports System.Windows
Imports IxbeDor.Integrations.Interfaces

Namespace Integrations.Classes
Public Class ComputerScreenPluginDataTileStateViewModelBase
    Inherits ViewModelBase
    Implements IComputerScreenPluginDataTileStateViewModel


#Region " Private Declarations "

    Private _dataAccessDate As DateTime
    ''' <summary>
    ''' Protected so subclasses can write the text that DataAge returns; this class never assigns
    ''' it.
    ''' </summary>
    Protected _dataAge As String
    Private _isLoading As Boolean
    Protected _objectId As Integer

#End Region ' Private Declarations


#Region " Public Properties "

    ''' <summary>
    ''' The argument becomes the ObjectId that tile view models compare against their own.
    ''' </summary>
    Public Sub New(computerId As Integer)
        _objectId = computerId
    End Sub


    ''' <summary>
    ''' The timestamp of accessing the data.
    ''' </summary>
    Public Property DataAccessDate As DateTime Implements IDataTileStateViewModel.DataAccessDate
        Get
            Return _dataAccessDate
        End Get
        Set(value As DateTime)
            SetProperty(_dataAccessDate, value, NameOf(DataAccessDate))
        End Set
    End Property

    ''' <summary>
    ''' The age of the data is determined by getting the difference between now and
    ''' the timestamp of the last data acquisition.
    ''' </summary>
    Public ReadOnly Property DataAge As String Implements IDataTileStateViewModel.DataAge
        Get
            Return _dataAge
        End Get
    End Property

    Public Property IsLoading As Boolean Implements IDataTileStateViewModel.IsLoading
        Get
            Return _isLoading
        End Get
        Set(value As Boolean)
            SetProperty(_isLoading, value, NameOf(IsLoading))
        End Set
    End Property

    Public ReadOnly Property ObjectId As Integer Implements IDataTileStateViewModel.ObjectId
        Get
            Return _objectId
        End Get
    End Property

    Public ReadOnly Property RefreshCommand As Input.ICommand Implements IDataTileStateViewModel.RefreshCommand
        Get
            Return Nothing
        End Get
    End Property

#End Region ' Public Properties


#Region " Public Methods "

    ''' <summary>
    ''' Only overwrites the id; it raises no notification and loads nothing, so a subclass that
    ''' needs fresh data must handle that itself.
    ''' </summary>
    Public Sub ChangeContext(objectId As Integer) Implements IComputerScreenPluginDataTileStateViewModel.ChangeContext
        _objectId = objectId
    End Sub

    ''' <summary>
    ''' Does nothing here; a tile's Tick calls it only while IsLoading is False.
    ''' </summary>
    Public Sub Tick() Implements IDataTileStateViewModel.Tick
    End Sub

#End Region ' Public Methods

End Class
End Namespace
