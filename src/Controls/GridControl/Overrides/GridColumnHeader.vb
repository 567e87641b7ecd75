' A DevExpress column header subclass with an IsDragged dependency property that styles can read.
' On mouse enter it makes sure its drag helper is the local GridDragDropElementHelper, which keeps
' IsDragged up to date. The base's non-public DragDropHelper is reached through reflection, and
' UpdateHeaderContainer is overridden to do nothing.
Imports System.Reflection
Imports System.Windows
Imports System.Windows.Input
Imports DevExpress.Xpf.Core
Imports DevExpress.Xpf.Core.Native
Imports DevExpress.Xpf.Grid
Imports DevExpress.Xpf.Grid.Native

Namespace Controls.GridControl.Overrides
Friend Class GridColumnHeader
    Inherits DevExpress.Xpf.Grid.GridColumnHeader

    ''' <summary>
    ''' Defaults to False and is written by GridDragDropElementHelper at the start and end of each
    ''' drag.
    ''' </summary>
    Public Shared ReadOnly IsDraggedProperty As DependencyProperty = DependencyProperty.Register("IsDragged", GetType(Boolean), GetType(GridColumnHeader), New PropertyMetadata(False))

    Public Sub New()
        MyBase.New()
    End Sub
    Public Property IsDragged As Boolean
        Get
            Return GetValue(IsDraggedProperty)
        End Get
        Set
            SetValue(IsDraggedProperty, value)
        End Set
    End Property

    ''' <summary>
    ''' Looked up once per type, for the instance property declared non-public on BaseGridHeader.
    ''' </summary>
    Private Shared ReadOnly _dragDropHelperInfo As PropertyInfo = GetType(BaseGridHeader).GetProperty("DragDropHelper", BindingFlags.NonPublic Or BindingFlags.Instance)

    Protected Overloads Property DragDropHelper As DragDropElementHelper
        Get
            Return DirectCast(_dragDropHelperInfo.GetValue(Me), DragDropElementHelper)
        End Get
        Set
            _dragDropHelperInfo.SetValue(Me, value)
        End Set
    End Property

    Protected Overloads Overrides Sub UpdateHeaderContainer()
        ' do nothing.
    End Sub

    ''' <summary>
    ''' The helper is swapped in before the base handles the hover, so a drag that starts after this
    ''' mouse enter uses the local helper; an existing local helper is kept.
    ''' </summary>
    Protected Overloads Overrides Sub OnMouseEnter(ByVal e As MouseEventArgs)
        If Not (TypeOf DragDropHelper Is GridDragDropElementHelper) Then
            DragDropHelper = New GridDragDropElementHelper(Me, True)
        End If

        MyBase.OnMouseEnter(e)

    End Sub

End Class
End Namespace
