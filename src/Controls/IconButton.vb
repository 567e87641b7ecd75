Namespace Controls
    ''' <summary>
    ''' Marked Obsolete, so every use draws a compiler warning.
    ''' </summary>
    <Obsolete>
    Public Class IconButton
        Inherits Windows.Controls.Button

#Region "Icon DP"
        ''' <summary>
        ''' Wraps IconProperty, so any Object can be stored and bound from XAML.
        ''' </summary>
        Public Property Icon As Object
            Get
                Return GetValue(IconProperty)
            End Get
            Set(value As Object)
                SetValue(IconProperty, value)
            End Set
        End Property
        ''' <summary>
        ''' The registered name "Icon" must match the wrapper property's name. With no metadata, the
        ''' default is Nothing and changes run no callback.
        ''' </summary>
        Public Shared Property IconProperty As Windows.DependencyProperty = Windows.DependencyProperty.Register("Icon", GetType(Object), GetType(IconButton))
#End Region


    End Class

End Namespace
