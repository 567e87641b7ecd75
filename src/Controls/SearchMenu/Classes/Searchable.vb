' Models the items of a search menu tree. An abstract base holds the display text, an optional
' icon number and the selection and visibility flags. Families nest further items in Children, and
' results carry a command, keywords and a tag. A family's Count walks that tree to total the
' visible results beneath it, and each item's TopLevelParent is assigned from outside. Disposal
' flows downward: disposing a family disposes each child before clearing its collection, and
' disposing a result releases its command on a background task.
Imports System.ComponentModel
Imports System.Windows
Imports IxbeDor.Classes
Imports IxbeDor.Controls.SearchMenu.Interfaces


Namespace Controls.SearchMenu.Classes
    ''' <summary>
    ''' Abstract base shared by families and results. It raises change notifications only for
    ''' IsSelected and IsVisible, so setting TopLevelParent, IsDisplaySearchable or
    ''' IsDisplayedOnlyWhenSearched does not notify bindings.
    ''' </summary>
    Public MustInherit Class Searchable
        Inherits ViewModelBase
        Implements ISearchable, ISearchableChild, ITypeProvider

#Region "Variables"
        Private ReadOnly _displayText As String
        Private ReadOnly _iconValue As Integer?
        Private _isSelected As Boolean
        ''' <summary>
        ''' Items start visible, so a new item is counted by SearchableFamily.Count until something
        ''' sets this to False.
        ''' </summary>
        Private _isVisible As Boolean = True
        Private _TopLevelParent As ISearchable
        ''' <summary>
        ''' Initialized per instance from Me.GetType(), so it holds the runtime subclass (for
        ''' example SearchableResult), not Searchable.
        ''' </summary>
        Private _type As Type = Me.GetType()

#End Region 'Variables

#Region "Constructors"
        Public Sub New(displayText As String, Optional icon As Integer? = Nothing)
            _displayText = displayText
            _iconValue = icon
        End Sub

#End Region 'Constructors

#Region "Properties"

        Public ReadOnly Property DisplayText As String Implements ISearchable.DisplayText
            Get
                Return _displayText
            End Get
        End Property

        Public ReadOnly Property IconValue As Integer? Implements ISearchable.IconValue
            Get
                Return _iconValue
            End Get
        End Property

        ''' <summary>
        ''' Implements <see cref="System.ComponentModel.INotifyPropertyChanged"/> using <see cref="ViewModelBase.SetProperty(Of T)(ByRef T, T, ByVal String)"/>
        ''' </summary>
        Public Property IsSelected As Boolean Implements ISearchable.IsSelected
            Get
                Return _isSelected
            End Get
            Set(value As Boolean)
                SetProperty(_isSelected, value, "IsSelected")
            End Set
        End Property

        ''' <summary>
        ''' Implements <see cref="System.ComponentModel.INotifyPropertyChanged"/> using <see cref="ViewModelBase.SetProperty(Of T)(ByRef T, T, ByVal String)"/>
        ''' </summary>
        Public Property IsVisible As Boolean Implements ISearchable.IsVisible
            Get
                Return _isVisible
            End Get
            Set(value As Boolean)
                SetProperty(_isVisible, value, "IsVisible")
            End Set
        End Property

        ''' <summary>
        ''' Plain setter: assigning a parent raises no property-changed notification.
        ''' </summary>
        Public Property TopLevelParent As ISearchable Implements ISearchableChild.TopLevelParent
            Get
                Return _TopLevelParent
            End Get
            Set(value As ISearchable)
                _TopLevelParent = value
            End Set
        End Property

        Public ReadOnly Property Type As Type Implements ITypeProvider.Type
            Get
                Return _type
            End Get
        End Property

        Public Property IsDisplaySearchable As Boolean = True Implements ISearchable.IsDisplaySearchable

        Public Property IsDisplayedOnlyWhenSearched As Boolean = False Implements ISearchable.IsDisplayedOnlyWhenSearched

#End Region 'Properties

#Region "Methods"
        ''' <summary>
        ''' The base implementation does nothing; SearchableFamily and SearchableResult override it
        ''' to release their children and commands.
        ''' </summary>
        Protected Overridable Sub Dispose(disposing As Boolean)

        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            ' Do not change this code. Put cleanup code in Dispose(disposing As Boolean) above.
            Dispose(True)
        End Sub
#End Region 'Methods
    End Class

    ''' <summary>
    ''' Adds no behaviour to SearchableResult; it only marks the item with ISearchableStatic and
    ''' forwards every constructor argument unchanged.
    ''' </summary>
    Public Class SearchableStatic
        Inherits SearchableResult
        Implements ISearchableStatic

#Region "Constructors"


        Public Sub New(displayText As String, command As Input.ICommand, Optional icon As Integer? = Nothing, Optional keywords As IEnumerable(Of String) = Nothing, Optional tag As Object = Nothing)
            MyBase.New(displayText, command, icon, keywords, tag)
        End Sub

#End Region 'Constructors

    End Class

    Public Class SearchableFamily
        Inherits Searchable
        Implements ISearchableFamily, ICountProvider

