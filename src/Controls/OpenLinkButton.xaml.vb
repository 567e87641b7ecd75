' Opens a link with the operating system's default handler through OpenHelpCommand, falling back
' to DefaultURL when no link is given. HelpURL is coerced to DefaultURL when set to null or empty,
' and OpenHelpAction rejects destinations that do not match an http or https pattern before
' starting them as a process.
Imports System.Windows
Imports System.Windows.Input
Imports System.Windows.Markup
Imports System.Text.RegularExpressions

Namespace Controls
Public Class OpenLinkButton
    ''' <summary>
    ''' Regex.IsMatch finds the pattern anywhere in the text, so a destination with other characters
    ''' before the scheme still matches.
    ''' </summary>
    Const PATTERN = "[hH]+[Tt]{2}[Pp]+[sS]{0,1}://.*"
    Private _openHelpCommand As Input.ICommand = New RelayCommand(AddressOf OpenHelpAction, Nothing, Nothing, False, Nothing)

#Region "Dependency Properties"

    Public Property HelpURL As String
        Get
            Return Convert.ToString(GetValue(HelpURLProperty))
        End Get
        Set(ByVal value As String)
            SetValue(HelpURLProperty, value)
        End Set
    End Property

    Public Shared ReadOnly HelpURLProperty As DependencyProperty = _
                          DependencyProperty.Register("HelpURL", _
                                                      GetType(String), _
                                                      GetType(OpenLinkButton), _
                                                      New PropertyMetadata(Nothing, Nothing, AddressOf CoerceURL))

    ''' <summary>
    ''' Coercion runs only when HelpURL is set or re-coerced; a later change to DefaultURL does not
    ''' by itself refresh an empty HelpURL.
    ''' </summary>
    Private Shared Function CoerceURL(ByVal d As DependencyObject, ByVal newValue As Object) As Object
        Dim value = Convert.ToString(newValue)

        If String.IsNullOrEmpty(value) Then
            value = CType(d, OpenLinkButton).DefaultURL
        End If

        Return value
    End Function

    Public Property DefaultURL As String
        Get
            Return Convert.ToString(GetValue(DefaultURLProperty))
        End Get
        Set(ByVal value As String)
            SetValue(DefaultURLProperty, value)
        End Set
    End Property

    Public Shared ReadOnly DefaultURLProperty As DependencyProperty = _
                          DependencyProperty.Register("DefaultURL", _
                                                      GetType(String), _
                                                      GetType(OpenLinkButton))
#End Region

    Public ReadOnly Property OpenHelpCommand As Input.ICommand
        Get
            Return _openHelpCommand
        End Get
    End Property

    Public Sub OpenHelpAction(ByVal url As Object)
        Dim destination As String = Convert.ToString(url)

        If String.IsNullOrWhiteSpace(destination) Then
            destination = Me.DefaultURL
        End If

        ' A blank or non-matching destination throws ArgumentException out of the command's
        ' execution.
        If String.IsNullOrWhiteSpace(destination) Or Not Regex.IsMatch(destination, PATTERN) Then
            Throw New ArgumentException(String.Format("Malformed URL:{0}", destination))
        End If

        Try
            ' Failures from Process.Start are caught and dropped, so a matching link that cannot
            ' be opened produces no error.
            System.Diagnostics.Process.Start(destination)
        Catch ex As Exception

        End Try
    End Sub

End Class
End Namespace
