Imports IxbeDor.Controls.MonitorTile.Interfaces
Imports IxbeDor.Controls.MonitorTile.Classes
Imports System.Collections.ObjectModel
Imports System.Windows.Input

Namespace Controls.MonitorTile.ViewModels
    ''' <summary>
    ''' The four counts are fixed when the object is built. There are no setters and no change
    ''' notifications, so a new count needs a new instance.
    ''' </summary>
    Public Class StateDataPointsViewModel
        Implements IStateDataPointsViewModel

#Region "Consts"

        ''' <summary>
        ''' The const value for the Fail state.
        ''' </summary>
        Public Const Fail As String = "Fail"

        ''' <summary>
        ''' The const value for the Warning state.
        ''' </summary>
        Public Const Warning As String = "Warning"

        ''' <summary>
        ''' The const value for the Success state.
        ''' </summary>
        Public Const Success As String = "Success"

        ''' <summary>
        ''' The const value for the Installing state.
        ''' </summary>
        Public Const Installing As String = "Installing"

#End Region

#Region "Properties"

        ''' <summary>
        ''' Holds the DataPoints collection.
        ''' </summary>
        Private _dataPoints As ObservableCollection(Of IStateDataPoint)


        ''' <summary>
        ''' Gets the data points so they can be bound for their display.
        ''' </summary>
        ''' <value>The state data points.</value>
        Public ReadOnly Property DataPoints As ObservableCollection(Of IStateDataPoint) Implements IStateDataPointsViewModel.DataPoints
            Get
                Return _dataPoints
            End Get
        End Property

        ''' <summary>
        ''' Holds the fail amount.
        ''' </summary>
        Private _failCount As Integer = 0

        ''' <summary>
        ''' Gets the fail count.
        ''' </summary>
        ''' <value>The fail count.</value>
        Public ReadOnly Property FailCount As Integer Implements IStateDataPointsViewModel.FailCount
            Get
                Return _failCount
            End Get
        End Property

        ''' <summary>
        ''' Holds the installing value.
        ''' </summary>
        Private _installingCount As Integer = 0

        ''' <summary>
        ''' Gets the installing count.
        ''' </summary>
        ''' <value>The installing count.</value>
        Public ReadOnly Property InstallingCount As Integer Implements IStateDataPointsViewModel.InstallingCount
            Get
                Return _installingCount
            End Get
        End Property

        ''' <summary>
        ''' Holds the success value.
        ''' </summary>
        Private _successCount As Integer = 0

        ''' <summary>
        ''' Gets the success count.
        ''' </summary>
        ''' <value>The success count.</value>
        Public ReadOnly Property SuccessCount As Integer Implements IStateDataPointsViewModel.SuccessCount
            Get
                Return _successCount
            End Get
        End Property

        ''' <summary>
        ''' Holds the number of warnings.
        ''' </summary>
        Private _warningCount As Integer = 0

        ''' <summary>
        ''' Gets the warning count.
        ''' </summary>
        ''' <value>The warning count.</value>
        Public ReadOnly Property WarningCount As Integer Implements IStateDataPointsViewModel.WarningCount
            Get
                Return _warningCount
            End Get
        End Property

        ''' <summary>
        ''' Gets the success percent calculated from fail, warning, success, installing counts.
        ''' </summary>
        ''' <value>The success percent.</value>
        Public ReadOnly Property SuccessPercent As Integer Implements IStateDataPointsViewModel.SuccessPercent
            Get
                ' Returns 0 when every count is zero.
                Dim intProsentSuccess As Integer = 0
                Try
                    If HasData Then
                        ' Dividing Integers with / gives a Double, and Convert.ToInt32 rounds half
                        ' to even. For example, 3 of 8 gives 37.5, which becomes 38, and 1 of 8
                        ' gives 12.5, which becomes 12. The sum is Integer arithmetic, so a total
                        ' above Integer.MaxValue throws OverflowException.
                        intProsentSuccess = Convert.ToInt32(SuccessCount / (SuccessCount + FailCount + WarningCount + InstallingCount) * 100)
                    End If
                Catch ex As DivideByZeroException

                End Try

                Return intProsentSuccess
            End Get
        End Property

        ''' <summary>
        ''' Gets a value that defines if the instance has any data or not.
        ''' </summary>
        ''' <value><c>true</c> if this instance has data; otherwise, <c>false</c>.</value>
        Public ReadOnly Property HasData As Boolean Implements IStateDataPointsViewModel.HasData
            Get
                ' Uses the same four-count sum as SuccessPercent, so the two stay consistent about
                ' when there is data.
                Return (SuccessCount + FailCount + WarningCount + InstallingCount) <> 0
            End Get
        End Property

#Region "DataPointClickedCommand"

        ''' <summary>
        ''' The data point clicked command.<para/>
        ''' Calls <see cref="OnDataPointClicked(String)"/> with the clicked element as parameter.
        ''' </summary>
        Private _dataPointClickedCommand As New RelayCommand(AddressOf DataPointClickedAction)

        ''' <summary>
        ''' Gets the data point clicked command.
        ''' </summary>
        ''' <value>The data point clicked command.</value>
        Public ReadOnly Property DataPointClickedCommand() As ICommand Implements IStateDataPointsViewModel.DataPointClickedCommand
            Get
                Return _dataPointClickedCommand
            End Get
        End Property

        ''' <summary>
        ''' Executes the data point clicked action.
        ''' </summary>
        ''' <param name="param">The param as state name.</param>
        Private Sub DataPointClickedAction(ByVal param As Object)
            ' A null command parameter is raised as String.Empty, so this command never passes
            ' Nothing on to subscribers.
            If param IsNot Nothing Then
                OnDataPointClicked(param.ToString)
            Else
                OnDataPointClicked(String.Empty)
            End If
        End Sub

#End Region

#End Region

#Region "Constructor"

        ''' <summary>
        ''' Initializes a new instance of <see cref="StateDataPointsViewModel" />
        ''' </summary>
        ''' <param name="failCount">The fail count.</param>
        ''' <param name="warningCount">The warning count.</param>
        ''' <param name="successCount">The success count.</param>
        ''' <param name="installingCount">The installing count.</param>
        Public Sub New(Optional failCount As Integer = 0, Optional warningCount As Integer = 0, Optional successCount As Integer = 0, Optional installingCount As Integer = 0)

            ' The fields and the data points below take the same arguments, so the counts and the
            ' displayed values always agree.
            Me._failCount = failCount
            Me._warningCount = warningCount
            Me._successCount = successCount
            Me._installingCount = installingCount

            ' The order is fixed as Fail, Warning, Success, Installing. Each State is one of the
            ' constants above, and those names are what a clicked point can send back as its state
            ' name.
            Me._dataPoints = New ObservableCollection(Of IStateDataPoint) From {
                New StateDataPoint() With {.State = Fail, .Value = failCount},
                New StateDataPoint() With {.State = Warning, .Value = warningCount},
                New StateDataPoint() With {.State = Success, .Value = successCount},
                New StateDataPoint() With {.State = Installing, .Value = installingCount}
            }

        End Sub

