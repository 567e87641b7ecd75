' Fills its content once from an ISingleViewFinder, when DataContext or ViewFinder changes and no
' content is present yet.
Imports System.Windows
Imports IxbeDor.Services.ViewFinder.Interfaces

Namespace Controls
    Public Class SingleViewMaster
        Inherits System.Windows.Controls.ContentControl

        Public Shared ReadOnly ViewFinderProperty As DependencyProperty = DependencyProperty.Register("ViewFinder", GetType(ISingleViewFinder), GetType(SingleViewMaster))

        Public Property ViewFinder() As ISingleViewFinder
            Get
                Return DirectCast(GetValue(ViewFinderProperty), ISingleViewFinder)
            End Get
            Set(ByVal value As ISingleViewFinder)
                SetValue(ViewFinderProperty, value)
            End Set
        End Property

        Protected Overrides Sub OnPropertyChanged(e As DependencyPropertyChangedEventArgs)
            MyBase.OnPropertyChanged(e)
            If e.Property Is FrameworkElement.DataContextProperty OrElse e.Property Is ViewFinderProperty Then
                ' Content is only filled while it is empty, so once a view is provided, later
                ' DataContext or ViewFinder changes leave it in place. Setting Content to Nothing
                ' lets the next such change fill it again.
                If Content Is Nothing AndAlso ViewFinder IsNot Nothing Then
                    Content = ViewFinder.ProvideView()
                End If
            End If
        End Sub
    End Class
End Namespace
