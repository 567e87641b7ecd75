' Holds the state of a tab strip: its tab items, the selected tab, and a view finder that the tab
' control uses to resolve a view for each tab's content. Initial items are added while change
' notification is suppressed. Update forwards data to every tab.
Imports IxbeDor.Interfaces

Namespace Controls.TabControl.Classes
    Public Class TabControlViewModel
        Inherits ViewModelBase
        Implements Interfaces.ITabControlViewModel

#Region "Constructor"

        ''' <summary>
        ''' Children can be used here because field initializers run before the constructor body.
        ''' Without a factory, StandardViewFinderFactory supplies the view finder.
        ''' </summary>
        Public Sub New(Optional items As IEnumerable(Of Interfaces.ITabItem) = Nothing, Optional viewFinderFactory As Services.ViewFinder.Interfaces.IViewFinderFactory(Of Type) = Nothing)
            If items IsNot Nothing Then
                ' Suppression is switched on for the loop that loads the initial items and
                ' switched back off afterwards, so later additions notify as usual.
                Children.SuppressCollectionChanged = True
                For Each item In items
                    Children.Add(item, False)
                Next
                Children.SuppressCollectionChanged = False
            End If
            If viewFinderFactory IsNot Nothing Then
                _viewFinder = viewFinderFactory.Create()
            Else
                _viewFinder = New Services.ViewFinder.Classes.StandardViewFinderFactory().Create()
            End If
        End Sub

#End Region

#Region "Private variables"

        Private _children As New IxbeDor.Classes.BindableCollection(Of Interfaces.ITabItem)
        Private _viewFinder As Services.ViewFinder.Interfaces.IViewFinder(Of Type)
        Private _selectedItem As Interfaces.ITabItem

#End Region

#Region "Public properties"

        Public ReadOnly Property Children As IBindableCollection(Of Interfaces.ITabItem) Implements Interfaces.ITabControlViewModel.Children
            Get
                Return _children
            End Get
        End Property

        Public ReadOnly Property ViewFinder As Services.ViewFinder.Interfaces.IViewFinder(Of Type) Implements Interfaces.ITabControlViewModel.ViewFinder
            Get
                Return _viewFinder
            End Get
        End Property

        Public Property SelectedItem As Interfaces.ITabItem Implements Interfaces.ITabControlViewModel.SelectedItem
            Get
                Return _selectedItem
            End Get
            Set(value As Interfaces.ITabItem)
                SetProperty(_selectedItem, value, "SelectedItem")
            End Set
        End Property

        ''' <summary>
        ''' This is a ReadOnly auto-property with no initializer, so it stays Nothing unless a
        ''' subclass overrides it.
        ''' </summary>
        Protected Overridable ReadOnly Property ExtraHeaderContent As System.ComponentModel.INotifyPropertyChanged

#End Region

        ''' <summary>
        ''' Nothing data is ignored here. Otherwise each tab receives the same object, in Children
        ''' order.
        ''' </summary>
        Public Sub Update(data As Object) Implements Interfaces.ITabControlViewModel.Update
            If data IsNot Nothing Then
                For Each child In Children
                    child.Update(data)
                Next
            End If
        End Sub
    End Class
End Namespace
