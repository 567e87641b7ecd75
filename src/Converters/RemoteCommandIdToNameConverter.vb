' Converts a bound remote command ID into its display text for WPF bindings, in one direction
' only.
Imports System.Globalization
Imports System.Windows
Imports System.Windows.Data
Imports EvvaLinCommon
Imports EvvaLinCommon.ManagedEnums

Namespace Converters
    Public Class RemoteCommandIdToNameConverter
        Implements IValueConverter

        Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
            Try
                ' The value is cast to RemoteCommandIDs and its display-text attribute is read
                ' through AttributeHelpers. Any failure in the cast or the lookup returns
                ' UnsetValue, so the binding falls back instead of throwing.
                Return AttributeHelpers.GetDisplayTextAttribute(CType(value, RemoteCommandIDs))
            Catch ex As Exception
                Return DependencyProperty.UnsetValue
            End Try
        End Function

        Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
            Throw New NotSupportedException
        End Function
    End Class
End Namespace
