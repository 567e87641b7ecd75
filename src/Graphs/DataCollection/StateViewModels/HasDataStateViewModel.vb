' Holds an observable collection of data points and an IDataCollectionPointHolder for binding.
' Both setters go through ViewModelBase.SetProperty with a name literal equal to the property
' name, so a rename must update the string as well.
Imports IxbeDor.Graphs.DataCollection.Models
Namespace Graphs.DataCollection.StateViewModels
    Public Class HasDataStateViewModel
        Inherits ViewModelBase

        Private _dataPoints As ObjectModel.ObservableCollection(Of IDataCollectionPoint)
        Private _dataHolder As IDataCollectionPointHolder

        Public Property DataPoints As ObjectModel.ObservableCollection(Of IDataCollectionPoint)
            Get
                Return _dataPoints
            End Get
            Set(value As ObjectModel.ObservableCollection(Of IDataCollectionPoint))
                SetProperty(_dataPoints, value, "DataPoints")
            End Set
        End Property

        Public Property DataHolder As IDataCollectionPointHolder
            Get
                Return _dataHolder
            End Get
            Set(value As IDataCollectionPointHolder)
                SetProperty(_dataHolder, value, "DataHolder")
            End Set
        End Property
    End Class
End Namespace