#Region "Variables"
        ''' <summary>
        ''' ReadOnly reference: the same collection lives as long as the item, and Dispose empties
        ''' it rather than replacing it.
        ''' </summary>
        Private ReadOnly _children As New BindableCollection(Of ISearchable)
        Private _isExpanded As Boolean
        ''' <summary>
        ''' Nothing means the count has not yet been computed; see Count.
        ''' </summary>
        Private _count As Integer? = Nothing

#End Region 'Variables

#Region "Constructors"
        Public Sub New(displayText As String, Optional icon As Integer? = Nothing)
            MyBase.New(displayText, icon)

        End Sub

#End Region 'Constructors

#Region "Properties"

        Public ReadOnly Property Children As BindableCollection(Of ISearchable) Implements ISearchableFamily.Children
            Get
                Return _children
            End Get
        End Property

        ''' <summary>
        ''' Implements <see cref="System.ComponentModel.INotifyPropertyChanged"/> using <see cref="ViewModelBase.SetProperty(Of T)(ByRef T, T, ByVal String)"/>
        ''' </summary>
        Public Property IsExpanded As Boolean Implements ISearchableFamily.IsExpanded
            Get
                Return _isExpanded
            End Get
            Set(value As Boolean)
                SetProperty(_isExpanded, value, "IsExpanded")
            End Set
        End Property

        Public ReadOnly Property Count As Integer Implements ICountProvider.Count
            Get
                ' Computed on first read and then cached; nothing in this class resets _count, so
                ' later reads return the total as it stood at that first read.
                If Not _count.HasValue Then
                    _count = CountItems(Children)
                End If
                Return _count.Value
            End Get
        End Property

#End Region 'Properties

#Region "Methods"


        ''' <summary>
        ''' Recursively totals visible results. A hidden item adds nothing, and a hidden family
        ''' skips its whole subtree; items that are neither result nor family add zero. Example: two
        ''' visible results plus a visible subfamily holding one visible and one hidden result gives
        ''' 2 + 1 = 3. SearchableStatic items count because they derive from SearchableResult.
        ''' </summary>
        Private Shared Function CountItems(items As ObjectModel.ObservableCollection(Of ISearchable)) As Integer
            Dim c = 0

            For Each si In items
                If si.IsVisible Then
                    If TypeOf si Is ISearchableResult Then
                        c += 1
                    ElseIf TypeOf si Is ISearchableFamily Then
                        c += CountItems(DirectCast(si, ISearchableFamily).Children)
                    End If
                End If
            Next


            Return c
        End Function

        ''' <summary>
        ''' Children are disposed while still in the collection and only then cleared, so each child
        ''' is released before the family drops its reference.
        ''' </summary>
        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing Then
                For Each i In Children
                    i.Dispose()
                Next
                Children.Clear(False)
            End If

        End Sub


#End Region 'Methods


    End Class

    Public Class SearchableResult
        Inherits Searchable
        Implements ISearchableResult

#Region "Variables"
        Private _command As Input.ICommand
        ''' <summary>
        ''' Filled from the constructor argument, so the caller's sequence is copied item by item
        ''' rather than kept.
        ''' </summary>
        Private ReadOnly _keywords As New ObjectModel.ObservableCollection(Of String)
        Private _tag As Object
#End Region 'Variables

#Region "Constructors"
        Public Sub New(displayText As String, command As Input.ICommand, Optional icon As Integer? = Nothing, Optional keywords As IEnumerable(Of String) = Nothing, Optional tag As Object = Nothing)
            MyBase.New(displayText, icon)
            _command = command
            _tag = tag
            ' Null keywords leave the collection empty instead of failing.
            If keywords IsNot Nothing Then
                For Each k In keywords
                    _keywords.Add(k)
                Next
            End If
        End Sub
#End Region 'Constructors

#Region "Properties"

        Public ReadOnly Property Command As Input.ICommand Implements ISearchableResult.Command
            Get
                Return _command
            End Get
        End Property


        Public ReadOnly Property Keywords As ObjectModel.ObservableCollection(Of String) Implements ISearchableResult.Keywords

            Get
                Return _keywords

            End Get
        End Property

        Public ReadOnly Property Tag As Object Implements ISearchableResult.Tag
            Get
                Return _tag
            End Get
        End Property

#End Region 'Properties

#Region "Methods"

        ''' <summary>
        ''' Replaces the command after construction; Command raises no change notification, so
        ''' bindings see the new command only when they read it again.
        ''' </summary>
        Public Sub UpdateCommand(myCommand As Input.ICommand)
            _command = myCommand
        End Sub

        Protected Overrides Sub Dispose(disposing As Boolean)
            ' The work runs on a thread-pool task, so Dispose returns before the command is
            ' released, and Command may still be non-null just after the call. Only RelayCommand
            ' instances are disposed; any other ICommand is simply dropped.
            Task.Run(Sub()


                         If disposing Then
                             If TypeOf Command Is RelayCommand Then
                                 DirectCast(Command, RelayCommand).Dispose()
                             End If
                             _command = Nothing
                         End If
                     End Sub)

        End Sub
#End Region 'Methods

    End Class
End Namespace
