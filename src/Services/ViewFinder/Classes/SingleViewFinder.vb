Imports System.Windows

Namespace Services.ViewFinder.Classes

    ''' <summary>
    ''' Lazily Instantiates a View type on request using a dynamic creation method
    ''' </summary>
    Public Class SingleViewFinder(Of TKey)
        Implements Interfaces.ISingleViewFinder(Of TKey)

#Region "Properties"
        Private Property AlreadyRegistered As Boolean = False
        Private Property ViewType As Type = Nothing
#End Region

#Region "Methods"
        ''' <summary>
        ''' Initializes a new instance of <see cref="SingleViewFinder(Of TKey)"/>
        ''' </summary>
        Friend Sub New()

        End Sub

        ''' <summary>
        ''' Registers a view with the provider
        ''' </summary>
        ''' <typeparam name="TView">The required view type</typeparam>
        ''' <exception cref="InvalidOperationException">Thrown when the function has already been registered</exception>
        Public Sub Register(Of TView As {FrameworkElement, New})() Implements Interfaces.ISingleViewFinder(Of TKey).Register
            ' Registration is one-shot: a second call throws even for the same view type, so the
            ' first registered view is kept.
            If AlreadyRegistered Then Throw New InvalidOperationException($"{NameOf(SingleViewFinder(Of TKey))}.{NameOf(Register)}: Already registered")

            ' Only the type is stored. The TView constraint guarantees a public parameterless
            ' constructor for the emitted factory to call.
            ViewType = GetType(TView)
            AlreadyRegistered = True
        End Sub

        ''' <summary>
        ''' Provides the single registered view
        ''' </summary>
        ''' <returns>The registered View</returns>
        ''' <exception cref="InvalidOperationException">Thrown when no view has been registered</exception>
        Public Function ProvideView() As FrameworkElement Implements Interfaces.ISingleViewFinder(Of TKey).ProvideView
            ' Each call builds a new view instance. The constructor delegate comes from the cache
            ' owned by ViewFinder(Of TKey), which is shared with finders of the same TKey.
            If ViewType Is Nothing Then Throw New InvalidOperationException($"{NameOf(SingleViewFinder(Of TKey))}.{NameOf(ProvideView)}: No registered view")

            Return CType(ViewFinder(Of TKey).ConstructorFactory.CreateConstructor(ViewType).Invoke(), FrameworkElement)
        End Function
#End Region

    End Class

End Namespace
