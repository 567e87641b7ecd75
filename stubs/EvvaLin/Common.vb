' Replacement for the maker's EvvaLinCommon assembly, which is not served: the attribute, helpers
' and enums the library names, with the members it calls.
Imports System.Reflection
Imports System.Security.Cryptography
Imports System.Text

Namespace EvvaLinCommon
    ''' <summary>
    ''' The text shown for an enum member.
    ''' </summary>
    <AttributeUsage(AttributeTargets.Field)>
    Public NotInheritable Class DisplayText
        Inherits Attribute

        Public Sub New(text As String)
            Me.Text = text
        End Sub

        Public ReadOnly Property Text As String
    End Class

    Public NotInheritable Class AttributeHelpers
        Private Sub New()
        End Sub

        ''' <summary>
        ''' The DisplayText of an enum member, or the member's name where it has none.
        ''' </summary>
        Public Shared Function GetDisplayTextAttribute(value As [Enum]) As String
            Dim field = value.GetType().GetField(value.ToString())
            Dim attribute = If(field Is Nothing, Nothing, field.GetCustomAttribute(Of DisplayText)())
            Return If(attribute Is Nothing, value.ToString(), attribute.Text)
        End Function
    End Class

    Public NotInheritable Class EvvaLinHash
        Private Sub New()
        End Sub

        ''' <summary>
        ''' Decrypts Base64 text made by AES-256-CBC: the first 16 bytes are the IV, the rest the
        ''' cipher text; the AES key is the SHA-256 of key followed by salt.
        ''' </summary>
        Public Shared Function Decrypt(cipherText As String, salt As String, key As String) As String
            Dim data = Convert.FromBase64String(cipherText)
            Using aes As Aes = Aes.Create(), sha = SHA256.Create()
                aes.Key = sha.ComputeHash(Encoding.UTF8.GetBytes(key & salt))
                aes.IV = data.Take(16).ToArray()
                Using decryptor = aes.CreateDecryptor()
                    Dim plain = decryptor.TransformFinalBlock(data, 16, data.Length - 16)
                    Return Encoding.UTF8.GetString(plain)
                End Using
            End Using
        End Function
    End Class
End Namespace

Namespace EvvaLinCommon.ManagedEnums
    Public Enum RemoteCommandIDs
        <DisplayText("None")> None = 0
    End Enum

    ''' <summary>
    ''' The editor kind of an extra field. Each kind goes by two names, both used by the library:
    ''' String/Text, Combo/Popup and CheckBox/YesNo.
    ''' </summary>
    Public Enum ExtraFieldType
        [String] = 0
        Text = 0
        Combo = 1
        Popup = 1
        CheckBox = 2
        YesNo = 2
    End Enum

    Public Enum ExtraFieldTitleType
        None
    End Enum

    Public Enum NotificationMessageGrade
        None
        Ok
        Warning
        [Error]
    End Enum

    Public Enum NotificationMessageType
        None
    End Enum
End Namespace
