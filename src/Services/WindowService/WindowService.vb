' Shows message dialogs, modal hosts, input boxes and free-standing windows for view models. It
' resolves each view model to a view type through a static type map, trying the exact type first
' and then scanning registered base classes and interfaces; an inheritance hit is remembered in a
' second map. Every surface except CreateWindow's window is wrapped in a BorderlessContainer and
' shown modally, owned by the window set through SetParent or else by the active window. Windows
' from ShowModal, CreateWindow and the input boxes share one Closed handler that disposes
' registered cleanup items, the view model and disposable content.
Imports System.Collections.Concurrent
Imports System.Reflection.Emit
Imports System.Runtime.InteropServices
Imports System.Windows
Imports System.Windows.Interop
Imports IxbeDor.Services.WindowService.Classes
Imports IxbeDor.Services.WindowService.Interfaces
Imports IxbeDor.Services.WindowService.Templates
Imports IxbeDor.Services.WindowService.Templates.ViewModels

Namespace Services.WindowService

    ''' <summary>
    ''' Service The provides methods to generate dialogs and windows
    ''' </summary>
    <Attributes.PleaseUpdateBeforePublicFacing("Use ViewFinder")>
    Public NotInheritable Class WindowService
        Implements IWindowService

#Region "Static Properties"
        ''' <summary>
        ''' Contains the association of the <see cref="ViewModel"/> to the <see cref="View"/>
        ''' </summary>
        Private Shared Property Types As New ConcurrentDictionary(Of Type, Type)

        ''' <summary>
        ''' Contains the secondary associations resulting from the secondary derivation search
        ''' </summary>
        Private Shared Property SecondaryTypes As New ConcurrentDictionary(Of Type, Type)
#End Region

#Region "Native Methods"
        ''' <summary>
        ''' Win32 GetActiveWindow returns the handle of the active window attached to the calling
        ''' thread's message queue, or zero if there is none. FindParentWindow compares it with each
        ''' WPF window's handle.
        ''' </summary>
        <DllImport("user32.dll", EntryPoint:="GetActiveWindow")>
        Public Shared Function GetActiveWindow() As IntPtr
        End Function
#End Region

#Region "Methods"

        ''' <summary>
        ''' Static constructor to initialize static lookup
        ''' </summary>
        Shared Sub New()
            ' TryAdd keeps any existing entry, and the maps are static, so every WindowService
            ' instance shares these entries and a later RegisterType call cannot replace them.
            Types.TryAdd(GetType(Controls.GridControl.Interfaces.IGridControlViewModel), GetType(Controls.GridControl.GridControl))
            ' This key is a concrete class, so subclasses of it reach TreeSelector through the
            ' inheritance scan in CreateView.
            Types.TryAdd(GetType(Controls.TreeSelector.Classes.TreeSelectorViewModel), GetType(Controls.TreeSelector.TreeSelector))
            Types.TryAdd(GetType(Controls.ComboBoxSelector.Interfaces.IComboBoxSelectorViewModel), GetType(Controls.ComboBoxSelector.ComboBoxSelector))
            Types.TryAdd(GetType(DialogServiceTemplates.CredentialsDialogViewModel), GetType(IxbeDor.DialogService.Templates.CredentialsDialog))
            Types.TryAdd(GetType(Interfaces.IInputBoxViewModel), GetType(Templates.InputBox))
        End Sub

#End Region

#Region "Interface-Specific Methods & Properties"

#Region "Private Properties"
        ''' <summary>
        ''' RegisterCleanup holds this lock around its check-then-add sequence on Cleanups.
        ''' </summary>
        Private Shared ReadOnly _cleanupsLock As New Object
        ''' <summary>
        ''' Keyed by window. Each list holds the disposables to release when that window closes.
        ''' Entries are created by CreateWindow, or lazily by RegisterCleanup, and removed by the
        ''' Closed handler.
        ''' </summary>
        Friend Shared Property Cleanups As New Dictionary(Of Window, IList(Of IDisposable))
#End Region

#Region "Methods"

        ''' <summary>
        ''' Registers an item for cleanup
        ''' </summary>
        ''' <typeparam name="T">The item type</typeparam>
        ''' <param name="item">The item to register</param>
        Public Shared Sub RegisterCleanup(Of T As {DependencyObject, IDisposable})(item As T)
            SyncLock _cleanupsLock
                ' The item must already sit inside a window's tree; GetWindow yields Nothing
                ' before that, which leads to the exception.
                Dim LWindow = Window.GetWindow(item)
                If LWindow Is Nothing Then Throw New InvalidOperationException("item does not currently have a parent window")

                If Not Cleanups.ContainsKey(LWindow) Then Cleanups.Add(LWindow, New List(Of IDisposable))
                ' Registering the same item twice does nothing, so it is disposed once when the
                ' window closes.
                If Cleanups(LWindow).Contains(item) Then Return

                Cleanups(LWindow).Add(item)
            End SyncLock
        End Sub

