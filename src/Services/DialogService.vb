' Maps view models to views and shows them as modal message boxes, modal dialogs or modeless
' windows for MVVM code. A host window is bound through the AssociatedService attached property,
' which calls SetView; later dialogs take their owner by walking up from _view, and that window's
' Closing event clears the binding again. View lookup tries DataTemplates attached to _view first,
' then the shared Types map filled by the static constructor and RegisterType, then registered
' base types found assignable and cached in SecondaryTypes, with a red placeholder text as the
' last resort. Views that are not windows themselves are wrapped in DevExpress dialog windows or
' DXWindow hosts, and view models implementing IWindowClosingValidator can veto closing.
Imports DevExpress.Xpf.Core
Imports System.Collections.Concurrent
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Controls
Imports DevExpress.Mvvm
Imports IxbeDor.Classes
Imports IxbeDor.Controls.ComboBoxSelector.Interfaces
Imports IxbeDor.Controls.TreeSelector.Classes
Imports IxbeDor.DialogService.Templates
Imports IxbeDor.Services
Imports IxbeDor.Services.DialogServiceTemplates
Imports IxbeDor.Services.Interfaces

Namespace Services
    <Obsolete("Use WindowService instead")> _
    Public Class DialogService
        Implements IDialogService

#Region "Attached Properties"
        ''' <summary>
        ''' Setting this on an element in XAML runs OnAssociatedServiceChanged, which hands the
        ''' element's enclosing window to the assigned service.
        ''' </summary>
        Public Shared ReadOnly AssociatedServiceProperty As DependencyProperty = _
                                   DependencyProperty.RegisterAttached("AssociatedService", GetType(IDialogService), GetType(DialogService), New FrameworkPropertyMetadata(New PropertyChangedCallback(AddressOf OnAssociatedServiceChanged)))

        ''' <summary>
        ''' Holds the DataTemplates that CreateView searches on the current _view before it falls
        ''' back to the registered type maps.
        ''' </summary>
        Public Shared ReadOnly DialogServiceTemplatesProperty As DependencyProperty = _
                           DependencyProperty.RegisterAttached("DeialogServiceTemplates", GetType(List(Of DataTemplate)), GetType(DialogService), New FrameworkPropertyMetadata(Nothing))

        Public Shared Sub SetAssociatedService(element As UIElement, value As IDialogService)
            element.SetValue(AssociatedServiceProperty, value)
        End Sub
        Public Shared Function GetAssociatedService(element As UIElement) As IDialogService
            Return CType(element.GetValue(AssociatedServiceProperty), IDialogService)
        End Function
        ''' <summary>
        ''' Binds only when both a service and a parent Window exist; if the element is not yet
        ''' inside a window when the value changes, SetView is not called and this callback does not
        ''' retry.
        ''' </summary>
        Public Shared Sub OnAssociatedServiceChanged(d As DependencyObject, e As DependencyPropertyChangedEventArgs)
            Dim associatedService = TryCast(e.NewValue, IDialogService)
            Dim win = HelperFunctions.TryFindParent(Of Window)(d, True)

            If associatedService IsNot Nothing AndAlso win IsNot Nothing Then
                associatedService.SetView(win)
            End If
        End Sub

        ''' <summary>
        ''' Each element gets its own list on first read, so templates added in XAML stay with it.
        ''' </summary>
        Public Shared Function GetDialogServiceTemplates(element As UIElement) As List(Of DataTemplate)
            Dim templates = DirectCast(element.GetValue(DialogServiceTemplatesProperty), List(Of DataTemplate))
            If templates Is Nothing Then templates = New List(Of DataTemplate) : element.SetValue(DialogServiceTemplatesProperty, templates)
            Return templates
        End Function

        Public Shared Sub SetDialogServiceTemplates(element As UIElement, value As List(Of DataTemplate))
            element.SetValue(DialogServiceTemplatesProperty, value)
        End Sub

#End Region

