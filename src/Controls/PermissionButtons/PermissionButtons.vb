' Makes buttons and toggle buttons that act on a permission command: when the command's MayExecute
' refuses the button's CommandParameter, the button's Visibility is forced to
' DisallowedVisibilityState and held there. Each button type's static constructor routes Command
' changes to PermissionButtonHelpers.OnCommandChanged and Visibility values through
' CoerceVisibility. OnCommandChanged releases the old command's lock and tests the new command
' once. If the new command reports MayExecuteChanges, it subscribes to
' CommandManager.RequerySuggested, whose calls go through OnCanExecuteChanged to CanExecuteChanged
' for a fresh test. VisibilityLock is the shared state: while it is set, the coerce callback turns
' any Visibility value into DisallowedVisibilityState.
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives

Imports DevExpress.Xpf.Bars
Imports DevExpress.Xpf.Core

Imports IxbeDor.Controls.PermissionButtons.Classes
Imports IxbeDor.Controls.PermissionButtons.Interfaces
Imports System.Windows
Imports IxbeDor.Interfaces

Namespace Controls.PermissionButtons

#Region "Permission Buttons"
	
	Friend Class PermissionButton
		Inherits Button
		Implements IPermissionButtonBase

		Sub New()
	
			' Collapsed by default, so a denied button also gives up its layout space; Hidden
			' would keep that space.
			Me.DisallowedVisibilityState = Visibility.Collapsed
		End Sub

		''' <summary>
		''' These are plain properties, not dependency properties, so changing either one doesn't
		''' re-run coercion; a new DisallowedVisibilityState shows only at the next lock or
		''' Visibility change.
		''' </summary>
		Public Property DisallowedVisibilityState As Visibility Implements IPermissionButtonBase.DisallowedVisibilityState
		Public Property VisibilityLock As Boolean Implements IPermissionButtonBase.VisibilityLock
		
		Protected ReadOnly Property PermissionCommand As IPermissionCommand Implements IPermissionButtonBase.PermissionCommand
			Get
				Return CType(Me.Command, IPermissionCommand)
			End Get
		End Property
		
		''' <summary>
		''' Overriding the metadata for this type only adds the permission callbacks to its own
		''' instances, and other buttons keep the base behaviour. Command keeps a default of
		''' Nothing.
		''' </summary>
		Shared Sub New()
			Dim metadata As FrameworkPropertyMetadata
		
			metadata = New FrameworkPropertyMetadata(Nothing, AddressOf PermissionButtonHelpers.OnCommandChanged)
			ButtonBase.CommandProperty.OverrideMetadata(GetType(PermissionButton), metadata)
			
			metadata = New FrameworkPropertyMetadata(AddressOf PermissionButtonHelpers.OnVisibilityChanged,
			                                         AddressOf PermissionButtonHelpers.CoerceVisibility)
			UIElement.VisibilityProperty.OverrideMetadata(GetType(PermissionButton), metadata)
		End Sub

		''' <summary>
		''' Matches the EventHandler signature so it can be attached to RequerySuggested; sender and
		''' e are not used.
		''' </summary>
		Public Sub OnCanExecuteChanged(sender As Object, e As EventArgs) Implements IPermissionButtonBase.OnCanExecuteChanged
			PermissionButtonHelpers.CanExecuteChanged(Me)
		End Sub
	End Class

	Friend Class PermissionToggleButton
		Inherits ToggleButton
		Implements IPermissionButtonBase

		Sub New()
	
			Me.DisallowedVisibilityState = Visibility.Collapsed
		End Sub

		Public Property DisallowedVisibilityState As Visibility Implements IPermissionButtonBase.DisallowedVisibilityState
		Public Property VisibilityLock As Boolean Implements IPermissionButtonBase.VisibilityLock
		
		Public ReadOnly Property PermissionCommand As IPermissionCommand Implements IPermissionButtonBase.PermissionCommand
			Get
				Return CType(Me.Command, IPermissionCommand)
			End Get
		End Property
		
		Shared Sub New()
			Dim metadata As FrameworkPropertyMetadata
		
			metadata = New FrameworkPropertyMetadata(Nothing, AddressOf PermissionButtonHelpers.OnCommandChanged)
			ButtonBase.CommandProperty.OverrideMetadata(GetType(PermissionToggleButton), metadata)
			
			metadata = New FrameworkPropertyMetadata(AddressOf PermissionButtonHelpers.OnVisibilityChanged,
			                                         AddressOf PermissionButtonHelpers.CoerceVisibility)
			UIElement.VisibilityProperty.OverrideMetadata(GetType(PermissionToggleButton), metadata)
		End Sub

		Public Sub OnCanExecuteChanged(sender As Object, e As EventArgs) Implements IPermissionButtonBase.OnCanExecuteChanged
			PermissionButtonHelpers.CanExecuteChanged(Me)
		End Sub
	End Class
	