#End Region

#End Region

#Region "Properties"

        ''' <summary>
        ''' Set by the parent view model of the object that calls the service.  This 
        ''' is used to initialize the owning window when generating new dialogs. Once 
        ''' set, it can be reset by a Nothing argument.
        ''' </summary>
        Private Property OwnerWindow As Window

#End Region

#Region "Methods"

#Region "ShowDialog"

        ''' <summary>
        ''' Shows a text-only dialog with a stock button set. Null or empty content is rejected, but
        ''' an empty title is accepted; only a Nothing title throws.
        ''' </summary>
        Public Function ShowDialog(content As String, title As String, buttons As Enums.DialogButtons) As Enums.DialogResult Implements IWindowService.ShowDialog
            If String.IsNullOrEmpty(content) Then Throw New ArgumentNullException($"{NameOf(WindowService)}.{NameOf(ShowDialog)}: null content")
            If title Is Nothing Then Throw New ArgumentNullException($"{NameOf(WindowService)}.{NameOf(ShowDialog)}: null title")

            Dim LDialog = New DialogText With {
                    .DataContext = content
            }

            ' The parent is resolved before the container is built so it can be assigned as Owner.
            ' With no owner set and no matching active WPF window, Owner is Nothing and the dialog
            ' is unowned.
            Dim LParent = FindParentWindow()

            Dim LContainer = New BorderlessContainer(LDialog, Enums.ContainerType.Dialog, CreateDefaultProvider(buttons)) With {
                    .ResizeMode = ResizeMode.NoResize,
                    .Title = title,
                    .WindowStartupLocation = WindowStartupLocation.CenterScreen,
                    .SizeToContent = SizeToContent.WidthAndHeight,
                    .Owner = LParent
            }

            Return LContainer.ShowDialog()
        End Function
        ''' <summary>
        ''' Same as the overload above, except the caller supplies the button provider, so any
        ''' button set can be shown.
        ''' </summary>
        Public Function ShowDialog(content As String, title As String, provider As IDialogButtonProvider) As Enums.DialogResult Implements IWindowService.ShowDialog
            If String.IsNullOrEmpty(content) Then Throw New ArgumentNullException($"{NameOf(WindowService)}.{NameOf(ShowDialog)}: null content")
            If title Is Nothing Then Throw New ArgumentNullException($"{NameOf(WindowService)}.{NameOf(ShowDialog)}: null title")

            Dim LDialog = New DialogText With {
                    .DataContext = content
            }

            Dim LParent = FindParentWindow()

            Dim LContainer = New BorderlessContainer(LDialog, Enums.ContainerType.Dialog, provider) With {
                    .ResizeMode = ResizeMode.NoResize,
                    .Title = title,
                    .WindowStartupLocation = WindowStartupLocation.CenterScreen,
                    .SizeToContent = SizeToContent.WidthAndHeight,
                    .Owner = LParent
            }

            Return LContainer.ShowDialog()
        End Function
        ''' <summary>
        ''' Shows a two-button confirmation and returns True only when the result is
        ''' DialogResult.Yes, which the action button produces; any other result, including Cancel,
        ''' yields False.
        ''' </summary>
        Public Function ActionableResult(content As String, title As String, Optional actionButtonText As String = "YES") As Boolean Implements IWindowService.ActionableResult
            If String.IsNullOrEmpty(content) Then Throw New ArgumentNullException($"{NameOf(WindowService)}.{NameOf(ShowDialog)}: null content")
            If title Is Nothing Then Throw New ArgumentNullException($"{NameOf(WindowService)}.{NameOf(ShowDialog)}: null title")

            ' Nothing or whitespace falls back to YES, and any other text is upper-cased; for
            ' example, "delete" shows as DELETE.
            If actionButtonText Is Nothing OrElse String.IsNullOrWhiteSpace(actionButtonText) Then
                actionButtonText = "YES"
            Else
                actionButtonText = actionButtonText.ToUpperInvariant
            End If

            Dim LDialog = New DialogText With {
                    .DataContext = content
            }

            Dim LParent = FindParentWindow()

            ' Labels and results are listed in the same order, action label with Yes and CANCEL
            ' with Cancel.
            Dim LProvider = ButtonProviderGenerator.Generate({actionButtonText, "CANCEL"}, {Enums.DialogResult.Yes, Enums.DialogResult.Cancel})

            Dim LContainer = New BorderlessContainer(LDialog, Enums.ContainerType.Dialog, LProvider) With {
                    .ResizeMode = ResizeMode.NoResize,
                    .Title = title,
                    .WindowStartupLocation = WindowStartupLocation.CenterScreen,
                    .SizeToContent = SizeToContent.WidthAndHeight,
                    .Owner = LParent
            }

            Return LContainer.ShowDialog() = Enums.DialogResult.Yes
        End Function
        ''' <summary>
        ''' Resolves the view from the view model's runtime type, shows it modally with a stock
        ''' button set, and disposes the view after the dialog returns. The remaining disposals
        ''' happen in the Closed handler.
        ''' </summary>
        Public Function ShowModal(viewModel As Object, title As String, buttons As Enums.DialogButtons, Optional allowResize As Boolean = True) As Enums.DialogResult Implements IWindowService.ShowModal
            If viewModel Is Nothing Then Throw New ArgumentNullException($"{NameOf(WindowService)}.{NameOf(ShowModal)}: null view model")
            If title Is Nothing Then Throw New ArgumentNullException($"{NameOf(WindowService)}.{NameOf(ShowModal)}: null title")

            ' Throws KeyNotFoundException when neither the exact type nor any registered base
            ' class or interface matches.
            Dim LView = CreateView(viewModel)
            LView.DataContext = viewModel

            Dim LParent = FindParentWindow()

            Dim LContainer = New BorderlessContainer(LView, Enums.ContainerType.Modal, CreateDefaultProvider(buttons)) With {
                    .Title = title,
                    .WindowStartupLocation = WindowStartupLocation.CenterScreen,
                    .SizeToContent = SizeToContent.WidthAndHeight,
                    .Owner = LParent
            }

            ' When resizing is allowed, ResizeMode is left at whatever BorderlessContainer uses by
            ' default.
            If Not allowResize Then LContainer.ResizeMode = ResizeMode.NoResize
            ' The Closed handler disposes registered items, the hosted view model and the window's
            ' Content when they implement IDisposable.
            AddHandler LContainer.Closed, AddressOf Window_Closed_DisposeElements

            ' This blocks until the container closes. The Closed handler has already run by the
            ' time it returns, so the view model may already be disposed here.
            Dim LResult = LContainer.ShowDialog()

            'Ensure View is Disposed when control returns
            If TypeOf LView Is IDisposable Then DirectCast(LView, IDisposable).Dispose()

            Return LResult

        End Function
        ''' <summary>
        ''' The caller supplies both the view and the button provider, so no type lookup happens.
        ''' The view still receives the view model as DataContext and is disposed on return if it is
        ''' disposable.
        ''' </summary>
        Public Function ShowModal(viewModel As Object, view As FrameworkElement, title As String, provider As IDialogButtonProvider, Optional allowResize As Boolean = True) As Enums.DialogResult Implements IWindowService.ShowModal
            If viewModel Is Nothing Then Throw New ArgumentNullException($"{NameOf(WindowService)}.{NameOf(ShowModal)}: null view model")
            If view Is Nothing Then Throw New ArgumentNullException($"{NameOf(WindowService)}.{NameOf(ShowModal)}: null view")
            If title Is Nothing Then Throw New ArgumentNullException($"{NameOf(WindowService)}.{NameOf(ShowModal)}: null title")

            view.DataContext = viewModel

            Dim LParent = FindParentWindow()

            Dim LContainer = New BorderlessContainer(view, Enums.ContainerType.Modal, provider) With {
                    .Title = title,
                    .WindowStartupLocation = WindowStartupLocation.CenterScreen,
                    .SizeToContent = SizeToContent.WidthAndHeight,
                    .Owner = LParent
            }

            If Not allowResize Then LContainer.ResizeMode = ResizeMode.NoResize
            AddHandler LContainer.Closed, AddressOf Window_Closed_DisposeElements

            Dim LResult = LContainer.ShowDialog()

            'Ensure View is Disposed when control returns
            If TypeOf view Is IDisposable Then DirectCast(view, IDisposable).Dispose()

            Return LResult

        End Function
        ''' <summary>
        ''' Overload for view models that implement IDialogButtonProvider. The view is still chosen
        ''' from the runtime type through CreateView, and the container is given Nothing as its
        ''' provider.
        ''' </summary>
        Public Function ShowModal(viewModel As IDialogButtonProvider, title As String, Optional allowResize As Boolean = True) As Enums.DialogResult Implements IWindowService.ShowModal
            If viewModel Is Nothing Then Throw New ArgumentNullException($"{NameOf(WindowService)}.{NameOf(ShowModal)}: null view model")
            If title Is Nothing Then Throw New ArgumentNullException($"{NameOf(WindowService)}.{NameOf(ShowModal)}: null title")

            Dim LView = CreateView(viewModel)
            LView.DataContext = viewModel

            Dim LParent = FindParentWindow()

            Dim LContainer = New BorderlessContainer(LView, Enums.ContainerType.Modal, Nothing) With {
                    .Title = title,
                    .WindowStartupLocation = WindowStartupLocation.CenterScreen,
                    .SizeToContent = SizeToContent.WidthAndHeight,
                    .Owner = LParent
            }

            If Not allowResize Then LContainer.ResizeMode = ResizeMode.NoResize
            AddHandler LContainer.Closed, AddressOf Window_Closed_DisposeElements

            Dim LResult = LContainer.ShowDialog()

            'Ensure View is Disposed when control returns
            If TypeOf LView Is IDisposable Then DirectCast(LView, IDisposable).Dispose()

            Return LResult

        End Function
#End Region

#Region "CreateWindow"

        ''' <summary>
        ''' Builds a non-modal, unowned window for the view model. A view that is itself a Window is
        ''' used as is, and the title argument is not applied to it. Any other view is wrapped in a
        ''' plain Window that sizes to content and is centered on screen.
        ''' </summary>
        Public Function CreateWindow(viewModel As Object, title As String, Optional open As Boolean = True, Optional minWidth As Double = 0.0F, Optional minHeight As Double = 0.0F) As Window Implements IWindowService.CreateWindow
            If viewModel Is Nothing Then Throw New ArgumentNullException($"{NameOf(WindowService)}.OpenWindow: null view model")
            If title Is Nothing Then Throw New ArgumentNullException($"{NameOf(WindowService)}.OpenWindow: null title")

            Dim LView = CreateView(viewModel)
            LView.DataContext = viewModel

            'Created Window
            Dim LWindow As Window = TryCast(LView, Window)

            'If not, wrap the view in a window
            If LWindow Is Nothing Then
                LWindow = New Window With {
                    .Content = LView,
                        .Title = title,
                        .SizeToContent = SizeToContent.WidthAndHeight,
                        .Topmost = False,
                        .WindowStartupLocation = WindowStartupLocation.CenterScreen
                }
            End If

            ' A view that declares its own minimum size wins: a Loaded handler pins the window's
            ' minimums to its measured size, and the arguments are ignored. Otherwise positive
            ' arguments switch to manual sizing. For example, minWidth 400 with minHeight -100
            ' passes the sum test and sets only Width and MinWidth to 400.
            If LView.MinWidth <> 0 OrElse LView.MinHeight <> 0 Then
                AddHandler LWindow.Loaded, AddressOf Window_Loaded_SetDimensions
            ElseIf (minWidth + minHeight > 0) Then
                LWindow.SizeToContent = SizeToContent.Manual
                If minWidth > 0 Then
                    LWindow.MinWidth = minWidth
                    LWindow.Width = minWidth
                End If
                If minHeight > 0 Then
                    LWindow.MinHeight = minHeight
                    LWindow.Height = minHeight
                End If
            End If

            ' The Closed handler releases this window's cleanup list, its view model and
            ' disposable content.
            AddHandler LWindow.Closed, AddressOf Window_Closed_DisposeElements

            ' Starts an empty cleanup list so that RegisterCleanup calls from the new window's
            ' controls add to it.
            Cleanups.Add(LWindow, New List(Of IDisposable))

            If TypeOf viewModel Is IWindowServiceProvider Then
                ' A view model with its own window service gets this window as that service's
                ' owner, so dialogs it opens are owned by this window instead of whichever window
                ' is active.
                DirectCast(viewModel, IWindowServiceProvider).WindowService.SetParent(LWindow)
            End If

            ' With open False, the caller receives the fully configured window, handlers and
            ' cleanup entry included, and calls Show itself.
            If open Then LWindow.Show()

            Return LWindow
        End Function

