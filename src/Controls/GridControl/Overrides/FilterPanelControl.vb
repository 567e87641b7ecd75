' A DevExpress filter panel in which each new active filter is added to the panel's
' most-recently-used combo box, if not already listed, and then selected. The metadata override in
' the static constructor routes every ActiveFilterInfo change through OnActiveFilterInfoChanged.
' The combo box is found by its template part name.
Imports System
Imports System.Collections.ObjectModel
Imports System.Windows
Imports System.Windows.Controls
Imports DevExpress.Xpf.Core
Imports DevExpress.Xpf.Editors.Filtering
Imports DevExpress.Xpf.Grid

Namespace Controls.GridControl.Overrides
Friend Class FilterPanelControl
    Inherits DevExpress.Xpf.Grid.FilterPanelControl

    Public Sub New()
        MyBase.New()
    End Sub

    Shared Sub New()
        ' Overrides the metadata for this type only; the default stays Nothing and base types keep
        ' their own callback.
        FilterPanelControlBase.ActiveFilterInfoProperty.OverrideMetadata(GetType(FilterPanelControl), New PropertyMetadata(Nothing, New PropertyChangedCallback(AddressOf OnActiveFilterInfoChanged)))
    End Sub

    Private Shared Sub OnActiveFilterInfoChanged(ByVal dp As DependencyObject, ByVal e As DependencyPropertyChangedEventArgs)
        ' Clearing the filter leaves the combo box's list and selection as they were.
        If e.NewValue Is Nothing Then
            Return
        End If
        Dim operatorInfo As CriteriaOperatorInfo = DirectCast(e.NewValue, CriteriaOperatorInfo)
        Dim control As FilterPanelControl = DirectCast(dp, FilterPanelControl)
        ' Before the template is applied, GetTemplateChild returns Nothing, so filters set that
        ' early are not recorded.
        Dim mruComboBox As ComboBox = TryCast(control.GetTemplateChild("PART_FilterPanelMRUComboBox"), ComboBox)
        If mruComboBox IsNot Nothing Then
            If mruComboBox.ItemsSource Is Nothing Then
                ' The list is created on first use; an ItemsSource of any other collection type
                ' makes the CType below throw.
                mruComboBox.ItemsSource = New System.Collections.ObjectModel.ObservableCollection(Of CriteriaOperatorInfo)()
            End If
            Dim itemsSource As ObservableCollection(Of CriteriaOperatorInfo) = CType(mruComboBox.ItemsSource, Global.System.Collections.ObjectModel.ObservableCollection(Of DevExpress.Xpf.Core.CriteriaOperatorInfo))
            ' Contains uses CriteriaOperatorInfo equality, and a new instance built from the
            ' operator and text is what gets stored.
            If Not itemsSource.Contains(operatorInfo) Then
                itemsSource.Add(New CriteriaOperatorInfo(operatorInfo.FilterOperator, operatorInfo.FilterText))
            End If
            mruComboBox.SelectedItem = operatorInfo
            ' The combo box accepts no clicks when AllowMRUFilterList is False, but it still shows
            ' the selection.
            mruComboBox.IsHitTestVisible = CType(control.GetValue(FilterPanelControlBase.AllowMRUFilterListProperty), Boolean)
        End If
    End Sub
End Class
End Namespace
