' Component that exposes an OData DataServiceQuery to DevExpress data controls as a server-mode
' list through IListSource. Setting Query also fixes ElementType and guesses KeyExpression;
' FixedFilterCriteria and DefaultSorting are optional. GetList returns a lazily created front end,
' which asks this owner through IODataServerModeFrontEndOwner whether it is ready and what to
' query. BeginInit and EndInit hold back catch-up until initialization is finished, and Query and
' KeyExpression are frozen once InternalList has been built. Front-end errors and inconsistencies
' are re-raised as events, and an unhandled inconsistency posts a reload to the current
' synchronization context.
Imports System.ComponentModel
Imports System.Reflection
Imports System.Threading
Imports Microsoft.OData.Client
Imports DevExpress.Data
Imports DevExpress.Data.Filtering
Imports DevExpress.Data.Filtering.Helpers
Imports DevExpress.Data.Helpers
Imports IxbeDor.ODataServerMode.Helpers

Namespace ODataServerMode
    Public Class ODataServerModeSource
        Inherits Component

        Implements IListSource
        Implements ISupportInitialize
        Implements IODataServerModeFrontEndOwner
        Implements IDXCloneable

        Public Event ExceptionThrown As EventHandler(Of ServerModeExceptionThrownEventArgs)
        Public Event InconsistencyDetected As EventHandler(Of ServerModeInconsistencyDetectedEventArgs)

        Private _list As ODataServerModeFrontEnd
        ''' <summary>
        ''' Never Nothing after construction, because a default extender is created when none is
        ''' passed.
        ''' </summary>
        Private ReadOnly _extender As ServerModeCoreExtender

        Public Sub New()
            Me.New(Nothing)
        End Sub

        Public Sub New(ByVal extender As ServerModeCoreExtender)
            If extender Is Nothing Then
                Me._extender = New ServerModeCoreExtender()
            Else
                Me._extender = extender
            End If
        End Sub

        ''' <summary>
        ''' Created on first use. The handlers are attached here, once, so events from the front end
        ''' are re-raised through this component's events.
        ''' </summary>
        Private ReadOnly Property List As ODataServerModeFrontEnd
            Get
                If Me._list Is Nothing Then
                    Me._list = CreateList()
                    AddHandler Me._list.InconsistencyDetected, AddressOf _List_InconsistencyDetected
                    AddHandler Me._list.ExceptionThrown, AddressOf _List_ExceptionThrown
                End If
                Return Me._list
            End Get
        End Property

        Public ReadOnly Property Extender As ServerModeCoreExtender
            Get
                Return Me._extender
            End Get
        End Property

        Private _internalList As ODataServerModeCore

        ''' <summary>
        ''' Built lazily by CreateInternalList; from then on the Query and KeyExpression setters
        ''' throw.
        ''' </summary>
        Protected ReadOnly Property InternalList As ODataServerModeCore
            Get
                If Me._internalList Is Nothing Then Me._internalList = CreateInternalList()
                Return Me._internalList
            End Get
        End Property

        Private Sub _List_ExceptionThrown(ByVal sender As Object, ByVal e As ServerModeExceptionThrownEventArgs)
            OnExceptionThrown(e)
        End Sub

        ''' <summary>
        ''' Mutable flag shared between the code that posts the reload and the posted callback.
        ''' </summary>
        Private Class PostState
            Public ShouldFailWithException As Boolean
        End Class

        ''' <summary>
        ''' Listeners get the first chance to handle the inconsistency. If none sets Handled, a
        ''' reload is posted instead of being run inline, and without a synchronization context
        ''' nothing is reloaded.
        ''' </summary>
        Private Sub _List_InconsistencyDetected(ByVal sender As Object, ByVal e As ServerModeInconsistencyDetectedEventArgs)
            OnInconsistencyDetected(e)
            If e.Handled Then
                Exit Sub
            End If

            Dim context As SynchronizationContext = SynchronizationContext.Current
            If IsGoodContext(context) Then
                Dim state As New PostState()
                ' The flag is True only while Post is running. If the context runs the callback
                ' synchronously inside Post, DoPostponedReload sees True and skips, so no reload
                ' happens inside the inconsistency handler. A callback that runs later sees False
                ' and reloads.
                state.ShouldFailWithException = True
                context.Post(AddressOf DoPostponedReload, state)
                state.ShouldFailWithException = False
            End If
        End Sub

        Private Sub DoPostponedReload(ByVal state As Object)
            If CType(state, PostState).ShouldFailWithException Then Exit Sub
            Me.Reload()
        End Sub

        ''' <summary>
        ''' Depth of nested BeginInit/EndInit pairs; zero means initialized.
        ''' </summary>
        Private _initCount As Integer = 0

        Private Function IsInitialized() As Boolean
            Return Me._initCount = 0
        End Function

        ''' <summary>
        ''' Skipped while BeginInit is open, so property changes during setup do not make the front
        ''' end catch up. For example, BeginInit raises the count to 1 and its own catch-up is
        ''' skipped; EndInit brings it back to 0 and the catch-up runs.
        ''' </summary>
        Private Sub ForceCatchUp()
            If Not Me.IsInitialized() Then Return
            Me.List.CatchUp()
        End Sub

        ''' <summary>
        ''' Keeps a KeyExpression that names a property of ElementType. Otherwise, including when
        ''' GetProperty throws on a Nothing or ambiguous name, it assigns the guessed key, which may
        ''' be empty. That assignment goes through the KeyExpression setter and so throws once
        ''' InternalList exists.
        ''' </summary>
        Private Sub FillKeyExpression()
            If ElementType Is Nothing Then Return
            Try
                If ElementType.GetProperty(KeyExpression) IsNot Nothing Then Return
            Catch
            End Try
            KeyExpression = ODataServerModeCore.GuessKeyExpression(ElementType)
        End Sub

        Protected Overridable Function CreateList() As ODataServerModeFrontEnd
            Return New ODataServerModeFrontEnd(Me, Extender)
        End Function

        Protected Overridable Function CreateInternalList() As ODataServerModeCore
            ' Needs both a query and a key. The core constructor parses the key string into a
            ' criteria.
            If Me.m_query Is Nothing OrElse Me.KeyExpression Is Nothing Then Throw New InvalidOperationException()
            Return New ODataServerModeCore(Me.m_query, Me.KeyExpression, Me.FixedFilterCriteria, Me.Extender)
        End Function

        ''' <summary>
        ''' Overridable so a subclass can refuse a context; by default any non-Nothing context is
        ''' accepted.
        ''' </summary>
        Protected Overridable Function IsGoodContext(ByVal context As SynchronizationContext) As Boolean
            If context Is Nothing Then Return False
            Return True
        End Function

        Public Overridable Sub OnExceptionThrown(ByVal ea As ServerModeExceptionThrownEventArgs)
            RaiseEvent ExceptionThrown(Me, ea)
        End Sub

        Public Overridable Sub OnInconsistencyDetected(ByVal ea As ServerModeInconsistencyDetectedEventArgs)
            RaiseEvent InconsistencyDetected(Me, ea)
        End Sub

        ''' <summary>
        ''' Refreshes the front-end list, creating it first if it does not exist yet.
        ''' </summary>
        Public Sub Reload()
            Me.List.Refresh()
        End Sub

        Public ReadOnly Property ContainsListCollection As Boolean Implements IListSource.ContainsListCollection
            Get
                ' False because GetList returns the rows themselves, not a list of lists.
                Return False
            End Get
        End Property

        Public Function GetList() As System.Collections.IList Implements IListSource.GetList
            Return Me.List
        End Function


        Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit
            Me._initCount += 1
            Me.ForceCatchUp()
        End Sub

        Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
            Me._initCount -= 1
            Me.ForceCatchUp()
        End Sub

        Private _elementType As Type

        Public Property ElementType As Type Implements IODataServerModeFrontEndOwner.ElementType
            Get
                Return Me._elementType
            End Get
            Set(ByVal value As Type)
                If Query IsNot Nothing Then
                    value = Query.ElementType
                End If
                If Equals(Me.ElementType, value) Then Return
                Me._elementType = value
                Me.FillKeyExpression()
                Me.ForceCatchUp()
            End Set
        End Property

        Private m_query As DataServiceQuery

        Public Property Query As DataServiceQuery
            Get
                Return Me.m_query
            End Get
            Set(ByVal value As DataServiceQuery)
                ' Setting a query writes the element type field directly, bypassing the
                ' ElementType setter, and then fills the key. Setting Nothing keeps the previous
                ' element type.
                If Me._internalList IsNot Nothing Then Throw New InvalidOperationException()
                Me.m_query = value
                If Me.m_query IsNot Nothing Then
                    Me._elementType = Me.m_query.ElementType
                    Me.FillKeyExpression()
                End If
                Me.ForceCatchUp()
            End Set
        End Property

        Private ReadOnly Property IODataServerModeFrontEndOwner_Query As IQueryable Implements IODataServerModeFrontEndOwner.Query
            Get
                Return Me.Query
            End Get
        End Property

        Private _isDesignMode As Boolean?

        ''' <summary>
        ''' The front end checks this before querying. It needs a non-empty key, a query, no open
        ''' BeginInit, and the component not in design mode; _isDesignMode is handed to the
        ''' design-mode helper.
        ''' </summary>
        Public Function IsReadyForTakeOff() As Boolean Implements IODataServerModeFrontEndOwner.IsReadyForTakeOff
            If Me.KeyExpression Is Nothing OrElse Me.KeyExpression.Length = 0 Then Return False
            If Me.Query Is Nothing Then Return False
            If Not Me.IsInitialized() Then Return False
            If DevExpress.Data.Helpers.IsDesignModeHelper.GetIsDesignModeBypassable(Me, Me._isDesignMode) Then Return False
            Return True
        End Function

        Private _key As String

        Public Property KeyExpression As String Implements IODataServerModeFrontEndOwner.KeyExpression
            Get
                Return Me._key
            End Get
            Set(ByVal value As String)
                If Me._internalList IsNot Nothing Then Throw New InvalidOperationException()
                Me._key = value
                Me.ForceCatchUp()
            End Set
        End Property

        Private _defaultSorting As String

        Public Property DefaultSorting As String Implements IODataServerModeFrontEndOwner.DefaultSorting
            Get
                Return Me._defaultSorting
            End Get
            Set(ByVal value As String)
                ' Nothing is stored as an empty string. Unlike the other setters, this one does
                ' not trigger a catch-up.
                If value Is Nothing Then value = String.Empty
                If Me.DefaultSorting = value Then Return
                Me._defaultSorting = value
            End Set
        End Property

        Private _fixedFilter As CriteriaOperator

        Public Property FixedFilterCriteria As CriteriaOperator Implements IODataServerModeFrontEndOwner.FixedFilterCriteria
            Get
                Return Me._fixedFilter
            End Get
            Set(ByVal value As CriteriaOperator)
                ' Compares by reference, like the core's SetFixedCriteria. Unlike Query and
                ' KeyExpression, this property is not frozen once InternalList exists.
                If Object.ReferenceEquals(Me.FixedFilterCriteria, value) Then Return
                Me._fixedFilter = value
                Me.ForceCatchUp()
            End Set
        End Property

        Private Function IDXCloneable_DXClone() As Object Implements IDXCloneable.DXClone
            Return Me.DXClone()
        End Function

        ''' <summary>
        ''' Copies fields directly, then assigns Query last through its setter, so the clone's
        ''' element type and key are settled against the query. The clone starts with no front end
        ''' or core, so both are built fresh on first use.
        ''' </summary>
        Protected Overridable Function DXClone() As Object
            Dim result = Me.DXCloneCreate()
            result._defaultSorting = Me._defaultSorting
            result._elementType = Me._elementType
            result._key = Me._key
            CopyEventDelegates(Of ODataServerModeSource)(Me, result, "InconsistencyDetected")
            CopyEventDelegates(Of ODataServerModeSource)(Me, result, "ExceptionThrown")
            result.Query = Me.Query
            Return result
        End Function

        ''' <summary>
        ''' Overridable factory so that cloning a subclass produces an instance of the subclass.
        ''' </summary>
        Protected Overridable Function DXCloneCreate() As ODataServerModeSource
            Return New ODataServerModeSource()
        End Function

        Public Shared Sub CopyEventDelegates(Of T)(ByVal sourceObject As T, ByVal targetObject As T, ByVal eventName As String)
            ' For an event named X, VB stores its delegate in a private field named XEvent. The
            ' whole multicast delegate is shared, so both objects raise to the same handlers. The
            ' field is looked up on T, which declares it, as a private field of a base class is
            ' not found on a derived runtime type.
            Dim eventField As FieldInfo = GetType(T).GetField((eventName + "Event"), BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.NonPublic)
            ' An unknown event name throws ArgumentException. When the source has no handlers, the
            ' target's field is left as it was.
            If eventField Is Nothing Then Throw New System.ArgumentException(String.Format("{0} is not an event on {1}", eventName, GetType(T).Name), "eventName")
            Dim eventDelegate As [Delegate] = TryCast(eventField.GetValue(sourceObject), [Delegate])
            If eventDelegate IsNot Nothing Then eventField.SetValue(targetObject, eventDelegate)
        End Sub

    End Class
End Namespace