#Region "Constructor"

        ''' <summary>
        ''' Runs once before any member of the class is used, so the four built-in view model to
        ''' view pairs exist before RegisterType or CreateView touch Types. It also makes
        ''' MessageBoxLocalizer the active localizer for DevExpress message box strings, which
        ''' affects every DXMessageBox in the process.
        ''' </summary>
        Shared Sub New()
            Types = New ConcurrentDictionary(Of Type, Type)
            SecondaryTypes = New ConcurrentDictionary(Of Type, Type)
            Types.TryAdd(GetType(CredentialsDialogViewModel), GetType(CredentialsDialog))
            Types.TryAdd(GetType(Controls.TreeSelector.Classes.TreeSelectorViewModel), GetType(Controls.TreeSelector.TreeSelector))
            Types.TryAdd(GetType(ComboBoxDialogViewModel), GetType(ComboBoxDialog))
            ' An interface key never matches the exact lookup in CreateView, which uses the
            ' concrete view model type; it is reached only through the assignable-type scan.
            Types.TryAdd(GetType(IComboBoxSelectorViewModel), GetType(Controls.ComboBoxSelector.ComboBoxSelector))
            DevExpress.Utils.Localization.XtraLocalizer(Of DXMessageBoxStringId).Active = New MessageBoxLocalizer
        End Sub

#End Region

#Region "Properties"

        ''' <summary>
        ''' Shared by all instances: exact view model type to view type. The concurrent dictionary
        ''' allows registrations and lookups from several threads.
        ''' </summary>
        Private Shared Property Types As ConcurrentDictionary(Of Type, Type)
        ''' <summary>
        ''' Cache from a concrete view model type to the registered key it was found assignable to,
        ''' so the scan in CreateView runs once per view model type.
        ''' </summary>
        Private Shared Property SecondaryTypes As ConcurrentDictionary(Of Type, Type)

        ''' <summary>
        ''' Element that dialogs take their owner from and whose templates CreateView searches;
        ''' Nothing means dialogs open without an owner and only the type maps are used.
        ''' </summary>
        Private _view As UIElement


#End Region

#Region "Methods"

        ''' <summary>
        ''' Registration is global for the process; a second registration for the same view model
        ''' type throws instead of replacing the view.
        ''' </summary>
        Public Shared Sub RegisterType(Of TViewModel, TView As UIElement)()
            If Not Types.TryAdd(GetType(TViewModel), GetType(TView)) Then
                Throw New ArgumentException("Type {0} has already be registered.", GetType(TViewModel).Name)
            End If
        End Sub

        ''' <summary>
        ''' Added by SetView of this service, so the service is Me. The view is cleared only if
        ''' this window is still the service's current view.
        ''' </summary>
        Private Sub ViewClosing_Handler(ByVal sender As Object, ByVal e As EventArgs)
            Dim win = CType(sender, Window)
            If _view Is win Then
                ClearView()
            End If
            ' Removed on every Closing, whether or not this window was still the current view.
            RemoveHandler win.Closing, AddressOf ViewClosing_Handler
        End Sub
