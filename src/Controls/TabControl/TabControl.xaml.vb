' Code-behind for the tab control view. It reads its ITabControlViewModel from DataContext and
' selects the first tab on load when nothing is selected. On each selection change it marks the
' selected tab's content active and every other content inactive.
Imports IxbeDor.Interfaces
Imports System.Windows.Controls

Namespace Controls.TabControl
Public Class TabControl
    ''' <summary>
    ''' DataContext is converted implicitly, so a DataContext of another type fails when this
    ''' property is read.
    ''' </summary>
    Private ReadOnly Property ViewModel As Interfaces.ITabControlViewModel
        Get
            Return DataContext
        End Get
    End Property

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub TabControl_Loaded(sender As Object, e As EventArgs) Handles Me.Loaded
        If ViewModel IsNot Nothing AndAlso ViewModel.SelectedItem Is Nothing AndAlso ViewModel.Children IsNot Nothing AndAlso ViewModel.Children.Count > 0 Then
            ViewModel.SelectedItem = ViewModel.Children(0)
        End If
    End Sub

    Private Sub PART_TabControl_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        ' SelectionChanged is a routed event, so changes that bubble up from selectors inside tab
        ' content are ignored here.
        If sender IsNot e.OriginalSource Then Return
        ' The selected content becomes active and every other IActiveState content inactive. The
        ' base TabItem.Update ignores Nothing data. With no selection, every content is inactive.
        Dim SelectedItem = ViewModel.SelectedItem
        If TypeOf SelectedItem?.Content Is IActiveState Then
            DirectCast(SelectedItem.Content, IActiveState).IsActive = True
        End If
        For Each child In ViewModel.Children
            If child IsNot SelectedItem AndAlso TypeOf child.Content Is IActiveState Then
                DirectCast(child.Content, IActiveState).IsActive = False
            End If
        Next
        SelectedItem?.Update(Nothing)
    End Sub
End Class
End Namespace
