' Passes the events of each hosted ExtraFieldView on to four bindable ICommand properties, so a
' parent view model can handle modify, undo, reset and full-view requests. Field_Loaded receives a
' Border that holds a view and attaches the handlers. Each handler then calls RunCommand, which
' hands the field's DataContext to the matching command. The commands are read from the dependency
' properties when an event fires, so rebinding one needs no reattachment. An unbound command or a
' false CanExecute drops the event.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input

Namespace Controls.ExtraField
    Public Class ExtraFieldList
        Inherits UserControl

        ''' <summary>
        ''' No default value is given, so this command and the three registered below stay Nothing
        ''' until bound.
        ''' </summary>
        Shared Property ModifiedCommandProperty As DependencyProperty =
        Dependencyproperty.Register("ModifiedCommand", GetType(System.Windows.Input.ICommand),
        GetType(ExtraFieldList),
        New PropertyMetadata())
        Public Property ModifiedCommand As System.Windows.Input.ICommand
            Get
                Return GetValue(ModifiedCommandProperty)
            End Get
            Set(ByVal value As System.Windows.Input.ICommand)
                SetValue(ModifiedCommandProperty, value)
            End Set
        End Property

        Shared Property UndoCommandProperty As DependencyProperty =
        Dependencyproperty.Register("UndoCommand", GetType(System.Windows.Input.ICommand),
        GetType(ExtraFieldList),
        New PropertyMetadata())
        Public Property UndoCommand As System.Windows.Input.ICommand
            Get
                Return GetValue(UndoCommandProperty)
            End Get
            Set(ByVal value As System.Windows.Input.ICommand)
                SetValue(UndoCommandProperty, value)
            End Set
        End Property

        Shared Property ResetCommandProperty As DependencyProperty =
        Dependencyproperty.Register("ResetCommand", GetType(System.Windows.Input.ICommand),
        GetType(ExtraFieldList),
        New PropertyMetadata())
        Public Property ResetCommand As System.Windows.Input.ICommand
            Get
                Return GetValue(ResetCommandProperty)
            End Get
            Set(ByVal value As System.Windows.Input.ICommand)
                SetValue(ResetCommandProperty, value)
            End Set
        End Property

        Shared Property ViewFullEdfCommandProperty As DependencyProperty =
        Dependencyproperty.Register("ViewFullEdfCommand", GetType(System.Windows.Input.ICommand),
        GetType(ExtraFieldList),
        New PropertyMetadata())
        Public Property ViewFullEdfCommand As System.Windows.Input.ICommand
            Get
                Return GetValue(ViewFullEdfCommandProperty)
            End Get
            Set(ByVal value As System.Windows.Input.ICommand)
                SetValue(ViewFullEdfCommandProperty, value)
            End Set
        End Property

        Public Sub New()
            InitializeComponent()


        End Sub

        ''' <summary>
        ''' Each field view's event runs the matching command with the field's view model. A view is
        ''' loaded again after each unload, so its handlers are removed before they are added.
        ''' </summary>
        Private Sub Field_Loaded(sender As Object, e As RoutedEventArgs)
            ' Requires sender to be a Border whose Child is an ExtraFieldView; either cast throws
            ' otherwise.
            Dim view As ExtraFieldView = DirectCast(DirectCast(sender, Border).Child, ExtraFieldView)
            ' Removing a handler that was never attached does nothing, so the first load needs no
            ' special case.
            RemoveHandler view.Modified, AddressOf ExtraFieldView_Modified
            RemoveHandler view.Undo, AddressOf ExtraFieldView_Undo
            RemoveHandler view.Reset, AddressOf ExtraFieldView_Reset
            RemoveHandler view.ViewFullEdf, AddressOf ExtraFieldView_ViewFullEdf
            AddHandler view.Modified, AddressOf ExtraFieldView_Modified
            AddHandler view.Undo, AddressOf ExtraFieldView_Undo
            AddHandler view.Reset, AddressOf ExtraFieldView_Reset
            AddHandler view.ViewFullEdf, AddressOf ExtraFieldView_ViewFullEdf
        End Sub

        ''' <summary>
        ''' Each handler reads its command property when the event fires, so it always uses the
        ''' command bound at that moment.
        ''' </summary>
        Private Sub ExtraFieldView_Modified(sender As Object, e As RoutedEventArgs)
            RunCommand(ModifiedCommand, sender)
        End Sub

        Private Sub ExtraFieldView_Undo(sender As Object, e As RoutedEventArgs)
            RunCommand(UndoCommand, sender)
        End Sub

        Private Sub ExtraFieldView_Reset(sender As Object, e As RoutedEventArgs)
            RunCommand(ResetCommand, sender)
        End Sub

        Private Sub ExtraFieldView_ViewFullEdf(sender As Object, e As RoutedEventArgs)
            RunCommand(ViewFullEdfCommand, sender)
        End Sub

        Private Shared Sub RunCommand(command As ICommand, view As Object)
            ' The command parameter is the field's view model taken from the view's DataContext,
            ' not the view itself.
            Dim field As Object = DirectCast(view, ExtraFieldView).DataContext
            ' A missing command or a false CanExecute leaves the event unhandled and raises no
            ' error.
            If command IsNot Nothing AndAlso command.CanExecute(field) Then command.Execute(field)
        End Sub


    End Class
End Namespace
