Imports DevExpress.Xpf.Grid
Imports IxbeDor.Controls.GridControl.Enums
Imports System.Windows
Imports DevExpress.Data

Namespace Controls.GridControl.Classes

    ' Inherits from the DXGridColumn, do not nest the DXGridColumn somewhere else, because we need the full API of the DXGridColumn that will not be provided here
    ' Exposing the DXGrid here is a security Issue.
    Friend Class CustomDXGridColumn
        Inherits DevExpress.Xpf.Grid.GridColumn

        Public Sub New(name As String)
            ' Dots become underscores in the base Name, e.g. "Comp.Address.City" gives
            ' "Comp_Address_City". PreservedName keeps the dotted path. A Nothing name throws
            ' here.
            MyBase.Name = name.Replace(".", "_")
            Me.PreservedName = name
            ' This is built from the unmodified name, e.g. "DxFts_Comp.Address.City".
            Me.FiniteScrollingFilterName = String.Format("DxFts_{0}", name)
        End Sub

#Region "Properties"

        Public Property ContentAlignment As ColumnContentAlignment

        Public Property IsSecret As Boolean

        ''' <summary>
        ''' Our own representation of the GridColumn name property bc. the name property 
        ''' </summary>
        ''' <remarks></remarks>
        Friend Property PreservedName As String

        ''' <summary>
        ''' In case to enable a Fast but brutal... Infinite GridColumn (VirtualScrollingGrid) by cutting of the DbContext under the hood...
        ''' </summary>
        ''' <remarks>If you have more than 100 000 records just think about some sort of infinite fancy stuff and cut it under the hood by invoking IQueryable..in a bounded context over the db-flat infrastucture</remarks>
        Friend Property FiniteScrollingFilterName As String

        Public Property SearchProperty As String
        Public Property SearchStringConverts As Dictionary(Of String, Object)

        ''' <summary>
        ''' It is registered without metadata, so HasCustomContent defaults to False. As a
        ''' dependency property it can be bound or styled.
        ''' </summary>
        Public Shared ReadOnly HasCustomContentProperty As DependencyProperty = _
         DependencyProperty.Register("HasCustomContent", GetType(Boolean), GetType(CustomDXGridColumn))

        Public Property HasCustomContent As Boolean
            Get
                Return CBool(MyBase.GetValue(HasCustomContentProperty))
            End Get
            Set(ByVal value As Boolean)
                MyBase.SetValue(HasCustomContentProperty, value)
            End Set
        End Property

#End Region

        ''' <summary>
        ''' When a column is hidden, its sort order is dropped so it does not keep ordering the
        ''' rows.
        ''' </summary>
        Protected Overrides Sub OnVisibleChanged()
            MyBase.OnVisibleChanged()
            If Not Me.Visible Then
                MyBase.SortOrder = ColumnSortOrder.[None]
            End If
        End Sub

    End Class

End Namespace
