' A tab container that reports whether other tabs sit before or after it in the enclosing
' TabPanel. It looks up the visual tree each time either property is read, so the answers reflect
' the current tab order.
Imports IxbeDor.Classes

Namespace Controls.TabControl.Overrides
    Friend Class CustomTabItem : Inherits System.Windows.Controls.TabItem

        Public Sub New()
        End Sub

        Public ReadOnly Property HasLeftSibling As Boolean
            Get
                Dim Siblings = GetSiblings()
                If Siblings Is Nothing Then Return False
                ' The result is True when the first CustomTabItem in the panel is some other tab,
                ' meaning at least one tab precedes this one.
                Dim Leftmost = Siblings.First()
                Return Leftmost IsNot Nothing AndAlso Leftmost IsNot Me
            End Get
        End Property

        Public ReadOnly Property HasRightSibling As Boolean
            Get
                Dim Siblings = GetSiblings()
                If Siblings Is Nothing Then Return False
                Dim Rightmost = Siblings.LastOrDefault
                Return Rightmost IsNot Nothing AndAlso Rightmost IsNot Me
            End Get
        End Property

        ''' <summary>
        ''' Returns Nothing when no TabPanel ancestor is found, and both properties then report no
        ''' sibling. Children other than CustomTabItem are not counted.
        ''' </summary>
        Private Function GetSiblings() As IEnumerable(Of CustomTabItem)
            Dim Parent = HelperFunctions.TryFindParent(Of System.Windows.Controls.Primitives.TabPanel)(Me, True)
            If Parent IsNot Nothing AndAlso Parent.Children IsNot Nothing Then
                Return Parent.Children.OfType(Of CustomTabItem)()
            Else
                Return Nothing
            End If
        End Function
    End Class
End Namespace
