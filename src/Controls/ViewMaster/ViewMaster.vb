' Hosts a view chosen for a view model. Whenever ViewModel or ViewFinder changes, the content
' becomes a view that the finder provides for the view model's runtime type, with the view model
' as its DataContext, or Nothing if either property is Nothing. With Cached set, views are kept
' per view model and handed back instead of new ones. At design time no views are created.
Imports IxbeDor.Services.ViewFinder.Interfaces
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Controls

Namespace Controls.ViewMaster
    Public Class ViewMaster
        Inherits ContentControl

#Region "Properties"

        Public Shared ReadOnly ViewFinderProperty As DependencyProperty = DependencyProperty.Register("ViewFinder", GetType(IViewFinder(Of Type)), GetType(ViewMaster))
        Public Shared ReadOnly ViewModelProperty As DependencyProperty = DependencyProperty.Register("ViewModel", GetType(Object), GetType(ViewMaster))

        ''' <summary>
        ''' Defines for the viewmaster, if the views will be cached.
        ''' </summary>
        ''' <value><c>true</c> if cached views; otherwise, <c>false</c>.</value>
        Public Property Cached() As Boolean = False

        Private _itemViews As New Dictionary(Of Object, FrameworkElement)
        ''' <summary>
        ''' This field is Shared, so the design-mode answer is worked out once, by whichever
        ''' ViewMaster asks first, and then reused by every instance.
        ''' </summary>
        Private Shared _isDesignMode As Boolean? = Nothing

        ''' <summary>
        ''' Walks up the Parent chain from this control until an element reports design mode, or the
        ''' chain ends at Nothing or at a parent that is not a FrameworkElement.
        ''' </summary>
        Private ReadOnly Property DesignTime As Boolean
            Get
                If Not _isDesignMode.HasValue Then
                    Dim element As FrameworkElement = Me
                    Do

                        If DesignerProperties.GetIsInDesignMode(element) Then

                            _isDesignMode = True
                            Exit Do

                        ElseIf TypeOf element.Parent Is FrameworkElement Then

                            element = DirectCast(element.Parent, FrameworkElement)

                        Else

                            element = Nothing

                        End If
                    Loop While (element IsNot Nothing)

                    ' The loop only ever stores True, so a walk with no hit records False here,
                    ' and later calls skip the walk.
                    If Not _isDesignMode.HasValue Then
                        _isDesignMode = False
                    End If
                End If

                Return _isDesignMode.Value
            End Get
        End Property

        ''' <summary>
        ''' Holds the viewfinder.
        ''' </summary>
        ''' <value>The view finder.</value>
        Public Property ViewFinder() As IViewFinder(Of Type)
            Get
                Return DirectCast(GetValue(ViewFinderProperty), IViewFinder(Of Type))
            End Get
            Set(ByVal value As IViewFinder(Of Type))
                SetValue(ViewFinderProperty, value)
            End Set
        End Property

        ''' <summary>
        ''' Holds the view model.
        ''' </summary>
        ''' <value>The view model.</value>
        Public Property ViewModel() As Object
            Get
                Return GetValue(ViewModelProperty)
            End Get
            Set(ByVal value As Object)
                SetValue(ViewModelProperty, value)
            End Set
        End Property

#End Region

#Region "Overrides"

        ''' <summary>
        ''' Handles all Property changes. Views get changed here by setting the .Content property.
        ''' </summary>
        ''' <param name="e">The <see cref="DependencyPropertyChangedEventArgs" /> instance containing the event data.</param>
        Protected Overrides Sub OnPropertyChanged(e As DependencyPropertyChangedEventArgs)
            MyBase.OnPropertyChanged(e)

            ' OnPropertyChanged runs for every dependency property change, so the check below
            ' limits view swaps to the two properties that pick the view.
            If Not DesignTime Then
                If e.Property Is ViewModelProperty OrElse e.Property Is ViewFinderProperty Then
                    If ViewModel Is Nothing OrElse ViewFinder Is Nothing Then
                        Me.Content = Nothing
                    Else
                        Me.Content = CreateView(ViewModel)
                    End If
                End If
            End If

        End Sub

#End Region

#Region "Private methods"

        ''' <summary>
        ''' Creates the view based on the viewfinder.
        ''' </summary>
        ''' <param name="viewModel">The view model.</param>
        ''' <returns>The view.</returns>
        Protected Function CreateView(ByVal viewModel As Object) As FrameworkElement
            ' A cached view is reused as it is, but its DataContext is set again to this view
            ' model. That view model may be a different instance that compares equal as a
            ' dictionary key.
            If Me.Cached AndAlso _itemViews.ContainsKey(viewModel) Then
                _itemViews(viewModel).DataContext = viewModel

                Return _itemViews(viewModel)
            Else

                ' The finder is asked by the view model's runtime type, not by the instance.
                Dim view As FrameworkElement = ViewFinder.ProvideView(viewModel.[GetType]())
                view.DataContext = viewModel

                ' Cached is a plain property read at each call, so views made while it was False
                ' are never added. Entries are not removed here.
                If Me.Cached Then
                    _itemViews.Add(viewModel, view)
                End If

                Return view
            End If
        End Function

#End Region

    End Class
End Namespace
