' Extends ObservableCollection with one shared suppression flag that silences CollectionChanged
' notifications. Every mutating method saves the current flag, sets it when asked to run silently,
' performs the base operation, then puts the saved value back, so nested or caller-set suppression
' survives. Bulk helpers reuse Add, and ReplaceWith follows a silent rebuild with a single Reset.
Imports System.Collections.ObjectModel
Imports System.collections.generic
Imports IxbeDor.Interfaces

Namespace Classes
    Public Class BindableCollection(Of T)
        Inherits ObservableCollection(Of T)
        Implements IBindableCollection(Of T)

        Public Sub New(items As IEnumerable(Of T))
            MyBase.New(items)
        End Sub

        Public Sub New()
            MyBase.New()
        End Sub

#Region "Properties"
        ''' <summary>
        ''' While true, OnCollectionChanged drops events outright rather than queuing them. Count
        ''' and indexer PropertyChanged notifications from the base class still fire.
        ''' </summary>
        Private _SuppressCollectionChanged As Boolean
        Public Property SuppressCollectionChanged As Boolean Implements IBindableCollection(Of T).SuppressCollectionChanged
            Get
                Return Me._SuppressCollectionChanged
            End Get
            Set(value As Boolean)
                Me._SuppressCollectionChanged = value
            End Set
        End Property
#End Region

        ' Add items into the collection, optionally suppressing collection changed
        Public Sub AddRange(items As IEnumerable(Of T), Optional silent As Boolean = False) Implements IBindableCollection(Of T).AddRange
            If items Is Nothing Then
                Throw New ArgumentNullException("items")
            End If

            ' Throws if called from inside a CollectionChanged handler while more than one handler
            ' is attached, before anything is modified.
            CheckReentrancy()
            Dim prevSuppressedValue As Boolean = SuppressCollectionChanged
            If silent Then SuppressCollectionChanged = True
            ' With silent False and no caller suppression, each item raises its own Add
            ' notification, so three items produce three events.
            For Each item As T In items

                Add(item)
            Next
            ' Restores the caller's flag rather than clearing it, so an AddRange inside an already
            ' suppressed block stays quiet.
            SuppressCollectionChanged = prevSuppressedValue
        End Sub

        Public Overloads Sub Move(source As Integer, destination As Integer, Optional silent As Boolean = False) Implements IBindableCollection(Of T).Move
            Dim prevSuppressedValue As Boolean = SuppressCollectionChanged
            If silent Then
                SuppressCollectionChanged = True
            End If

            ' The base Move raises a Move notification, which is filtered here through
            ' OnCollectionChanged like every other change.
            MyBase.Move(source, destination)
            SuppressCollectionChanged = prevSuppressedValue
        End Sub

        ' Suppress collection changed and fire reset
        Public Sub ReplaceWith(items As IEnumerable(Of T), Optional silent As Boolean = False) Implements IBindableCollection(Of T).ReplaceWith
            If items Is Nothing Then
                Throw New ArgumentNullException("BindableCollection: ReplaceWith: items is null")
            End If
            CheckReentrancy()

            Dim cacheSuppressed As Boolean = SuppressCollectionChanged
            SuppressCollectionChanged = True
            ' Clears the inner list directly, so no Reset is raised for the removal. Example: with
            ' [a, b], ReplaceWith({c}) empties the list, adds c with events off, then raises one
            ' Reset.
            Me.Items.Clear()
            For Each item As T In items
                Add(item)
            Next
            SuppressCollectionChanged = cacheSuppressed
            ' Raised after the flag is restored, so listeners get a single Reset for the whole
            ' swap unless the caller had suppression on or asked for a silent swap.
            If Not silent Then OnCollectionChanged(New System.Collections.Specialized.NotifyCollectionChangedEventArgs(System.Collections.Specialized.NotifyCollectionChangedAction.Reset))
        End Sub

        ''' <summary>
        ''' Every base notification passes through this override, so the single flag governs Add,
        ''' Remove, Move, Clear and Reset alike.
        ''' </summary>
        Protected Overrides Sub OnCollectionChanged(e As System.Collections.Specialized.NotifyCollectionChangedEventArgs)
            If Not SuppressCollectionChanged Then
                MyBase.OnCollectionChanged(e)
            End If
        End Sub

        Public Overloads Sub Add(item As T, Optional silent As Boolean = False) Implements IBindableCollection(Of T).Add
            Dim prevSuppressedValue As Boolean = SuppressCollectionChanged
            If silent Then
                SuppressCollectionChanged = True
            End If

            MyBase.Add(item)
            SuppressCollectionChanged = prevSuppressedValue
        End Sub

        Public Overloads Sub Clear(Optional silent As Boolean = False) Implements IBindableCollection(Of T).Clear
            Dim prevSuppressedValue As Boolean = SuppressCollectionChanged
            If silent Then
                SuppressCollectionChanged = True
            End If
            ' The base Clear raises a Reset unless suppression is on.
            MyBase.Clear()
            SuppressCollectionChanged = prevSuppressedValue
        End Sub
    End Class

End Namespace
