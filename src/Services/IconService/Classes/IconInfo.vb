Imports System.Windows.Markup
Imports IxbeDor.Services.IconService.Interfaces
Imports System.Windows.Media

Namespace Services.IconService.Classes
    ''' <summary>
    ''' Icon class that holds the icon name, the description and the Icon Image.
    ''' </summary> 
    <ContentProperty("Image")>
    Public Class IconInfo
        Implements IIconInfo

        ''' <summary>
        ''' ContentProperty("Image") lets XAML set Image from the element's content.
        ''' </summary>
        Public Property Description As String Implements IIconInfo.Description
        Public Property Image As ImageSource Implements IIconInfo.Image
        Public Property IconName As String Implements IIconInfo.IconName

    End Class
End Namespace
