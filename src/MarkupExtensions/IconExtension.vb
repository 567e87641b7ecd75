' XAML markup extension that looks up an icon image in the shared icon service by a provider Guid
' and an integer key. It returns a clone of the stored image, or Nothing when either lookup
' misses. When the Guid is omitted or cannot be parsed, the constructors use
' LTIconProvider.LTIconGuid. GetKey turns integers, enums, numeric strings or Icons member names
' into the key.
Imports System.Windows.Markup
Imports IxbeDor.Classes.Constants
Imports IxbeDor.Services.IconService
Imports IxbeDor.Services.IconService.Classes

Namespace MarkupExtensions
Public Class IconExtension
	Inherits MarkupExtension

#Region "Properties"

	Private _service As Services.IconService.IconService = Services.IconService.IconService.Instance

	Public Property Guid As Guid
	Public Property Key As Integer

#End Region 'Properties

#Region "Constructors"

	Public Sub New(guid As Guid, key As Object)
		Me.Guid = guid
		Me.Key = GetKey(key)
	End Sub

	Public Sub New(guid As String, key As Object)
		Dim icnGuid As System.Guid = LTIconProvider.LTIconGuid
		' TryParse overwrites icnGuid even when it fails, so the default has to be assigned again.
		If Not System.Guid.TryParse(guid, icnGuid) Then icnGuid = LTIconProvider.LTIconGuid
		Me.Guid = icnGuid
		Me.Key = GetKey(key)
	End Sub

	Public Sub New(key As Object)
		Me.Guid = LTIconProvider.LTIconGuid
		Me.Key = GetKey(key)
	End Sub

#End Region 'Constructors

#Region "Methods"

	Public Overrides Function ProvideValue(serviceProvider As IServiceProvider) As Object
		' Both the Guid and the key are checked before indexing, so a missing icon yields Nothing
		' instead of a KeyNotFoundException.
		Return If(Me._service.Icons.ContainsKey(Me.Guid) AndAlso Me._service.Icons(Me.Guid).ContainsKey(Me.Key), Me._service.Icons(Me.Guid).Item(Me.Key).Image.Clone(), Nothing)
	End Function

	Private Shared Function GetKey(icon As Object) As Integer
		If TypeOf (icon) Is Integer OrElse TypeOf (icon) Is [Enum] Then
			Return DirectCast(icon, Integer)
		End If

		If TypeOf (icon) Is String Then
			Dim iconI As Integer = 0
			Dim iconE As Icons = Icons.Icon_Action_Add

			If Integer.TryParse(DirectCast(icon, String), iconI) Then
				Return iconI
			End If

			If [Enum].TryParse(Of Icons)(DirectCast(icon, String), iconE) Then
				Return CType(iconE, Integer)
			End If
		End If

		' Any other type, or a string that is neither a number nor an Icons name, falls back to
		' key 0.
		Return 0
	End Function

#End Region 'Methods

End Class

End Namespace
