' Accepts text only if the TryParse for the chosen width and signedness succeeds, and accepts
' empty input by default. Signed, AllowEmpty and Bits tune the check, and the result always
' carries the inherited Message.
Imports System.Globalization
Imports System.Windows.Controls

Namespace ValidationRules

    Public Class IntegerTextValidationRule
        Inherits ValidationRuleBase
        Public Enum BitNumbers
            Bits8
            Bits16
            Bits32
            Bits64
        End Enum
        ''' <summary>
        ''' Defaults accept an empty string or any signed 32-bit integer.
        ''' </summary>
        Public Sub New()
            Signed = True
            AllowEmpty = True
            Bits = BitNumbers.Bits32
        End Sub

#Region "Properties"
        Public Property Signed As Boolean

        Public Property AllowEmpty As Boolean

        Public Property Bits As BitNumbers

#End Region 'Properties

#Region "Overrides"
        Public Overrides Function Validate(ByVal value As Object, ByVal cultureInfo As CultureInfo) As ValidationResult
            ' Non-string values become Nothing, so they pass when AllowEmpty is set and fail
            ' otherwise, because TryParse rejects Nothing.
            Dim str = TryCast(value, String)

            Dim success As Boolean = False
            If AllowEmpty AndAlso String.IsNullOrEmpty(str) Then
                success = True
            Else
                ' Parsed values are discarded; only success counts. Example: "200" fails signed
                ' Bits8, whose range is -128 to 127, but passes unsigned, while "-1" fails every
                ' unsigned width.
                If Bits = BitNumbers.Bits8 Then
                    Dim sbRet As SByte = Nothing
                    Dim bRet As Byte = Nothing

                    success = If(Signed, SByte.TryParse(str, sbRet), Byte.TryParse(str, bRet))
                ElseIf Bits = BitNumbers.Bits16 Then
                    Dim i16Ret As Int16 = Nothing
                    Dim u16Ret As UInt16 = Nothing

                    success = If(Signed, Int16.TryParse(str, i16Ret), UInt16.TryParse(str, u16Ret))
                ElseIf Bits = BitNumbers.Bits32 Then
                    Dim i32Ret As Int32 = Nothing
                    Dim u32Ret As UInt32 = Nothing

                    success = If(Signed, Int32.TryParse(str, i32Ret), UInt32.TryParse(str, u32Ret))
                ElseIf Bits = BitNumbers.Bits64 Then
                    Dim i64Ret As Int64 = Nothing
                    Dim u64Ret As UInt64 = Nothing

                    success = If(Signed, Int64.TryParse(str, i64Ret), UInt64.TryParse(str, u64Ret))
                End If
            End If

            ' Message is passed even on success; the IsValid flag alone decides.
            Return New ValidationResult(success, Message)
        End Function
#End Region ' Overrides
    End Class
End Namespace
