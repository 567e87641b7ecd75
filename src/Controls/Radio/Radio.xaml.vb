' Lets the user pick one of several key/label choices and exposes the chosen key as a SelectedItem
' property that binds two-way by default. Choices are added to Items, which XAML fills as the
' control's content. Selection flows both ways between SelectedItem and the inner RadioList, and
' each side writes the other only when the values differ, so the two never trigger each other
' endlessly.
Imports System.Windows

Namespace Controls.Radio
Public Class RadioItem
    Public Property Key As Object
    Public Property Value As String
End Class

<System.Windows.Markup.ContentProperty("Items")>
Public Class Radio
    Public Enum RadioOrientation
        Horizontal = 0
        Vertical = 1
    End Enum

    Dim _items As IList
    Dim _Orientation As RadioOrientation

#Region "SelectedItem DP"

    Public Shared ReadOnly SelectedItemProperty As DependencyProperty =
        DependencyProperty.Register("SelectedItem", GetType(Object), GetType(Radio),
            New FrameworkPropertyMetadata(Nothing, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault,
            AddressOf OnSelectedItemChanged))

    Public Property SelectedItem() As Object
        Get
            Return GetValue(SelectedItemProperty)
        End Get
        Set(ByVal value As Object)
            SetValue(SelectedItemProperty, value)
        End Set
    End Property

    ''' <summary>
    ''' Runs when SelectedItem changes. It searches RadioList's ItemsSource for the RadioItem whose
    ''' Key equals the new value and selects it. A value that matches no key leaves the list
    ''' selection as it was. Every ItemsSource element is cast to RadioItem.
    ''' </summary>
    Private Shared Sub OnSelectedItemChanged(dp As DependencyObject, e As DependencyPropertyChangedEventArgs)
        Dim TargetControl As Radio = dp
        For Each obj As RadioItem In TargetControl.RadioList.ItemsSource
            If Object.Equals(obj.Key, e.NewValue) Then
                If TargetControl.RadioList.SelectedItem IsNot obj Then TargetControl.RadioList.SelectedItem = obj
            End If
        Next
    End Sub

#End Region

    Public Sub New()
        InitializeComponent()
    End Sub

    Public ReadOnly Property Items As IList
        Get
            ' The collection is created on first read, so every later caller gets the same
            ' instance.
            If _items Is Nothing Then
                _items = New IxbeDor.Classes.BindableCollection(Of RadioItem)
            End If
            Return _items
        End Get
    End Property

    ''' <summary>
    ''' This is a plain property with no change notification, so later changes don't reach anything
    ''' already bound to it.
    ''' </summary>
    Public Property Orientation As RadioOrientation
        Get
            Return _Orientation
        End Get
        Set(value As RadioOrientation)
            _Orientation = value
        End Set
    End Property

    Private Sub ListView_SelectionChanged(sender As Object, e As System.Windows.Controls.SelectionChangedEventArgs)
        If e.AddedItems IsNot Nothing AndAlso e.AddedItems.Count > 0 Then
            Dim TargetItem As RadioItem = e.AddedItems(0)
            ' Only the first added item counts, and a pure deselection leaves SelectedItem
            ' unchanged. The Equals check stops a list selection made by OnSelectedItemChanged
            ' from setting SelectedItem again.
            If SelectedItem Is Nothing OrElse Not SelectedItem.Equals(TargetItem.Key) Then SelectedItem = TargetItem.Key
        End If
    End Sub
End Class
End Namespace