#End Region

#Region "InputBoxes"
        ''' <summary>
        ''' A whitespace-only question or title is rejected here, unlike ShowDialog. The entered
        ''' text is returned only on Save; otherwise the result is an empty string.
        ''' </summary>
        Public Function InputBox(question As String, title As String, Optional defaultValue As String = Nothing, Optional submitButtonText As String = Nothing, Optional hintText As String = Nothing) As String Implements IWindowService.InputBox
            If String.IsNullOrWhiteSpace(question) Then Throw New ArgumentNullException($"{NameOf(WindowService)}.{NameOf(InputBox)}: null content")
            If String.IsNullOrWhiteSpace(title) Then Throw New ArgumentNullException($"{NameOf(WindowService)}.{NameOf(InputBox)}: null title")

            Return GetInputBoxReturnValue(Enums.InputBoxType.SingleLine, title, question, defaultValue, submitButtonText, hintText)
        End Function
        ''' <summary>
        ''' Only the title is required. The question may be Nothing, and no hint text is passed.
        ''' </summary>
        Public Function MultiLineInputBox(title As String, Optional question As String = Nothing, Optional defaultValue As String = Nothing, Optional submitButtonText As String = Nothing) As String Implements IWindowService.MultiLineInputBox
            If String.IsNullOrWhiteSpace(title) Then Throw New ArgumentNullException($"{NameOf(WindowService)}.{NameOf(MultiLineInputBox)}: null title")

            Return GetInputBoxReturnValue(Enums.InputBoxType.MultiLine, title, question, defaultValue, submitButtonText, Nothing)
        End Function

        ''' <summary>
        ''' Masked entry with no question, default value, custom button text or hint.
        ''' </summary>
        Public Function MaskedInputBox(title As String) As String Implements IWindowService.MaskedInputBox
            If String.IsNullOrWhiteSpace(title) Then Throw New ArgumentNullException($"{NameOf(WindowService)}.{NameOf(MaskedInputBox)}: null title")

            Return GetInputBoxReturnValue(Enums.InputBoxType.Masked, title, Nothing, Nothing, Nothing, Nothing)
        End Function