#End Region

#Region "Events"

        ''' <summary>
        ''' Defines the DataPointClicked event.
        ''' </summary>
        Public Event DataPointClicked As EventHandler(Of StateDataPointClickedEventArgs) Implements IStateDataPointsViewModel.DataPointClicked

        ''' <summary>
        ''' Calls the DataPointClicked event if there are any subscribers.
        ''' </summary>
        Protected Sub OnDataPointClicked(ByVal StateName As String)
            ' With no subscribers, RaiseEvent does nothing.
            RaiseEvent DataPointClicked(Me, New StateDataPointClickedEventArgs(StateName))
        End Sub

#End Region

#Region "Overrides"

        ''' <summary>
        ''' Determines whether the specified <see cref="System.Object" />, is equal to this instance.
        ''' </summary>
        ''' <param name="obj">The <see cref="System.Object" /> to compare with this instance.</param>
        ''' <returns><c>true</c> if the specified <see cref="System.Object" /> is equal to this instance; otherwise, <c>false</c>.</returns>
        Public Overrides Function Equals(obj As Object) As Boolean
            ' Anything that is not an IStateDataPointsViewModel is unequal, Nothing included.
            Return If(TypeOf obj IsNot IStateDataPointsViewModel, False, Equals(DirectCast(obj, IStateDataPointsViewModel)))
        End Function

        ''' <summary>
        ''' Determines whether the specified data points view model, is equal to this instance.
        ''' </summary>
        ''' <param name="other">The data points view model.</param>
        ''' <returns><c>true</c> if the specified data points view model is equal to this instance; otherwise, <c>false</c>.</returns>
        Public Overloads Function Equals(other As IStateDataPointsViewModel) As Boolean Implements IEquatable(Of IStateDataPointsViewModel).Equals
            ' Equality looks only at the four counts. Two separate instances with the same counts
            ' are equal, whatever their data points or subscribers.
            Return SuccessCount = other.SuccessCount _
                AndAlso WarningCount = other.WarningCount _
                AndAlso FailCount = other.FailCount _
                AndAlso InstallingCount = other.InstallingCount
        End Function

#End Region

    End Class
End Namespace
