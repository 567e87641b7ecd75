' A resource dictionary whose merged-dictionary list accepts new entries only when running in a
' designer. The constructor uses reflection to swap the base class's private merged-dictionary
' field for a collection that discards inserts outside design mode, so dictionaries merged at run
' time are not loaded.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Reflection
Imports System.Windows

Namespace Classes
' ReSharper Disable once InconsistentNaming
''' <summary>
''' Resource dictionary that prevents it's children from being rendered in a WPF designer, namely Blend.
''' </summary>
Public Class DesignResourceDictionary
    Inherits ResourceDictionary

    Private Shared ReadOnly _fieldInfo As FieldInfo = GetType(ResourceDictionary).GetField("_mergedDictionaries", BindingFlags.Instance Or BindingFlags.NonPublic)
    Private ReadOnly _impotentMergedDictionaries As ObservableCollection(Of ResourceDictionary) = New NoOpObservableCollection(Of ResourceDictionary)

    Public Sub New()
        ' If the private field is not found, the base collection stays in place and merging
        ' behaves as in a plain ResourceDictionary.
        If _fieldInfo IsNot Nothing Then
            _fieldInfo.SetValue(Me, _impotentMergedDictionaries)
        End If
    End Sub

    Private Class NoOpObservableCollection(Of T)
        Inherits ObservableCollection(Of T)

        Protected Overrides Sub InsertItem(index As Integer, item As T)
            ' A new DependencyObject is used only to read the design-mode value; outside design
            ' mode the item is dropped without error.
            If DesignerProperties.GetIsInDesignMode(New DependencyObject) Then
                MyBase.InsertItem(index, item)
            End If
        End Sub
    End Class
End Class
End Namespace
