Namespace Controls.SearchableTree.Interfaces
    ''' <summary>
    ''' How the tree's search box runs the search.
    ''' </summary>
    Public Interface ISearchableTreeBehavior

        ''' <summary>
        ''' True when the search runs only once Enter is pressed in the search box.
        ''' </summary>
        ReadOnly Property SearchOnEnterKey As Boolean

    End Interface
End Namespace
