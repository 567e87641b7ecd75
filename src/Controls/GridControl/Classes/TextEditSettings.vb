' Extends DevExpress text edit settings with a bindable highlight foreground brush. When that
' brush changes, the change callback rebuilds the settings' style object so highlighted text uses
' the new brush.
Imports System.Windows
Imports System.Windows.Media
Imports DevExpress.Xpf.Editors

Namespace Controls.GridControl.Classes
    Friend Class TextEditSettings
        Inherits DevExpress.Xpf.Editors.Settings.TextEditSettings


        ''' <summary>
        ''' Change callback is OnDependencyPropertyChanged; no default value is given, so the brush
        ''' starts as Nothing and the style settings stay as they are until a value is set.
        ''' </summary>
        Public Shared ReadOnly HighlightForegroundProperty As DependencyProperty = DependencyProperty.Register(NameOf(HighlightForeground), GetType(SolidColorBrush), GetType(TextEditSettings), New PropertyMetadata(AddressOf OnDependencyPropertyChanged))


        Public Property HighlightForeground As SolidColorBrush
            Get
                Return GetValue(HighlightForegroundProperty)
            End Get
            Set(value As SolidColorBrush)
                SetValue(HighlightForegroundProperty, value)
            End Set
        End Property


        ''' <summary>
        ''' Only reacts to HighlightForeground and only on instances of this class; other senders
        ''' are ignored.
        ''' </summary>
        Private Shared Sub OnDependencyPropertyChanged(dp As DependencyObject, e As DependencyPropertyChangedEventArgs)
            If e.[Property] Is HighlightForegroundProperty Then
                Dim settings = TryCast(dp, TextEditSettings)
                If settings IsNot Nothing Then
                    Dim Style = (CType(settings.StyleSettings, DevExpress.Xpf.Editors.TextEditStyleSettings))
                    Dim newValue As SolidColorBrush = e.NewValue
                    ' A new style settings object replaces the old one on every change, so any
                    ' other style values set earlier are discarded and the highlight weight is
                    ' always reset to Medium.
                    settings.StyleSettings = New [Overrides].TextEditStyleSettings With {.HighlightedTextForeground = newValue, .HighlightedFontWeight = FontWeights.Medium}
                End If
            End If
        End Sub


    End Class
End Namespace
