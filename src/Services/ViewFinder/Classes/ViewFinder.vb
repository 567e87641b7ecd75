' Maps keys to view types and builds a new view instance on every request. Register stores a view
' type under a key. ProvideView looks the type up and passes it to CreateView, which gets a
' parameterless-constructor delegate from the nested ConstructorFactory. That factory emits one
' delegate per view type and caches it; the cache is shared by all finders with the same TKey, so
' only the first request for a type pays the emit cost.
Imports System.Reflection.Emit
Imports System.Windows

Namespace Services.ViewFinder.Classes

    ''' <summary>
    ''' Lookup Class to provide Framework Elements (Views) for provided Keys
    ''' </summary>
    ''' <typeparam name="TKey">Lookup Key Type</typeparam>

    Public Class ViewFinder(Of TKey)
        Implements Interfaces.IViewFinder(Of TKey)

#Region "Fields"
        ''' <summary>
        ''' Holds view types, not instances, and derived finders read it directly to do their own
        ''' matching.
        ''' </summary>
        Protected Lookup As Dictionary(Of TKey, Type) = New Dictionary(Of TKey, Type)
#End Region

#Region "Methods"
        ''' <summary>
        ''' Initializes a new instance of <see cref="ViewFinder(Of TKey)"/>
        ''' </summary>
        Public Sub New()

        End Sub

        Public Overridable Sub Register(Of TView As {FrameworkElement, New})(key As TKey) Implements Interfaces.IViewFinder(Of TKey).Register
            If key Is Nothing Then Throw New ArgumentNullException(NameOf(key))
            ' A duplicate key is rejected rather than overwritten, so the first registration for a
            ' key stays in force.
            If Lookup.ContainsKey(key) Then Throw New ArgumentException($"{NameOf(ViewFinder(Of TKey))}.{NameOf(Register)}: Duplicate key {key}")

            Lookup.Add(key, GetType(TView))
        End Sub

        Public Overridable Function ProvideView(key As TKey) As FrameworkElement Implements Interfaces.IViewFinder(Of TKey).ProvideView
            If key Is Nothing Then Throw New ArgumentNullException(NameOf(key))
            If Not Lookup.ContainsKey(key) Then Throw New KeyNotFoundException($"{NameOf(ViewFinder(Of TKey))}.{NameOf(ProvideView)}: Key {key} not found")

            Return CreateView(Lookup(key))
        End Function
#End Region

#Region "Support Methods"
        ''' <summary>
        ''' Provides an instance of the Containing Type
        ''' </summary>
        Protected Function CreateView(type As Type) As FrameworkElement
            ' Types that come through Register carry the New constraint, so GetConstructor below
            ' finds a parameterless constructor for them.
            Return CType(ConstructorFactory.CreateConstructor(type).Invoke(), FrameworkElement)
        End Function


        ''' <summary>
        ''' Being nested in a generic class, each closed ViewFinder(Of TKey) gets its own
        ''' ConstructorFactory type and therefore its own static cache.
        ''' </summary>
        Friend NotInheritable Class ConstructorFactory

            Public Delegate Function Constructor() As Object

            Private Shared ReadOnly _constructorCache As Hashtable = Hashtable.Synchronized(New Hashtable())
            Private Shared ReadOnly _constructorType As Type = GetType(Constructor)

            Private Sub New()

                ' Disallow instance creation
            End Sub

            Public Shared Function CreateConstructor(type As Type) As Constructor

                ' The first read takes no lock. Hashtable.Synchronized allows reads alongside a
                ' writer, and a missing key reads as Nothing.
                Dim c As Constructor = TryCast(_constructorCache(type), Constructor)

                If c Is Nothing Then

                    SyncLock _constructorCache.SyncRoot

                        ' This checks again under the lock, because another thread may have cached
                        ' the delegate between the first read and taking the lock. Without this
                        ' check, Add would throw on the duplicate key.
                        c = TryCast(_constructorCache(type), Constructor)

                        If c Is Nothing Then

                            ' Giving the target type as owner lets the emitted code call that
                            ' type's constructor under the type's own access rules.
                            Dim dynMethod As New DynamicMethod(String.Format("DM$OBJ_FACTORY_{0}", type.Name), GetType(Object), Nothing, type)
                            Dim il As ILGenerator = dynMethod.GetILGenerator

                            il.Emit(OpCodes.Newobj, type.GetConstructor(System.Type.EmptyTypes))
                            il.Emit(OpCodes.Ret)
                            c = CType(dynMethod.CreateDelegate(_constructorType), Constructor)

                            _constructorCache.Add(type, c)

                        End If

                    End SyncLock

                End If

                Return c
            End Function
        End Class
#End Region
    End Class

End Namespace
