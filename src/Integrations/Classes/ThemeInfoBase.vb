' Exposes theme brushes for the computer-screen states (connected, unknown connection, not
' connected, disabled) by looking up fixed string keys in a ResourceDictionary given to the
' constructor. Each brush property hands its key to LookupResource, which returns Nothing when
' there is no dictionary, the key is absent, or the stored value is not exactly of the requested
' type. The dictionary sits in the settable ThemeLibrary property, so replacing it changes what
' every later lookup returns.
Imports System.Windows
Imports System.Windows.Media
Namespace Integrations.Classes
    ''' <inheritdoc />
    Public Class ThemeInfoBase
        Implements Integrations.Interfaces.IThemeInfo

        ''' <summary>
        ''' The supplied dictionary must hold the brushes under these exact keys; a missing or
        ''' misspelled key makes the matching property return Nothing rather than throw.
        ''' </summary>
        Private Const ComputerScreenConnected_SolidColorBrush_Key = "ThemeBrush_Connected"
        Private Const ComputerScreenUnknownConnection_SolidColorBrush_Key = "ThemeBrush_UnknownConnection"
        Private Const ComputerScreenNotConnected_SolidColorBrush_Key = "ThemeBrush_NotConnected"
        Private Const ComputerScreenDisabled_SolidColorBrush_Key = "ThemeBrush_Disabled"

        ''' <inheritdoc />
        Public Property ThemeLibrary As ResourceDictionary Implements Integrations.Interfaces.IThemeInfo.ThemeLibrary

        ''' <inheritdoc />
        Public ReadOnly Property ComputerScreen_Connected_SolidColorBrush As SolidColorBrush Implements Integrations.Interfaces.IThemeInfo.ComputerScreen_Connected_SolidColorBrush
            Get
                Return LookupResource(Of SolidColorBrush)(ComputerScreenConnected_SolidColorBrush_Key)
            End Get
        End Property

        ''' <inheritdoc />
        Public ReadOnly Property ComputerScreen_UnknownConnection_SolidColorBrush As SolidColorBrush Implements Integrations.Interfaces.IThemeInfo.ComputerScreen_UnknownConnection_SolidColorBrush
            Get
                Return LookupResource(Of SolidColorBrush)(ComputerScreenUnknownConnection_SolidColorBrush_Key)
            End Get
        End Property

        ''' <inheritdoc />
        Public ReadOnly Property ComputerScreen_NotConnected_SolidColorBrush As SolidColorBrush Implements Integrations.Interfaces.IThemeInfo.ComputerScreen_NotConnected_SolidColorBrush
            Get
                Return LookupResource(Of SolidColorBrush)(ComputerScreenNotConnected_SolidColorBrush_Key)
            End Get
        End Property

        ''' <inheritdoc />
        Public ReadOnly Property ComputerScreen_Disabled_SolidColorBrush As SolidColorBrush Implements Integrations.Interfaces.IThemeInfo.ComputerScreen_Disabled_SolidColorBrush
            Get
                Return LookupResource(Of SolidColorBrush)(ComputerScreenDisabled_SolidColorBrush_Key)
            End Get
        End Property

        ''' <summary>
        ''' Nothing is accepted here; every lookup then returns Nothing until ThemeLibrary is
        ''' assigned.
        ''' </summary>
        Sub New(library As ResourceDictionary)
            _ThemeLibrary = library
        End Sub

        Public Function LookupResource(Of T)(key As String) As T Implements Integrations.Interfaces.IThemeInfo.LookupResource
            ' An empty key is rejected the same way as a null one, both as ArgumentNullException.
            If String.IsNullOrEmpty(key) Then Throw New ArgumentNullException(NameOf(key))
            If _ThemeLibrary Is Nothing Then Return Nothing
            If _ThemeLibrary.Contains(key) Then
                Dim value = _ThemeLibrary(key)
                ' The test is for the exact runtime type, not assignability: a stored
                ' SolidColorBrush is found by LookupResource(Of SolidColorBrush), but
                ' LookupResource(Of Brush) for the same key returns Nothing.
                If value.GetType() Is GetType(T) Then
                    Return DirectCast(value, T)
                End If
            End If
            ' For a value-type T, Nothing here becomes that type's default value rather than a
            ' null reference.
            Return Nothing
        End Function
    End Class
End Namespace
