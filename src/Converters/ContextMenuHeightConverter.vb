Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Data
Imports System.Globalization

Namespace Converters
    ''' <summary>
    ''' This converter is used to ensure that nested context menus do not
    ''' overflow off the bottom of the screen. This occurs because the context menu
    ''' has a -1 vertical offset from its defined placement target.
    ''' 
    ''' To perform, the converter accepts a binding to the ContextMenu.SubmenuOpened property
    ''' This fires when a parent menu is opened, and its object parameter is the sub-menu item
    ''' opened, which it then grabs the parent menu and its open target.
    ''' 
    ''' Using this data, the converter will then obtain the current positions
    ''' above the target. The converter fires when the submenu opens with a 
    ''' non-infinity height and once again when the submenu has closed, though at the time
    ''' of the submenu closing, the submenu perceives its against closer to it's placement
    ''' target, causing it to be pushed closer to its placement target than it actually is. 
    ''' As a result, we ensure that we return its MaxHeight if the ActualHeight is not a number
    ''' or it is infinity.
    ''' </summary>
    Friend Class ContextMenuHeightConverter
        Implements IMultiValueConverter

        ''' <summary>
        ''' values(0) is the submenu item and values(1) whether it is opening. Every path that finds
        ''' no limit returns PositiveInfinity.
        ''' </summary>
        Public Function Convert(values() As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements System.Windows.Data.IMultiValueConverter.Convert
            ' Unless the submenu is opening, ignore it.
            If CBool(values(1)) = False Then
                Return Double.PositiveInfinity
            End If

            ' if we don't have the right information, get out
            Dim val = values(0)
            If val Is Nothing Then
                Return Double.PositiveInfinity
            End If

            ' Now, walk up to the parent menu
            Dim item As MenuItem = CType(val, MenuItem)
            ' Climbs through nested MenuItems to the first ancestor that is not a MenuItem; only a
            ' ContextMenu there gives a limit.
            Dim logicalParent As Object = GetLogicalParent(item)

            While logicalParent IsNot Nothing AndAlso TypeOf logicalParent Is MenuItem
                logicalParent = GetLogicalParent(CType(logicalParent, MenuItem))
            End While

            If TypeOf logicalParent Is ContextMenu Then
                Dim parentMenu = CType(logicalParent, ContextMenu)

                ' If the parent's max height is infinity, and the parent menu
                ' ends with the potential that it will keep moving itself around so it will be visible
                ' with infinity, grab its placement target ancestors parent window's ActualHeight
                ' instead
                If Double.IsInfinity(parentMenu.MaxHeight) AndAlso parentMenu.PlacementTarget IsNot Nothing Then
                    ' An unlimited parent MaxHeight becomes three quarters of the owning window's
                    ' height, e.g. 800 × 0.75 = 600. With no owning window this falls through to
                    ' infinity.
                    Dim OwningParent = Window.GetWindow(parentMenu.PlacementTarget)
                    If OwningParent IsNot Nothing Then
                        Return OwningParent.ActualHeight * UIConstant_ContextMenuMaxHeightRatio
                    End If
                Else
                    ' Also reached when MaxHeight is infinite but there is no placement target, in
                    ' which case infinity is returned.
                    Return parentMenu.MaxHeight
                End If
            End If

            ' finally, return infinity if the above fails.
            Return Double.PositiveInfinity
        End Function

        Public Function ConvertBack(value As Object, targetTypes() As Type, parameter As Object, culture As CultureInfo) As Object() Implements System.Windows.Data.IMultiValueConverter.ConvertBack
            Throw New NotImplementedException()
        End Function

        ''' <summary>
        ''' Returns Nothing when the item has neither a parent nor a generating ItemsControl, which
        ''' ends the walk.
        ''' </summary>
        Private Function GetLogicalParent(ByVal item As MenuItem) As Object
            ' The idea here is we are trying to determine the logical ancestor
            ' - if the Parent is null, it's probably because this item is a first-level item (or even further down the tree).
            ' So, we call ItemsControlFromItemContainer which will get the proper parent depending on whether the Parent is null ...
            If item.Parent IsNot Nothing Then
                Return item.Parent
            Else
                Return ItemsControl.ItemsControlFromItemContainer(item)
            End If
        End Function
    End Class
End Namespace
