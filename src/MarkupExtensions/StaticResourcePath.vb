' Resolves a static resource the way StaticResourceExtension does and, when Path is set, returns
' the value reached by following that property path on the resource. The nested evaluator binds a
' private dependency property to the resource through the path, reads the result once, then clears
' the binding.
Imports System.Windows
Imports System.Windows.Data

Namespace MarkupExtensions
Public Class StaticResourcePath
	Inherits StaticResourceExtension

#Region "Properties"

	Public Property Path As PropertyPath

#End Region 'Properties

#Region "Constructors"

	Public Sub New(resourceKey As Object, path As PropertyPath)
		MyBase.New(resourceKey)
		Me.Path = path
	End Sub

#End Region 'Constructors

#Region "Methods"

	Public Overrides Function ProvideValue(serviceProvider As IServiceProvider) As Object
		Dim resource = MyBase.ProvideValue(serviceProvider)

		If Me.Path IsNot Nothing Then
			Return PathEvaluator.Evaluate(resource, Me.Path)
		End If

		Return resource
	End Function

#End Region 'Methods

	Private Class PathEvaluator
		Inherits DependencyObject

		Private Shared ReadOnly DummyProperty As DependencyProperty = DependencyProperty.Register("Dummy", GetType(Object), GetType(PathEvaluator), New UIPropertyMetadata(Nothing))

		Public Shared Function Evaluate(source As Object, path As PropertyPath) As Object
			Dim evaluator As New PathEvaluator()
			Dim binding As New Binding(path.Path) With {
		.Source = source
	}
			BindingOperations.SetBinding(evaluator, DummyProperty, binding)
			' The value is read straight after SetBinding. A path that does not resolve leaves the
			' property at its default, Nothing.
			Dim result As Object = evaluator.GetValue(DummyProperty)
			BindingOperations.ClearBinding(evaluator, DummyProperty)
			Return result
		End Function
	End Class
End Class
End Namespace
