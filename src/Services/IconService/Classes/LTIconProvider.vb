' Supplies the built-in icons by loading an icon library XAML and rebuilding it into a dictionary
' whose merged dictionaries each hold exactly one icon, keyed by an Icons value.
' IconService.Register reads those merged dictionaries one by one, taking the first key and value
' of each. The provider always reports Guid.Empty as its id, which IconService treats as the
' built-in provider that may be registered again.
Imports System.Windows
Imports System.Collections.Generic
Imports IxbeDor.Classes.Constants
Imports System.Collections.ObjectModel
Imports IxbeDor.Services.IconService.Interfaces
Imports System.Runtime.CompilerServices
Imports System.Linq

Namespace Services.IconService.Classes
    ''' <summary>
    ''' Icon provider for the built-in icons
    ''' </summary>
    Public NotInheritable Class LTIconProvider
        Implements IIconProvider

        Public Shared ReadOnly LTIconGuid As Guid = Guid.Empty

        ''' <summary>
        ''' Iconinfo Dictionary
        ''' </summary>
        Private _iconDictionary As ResourceDictionary

        Public ReadOnly Property Guid As Guid Implements IIconProvider.Guid
            Get
                Return LTIconProvider.LTIconGuid
            End Get
        End Property


        ''' <summary>
        ''' Returns the icon provider's collection of Icons.
        ''' </summary>
        Public ReadOnly Property IconDictionary As ResourceDictionary Implements IIconProvider.IconDictionary
            Get
                ' Built on first read and cached; later reads return the same dictionary.
                If _iconDictionary Is Nothing Then
                    _iconDictionary = New ResourceDictionary()
                    Dim iconLib = New ResourceDictionary() With {.Source = New Uri("IxbeDor;component/Icons/Icons_Library.xaml", UriKind.Relative)}
                    For Each resourceDict In iconLib.MergedDictionaries
                        ' Only keys of type Icons count. A merged dictionary without one is
                        ' skipped, and if it has several, only the first is copied.
                        Dim iconKeyEnumerable = resourceDict.Keys.OfType(Of Icons)
                        If iconKeyEnumerable.Count <> 0 Then
                            ' The CType throws InvalidCastException when the entry is not an
                            ' IIconInfo.
                            Dim iconInformation = CType(resourceDict(iconKeyEnumerable(0)), IIconInfo)
                            Dim resDictToAdd = New ResourceDictionary()
                            resDictToAdd.Add(iconKeyEnumerable(0), iconInformation)
                            _iconDictionary.MergedDictionaries.Add(resDictToAdd)
                        End If
                    Next
                End If
                Return _iconDictionary
            End Get
        End Property

        Public ReadOnly Property ProviderName As String Implements IIconProvider.ProviderName
            Get
                Return "EvvaLin"
            End Get
        End Property
    End Class
End Namespace
