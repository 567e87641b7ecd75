' Stand-in for DevExpress WPF core (DevExpress.Xpf.Core), which is not served: the windows, message
' box, theme setting and message box strings the library names, and the grid's column chooser
' state, filter panel base, filter list entry and drag-and-drop helper, kept plain.
Imports System.Windows
Imports System.Windows.Controls
Imports DevExpress.Data.Filtering
Imports DevExpress.Mvvm
Imports DevExpress.Utils.Localization
Imports DevExpress.Xpf.Core.Native

Namespace DevExpress.Xpf.Core
    Public Enum DXMessageBoxStringId
        Ok
        Cancel
        Yes
        No
    End Enum

    Public Class DXWindow
        Inherits Window

        Public Property ShowIcon As Boolean = True
        Public Property ResizeBorderThickness As Thickness
    End Class

    ''' <summary>
    ''' A window that shows its content above one button per command of CommandsSource.
    ''' </summary>
    Public Class DXDialogWindow
        Inherits DXWindow

        Public Property CommandsSource As IEnumerable(Of UICommand)

        ''' <summary>
        ''' Shows the window modally and returns the command whose button closed it, or Nothing
        ''' when it was closed otherwise. A button runs its command and is enabled as the command
        ''' allows.
        ''' </summary>
        Public Function ShowDialogWindow() As UICommand
            Dim result As UICommand = Nothing
            If CommandsSource IsNot Nothing Then
                Dim buttons As New StackPanel With {.Orientation = Orientation.Horizontal, .HorizontalAlignment = HorizontalAlignment.Right}
                For Each uiCommand In CommandsSource
                    Dim button As New Button With {.Content = uiCommand.Caption, .Command = uiCommand.Command, .IsDefault = uiCommand.IsDefault,
                                                   .MinWidth = 75, .Margin = New Thickness(5)}
                    Dim clicked = uiCommand
                    AddHandler button.Click, Sub()
                                                 result = clicked
                                                 Close()
                                             End Sub
                    buttons.Children.Add(button)
                Next
                Dim view = Content
                Content = Nothing
                Dim panel As New DockPanel
                DockPanel.SetDock(buttons, Dock.Bottom)
                panel.Children.Add(buttons)
                panel.Children.Add(New ContentPresenter With {.Content = view})
                Content = panel
            End If
            ShowDialog()
            Return result
        End Function
    End Class

    Public NotInheritable Class ThemeManager
        Private Sub New()
        End Sub

        Public Shared ReadOnly ThemeNameProperty As DependencyProperty =
            DependencyProperty.RegisterAttached("ThemeName", GetType(String), GetType(ThemeManager))

        Public Shared Sub SetThemeName(element As DependencyObject, value As String)
            element.SetValue(ThemeNameProperty, value)
        End Sub
    End Class

    ''' <summary>
    ''' Message boxes, shown as the system message box.
    ''' </summary>
    Public NotInheritable Class DXMessageBox
        Private Sub New()
        End Sub

        Public Shared Function Show(owner As Window, messageBoxText As String, caption As String, button As MessageBoxButton) As MessageBoxResult
            Return Show(owner, messageBoxText, caption, button, MessageBoxImage.None, MessageBoxResult.None)
        End Function

        Public Shared Function Show(owner As Window, messageBoxText As String, caption As String, button As MessageBoxButton,
                                    icon As MessageBoxImage, defaultResult As MessageBoxResult) As MessageBoxResult
            If owner Is Nothing Then Return MessageBox.Show(messageBoxText, caption, button, icon, defaultResult)
            Return MessageBox.Show(owner, messageBoxText, caption, button, icon, defaultResult)
        End Function
    End Class

    ''' <summary>
    ''' Button captions of dialog windows, taken from the active message box localizer.
    ''' </summary>
    Public Class DXDialogWindowMessageBoxButtonLocalizer
        Implements IMessageBoxButtonLocalizer

        Public Function Localize(result As MessageBoxResult) As String Implements IMessageBoxButtonLocalizer.Localize
            Dim localizer = If(XtraLocalizer(Of DXMessageBoxStringId).Active, New DXMessageBoxLocalizer)
            Select Case result
                Case MessageBoxResult.OK
                    Return localizer.GetLocalizedString(DXMessageBoxStringId.Ok)
                Case MessageBoxResult.Cancel
                    Return localizer.GetLocalizedString(DXMessageBoxStringId.Cancel)
                Case MessageBoxResult.Yes
                    Return localizer.GetLocalizedString(DXMessageBoxStringId.Yes)
                Case MessageBoxResult.No
                    Return localizer.GetLocalizedString(DXMessageBoxStringId.No)
                Case Else
                    Return result.ToString()
            End Select
        End Function
    End Class

    Public Class DefaultColumnChooserState
        Public Property Size As Size
        Public Property Location As Point
    End Class

    ''' <summary>
    ''' A filter with its display text.
    ''' </summary>
    Public Class CriteriaOperatorInfo
        Public Sub New(filterOperator As CriteriaOperator, filterText As String)
            Me.FilterOperator = filterOperator
            Me.FilterText = filterText
        End Sub

        Public ReadOnly Property FilterOperator As CriteriaOperator
        Public ReadOnly Property FilterText As String
    End Class

    Public Class FilterPanelControlBase
        Inherits Control

        Public Shared ReadOnly ActiveFilterInfoProperty As DependencyProperty = DependencyProperty.Register("ActiveFilterInfo", GetType(CriteriaOperatorInfo), GetType(FilterPanelControlBase))
        Public Shared ReadOnly AllowMRUFilterListProperty As DependencyProperty = DependencyProperty.Register("AllowMRUFilterList", GetType(Boolean), GetType(FilterPanelControlBase), New PropertyMetadata(True))
    End Class

    Public Interface ISupportDragDrop
    End Interface

    Public Class IndependentMouseEventArgs
        Inherits EventArgs
    End Class

    Public Class IndependentMouseButtonEventArgs
        Inherits IndependentMouseEventArgs
    End Class

    ''' <summary>
    ''' Drags an element: IsDragging is True from StartDragging to EndDragging.
    ''' </summary>
    Public Class DragDropElementHelper
        Public Sub New(supportDragDrop As ISupportDragDrop, Optional isRelativeMode As Boolean = True)
            Me.SupportDragDrop = supportDragDrop
        End Sub

        Public ReadOnly Property SupportDragDrop As ISupportDragDrop
        Public Property IsDragging As Boolean

        Protected Overridable Sub StartDragging(offset As Point, e As IndependentMouseEventArgs)
            IsDragging = True
        End Sub

        Protected Overridable Sub EndDragging(e As IndependentMouseButtonEventArgs)
            IsDragging = False
        End Sub
    End Class
End Namespace
