' Pulls three DataTemplates for the maximized, minimized and normal tile states out of a
' plugin-supplied ResourceDictionary when constructed, and exposes them as settable properties.
' The constructor checks that all three keys are present before assigning any of them, so a
' missing key aborts construction with a KeyNotFoundException naming that key.
Imports System.Windows
Namespace Integrations.Classes
    ''' <inheritdoc />
    Public Class TileView
        Implements Integrations.Interfaces.IDataTileView

        ' Keys expected in the Dictionary
        Private Const MaximizedContentTemplateKey = "MaximizedContentTemplate"
        Private Const MinimizedContentTemplateKey = "MinimizedContentTemplate"
        Private Const NormalContentTemplateKey = "NormalContentTemplate"

        ''' <inheritdoc />
        Public Property MaximizedContentTemplate As DataTemplate Implements Integrations.Interfaces.IDataTileView.MaximizedContentTemplate

        ''' <inheritdoc />
        Public Property MinimizedContentTemplate As DataTemplate Implements Integrations.Interfaces.IDataTileView.MinimizedContentTemplate

        ''' <inheritdoc />
        Public Property NormalContentTemplate As DataTemplate Implements Integrations.Interfaces.IDataTileView.NormalContentTemplate

        Sub New(dict As ResourceDictionary)
            ' Validate that our resources are present before attempting to assign them
            For Each key As String In New String() {MaximizedContentTemplateKey, MinimizedContentTemplateKey, NormalContentTemplateKey}
                ' Keys are checked in the order listed, so the message names the first missing
                ' one; a key that is present but holds something other than a DataTemplate passes
                ' this check and fails later at its DirectCast.
                If Not dict.Contains(key) Then Throw New Collections.Generic.KeyNotFoundException($"Plugin's supplied resource dictionary doesn't contain necessary key: {key}")
            Next

            ' Assign keys
            MaximizedContentTemplate = DirectCast(dict(MaximizedContentTemplateKey), DataTemplate)
            MinimizedContentTemplate = DirectCast(dict(MinimizedContentTemplateKey), DataTemplate)
            NormalContentTemplate = DirectCast(dict(NormalContentTemplateKey), DataTemplate)
        End Sub
    End Class
End Namespace
