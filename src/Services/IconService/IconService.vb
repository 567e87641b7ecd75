' Keeps registered icons in a two-level map: provider guid, then integer icon key, then icon info.
' Instance lazily creates one shared service with double-checked locking and registers the
' built-in LTIconProvider into it. Register walks the provider's merged dictionaries, taking the
' first key and value of each as one icon. Registering the built-in guid again overwrites matching
' keys, while any other provider throws on a repeated guid or a repeated key.
Imports System.Windows
Imports IxbeDor.Services.IconService.Interfaces
Imports System.Collections.Generic

Namespace Services.IconService
    ''' <summary>
    ''' Service for handling icons.
    ''' </summary>
    Public Class IconService
        Implements IIconService

        Private Shared _instance As IconService
        Private Shared _lockObject As New Object
        Friend ReadOnly Icons As New Dictionary(Of Guid, Dictionary(Of Integer, IIconInfo))

        ''' <summary>
        ''' Instances made directly start empty and do not share the singleton's icons.
        ''' </summary>
        Public Sub New()
        End Sub

        ''' <summary>
        ''' Gets the singleton instance of the Icon Service, with the built-in icons registered.
        ''' </summary>
        Public Shared ReadOnly Property Instance As IconService
            Get
                ' The outer check avoids locking once the instance exists. The inner check stops
                ' two threads that both saw Nothing from each creating and registering an
                ' instance.
                If _instance Is Nothing Then
                    SyncLock _lockObject
                        If _instance Is Nothing Then
                            _instance = New IconService()
                            _instance.Register(New Classes.LTIconProvider())
                        End If
                    End SyncLock
                End If
                Return _instance
            End Get
        End Property


        ''' <summary>
        ''' Registers the Icons of a specific icon provider
        ''' </summary>
        ''' <param name="provider">Icon provider</param>
        Public Sub Register(ByVal provider As IIconProvider) Implements IIconService.Register
            If Not Icons.ContainsKey(provider.Guid) Then
                Icons.Add(provider.Guid, New Dictionary(Of Integer, IIconInfo))
            Else
                If provider.Guid <> IxbeDor.Services.IconService.Classes.LTIconProvider.LTIconGuid Then
                    Throw New InvalidOperationException($"IconService: Register: Duplicate icon provider guid {provider.Guid}")
                End If
            End If
            For Each dic As ResourceDictionary In provider.IconDictionary.MergedDictionaries
                Dim iconInfo = dic.Values.Cast(Of IIconInfo).ElementAt(0)
                ' Each key must unbox to Integer, or Cast throws InvalidCastException. An empty
                ' merged dictionary makes ElementAt(0) throw ArgumentOutOfRangeException.
                Dim key = dic.Keys.Cast(Of Integer).ElementAt(0)

                If Icons(provider.Guid).ContainsKey(key) Then
                    If provider.Guid = IxbeDor.Services.IconService.Classes.LTIconProvider.LTIconGuid Then
                        ' Example: registering LTIconProvider a second time finds its Guid.Empty
                        ' map already present, skips the duplicate-guid throw, and here replaces
                        ' each existing entry with the newly loaded info.
                        Icons(provider.Guid)(key) = iconInfo
                    Else
                        Throw New InvalidOperationException($"IconService: Register: Attempted to add duplicate key {key} to {provider.Guid}")
                    End If
                Else
                    Icons(provider.Guid).Add(key, iconInfo)
                End If
            Next
        End Sub
    End Class
End Namespace