#End Region
#Region "IDialogService Implementation"

        Public Sub SetView(ByVal window As System.Windows.Window) _
          Implements IDialogService.SetView
            ' Unhooks the previous window so it stops calling back into this service.
            If (_view IsNot Nothing) AndAlso TypeOf _view Is Window Then
                RemoveHandler DirectCast(_view, Window).Closing, AddressOf ViewClosing_Handler
            End If
            _view = window
            If window IsNot Nothing Then
                ' Removing before adding keeps a single subscription when the same window is set
                ' twice, since RemoveHandler for a delegate that is not attached does nothing.
                RemoveHandler window.Closing, AddressOf ViewClosing_Handler
                AddHandler window.Closing, AddressOf ViewClosing_Handler
            End If
        End Sub

        Public Sub ClearView() _
           Implements IDialogService.ClearView
            ' After this, dialogs open without an owner and CreateView skips template lookup.
            _view = Nothing
        End Sub

        ''' <summary>
        ''' Results outside the four mapped values, such as MessageBoxResult.None, become Cancel.
        ''' </summary>
        Private Function MessageBoxResultToDialogResult(ByVal result As MessageBoxResult) As IDialogService.DialogResult
            Select Case result
                Case MessageBoxResult.Cancel
                    Return IDialogService.DialogResult.Cancel
                Case MessageBoxResult.No
                    Return IDialogService.DialogResult.No
                Case MessageBoxResult.OK
                    Return IDialogService.DialogResult.Ok
                Case MessageBoxResult.Yes
                    Return IDialogService.DialogResult.Yes
                Case Else
                    Return IDialogService.DialogResult.Cancel
            End Select
        End Function

        ''' <summary>
        ''' Anything unmapped falls back to Cancel, mirroring the reverse conversion.
        ''' </summary>
        Private Function DialogResultToMessageBoxResult(result As IDialogService.DialogResult) As MessageBoxResult
            Select Case result
                Case IDialogService.DialogResult.Cancel
                    Return MessageBoxResult.Cancel
                Case IDialogService.DialogResult.No
                    Return MessageBoxResult.No
                Case IDialogService.DialogResult.Ok
                    Return MessageBoxResult.OK
                Case IDialogService.DialogResult.Yes
                    Return MessageBoxResult.Yes
                Case Else
                    Return MessageBoxResult.Cancel
            End Select
        End Function

        ''' <summary>
        ''' A DialogButtons value with no case leaves result at the enum default,
        ''' MessageBoxButton.OK.
        ''' </summary>
        Private Function DialogButtonToMessageBoxButton(buttons As IDialogService.DialogButtons) As MessageBoxButton
            Dim result As MessageBoxButton
            Select Case buttons
                Case IDialogService.DialogButtons.Ok
                    result = MessageBoxButton.OK
                Case IDialogService.DialogButtons.OkCancel
                    result = MessageBoxButton.OKCancel
                Case IDialogService.DialogButtons.YesNo
                    result = MessageBoxButton.YesNo
                Case IDialogService.DialogButtons.YesNoCancel
                    result = MessageBoxButton.YesNoCancel
            End Select
            Return result
        End Function

        ''' <summary>
        ''' An explicit UseWin8Style argument wins; when it is Nothing, the instance's UseWinUI
        ''' picks WinUIMessageBox or DXMessageBox. The owner is the window enclosing _view.
        ''' </summary>
        Public Function ShowDialog(ByVal message As String, ByVal title As String, ByVal buttons As IDialogService.DialogButtons, Optional UseWin8Style As Boolean? = Nothing) As IDialogService.DialogResult _
            Implements IDialogService.ShowDialog
            Dim messageBoxButtons As MessageBoxButton

            messageBoxButtons = Me.DialogButtonToMessageBoxButton(buttons)
            Dim result As MessageBoxResult
            Dim winMessage As Boolean = UseWin8Style.GetValueOrDefault(UseWinUI)

            If (winMessage) Then
                result = DevExpress.Xpf.WindowsUI.WinUIMessageBox.Show(HelperFunctions.TryFindParent(Of Window)(_view, True), message, title, messageBoxButtons)
            Else
                result = DevExpress.Xpf.Core.DXMessageBox.Show(HelperFunctions.TryFindParent(Of Window)(_view, True), message, title, messageBoxButtons)
            End If

            Return Me.MessageBoxResultToDialogResult(result)
        End Function

        ''' <summary>
        ''' Same as the overload above, but passes the requested default button, converted by
        ''' DialogResultToMessageBoxResult, and no icon.
        ''' </summary>
        Public Function ShowDialog(ByVal message As String, ByVal title As String, ByVal buttons As IDialogService.DialogButtons, ByVal defaultResult As IDialogService.DialogResult, Optional UseWin8Style As Boolean? = Nothing) As IDialogService.DialogResult _
            Implements IDialogService.ShowDialog
            Dim messageBoxButtons As MessageBoxButton
            Dim defaultMessageBoxResult As MessageBoxResult

            messageBoxButtons = Me.DialogButtonToMessageBoxButton(buttons)
            defaultMessageBoxResult = Me.DialogResultToMessageBoxResult(defaultResult)
            Dim result As MessageBoxResult
            Dim winMessage As Boolean = UseWin8Style.GetValueOrDefault(UseWinUI)

            If winMessage Then
                result = DevExpress.Xpf.WindowsUI.WinUIMessageBox.Show(HelperFunctions.TryFindParent(Of Window)(_view, True), message, title, messageBoxButtons, MessageBoxImage.None, defaultMessageBoxResult)
            Else
                result = DevExpress.Xpf.Core.DXMessageBox.Show(HelperFunctions.TryFindParent(Of Window)(_view, True), message, title, messageBoxButtons, MessageBoxImage.None, defaultMessageBoxResult)
            End If

            Return Me.MessageBoxResultToDialogResult(result)
        End Function

        ''' <summary>
        ''' Builds DevExpress UICommands for the button set, shows the view model through the
        ''' command overload, and reads the chosen command's Tag back as a MessageBoxResult.
        ''' Example: YesNo yields Yes and No commands; choosing No ends as DialogResult.No, while a
        ''' Nothing command gives None and then Cancel.
        ''' </summary>
        Public Function ShowDialog(ByVal title As String, ByVal buttons As IDialogService.DialogButtons, ByVal viewModel As Object, Optional UseWin8Style As Boolean? = Nothing) As IDialogService.DialogResult _
            Implements IDialogService.ShowDialog
            Dim dialogCommands As IEnumerable(Of DevExpress.Mvvm.UICommand) = UICommand.GenerateFromMessageBoxButton(Me.DialogButtonToMessageBoxButton(buttons), New DevExpress.Xpf.Core.DXDialogWindowMessageBoxButtonLocalizer, Nothing, Nothing)
            Return MessageBoxResultToDialogResult(Me.GetResult(ShowDialog(dialogCommands, title, viewModel, UseWin8Style)))
        End Function

        ''' <summary>
        ''' A view that is already a Window is shown as is and dialogCommands are ignored; its
        ''' nullable DialogResult goes into a fresh UICommand's Tag: True gives OK, False Cancel, no
        ''' value None. Other views are hosted in a new DevExpress dialog window that shows the
        ''' commands as buttons and returns the command it ends with.
        ''' </summary>
        Public Function ShowDialog(dialogCommands As IEnumerable(Of UICommand), title As String, viewModel As Object, Optional UseWin8Style As Boolean? = Nothing) As DevExpress.Mvvm.UICommand _
            Implements IDialogService.ShowDialog

            Dim view = CreateView(viewModel)
            InitializeView(view, viewModel)
            ' Same precedence as GetValueOrDefault in the message box overloads: an explicit
            ' argument overrides UseWinUI.
            Dim winMessage As Boolean = UseWinUI
            If UseWin8Style.HasValue Then winMessage = UseWin8Style.Value
            Dim win = TryCast(view, Window)
            Dim res As UICommand

            If win IsNot Nothing Then
                If _view IsNot Nothing Then
                    win.Owner = HelperFunctions.TryFindParent(Of Window)(_view, True)
                End If
                Dim result = win.ShowDialog
                res = New UICommand()
                If Not result.HasValue Then
                    res.Tag = MessageBoxResult.None
                ElseIf CBool(result) Then
                    res.Tag = MessageBoxResult.OK
                Else
                    res.Tag = MessageBoxResult.Cancel
                End If
            Else
                Dim newwin As DevExpress.Xpf.Core.DXDialogWindow

                ' Both variants get the MetropolisDark theme; only the plain dialog window is also
                ' made iconless and non-resizable.
                If winMessage Then
                    newwin = New DevExpress.Xpf.WindowsUI.WinUIDialogWindow
                    ThemeManager.SetThemeName(newwin, "MetropolisDark")
                Else
                    newwin = New DevExpress.Xpf.Core.DXDialogWindow
                    ThemeManager.SetThemeName(newwin, "MetropolisDark")
                    newwin.ShowIcon = False
                    newwin.ResizeMode = ResizeMode.NoResize
                    newwin.ResizeBorderThickness = New Thickness(0)
                End If

                newwin.Content = view
                newwin.Title = title
                ' Sizes to the view's content, with a floor of 200 device-independent units of
                ' width.
                newwin.SizeToContent = SizeToContent.WidthAndHeight
                newwin.MinWidth = 200
                If _view IsNot Nothing Then
                    newwin.Owner = HelperFunctions.TryFindParent(Of Window)(_view, True)
                End If
                If dialogCommands IsNot Nothing Then
                    newwin.CommandsSource = dialogCommands
                End If
                ' WindowClosingHandler finds the validator through the view's DataContext, set by
                ' InitializeView, since this host window sets none of its own. WindowClosedHandler
                ' removes both handlers again.
                If TypeOf (viewModel) Is IWindowClosingValidator Then
                    AddHandler newwin.Closing, AddressOf WindowClosingHandler
                    AddHandler newwin.Closed, AddressOf WindowClosedHandler
                End If

                ' Lets the WPF window receive keyboard input when it is opened from a Windows
                ' Forms host.
                System.Windows.Forms.Integration.ElementHost.EnableModelessKeyboardInterop(newwin)
                res = newwin.ShowDialogWindow
            End If

            Return res
        End Function

        ''' <summary>
        ''' Same flow as the command overload, except the buttons come from the view model's own
        ''' UICommands list.
        ''' </summary>
        Public Function ShowDialog(title As String, ByVal viewModel As IPredefinedButtonsDialogViewModel, Optional ByVal UseWin8Style As Boolean? = Nothing) As UICommand Implements IDialogService.ShowDialog
            Dim view = CreateView(viewModel)
            InitializeView(view, viewModel)
            Dim winMessage As Boolean = UseWinUI
            If UseWin8Style.HasValue Then winMessage = UseWin8Style.Value
            Dim win = TryCast(view, Window)
            Dim res As UICommand

            If win IsNot Nothing Then
                If _view IsNot Nothing Then
                    win.Owner = HelperFunctions.TryFindParent(Of Window)(_view, True)
                End If
                Dim result = win.ShowDialog
                res = New UICommand()
                If Not result.HasValue Then
                    res.Tag = MessageBoxResult.None
                ElseIf CBool(result) Then
                    res.Tag = MessageBoxResult.OK
                Else
                    res.Tag = MessageBoxResult.Cancel
                End If

            Else
                Dim newwin As DevExpress.Xpf.Core.DXDialogWindow

                If winMessage Then
                    newwin = New DevExpress.Xpf.WindowsUI.WinUIDialogWindow
                    ThemeManager.SetThemeName(newwin, "MetropolisDark")
                Else
                    newwin = New DevExpress.Xpf.Core.DXDialogWindow
                    ThemeManager.SetThemeName(newwin, "MetropolisDark")
                    newwin.ShowIcon = False
                    newwin.ResizeMode = ResizeMode.NoResize
                    newwin.ResizeBorderThickness = New Thickness(0)
                End If

                newwin.Content = view
                newwin.Title = title
                newwin.SizeToContent = SizeToContent.WidthAndHeight
                newwin.MinWidth = 200
                If _view IsNot Nothing Then
                    newwin.Owner = HelperFunctions.TryFindParent(Of Window)(_view, True)
                End If
                ' Without UICommands the dialog window is shown with no commands source.
                If viewModel.UICommands IsNot Nothing Then
                    newwin.CommandsSource = viewModel.UICommands
                End If
                If TypeOf (viewModel) Is IWindowClosingValidator Then
                    AddHandler newwin.Closing, AddressOf WindowClosingHandler
                    AddHandler newwin.Closed, AddressOf WindowClosedHandler
                End If

                System.Windows.Forms.Integration.ElementHost.EnableModelessKeyboardInterop(newwin)
                res = newwin.ShowDialogWindow
            End If

            Return res
        End Function

        ''' <summary>
        ''' Opens a modeless window and returns at once. Only views that are not windows are wrapped
        ''' in a DXWindow, and title and canResize apply only to those wrapped views.
        ''' </summary>
        Public Sub OpenWindow(ByVal viewModel As Object, Optional ByVal title As String = Nothing, Optional canResize As Boolean = False) _
            Implements IDialogService.OpenWindow
            Dim view = CreateView(viewModel)
            InitializeView(view, viewModel)
            Dim win = TryCast(view, Window)
            If win Is Nothing Then
                win = New DXWindow With {
                    .ShowIcon = False,
                    .Content = view,
                    .SizeToContent = SizeToContent.WidthAndHeight,
                    .ResizeBorderThickness = New Thickness(0)
                    }
                If canResize Then
                    win.ResizeMode = ResizeMode.CanResize
                    ' Any FrameworkElement view, a ContentPresenter too. The extra 32 and 48
                    ' leave room for the window frame: a view with MinWidth 300 gives a window
                    ' MinWidth of 332.
                    win.MinWidth = DirectCast(view, FrameworkElement).MinWidth + 32
                    ' The frame allowance of 48 added to the height works the same way: a view
                    ' with MinHeight 200 gives a window MinHeight of 248.
                    win.MinHeight = DirectCast(view, FrameworkElement).MinHeight + 48
                End If
                If title IsNot Nothing Then
                    win.Title = title
                End If
                ThemeManager.SetThemeName(win, "MetropolisDark")

            End If
            ' The owner is _view itself when it is a window, otherwise its enclosing window, so
            ' the new window stays above it.
            If _view IsNot Nothing Then
                Dim ownerWindow = TryCast(_view, Window)
                If ownerWindow IsNot Nothing Then
                    win.Owner = ownerWindow
                Else
                    win.Owner = HelperFunctions.TryFindParent(Of Window)(_view, True)
                End If

            End If
            If TypeOf (viewModel) Is IWindowClosingValidator Then
                AddHandler win.Closing, AddressOf WindowClosingHandler
                AddHandler win.Closed, AddressOf WindowClosedHandler
            End If

            System.Windows.Forms.Integration.ElementHost.EnableModelessKeyboardInterop(win)
            win.Show()
        End Sub

        'overload for MainWindowsViewModel through notifier to show TraceNotification window
        Public Sub OpenWindow(title As String, ByVal viewModel As Object, ByVal action As Action(Of Object, EventArgs)) Implements IDialogService.OpenWindow
            ' Same window setup as the first OpenWindow, without the resize option; the caller's
            ' action also runs when the window closes.
            Dim view = CreateView(viewModel)
            InitializeView(view, viewModel)
            Dim win = TryCast(view, Window)
            If win Is Nothing Then
                win = New DXWindow With {
                    .ShowIcon = False,
                    .Content = view,
                    .SizeToContent = SizeToContent.WidthAndHeight,
                    .ResizeBorderThickness = New Thickness(0)
                    }
                If title IsNot Nothing Then
                    win.Title = title
                End If
                ThemeManager.SetThemeName(win, "MetropolisDark")

            End If
            If _view IsNot Nothing Then
                Dim ownerWindow = TryCast(_view, Window)
                If ownerWindow IsNot Nothing Then
                    win.Owner = ownerWindow
                Else
                    win.Owner = HelperFunctions.TryFindParent(Of Window)(_view, True)
                End If

            End If
            ' The action is called on close for any view model. The lambda is not detached by
            ' WindowClosedHandler.
            AddHandler win.Closed, Sub(sender As Object, e As EventArgs) action(sender, e)
            If TypeOf (viewModel) Is IWindowClosingValidator Then
                AddHandler win.Closing, AddressOf WindowClosingHandler
                AddHandler win.Closed, AddressOf WindowClosedHandler
            End If

            System.Windows.Forms.Integration.ElementHost.EnableModelessKeyboardInterop(win)
            win.Show()
        End Sub

        ''' <summary>
        ''' Detaches both closing handlers once the window is gone, so the closed window no longer
        ''' holds delegates to this service.
        ''' </summary>
        Private Sub WindowClosedHandler(sender As Object, e As EventArgs)
            Dim w = DirectCast(sender, Window)
            RemoveHandler w.Closing, AddressOf WindowClosingHandler
            RemoveHandler w.Closed, AddressOf WindowClosedHandler
        End Sub

        ''' <summary>
        ''' Cancels the close only when the window's DataContext, or else that of the view it
        ''' wraps, is an IWindowClosingValidator whose CanClose returns False. Any other
        ''' DataContext, including Nothing, lets the window close.
        ''' </summary>
        Private Sub WindowClosingHandler(sender As Object, e As CancelEventArgs)

            Dim win = DirectCast(sender, Window)
            ' The window's own DataContext wins; a wrapped view's DataContext is used only when
            ' the window has none, as with the hosts created here.
            Dim viewModel = TryCast(If(win.DataContext, TryCast(win.Content, FrameworkElement)?.DataContext), IWindowClosingValidator)
            If viewModel IsNot Nothing AndAlso Not viewModel.CanClose() Then
                e.Cancel = True
            End If
        End Sub
#End Region

#Region "Methods"

        ''' <summary>
        ''' Used when no template or registration matches; shows the view model's type name in large
        ''' red text instead of throwing.
        ''' </summary>
        Private Function CreateFallbackView(ByVal viewModel As Object) As UIElement
            Return New ContentPresenter With {
                 .Content = New TextBlock With {
                     .Text = String.Format("View for {0} not found.", viewModel.GetType.Name),
                     .FontSize = 25,
                     .Foreground = New System.Windows.Media.SolidColorBrush(System.Windows.Media.Colors.Red),
                     .HorizontalAlignment = System.Windows.HorizontalAlignment.Center,
                     .VerticalAlignment = System.Windows.VerticalAlignment.Center
                 }
             }
        End Function
        ''' <summary>
        ''' A ContentPresenter from a matching DataTemplate needs both assignments: Content is what
        ''' the template renders, while DataContext serves bindings and WindowClosingHandler. A
        ''' created Window gets the view model as its DataContext too.
        ''' </summary>
        Protected Overridable Sub InitializeView(view As Object, viewModel As Object)
            Dim element = TryCast(view, FrameworkElement)
            If element IsNot Nothing Then
                element.DataContext = viewModel
            End If
            Dim presenter = TryCast(view, ContentPresenter)
            If presenter IsNot Nothing Then
                presenter.Content = viewModel
            End If
        End Sub

        ''' <summary>
        ''' Example: a class implementing IComboBoxSelectorViewModel misses the exact lookup,
        ''' matches the interface key in the scan, is cached in SecondaryTypes, and on later calls
        ''' goes straight to ComboBoxSelector.
        ''' </summary>
        Protected Overridable Function CreateView(viewModel As Object) As Object
            ' Template lookup needs _view, because the template list lives on that element; when
            ' _view is Nothing it is skipped.
            Dim matchingTemplate = If(_view Is Nothing, Nothing, GetDialogServiceTemplates(_view))?.FirstOrDefault(Function(template) Me.IsDataTemplateForObject(template, viewModel))

            If matchingTemplate IsNot Nothing Then
                Return New ContentPresenter With {
                    .ContentTemplate = matchingTemplate
                }
            End If

            Dim viewType As Type = Nothing
            Dim viewModelType As Type = viewModel.GetType
            Dim secondaryType As Type = Nothing

            If DialogService.Types.TryGetValue(viewModelType, viewType) Then
                ' Views are created through their parameterless constructors.
                Return Activator.CreateInstance(viewType)
            ElseIf DialogService.SecondaryTypes.TryGetValue(viewModelType, secondaryType) Then
                If DialogService.Types.TryGetValue(secondaryType, viewType) Then
                    Return Activator.CreateInstance(viewType)
                Else
                    Return Me.CreateFallbackView(viewModel)
                End If
            Else
                ' The first assignable key in enumeration order wins; ConcurrentDictionary does
                ' not define that order, which matters when a view model matches several
                ' registered base types.
                For Each key As Type In DialogService.Types.Keys
                    If key.IsAssignableFrom(viewModelType) Then
                        If DialogService.Types.TryGetValue(key, viewType) Then
                            DialogService.SecondaryTypes.TryAdd(viewModelType, key)
                            Return Activator.CreateInstance(viewType)
                        End If
                    End If
                Next
            End If
            Return Me.CreateFallbackView(viewModel)
        End Function

        ''' <summary>
        ''' Matches a Type-valued DataType exactly, not by base type, or a string DataType by the
        ''' part after its last colon against the simple type name. Example:
        ''' "local:ComboBoxDialogViewModel" compares "ComboBoxDialogViewModel" with
        ''' obj.GetType.Name; a string without a colon is compared whole, and namespaces are never
        ''' compared.
        ''' </summary>
        Protected Overridable Function IsDataTemplateForObject(dataTemplate As DataTemplate, obj As Object) As Boolean
            If dataTemplate.DataType Is obj.GetType Then
                Return True
            End If

            Dim dataTypeKey = TryCast(dataTemplate.DataType, String)
            If TypeOf dataTemplate.DataType Is String Then
                Return dataTypeKey.Substring(If(dataTypeKey.Contains(":"), dataTypeKey.LastIndexOf(":") + 1, 0)) = obj.GetType.Name
            End If

            Return False
        End Function


#End Region
#Region "Xpf implementations"

        ''' <summary>
        ''' Backing field for UseWinUI: False picks the DX dialogs and message boxes, True the WinUI
        ''' ones, unless a call passes UseWin8Style.
        ''' </summary>
        Dim _UseWinUI As Boolean

        ''' <summary>
        ''' Expects the command's Tag to hold a MessageBoxResult, as the Window branch of ShowDialog
        ''' sets it; a Nothing command yields None.
        ''' </summary>
        Private Function GetResult(result As UICommand) As MessageBoxResult
            Return If(result Is Nothing, MessageBoxResult.None, DirectCast(result.Tag, MessageBoxResult))
        End Function

        Public Property UseWinUI As Boolean Implements IDialogService.UseWinUI
            Get
                Return _UseWinUI
            End Get
            Set(ByVal value As Boolean)
                _UseWinUI = value
            End Set
        End Property
#End Region

    End Class
End Namespace
