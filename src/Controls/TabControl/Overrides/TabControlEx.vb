' Extends TabControl so that it keeps one ContentPresenter per visited tab inside the template's
' PART_ItemsHolder panel and switches their visibility, so each tab's view remains in the panel
' across selection changes. A view comes from the ViewFinder, based on the type of the ITabItem's
' Content, and gets that content as its DataContext. Presenters are created lazily for the
' selected tab and removed when their items leave the collection. Visibility is recomputed after
' the template is applied, after containers are generated, and after collection and selection
' changes.
Imports System.Windows
Imports System.Windows.Controls

Namespace Controls.TabControl.Overrides
    <TemplatePart(Name:="PART_ItemsHolder", Type:=GetType(Panel))>
    Friend Class TabControlEx : Inherits System.Windows.Controls.TabControl

#Region "ViewFinder DP"

        Public Shared ReadOnly ViewFinderProperty As DependencyProperty = DependencyProperty.Register("ViewFinder", GetType(IxbeDor.Services.ViewFinder.Interfaces.IViewFinder(Of Type)), GetType(TabControlEx))

        Public Property ViewFinder As IxbeDor.Services.ViewFinder.Interfaces.IViewFinder(Of Type)
            Get
                Return GetValue(ViewFinderProperty)
            End Get
            Set(value As IxbeDor.Services.ViewFinder.Interfaces.IViewFinder(Of Type))
                SetValue(ViewFinderProperty, value)
            End Set
        End Property

#End Region