#End Region

#Region "Register"

        ''' <summary>
        ''' Returns False and changes nothing when the view model type is already mapped, including
        ''' the built-in entries. Because Types is static, a successful registration applies to
        ''' every instance.
        ''' </summary>
        Public Function RegisterType(Of TViewModel, TView As UIElement)() As Boolean Implements IWindowService.RegisterType
            Return Types.TryAdd(GetType(TViewModel), GetType(TView))
        End Function

#End Region

        ''' <summary>
        ''' Passing Nothing clears the owner, after which FindParentWindow falls back to the active
        ''' window.
        ''' </summary>
        Public Sub SetParent(parentWindow As Window) Implements IWindowService.SetParent
            OwnerWindow = parentWindow
        End Sub

#End Region

#Region "Support Methods"

        ''' <summary>
        ''' Application.Current.Windows lists only this application's WPF windows, so when the
        ''' active window is not one of them the result is Nothing.
        ''' </summary>
        Private Function FindParentWindow() As Window
            If OwnerWindow IsNot Nothing Then Return OwnerWindow
            Return Application.Current.Windows.OfType(Of Window)().FirstOrDefault(Function(w) w IsNot Nothing AndAlso New WindowInteropHelper(w).Handle = GetActiveWindow())
        End Function


        ''' <summary>
        ''' Returns the View corresponding to the Provided Viewmodel
        ''' </summary>
        ''' <param name="viewModel">A viewmodel</param>
        ''' <returns>The correct view (Generated)</returns>
        ''' <exception cref="KeyNotFoundException">Thrown when no match is found</exception>
        Private Function CreateView(viewModel As Object) As FrameworkElement
            Dim LViewType As Type = Nothing
            Dim LViewModelType As Type = viewModel.GetType

            Dim LBaseKey As Type = Nothing

            ' Exact type match comes first. Activator.CreateInstance needs a public parameterless
            ' constructor on the view type.
            If Types.TryGetValue(LViewModelType, LViewType) Then Return CType(Activator.CreateInstance(LViewType), FrameworkElement)

            ' A cached inheritance hit stores the matched base key, not the view type, and the
            ' view type is then read from Types. When this lookup misses, the scan below is
            ' skipped and the method throws.
            If SecondaryTypes.TryGetValue(LViewModelType, LBaseKey) Then
                'Recall the secondary relation's primary value
                If Types.TryGetValue(LBaseKey, LViewType) Then Return CType(Activator.CreateInstance(LViewType), FrameworkElement)
            Else

                'Search for base class or interface matching View Model Base Class or Interface inheritance, press into Secondary Types
                For Each LKey In Types.Keys
                    ' The first assignable key in enumeration order wins. ConcurrentDictionary
                    ' defines no order, so a view model that matches two registered bases gets
                    ' whichever key is enumerated first.
                    If LKey.IsAssignableFrom(LViewModelType) AndAlso Types.TryGetValue(LKey, LViewType) Then
                        ' Caches the base key so the next request for this view model type skips
                        ' the scan. For example, a subclass of TreeSelectorViewModel is cached
                        ' against that class's key and so resolves to TreeSelector.
                        SecondaryTypes.TryAdd(LViewModelType, LKey)
                        Return CType(Activator.CreateInstance(LViewType), FrameworkElement)
                    End If

                Next

            End If
            ' Reached when neither map nor the scan yields a view type. The message uses the short
            ' type name only.
            Throw New KeyNotFoundException($"WindowService.CreateView: No view associated with view model {LViewModelType.Name}")
        End Function
#End Region

#Region "Support Methods"
        ''' <summary>
        ''' Maps each handled DialogButtons value to a new provider instance. Any other value throws
        ''' ArgumentException.
        ''' </summary>
        Private Shared Function CreateDefaultProvider(buttons As Enums.DialogButtons) As IDialogButtonProvider
            Dim LProvider As IDialogButtonProvider

            Select Case buttons
                Case Enums.DialogButtons.Ok
                    LProvider = New OkButtonProvider
                Case Enums.DialogButtons.OkCancel
                    LProvider = New OkCancelButtonProvider
                Case Enums.DialogButtons.YesNo
                    LProvider = New YesNoButtonProvider
                Case Enums.DialogButtons.YesNoCancel
                    LProvider = New YesNoCancelButtonProvider
                Case Enums.DialogButtons.SaveCancel
                    LProvider = New SaveCancelButtonProvider
                Case Else
                    Throw New ArgumentException($"{NameOf(WindowService)}.DialogButtonsToProvider: Argument is not valid")
            End Select

            Return LProvider

        End Function

        ''' <summary>
        ''' Runs at most once per window because it detaches itself first. After layout, each axis
        ''' where the hosted view set a positive minimum gets the window's actual size as its
        ''' minimum. For example, a view with MinHeight 200 in a window that loads 260 high cannot
        ''' then be shrunk below 260.
        ''' </summary>
        Private Shared Sub Window_Loaded_SetDimensions(sender As Object, e As EventArgs)

            Dim LWindow = DirectCast(sender, Window)
            RemoveHandler LWindow.Loaded, AddressOf Window_Loaded_SetDimensions
            Dim LView = HostedView(LWindow)
            If LView.MinHeight > 0 Then LWindow.MinHeight = LWindow.ActualHeight
            If LView.MinWidth > 0 Then LWindow.MinWidth = LWindow.ActualWidth

        End Sub
        ''' <summary>
        ''' The hosted view: the container's child, or else the window's content.
        ''' </summary>
        Private Shared Function HostedView(window As Window) As FrameworkElement
            ' For a BorderlessContainer this is its ChildControl. For a plain window, or when
            ' ChildControl is Nothing, it is the Content cast to FrameworkElement, which is
            ' Nothing for non-element content.
            Return If(TryCast(window, BorderlessContainer)?.ChildControl, TryCast(window.Content, FrameworkElement))
        End Function

        Private Shared Sub Window_Closed_DisposeElements(sender As Object, e As EventArgs)

            ' Only a Window sender is handled; anything else returns without disposing.
            If sender Is Nothing OrElse Not TypeOf sender Is Window Then Return
            Dim LWindow = DirectCast(sender, Window)
            RemoveHandler LWindow.Closed, AddressOf Window_Closed_DisposeElements
            ' Loaded is detached too, covering a window closed before its Loaded handler ran.
            RemoveHandler LWindow.Loaded, AddressOf Window_Loaded_SetDimensions

            If Cleanups.ContainsKey(LWindow) Then
                ' Items are disposed in registration order.
                For Each item In Cleanups(LWindow)
                    item.Dispose()
                Next
                Cleanups(LWindow).Clear()
                ' Removing the entry drops the static dictionary's reference to the closed window.
                Cleanups.Remove(LWindow)
            End If

            ' Classic Cleanup Pattern  (override in viewmodel). The view model is the window's
            ' DataContext, or else that of the hosted view (the container's child or the content).
            Dim LDataContext = If(LWindow.DataContext, HostedView(LWindow)?.DataContext)
            ' For CreateWindow's wrapped plain window, the window's DataContext is unset, so the
            ' view model is reached through the hosted view.
            If LDataContext IsNot Nothing AndAlso TypeOf LDataContext Is IDisposable Then
                DirectCast(LDataContext, IDisposable).Dispose()
            End If

            'If a window or view implements IDisposable, dispose
            If LWindow.Content IsNot Nothing AndAlso TypeOf LWindow.Content Is IDisposable Then
                DirectCast(LWindow.Content, IDisposable).Dispose()
            End If

        End Sub


        ''' <summary>
        ''' Builds the input box view model, resolves its view through CreateView and passes the
        ''' view model itself as the container's button provider.
        ''' </summary>
        Private Function GetInputBoxReturnValue(boxType As Enums.InputBoxType, title As String, question As String, defaultValue As String, submitButtonText As String, hintText As String) As String
            ' Stays empty for any result other than Save, and a Save with empty input also returns
            ' empty.
            Dim LUserInput As String = String.Empty

            Dim LViewModel As New InputBoxViewModel(boxType, question, defaultValue, hintText, submitButtonText, False)

            Dim LView = CreateView(LViewModel)

            LView.DataContext = LViewModel

            Dim LParent = FindParentWindow()

            Dim LContainer = New BorderlessContainer(LView, Enums.ContainerType.Dialog, LViewModel) With {
                    .ResizeMode = ResizeMode.NoResize,
                    .SizeToContent = SizeToContent.WidthAndHeight,
                    .Title = title,
                    .WindowStartupLocation = WindowStartupLocation.CenterScreen,
                    .Owner = LParent
            }
            ' Once loaded, the dialog's measured size becomes its minimum on each axis where the
            ' view has a positive minimum.
            AddHandler LContainer.Loaded, AddressOf Window_Loaded_SetDimensions
            AddHandler LContainer.Closed, AddressOf Window_Closed_DisposeElements

            ' UserInput is read after the dialog has closed and the Closed handler has run.
            If LContainer.ShowDialog = Enums.DialogResult.Save Then LUserInput = LViewModel.UserInput

            Return LUserInput
        End Function

#End Region

    End Class

End Namespace
