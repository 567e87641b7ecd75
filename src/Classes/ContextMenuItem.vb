' Holds one node of a context-menu tree: header text, an optional permission command with its
' parameter, selection state and a children collection. ContextMenuHelper reads these through
' IContextMenuItem, builds submenu copies with this constructor, and links sanitized children by
' setting their Parent. Disposal walks down the tree, disposing each child before clearing the
' collection.
Imports System.ComponentModel
Imports IxbeDor.Interfaces

Namespace Classes
Public Class ContextMenuItem
    Implements IContextMenuItem
    Implements IDisposable

#Region "Private Fields"
    ' Common Properties
    Private _command As IPermissionCommand
    Private _CommandParameter As Object
    Private _header As String
    ''' <summary>
    ''' Created with every instance, so Children is never Nothing for this class; a copy made by
    ''' ContextMenuHelper.Clone starts with this empty collection.
    ''' </summary>
    Private _children As New BindableCollection(Of IContextMenuItem)
    ' Needed to set the initial state of the new Merge Item menu item.
    Private _IsSelected As Boolean
    Private _selectionMode As IContextMenuItem.SubItemSelectionMode
#End Region

    ''' <summary>
    ''' Only the header is required; an item built from the header alone has no command and empty
    ''' children, so Sanitize keeps it as a leaf instead of dropping it.
    ''' </summary>
    Public Sub New(header As String, Optional command As IPermissionCommand = Nothing, Optional commandParameter As Object = Nothing, Optional isSelected As Boolean = False, Optional selectionMode As IContextMenuItem.SubItemSelectionMode = IContextMenuItem.SubItemSelectionMode.None)
        Me._header = header
        Me._command = command
        Me._selectionMode = selectionMode
        Me.CommandParameter = commandParameter
        Me.IsSelected = isSelected
    End Sub

#Region "Properties"
    Public ReadOnly Property Command As IPermissionCommand Implements IContextMenuItem.Command
        Get
            Return Me._command
        End Get
    End Property

    Public Property CommandParameter As Object Implements IContextMenuItem.CommandParameter
        Get
            Return Me._CommandParameter
        End Get
        Set(value As Object)
            Me._CommandParameter = value
        End Set
    End Property

    Public ReadOnly Property Header As String Implements IContextMenuItem.Header
        Get
            Return Me._header
        End Get
    End Property

    Public ReadOnly Property Children As IBindableCollection(Of IContextMenuItem) Implements IContextMenuItem.Children
        Get
            Return Me._children
        End Get
    End Property

    ' Needed to set the initial state of the new Merge Item menu item.
    Public Property IsSelected As Boolean Implements IContextMenuItem.IsSelected
        Get
            Return Me._IsSelected
        End Get
        Set(value As Boolean)
            Me._IsSelected = value
        End Set
    End Property

    ' A parent reference to make fixing this class easier.
    Public Property Parent As IContextMenuItem Implements IContextMenuItem.Parent

    ''' <summary>
    ''' Overridden by ContextMenuHeader and ContextMenuSeparator to return their marker interface
    ''' types; plain items report IContextMenuItem.
    ''' </summary>
    Public Overridable ReadOnly Property Type As Type Implements IContextMenuItem.Type
        Get
            Return GetType(IContextMenuItem)
        End Get
    End Property
    Public ReadOnly Property SelectionMode As IContextMenuItem.SubItemSelectionMode Implements IContextMenuItem.SelectionMode
        Get
            Return Me._selectionMode
        End Get
    End Property

#End Region

#Region "INotifyPropertyChanged"
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
#End Region

#Region "IDisposable"
    ''' <summary>
    ''' Set after the first call, so later Dispose calls skip the cleanup.
    ''' </summary>
    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                ' dispose managed state (managed objects).
                Me._command = Nothing
                Me.CommandParameter = Nothing
                Me._header = Nothing
                Me.Parent = Nothing

                ' Dispose the children.
                For Each child In Me.Children
                    ' Recursion releases a whole tree from its root; a submenu copy built by
                    ' Sanitize holds the caller's own leaf items as children, so disposing that
                    ' copy disposes those leaves too.
                    child.Dispose()
                Next

                Me.Children.Clear()
            End If
        End If
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "
    ''' <summary>
    ''' Always passes True, so every explicit call releases the managed references and children.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
    End Sub
#End Region
#End Region

End Class
End Namespace