#Region "Content control related logic"

        Private itemsHolderPanel As Panel

        Public Sub New()
            ' UpdateSelectedItem needs generated containers. The handler waits for the first
            ' completed generation and then unsubscribes itself.
            AddHandler Me.ItemContainerGenerator.StatusChanged, AddressOf ItemContainerGeneratorStatusChanged
        End Sub

        Private Sub ItemContainerGeneratorStatusChanged(sender As Object, e As EventArgs)
            If Me.ItemContainerGenerator.Status = System.Windows.Controls.Primitives.GeneratorStatus.ContainersGenerated Then
                RemoveHandler Me.ItemContainerGenerator.StatusChanged, AddressOf ItemContainerGeneratorStatusChanged
                UpdateSelectedItem()
            End If
        End Sub

        ''' <summary>
        ''' Every generated container is a CustomTabItem, so each tab exposes HasLeftSibling and
        ''' HasRightSibling.
        ''' </summary>
        Protected Overrides Function GetContainerForItemOverride() As DependencyObject
            Return New CustomTabItem()
        End Function

        ''' <summary>
        ''' An item that is already a CustomTabItem serves as its own container. Any other item,
        ''' including a plain TabItem, gets a new container.
        ''' </summary>
        Protected Overrides Function IsItemItsOwnContainerOverride(item As Object) As Boolean
            Return TypeOf item Is CustomTabItem
        End Function

        Public Overrides Sub OnApplyTemplate()
            MyBase.OnApplyTemplate()
            ' If the template has no Panel named PART_ItemsHolder, TryCast leaves the field
            ' Nothing, and UpdateSelectedItem, OnItemsChanged and FindChildContentPresenter then
            ' do nothing.
            itemsHolderPanel = TryCast(GetTemplateChild("PART_ItemsHolder"), Panel)
            UpdateSelectedItem()
        End Sub

        Protected Overrides Sub OnItemsChanged(e As Specialized.NotifyCollectionChangedEventArgs)
            MyBase.OnItemsChanged(e)

            If itemsHolderPanel Is Nothing Then Return

            Select Case e.Action
                Case Specialized.NotifyCollectionChangedAction.Reset
                    ' Reset drops every presenter, and later UpdateSelectedItem calls, such as on
                    ' selection change, create new ones.
                    itemsHolderPanel.Children.Clear()

                Case Specialized.NotifyCollectionChangedAction.Add, Specialized.NotifyCollectionChangedAction.Remove
                    ' OldItems is Nothing for Add, so only Remove drops presenters. Because
                    ' presenters are matched by content, removing a tab also drops a presenter
                    ' shared with another tab. Both actions then refresh visibility.
                    If e.OldItems IsNot Nothing Then
                        For Each item In e.OldItems
                            Dim cp = FindChildContentPresenter(item)
                            If cp IsNot Nothing Then
                                itemsHolderPanel.Children.Remove(cp)
                            End If
                        Next
                    End If

                    UpdateSelectedItem()

                Case Specialized.NotifyCollectionChangedAction.Replace
                    Throw New NotImplementedException("Replace not implemented yet")
            End Select
        End Sub

        ''' <summary>
        ''' Makes sure a presenter exists for the selected container, then shows only the presenters
        ''' whose tagged TabItem is selected. Example: after tabs A and B have been visited with B
        ''' selected, A's presenter is collapsed and B's is visible.
        ''' </summary>
        Private Sub UpdateSelectedItem()
            If itemsHolderPanel Is Nothing Then Return
            Dim TargetItem As System.Windows.Controls.TabItem = GetSelectedTabItem()
            If TargetItem IsNot Nothing Then Me.CreateChildContentPresenter(TargetItem)

            For Each presenter In itemsHolderPanel.Children.Cast(Of ContentPresenter)()
                presenter.Visibility = If((TryCast(presenter.Tag, System.Windows.Controls.TabItem)).IsSelected, System.Windows.Visibility.Visible, System.Windows.Visibility.Collapsed)
            Next
        End Sub

        ''' <summary>
        ''' If a presenter for the same content already exists, that one is returned. item must be a
        ''' TabItem because of the DirectCast, and its Content holds the ITabItem data. A tab
        ''' without content gets a presenter whose Content is Nothing.
        ''' </summary>
        Private Function CreateChildContentPresenter(item As Object) As ContentPresenter
            If item Is Nothing Then Return Nothing

            Dim cp = FindChildContentPresenter(item)

            If cp IsNot Nothing Then Return cp

            Dim contentView As FrameworkElement = Nothing
            Dim tab As Interfaces.ITabItem = TryCast(DirectCast(item, System.Windows.Controls.TabItem).Content, Interfaces.ITabItem)
            If tab IsNot Nothing AndAlso tab.Content IsNot Nothing Then
                ' ViewFinder must be set before a tab with content is shown. The view is chosen by
                ' the runtime type of the content.
                contentView = ViewFinder.ProvideView(tab.Content.GetType())
                contentView.DataContext = tab.Content
            End If

            ' the actual child to be added.  cp.Tag is a reference to the TabItem
            cp = New ContentPresenter() With {
                .Content = contentView,
                .ContentTemplate = Me.SelectedContentTemplate,
                .ContentTemplateSelector = Me.SelectedContentTemplateSelector,
                .ContentStringFormat = Me.SelectedContentStringFormat,
                .DataContext = contentView?.DataContext,
                .Visibility = System.Windows.Visibility.Collapsed,
                .Tag = If(TypeOf item Is System.Windows.Controls.TabItem, item, Me.ItemContainerGenerator.ContainerFromItem(item))
                }
            ' The presenter is added collapsed, and UpdateSelectedItem sets its visibility right
            ' after this call.
            itemsHolderPanel.Children.Add(cp)

            Return cp
        End Function

        ''' <summary>
        ''' For a TabItem, or the ITabItem data item it holds, the match uses the ITabItem's Content.
        ''' Presenters match by reference on their view's DataContext, so tabs sharing one content
        ''' object share a presenter.
        ''' </summary>
        Private Function FindChildContentPresenter(data As Object) As ContentPresenter
            If TypeOf data Is System.Windows.Controls.TabItem Then
                data = DirectCast(data, System.Windows.Controls.TabItem).Content
            End If
            If TypeOf data Is Interfaces.ITabItem Then data = DirectCast(data, Interfaces.ITabItem).Content

            If data Is Nothing Then Return Nothing

            If itemsHolderPanel Is Nothing Then Return Nothing

            For Each presenter In itemsHolderPanel.Children.Cast(Of ContentPresenter)()
                If CType(presenter.Content, FrameworkElement)?.DataContext Is data Then Return presenter
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' Returns SelectedItem itself when it is a TabItem. Otherwise it returns the container at
        ''' SelectedIndex, which is Nothing when there is no selection or the container hasn't been
        ''' generated yet.
        ''' </summary>
        Protected Function GetSelectedTabItem() As System.Windows.Controls.TabItem
            Dim currentItem As Object = Me.SelectedItem

            If currentItem Is Nothing Then Return Nothing
            Return If(TryCast(currentItem, System.Windows.Controls.TabItem), TryCast(Me.ItemContainerGenerator.ContainerFromIndex(SelectedIndex), System.Windows.Controls.TabItem))
        End Function
#End Region

#Region "Selection changed logic"

        ''' <summary>
        ''' Awaiting an empty delegate at ContextIdle priority postpones the base selection handling
        ''' and the presenter refresh until the dispatcher has finished higher-priority work such as
        ''' layout and bindings. Because this is an Async Sub, WPF gets control back before the base
        ''' call runs.
        ''' </summary>
        Protected Overrides Async Sub OnSelectionChanged(e As SelectionChangedEventArgs)
            Await System.Windows.Application.Current.Dispatcher.BeginInvoke(System.Windows.Threading.DispatcherPriority.ContextIdle, Sub()
                                                                                                                                    End Sub)
            MyBase.OnSelectionChanged(e)
            UpdateSelectedItem()
        End Sub

#End Region
    End Class
End Namespace
