' Contracts for a state summary view model. It holds an observable collection of state and value
' data points, counts per state and a success percentage. Clicks are reported both through an
' event and a command, and the view model is equatable to others of its kind.
Imports System.Collections.ObjectModel
Imports System.Windows.Input
Imports IxbeDor.Controls.MonitorTile.Classes

Namespace Controls.MonitorTile.Interfaces
    Public Interface IStateDataPointsViewModel
        Inherits IEquatable(Of IStateDataPointsViewModel)

        ReadOnly Property DataPoints As ObservableCollection(Of IStateDataPoint)

        ReadOnly Property FailCount As Integer
        ReadOnly Property WarningCount As Integer
        ReadOnly Property SuccessCount As Integer
        ReadOnly Property InstallingCount As Integer
        ReadOnly Property SuccessPercent As Integer

        ReadOnly Property HasData As Boolean

        Event DataPointClicked As EventHandler(Of StateDataPointClickedEventArgs)
        ReadOnly Property DataPointClickedCommand As ICommand
    End Interface

    Public Interface IStateDataPoint
        Property State As String
        Property Value As Integer
    End Interface
End Namespace
