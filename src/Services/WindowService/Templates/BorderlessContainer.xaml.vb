' Hosts a child control in a borderless WPF window that provides title-row dragging, a button row
' and close handling, and turns each button press into a DialogResult. Buttons come from an
' explicit provider, else from the child's DataContext if it implements IDialogButtonProvider,
' else from an empty provider. Setting DialogResult unhooks the child's close request and closes
' the window, and that is how ShowDialog returns its value. In a grip-resizable, manually sized
' window, size changes pass on to the child, except for DialogText and InputBox children.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Media
Imports System.Windows.Threading
Imports IxbeDor.Classes
Imports IxbeDor.Interfaces
Imports IxbeDor.Services.WindowService.Classes
Imports IxbeDor.Services.WindowService.Interfaces

Namespace Services.WindowService.Templates
    Friend Class BorderlessContainer
        Inherits Window
        ''' <summary>
        ''' The default background is read by the "Background2" key from the first nested merged
        ''' dictionary of the application resources, so that dictionary layout must exist when the
        ''' window is created.
        ''' </summary>
        Private _backgroundColor As Brush = CType(Application.Current.Resources.MergedDictionaries(0).MergedDictionaries(0)("Background2"), Brush)
        Private _childControl As FrameworkElement

        Private ReadOnly _emptyButtonList As New BindableCollection(Of IDialogButton)
        Private ReadOnly _buttonProvider As IDialogButtonProvider
        Private _dialogResult As Enums.DialogResult = Enums.DialogResult.None
        ''' <summary>
        ''' Caches the provider's ShowClose answer; Nothing means it has not been read yet.
        ''' </summary>
        Private _closeEnabled As Boolean?
        ''' <summary>
        ''' Button commands receive the IDialogButton itself as their parameter. Its CanExecute
        ''' controls whether the button is enabled, and its DialogResult becomes the window's
        ''' result.
        ''' </summary>
        Private ReadOnly _clickDispatchCommand As ICommand = New RelayCommand(AddressOf ClickDispatchAction, AddressOf CanClickDispatch)
        Private ReadOnly _closeCommand As ICommand = New RelayCommand(AddressOf CloseAction, Nothing, Nothing, False, Nothing)

        Private ReadOnly _mode As Enums.ContainerType

        Public Sub New()
            InitializeComponent()


            ' Registers this window with an empty list of disposables in WindowService.Cleanups;
            ' only the parameterless constructor does this.
            WindowService.Cleanups.Add(Me, New List(Of IDisposable))
        End Sub

        Public Sub New(childControl As FrameworkElement, mode As Enums.ContainerType,
                       Optional buttonProvider As IDialogButtonProvider = Nothing)
            InitializeComponent()

            ' Assigning through the property also computes the window's minimum size and hooks
            ' close requests, so it must run after InitializeComponent has created ContentGrid.
            Me.ChildControl = childControl
            _mode = mode


            If buttonProvider IsNot Nothing Then
                _buttonProvider = buttonProvider
            ElseIf Not TypeOf childControl.DataContext Is IDialogButtonProvider Then
                _buttonProvider = New EmptyButtonProvider
            Else
                _buttonProvider = CType(childControl.DataContext, IDialogButtonProvider)
            End If

            ' When resizing applies, the child starts at its minimum size, and later window size
            ' changes are added on top of that.
            If childControl.MinHeight > 0 AndAlso ShouldResize() Then childControl.Height = childControl.MinHeight
            If childControl.MinWidth > 0 AndAlso ShouldResize() Then childControl.Width = childControl.MinWidth

        End Sub

        Public Property BackgroundColor As Brush
            Get
                Return _backgroundColor
            End Get
            Set(ByVal value As Brush)
                _backgroundColor = value
            End Set
        End Property

        Public Property ChildControl As FrameworkElement
            Get
                Return _childControl
            End Get
            Set(ByVal value As FrameworkElement)
                _childControl = value
                If value IsNot Nothing Then
                    Dim width As Double = 0
                    ' Only absolute (pixel) columns and rows count toward the frame size; star and
                    ' auto tracks add nothing.
                    For Each itm In ContentGrid.ColumnDefinitions
                        If itm.Width.IsAbsolute Then width += itm.Width.Value
                    Next

                    Dim height As Double = 0
                    For Each itm In ContentGrid.RowDefinitions
                        If itm.Height.IsAbsolute Then height += itm.Height.Value
                    Next

                    ' Window minimum = fixed grid tracks + child minimum + 15. Example: absolute
                    ' columns of 10 and 20 with a child MinWidth of 300 give a window MinWidth of
                    ' 345.
                    Me.MinWidth = width + value.MinWidth + 15
                    Me.MinHeight = height + value.MinHeight + 15

                    If TypeOf (value) Is ICloseDialogRequest Then
                        AddHandler CType(value, ICloseDialogRequest).CloseRequested, AddressOf ChildControl_CloseRequested
                    End If
                End If
            End Set
        End Property

        Public ReadOnly Property Buttons As IEnumerable(Of IDialogButton)
            Get
                ' The constructor that takes a child always sets a provider, so the empty list
                ' only serves the parameterless constructor.
                If _buttonProvider IsNot Nothing Then
                    Return _buttonProvider.Buttons
                End If
                Return _emptyButtonList
            End Get
        End Property

        ''' <summary>
        ''' Executed result of the Show(...), execution of that function remains blocked until dialog result is set
        ''' </summary>
        Public Property DialogResult As Enums.DialogResult
            Get
                Return _dialogResult
            End Get
            Private Set(ByVal value As Enums.DialogResult)
                ' Every assignment, even of the same value, unhooks the child and closes the
                ' window; this is what ends ShowDialog.
                _dialogResult = value
                If TypeOf ChildControl Is ICloseDialogRequest Then
                    RemoveHandler CType(ChildControl, ICloseDialogRequest).CloseRequested, AddressOf ChildControl_CloseRequested
                End If
                Me.Close()
            End Set
        End Property

        Public ReadOnly Property CloseEnabled As Boolean
            Get
                If _closeEnabled IsNot Nothing Then Return _closeEnabled
                ' The first read fixes the value for the life of the window, so later changes to
                ' the provider's ShowClose are not seen.
                If _buttonProvider IsNot Nothing Then
                    _closeEnabled = _buttonProvider.ShowClose
                    Return _closeEnabled
                Else
                    _closeEnabled = False
                    Return False
                End If
            End Get
        End Property

        Public ReadOnly Property ClickDispatchCommand As ICommand
            Get
                Return _clickDispatchCommand
            End Get
        End Property
        Private Sub ClickDispatchAction(sender As Object)
            ' The command parameter must be an IDialogButton, or the cast throws.
            DialogResult = CType(sender, IDialogButton).DialogResult
        End Sub
        Private Function CanClickDispatch(sender As Object) As Boolean
            Return CType(sender, IDialogButton).CanExecute
        End Function

        Public ReadOnly Property CloseCommand As ICommand
            Get
                Return _closeCommand
            End Get
        End Property
        Private Sub CloseAction(sender As Object)
            DialogResult = Enums.DialogResult.Close
        End Sub

        Public ReadOnly Property Mode As Enums.ContainerType
            Get
                Return _mode
            End Get
        End Property


        ''' <summary>
        ''' Only a left-button press starts DragMove, which moves the borderless window.
        ''' </summary>
        Private Sub TitleRow_MouseDown(sender As Object, e As MouseButtonEventArgs)
            If e.ChangedButton = MouseButton.Left AndAlso e.ButtonState = MouseButtonState.Pressed Then
                DragMove()
            End If
        End Sub

        Private Sub Button_Click(sender As Object, e As RoutedEventArgs)
            ' The clicked element's DataContext is the IDialogButton it was generated for. The
            ' window closes through DialogResult before its own DataContext is disposed, and that
            ' DataContext must implement IDisposable.
            Dim data As IDialogButton = CType(CType(sender, FrameworkElement).DataContext, IDialogButton)
            DialogResult = data.DialogResult
            CType(DataContext, IDisposable).Dispose()
        End Sub

        Private Sub ButtonProvider_RequestButtonPress(sender As Object, result As Enums.DialogResult)
            ' Runs the dispatch command for each button whose DialogResult matches the requested
            ' one; with no match nothing happens.
            For Each itm In Buttons
                If itm.DialogResult = result Then
                    ClickDispatchCommand.Execute(itm)
                End If
            Next
        End Sub

        Private Sub BorderlessContainer_SizeChanged(sender As Object, e As SizeChangedEventArgs) Handles Me.SizeChanged
            ' The first layout pass has a zero previous size and is skipped. After that the child
            ' grows or shrinks by the same amount as the window: widening from 400 to 450 adds 50
            ' to ChildControl.Width.
            If ShouldResize() Then
                If Not e.PreviousSize.Width = 0 Then
                    If Not e.PreviousSize.Height = 0 Then
                        ChildControl.Width += e.NewSize.Width - e.PreviousSize.Width
                        ChildControl.Height += e.NewSize.Height - e.PreviousSize.Height
                    End If
                End If
            End If
        End Sub

        Private Sub ChildControl_CloseRequested()
            'find close button... BAD FORM, but should work
            Dim btn = HelperFunctions.GetVisualChildren(Of Button)(ButtonsPresenter).FirstOrDefault(Function(b) b.IsDefault AndAlso b.IsEnabled)
            If btn IsNot Nothing Then DialogResult = (CType(btn.DataContext, IDialogButton)).DialogResult
        End Sub

        Public Overrides Sub OnApplyTemplate()
            MyBase.OnApplyTemplate()
            ' A grip-resizable window that sized itself to its content switches to manual sizing
            ' once loaded. This keeps the first fitted size and lets ShouldResize start passing
            ' size changes to the child.
            If ResizeMode = ResizeMode.CanResizeWithGrip AndAlso SizeToContent = SizeToContent.WidthAndHeight Then
                Dispatcher.BeginInvoke(DispatcherPriority.Loaded, Sub()
                                                                      SizeToContent = SizeToContent.Manual
                                                                  End Sub)
            End If
        End Sub

        ''' <summary>
        ''' Modal dialog
        ''' </summary>
        Public Function ShowDialog() As Enums.DialogResult
            ' Blocks until the window closes, then returns the result set by a button or by close;
            ' a window closed any other way returns None.
            MyBase.ShowDialog()
            Return DialogResult
        End Function

        Private Function ShouldResize() As Boolean
            Return Not TypeOf (ChildControl) Is DialogText AndAlso Not TypeOf (ChildControl) Is InputBox AndAlso
                SizeToContent = SizeToContent.Manual AndAlso ResizeMode = ResizeMode.CanResizeWithGrip
        End Function
    End Class
End Namespace
