Imports System.Collections.Generic
Imports System.Windows.Controls.Primitives
Imports System.Windows.Input
Imports System.Windows.Media
Imports IxbeDor.Integrations.Interfaces

Namespace Integrations.Classes
''' <summary>
''' Base for toolbar action icons. Every property except CustomPopupPlacementCallback raises change
''' notification.
''' </summary>
Public MustInherit Class ActionItemViewModelBase
    Inherits ViewModelBase
    Implements IActionItemViewModel

#Region " Private, Final Declarations "

    Private _clickCommand As ICommand
    Private _shortcutItems As IEnumerable(Of IShortcutItem)
    Private _icon As ImageSource
    Private _tooltip As String
    Private _themeInfo As IThemeInfo

#End Region ' Private, Final Declarations


#Region " Public Properties "

    ''' <summary>
    ''' The command to be carried out on clicking the icon.
    ''' </summary>
    Public Property ClickCommand As ICommand Implements IActionItemViewModel.ClickCommand
        Get
            Return _clickCommand
        End Get
        Set(value As ICommand)
            SetProperty(_clickCommand, value, NameOf(ClickCommand))
        End Set
    End Property

    ''' <summary> 
    ''' The shortcuts to be shown in a drop down for a given icon.
    ''' </summary>
    Public Property ShortcutItems As IEnumerable(Of IShortcutItem) Implements IActionItemViewModel.ShortcutItems
        Get
            Return _shortcutItems
        End Get
        Set(value As IEnumerable(Of IShortcutItem))
            SetProperty(_shortcutItems, value, NameOf(ShortcutItems))
        End Set
    End Property

    ''' <summary>
    ''' The icon to be shown.
    ''' </summary>
    Public Property Icon As ImageSource Implements IActionItemViewModel.Icon
        Get
            Return _icon
        End Get
        Set(value As ImageSource)
            SetProperty(_icon, value, NameOf(Icon))
        End Set
    End Property

    ''' <summary>
    ''' The tooltip to show on hover.
    ''' </summary>
    Public Property ToolTip As String Implements IActionItemViewModel.ToolTip
        Get
            Return _tooltip
        End Get
        Set(value As String)
            SetProperty(_tooltip, value, NameOf(ToolTip))
        End Set
    End Property

    ''' <summary>
    ''' The theme info is set by the tool site to get to know if the currently
    ''' selected theme should be influenced by this viewmodel.
    ''' </summary>
    Public Property ThemeInfo As IThemeInfo Implements IActionItemViewModel.ThemeInfo
        Get
            Return _themeInfo
        End Get
        Set(value As IThemeInfo)
            SetProperty(_themeInfo, value, NameOf(ThemeInfo))
        End Set
    End Property

    ''' <summary>
    ''' Auto property; assigning it raises no PropertyChanged.
    ''' </summary>
    Public Property CustomPopupPlacementCallback As CustomPopupPlacementCallback _
        Implements IActionItemViewModel.CustomPopupPlacementCallback

#End Region ' Public Properties


#Region " Public Methods "

    ''' <summary>
    ''' Leaves every property Nothing, for subclasses that fill them in later.
    ''' </summary>
    Public Sub New()
    End Sub
    Public Sub New(ClickCommand As ICommand, Icon As ImageSource, ToolTip As String,
                   ShortcutItems As IEnumerable(Of IShortcutItem),
                   themeInfo As IThemeInfo)
        ' The command, shortcut items and theme info go straight to fields without notifications.
        ' Icon and ToolTip go through their setters and so raise PropertyChanged during
        ' construction.
        _clickCommand = ClickCommand
        Me.Icon = Icon
        Me.ToolTip = ToolTip
        _shortcutItems = ShortcutItems
        _themeInfo = themeInfo
    End Sub

#End Region ' Public Methods

End Class
End Namespace
