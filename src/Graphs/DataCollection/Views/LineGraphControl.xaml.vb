Imports System.Collections.Specialized
Imports System.Windows
Imports System.Windows.Controls
Imports IxbeDor.Graphs.DataCollection.ViewModels

Namespace Graphs.DataCollection.Views
Partial Public Class LineGraphControl
    Inherits UserControl


#Region " Public, Shared Properties "

    ''' <summary>
    ''' Changes run OnDataHoldersSourceChanged, which passes the new collection to the
    ''' LineGraphViewModel held in DataContext.
    ''' </summary>
    Public Shared ReadOnly DataHoldersSourceProperty As DependencyProperty =
        DependencyProperty.Register("DataHoldersSource",
                                    GetType(INotifyCollectionChanged),
                                    GetType(LineGraphControl),
                                    New PropertyMetadata(AddressOf OnDataHoldersSourceChanged))

#End Region ' Public, Shared Properties


#Region " Public Properties "

    ''' <summary>
    ''' The source of the DtoCollection of a certain period.
    ''' </summary>
    Public Property DataHoldersSource As INotifyCollectionChanged
        Get
            Return GetValue(DataHoldersSourceProperty)
        End Get
        Set(value As INotifyCollectionChanged)
            SetValue(DataHoldersSourceProperty, value)
        End Set
    End Property

#End Region ' Public Properties


#Region " Private, Shared Methods "

    ''' <summary>
    ''' When the DataHoldersSource changes this callback is triggered and the
    ''' observable collection is set over to the view model.
    ''' </summary>
    Private Shared Sub OnDataHoldersSourceChanged(sender As DependencyObject, e As DependencyPropertyChangedEventArgs)
        ' A Nothing value is ignored, so clearing the source leaves the view model with its
        ' previous collection.
        If TypeOf sender Is LineGraphControl AndAlso e.NewValue IsNot Nothing AndAlso TypeOf e.NewValue Is INotifyCollectionChanged Then
            ' DataContext must already be a LineGraphViewModel when the source is set. Otherwise
            ' the value is not forwarded and is not applied later when the DataContext changes.
            Dim localViewModel = CType(sender, LineGraphControl).DataContext
            If TypeOf localViewModel Is LineGraphViewModel Then
                CType(localViewModel, LineGraphViewModel).DataHolders = CType(e.NewValue, INotifyCollectionChanged)
            End If
        End If
    End Sub

#End Region ' Private, Shared Methods

    Public Sub New()
        InitializeComponent()
        
        'handle disposing the viewmodel
        AddHandler Unloaded, AddressOf OnUnloaded
        ' Unloaded or shutdown disposes the data context, whichever comes first; Unloaded can
        ' come more than once, so the view model's Dispose must tolerate repeated calls.
        AddHandler Dispatcher.ShutdownStarted, AddressOf OnDispatcherShutDownStarted
        
        ' Status MUST be set to HIDDEN to avoid an unexpected behavior!!!
        Visibility = Visibility.Hidden
        
    End Sub


#Region " Private Methods "

    ''' <summary>
    ''' When approaching the Dispatcher.ShutDown, first dispose the viewmodel.
    ''' </summary>
    Private Sub OnDispatcherShutDownStarted(sender As Object, e As EventArgs)
        DisposeDataContext()
        ' Removing the handler stops the dispatcher from keeping a reference to this control after
        ' shutdown.
        RemoveHandler Dispatcher.ShutdownStarted, AddressOf OnDispatcherShutDownStarted
    End Sub
    
    ''' <summary>
    ''' When the datatile is dismissed the datacontext should get disposed.
    ''' </summary>
    Private Sub OnUnloaded(sender As Object, e As EventArgs)
        DisposeDataContext()
        ' The view model is disposed already, so the dispatcher need not keep this control.
        RemoveHandler Dispatcher.ShutdownStarted, AddressOf OnDispatcherShutDownStarted
    End Sub
    
    ''' <summary>
    ''' When the datatile is dismissed the datacontext should get disposed.
    ''' </summary>
    Private Sub DisposeDataContext()
        ' DataContext is not cleared here, so the disposed view model stays bound to the control.
        If DataContext IsNot Nothing AndAlso TypeOf DataContext Is IDisposable Then
            CType(DataContext, IDisposable).Dispose()
        End If
    End Sub

#End Region ' Private Methods

End Class
End Namespace