#End Region
	
End Namespace

#Region "HelperClasses"

Namespace Controls.PermissionButtons.Classes

	Friend NotInheritable Class PermissionButtonHelpers
	
		Private Sub New()
		End Sub

		' RequerySuggested holds its handlers weakly, so each button's handler is kept here for as
		' long as the button lives.
		Private Shared ReadOnly _handlers As New Runtime.CompilerServices.ConditionalWeakTable(Of DependencyObject, EventHandler)

		Public Shared Sub OnCommandChanged(dp As DependencyObject, e As DependencyPropertyChangedEventArgs)
	
			Dim permButton As IPermissionButtonBase
			Dim oldCommand As IPermissionCommand
			Dim newCommand As IPermissionCommand

			' Nothing is allowed and clears the command; any other command that isn't an
			' IPermissionCommand is rejected.
			If e.NewValue IsNot Nothing AndAlso Not (TypeOf e.NewValue Is IPermissionCommand) Then
				Throw New InvalidOperationException("PermissionButton received an incorrect command type")
			End If

			permButton = CType(dp, IPermissionButtonBase)
			oldCommand = TryCast(e.OldValue, IPermissionCommand)
			newCommand = TryCast(e.NewValue, IPermissionCommand)
			' GetValue builds the handler the first time for this button and returns that same
			' delegate later, so the handler removed is the one that was added.
			Dim handler As EventHandler = _handlers.GetValue(dp, Function(d) AddressOf DirectCast(d, IPermissionButtonBase).OnCanExecuteChanged)

			' Disconnect. The lock of a denied old command is released; a denied new command sets
			' it again below.
			If oldCommand IsNot Nothing Then RemoveHandler Input.CommandManager.RequerySuggested, handler
			If permButton.VisibilityLock Then
				permButton.VisibilityLock = False
				' The lock is cleared before ClearValue so the coerce callback lets the style or
				' default Visibility back through.
				dp.ClearValue(UIElement.VisibilityProperty)
			End If

			' Connect
			If newCommand IsNot Nothing Then
				' Fire once to be sure we're set when the new command comes into play
				If newCommand.MayExecute(CType(dp, ButtonBase).CommandParameter) = False Then
					' Damn straight set visibility property
					dp.SetValue(UIElement.VisibilityProperty, permButton.DisallowedVisibilityState)
					' Set after SetValue, so from here on any other Visibility value is coerced
					' back to DisallowedVisibilityState.
					permButton.VisibilityLock = True
				End If

				' Subscribe to can execute changed
				If newCommand.MayExecuteChanges Then AddHandler Input.CommandManager.RequerySuggested, handler
			End If
		End Sub

		Public Shared Sub OnVisibilityChanged(dp As DependencyObject, e As DependencyPropertyChangedEventArgs)
			' Don't need this now since AffectsMeasure on visibility property already triggers coervce
		End Sub

		''' <summary>
		''' Returns the requested value unchanged when unlocked. Example: locked with
		''' DisallowedVisibilityState Collapsed, a binding that sets Visible yields Collapsed.
		''' </summary>
		Public Shared Function CoerceVisibility(dp As DependencyObject, value As Object) As Object
			Dim permButton As IPermissionButtonBase

			permButton = CType(dp, IPermissionButtonBase)

			If permButton.VisibilityLock Then
				Return(permButton.DisallowedVisibilityState)
			Else
				Return(value)
			End If
		End Function

		''' <summary>
		''' Re-tests MayExecute on each requery. Coercion only runs when Visibility is re-evaluated,
		''' so flipping the lock alone wouldn't change the button; ClearValue or SetValue forces
		''' that. The target must be a ButtonBase whose Command is set.
		''' </summary>
		Public Shared Sub CanExecuteChanged(target As IPermissionButtonBase)
			Dim commandButton As ButtonBase

			commandButton = CType(target, ButtonBase)

			If target.PermissionCommand.MayExecute(commandButton.CommandParameter) Then
				target.VisibilityLock = False
				commandButton.ClearValue(UIElement.VisibilityProperty)
			Else
				target.VisibilityLock = True

				' Damn straight set visibility property
				commandButton.SetValue(UIElement.VisibilityProperty, target.DisallowedVisibilityState)
			End If
		End Sub

	End Class

End Namespace

#End Region
