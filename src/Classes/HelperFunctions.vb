Imports System.Windows
Imports System.Windows.Controls.Primitives
Imports System.Windows.Media

Namespace Classes
''' <summary>
''' A collection of generic -- but useful -- xaml helper methods.
''' </summary>
Public NotInheritable Class HelperFunctions
    Private Sub New()
    End Sub

    ''' <summary>
    ''' Finds the first parent of a given dependency object that is of a given type. A search can optionally begin
    ''' with the first parent of the given child or with the child itself.
    ''' </summary>
    ''' <typeparam name="T">
    ''' The type of the object sought.  A generlization to a base class or interface is also allowed.
    ''' </typeparam>
    ''' <param name="child">The child whose parent is sought.</param>
    ''' <param name="includeChild">
    ''' If true, then the search begins with the given child; otherwise the search is started with the first parent of the given child.
    ''' </param>
    Public Shared Function TryFindParent(Of T As DependencyObject)(child As DependencyObject, Optional includeChild As Boolean = True) As T

        ' With includeChild False the child is skipped even when it is a T. The result is Nothing
        ' when child is Nothing or no ancestor matches.
        Dim parent = child
        Dim parentAsT = If(includeChild, TryCast(parent, T), Nothing)
        While parentAsT Is Nothing AndAlso parent IsNot Nothing
            parent = GetParentOjbect(parent)
            parentAsT = TryCast(parent, T)
        End While

        Return parentAsT

    End Function

    ''' <summary>
    ''' Content elements have no visual parent, so their content or logical parent is tried first.
    ''' Any other object that is not a Visual or Visual3D makes VisualTreeHelper.GetParent throw.
    ''' </summary>
    Public Shared Function GetParentOjbect(child As DependencyObject) As DependencyObject
        If child Is Nothing Then
            Return Nothing
        End If

        Dim contentElem As ContentElement = TryCast(child, ContentElement)
        If contentElem IsNot Nothing Then
            Dim parent As DependencyObject = ContentOperations.GetParent(contentElem)
            If parent IsNot Nothing Then
                Return parent
            End If

            Dim fce As FrameworkContentElement = TryCast(contentElem, FrameworkContentElement)
            Return If(fce Is Nothing, Nothing, fce.Parent)
        End If

        Dim frameworkElem As FrameworkElement = TryCast(child, FrameworkElement)
        If frameworkElem IsNot Nothing Then
            ' The logical parent is preferred. The visual parent is used only when an element has
            ' no logical parent, as with template-generated parts.
            Dim parent As DependencyObject = frameworkElem.Parent
            If parent IsNot Nothing Then
                Return parent
            End If
        End If

        Return VisualTreeHelper.GetParent(child)
    End Function

    ''' <summary>
    ''' The list starts with the item itself, then each ancestor of type T, nearest first. For
    ''' example, T=FrameworkElement on a TextBox gives [TextBox, Grid, ..., Window]. A Nothing item
    ''' gives a one-element list holding Nothing.
    ''' </summary>
    Public Shared Function GetLineage(Of T As DependencyObject)(item As T) As IList(Of T)
        Dim lineage As IList(Of T) = New List(Of T)() From {item}

        Dim parent As T = item
        Do
            parent = TryFindParent(Of T)(parent, False)
            If parent IsNot Nothing Then
                lineage.Add(parent)
            End If
        Loop While parent IsNot Nothing
        Return lineage

    End Function

#Region "GetVisualChildren"
    ''' <summary>
    ''' This walks the whole visual subtree depth-first, excluding the parent itself, and keeps
    ''' descending below children that are not T. Controls whose templates are not yet applied yield
    ''' nothing.
    ''' </summary>
    Public Shared Iterator Function GetVisualChildren(Of T As DependencyObject)(parent As DependencyObject) As IEnumerable(Of T)
        If parent Is Nothing Then
            Exit Function
        End If

        For i = 0 To VisualTreeHelper.GetChildrenCount(parent) - 1
            Dim child = VisualTreeHelper.GetChild(parent, i)
            If child IsNot Nothing AndAlso TypeOf child Is T Then
                Yield DirectCast(child, T)
            End If

            For Each nextChild In GetVisualChildren(Of T)(child)
                Yield nextChild
            Next
        Next

    End Function
#End Region

End Class
End Namespace
