Imports System.Windows.Data
Imports System.Globalization

Namespace Converters
    ''' <summary>
    ''' Converts radio buttons to 3 states, and their respective enumerated constant.
    ''' 
    ''' Useful when dealing with data that must be converted through a bool value,
    ''' or rows where their column objects are of type bool but must be represented
    ''' in three states (null, true and false)
    ''' </summary>
    ''' <remarks>This method is useful when radio buttons with three states are needed
    ''' but you have a bound object that can be null; anything but false or true will
    ''' push false to that option.</remarks>
    Public Class TriStateBooleanConverter
        Implements IValueConverter

        ''' <summary>
        ''' These three hold the source values that map to True, False and Nothing. They are
        ''' compared with Equals, so their type must match the bound value's; an enum member never
        ''' equals an integer.
        ''' </summary>
        Property [True] As Object

        Property [False] As Object

        Property Null As Object

        ''' <summary>
        ''' Activated whenever the underlying object is about to be set. The value
        ''' is set based on whether it is true, false or null.
        ''' </summary>
        ''' <param name="value"></param>
        ''' <param name="targetType"></param>
        ''' <param name="parameter"></param>
        ''' <param name="culture"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function Convert(value As Object, targetType As System.Type, parameter As Object, culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.Convert
            ' A null value returns Nothing before any Equals call. Checks run in the order True,
            ' False, Null, so a value equal to two properties takes the first match. Unmatched
            ' values also return Nothing.
            If TypeOf value IsNot ValueType AndAlso value Is Nothing Then
                Return Nothing
            ElseIf value.Equals(Me.[True]) Then
                Return True
            ElseIf value.Equals(Me.[False]) Then
                Return False
            ElseIf value.Equals(Me.Null) Then
                'short-hand here; called when value is NULL
                Return Nothing
            End If

            Return Nothing
        End Function

        Public Function ConvertBack(value As Object, targetType As System.Type, parameter As Object, culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.ConvertBack
            Throw New NotImplementedException()
        End Function

    End Class

End Namespace
