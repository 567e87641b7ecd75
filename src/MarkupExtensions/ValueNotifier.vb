' Compares an attached Target against an attached Value with the chosen comparer and writes the
' result to the attached Flag, so Flag can be bound like a converter result. Changing Target,
' Value or Comparer triggers a new comparison. Flag has no callback, so writing it does not cause
' a loop.
Imports System.Windows

Namespace MarkupExtensions
    ''' <summary>
    ''' Helper class for functional usage of converters.
    ''' </summary>
    Public Class ValueNotifier
        ''' <summary>
        ''' Equal and NotEqual use Object.Equals, Is compares references, and the four ordering
        ''' comparers convert both sides to Int32.
        ''' </summary>
        Public Enum ValueComparer
            [Equal]
            [NotEqual]
            [Is]
            [Greater]
            [GreaterOrEqual]
            [Less]
            [LessOrEqual]
        End Enum

        ''' <summary>
        ''' Target and Value both default to a boxed Integer 0, and Flag stays at its default of
        ''' True until the first comparison.
        ''' </summary>
        Public Shared ReadOnly TargetProperty As DependencyProperty = DependencyProperty.RegisterAttached("Target", GetType(Object), GetType(ValueNotifier), New PropertyMetadata(0, AddressOf OnDependencyPropertyChanged))
        Public Shared ReadOnly ValueProperty As DependencyProperty = DependencyProperty.RegisterAttached("Value", GetType(Object), GetType(ValueNotifier), New PropertyMetadata(0, AddressOf OnDependencyPropertyChanged))
        Public Shared ReadOnly ComparerProperty As DependencyProperty = DependencyProperty.RegisterAttached("Comparer", GetType(ValueComparer), GetType(ValueNotifier), New PropertyMetadata(ValueComparer.Equal, AddressOf OnDependencyPropertyChanged))
        Public Shared ReadOnly FlagProperty As DependencyProperty = DependencyProperty.RegisterAttached("Flag", GetType(Boolean), GetType(ValueNotifier), New PropertyMetadata(True))

        Public Shared Function GetTarget(dp As DependencyObject) As Object
            Return dp.GetValue(TargetProperty)
        End Function

        Public Shared Function GetValue(dp As DependencyObject) As Object
            Return dp.GetValue(ValueProperty)
        End Function

        Public Shared Function GetComparer(dp As DependencyObject) As ValueComparer
            Return DirectCast(dp.GetValue(ComparerProperty), ValueComparer)
        End Function

        Public Shared Function GetFlag(dp As DependencyObject) As Boolean
            Return CBool(dp.GetValue(FlagProperty))
        End Function

        Public Shared Sub SetTarget(dp As DependencyObject, value As Object)
            dp.SetValue(TargetProperty, value)
        End Sub

        Public Shared Sub SetValue(dp As DependencyObject, value As Object)
            dp.SetValue(ValueProperty, value)
        End Sub

        Public Shared Sub SetComparer(dp As DependencyObject, value As ValueComparer)
            dp.SetValue(ComparerProperty, value)
        End Sub

        Public Shared Sub SetFlag(dp As DependencyObject, value As Boolean)
            dp.SetValue(FlagProperty, value)
        End Sub

        Private Shared Sub OnDependencyPropertyChanged(ByVal dp As DependencyObject, ByVal e As DependencyPropertyChangedEventArgs)
            Dim target = GetTarget(dp)
            Dim value = GetValue(dp)
            Dim comparer = GetComparer(dp)

            ' A null Target is compared only under Is. For any other comparer, Flag keeps its
            ' previous value.
            If target IsNot Nothing OrElse comparer = ValueComparer.Is Then
                Select Case comparer
                    Case ValueComparer.Equal
                        ' Equals also checks the boxed type: a Target of Integer 5 against a Value
                        ' of Double 5.0 gives False.
                        SetFlag(dp, target.Equals(value))
                    Case ValueComparer.NotEqual
                        SetFlag(dp, Not target.Equals(value))
                    Case ValueComparer.Is
                        ' Two separately boxed equal numbers are different references, so Is gives
                        ' True only for the same instance or when both are null.
                        SetFlag(dp, target Is value)
                    Case ValueComparer.Greater
                        ' Example: Target 3 and Value "2" give 3 > 2, so Flag becomes True. A null
                        ' Value converts to 0, and 2.5 rounds to 2.
                        SetFlag(dp, Convert.ToInt32(target) > Convert.ToInt32(value))
                    Case ValueComparer.GreaterOrEqual
                        SetFlag(dp, Convert.ToInt32(target) >= Convert.ToInt32(value))
                    Case ValueComparer.Less
                        SetFlag(dp, Convert.ToInt32(target) < Convert.ToInt32(value))
                    Case ValueComparer.LessOrEqual
                        SetFlag(dp, Convert.ToInt32(target) <= Convert.ToInt32(value))
                End Select
            End If
        End Sub
    End Class
End Namespace
