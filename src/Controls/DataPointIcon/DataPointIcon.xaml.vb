' Defines a user control's bindable settings: a brush, an integer count, arbitrary icon content, a
' command with its parameter, and three sizing values. Each setting is registered once as a shared
' dependency property. Each one is exposed through a CLR property whose getter and setter go
' straight through GetValue and SetValue, so bindings, styles and code all read and write the same
' stored value. No registration supplies metadata, so each default is the type's own default and
' no change callback runs.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input

Namespace Controls.DataPointIcon
Partial Public Class DataPointIcon
    Inherits UserControl
    ''' <summary>
    ''' Registration ties the name "Color" to this owner type; registering the same name twice on
    ''' one owner throws, so each field is shared and initialised only once.
    ''' </summary>
    Public Shared ReadOnly ColorProperty As DependencyProperty = _
        DependencyProperty.Register("Color", _
                                    GetType(Media.SolidColorBrush), _
                                    GetType(DataPointIcon))

    Public Shared ReadOnly CountProperty As DependencyProperty =
        DependencyProperty.Register("Count",
                                    GetType(Integer),
                                    GetType(DataPointIcon))
    Public Shared ReadOnly IconProperty As DependencyProperty =
        DependencyProperty.Register("Icon",
                                    GetType(Object),
                                    GetType(DataPointIcon))
    Public Shared ReadOnly CommandProperty As DependencyProperty =
        DependencyProperty.Register("Command",
                                    GetType(ICommand),
                                    GetType(DataPointIcon))
    Public Shared ReadOnly CommandParameterProperty As DependencyProperty =
        DependencyProperty.Register("CommandParameter",
                                    GetType(Object),
                                    GetType(DataPointIcon))
    Public Shared ReadOnly CountFontSizeProperty As DependencyProperty =
        DependencyProperty.Register("CountFontSize",
                                    GetType(Double),
                                    GetType(DataPointIcon))
    Public Shared ReadOnly IconSizeProperty As DependencyProperty =
        DependencyProperty.Register("IconSize",
                                    GetType(Double),
                                    GetType(DataPointIcon))
    ''' <summary>
    ''' Declared nullable so an unset spacing (Nothing) stays distinct from an explicit 0.0 chosen
    ''' by the caller.
    ''' </summary>
    Public Shared ReadOnly IconCountSpacingProperty As DependencyProperty = _
        DependencyProperty.Register("IconCountSpacing", _
                                    GetType(Double?), _
                                    GetType(DataPointIcon))

    ''' <summary>
    ''' InitializeComponent builds the markup-defined content; the dependency properties above
    ''' already exist by then, being shared fields.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    Public Property Color As Media.SolidColorBrush
        Get
            Return CType(GetValue(ColorProperty), Media.SolidColorBrush)
        End Get
        Set(value As Media.SolidColorBrush)
            SetValue(ColorProperty, value)
        End Set
    End Property
    Public Property Count As Integer
        Get
            ' Unset, the property system returns a boxed 0, so Count reads 0 rather than failing
            ' the cast.
            Return CType(GetValue(CountProperty), Integer)
        End Get
        Set(value As Integer)
            SetValue(CountProperty, value)
        End Set
    End Property
    Public Property IconCountSpacing As Double?
        Get
            Return CType(GetValue(IconCountSpacingProperty), Double?)
        End Get
        Set(value As Double?)
            SetValue(IconCountSpacingProperty, value)
        End Set
    End Property
    Public Property Icon As Object
        Get
            Return GetValue(IconProperty)
        End Get
        Set(value As Object)
            SetValue(IconProperty, value)
        End Set
    End Property
    ''' <summary>
    ''' Only stored here; nothing in this class executes the command or checks CanExecute.
    ''' </summary>
    Public Property Command As ICommand
        Get
            Return CType(GetValue(CommandProperty), ICommand)
        End Get
        Set(value As ICommand)
            SetValue(CommandProperty, value)
        End Set
    End Property
    Public Property CommandParameter As Object
        Get
            Return GetValue(CommandParameterProperty)
        End Get
        Set(value As Object)
            SetValue(CommandParameterProperty, value)
        End Set
    End Property
    Public Property CountFontSize As Double
        Get
            Return CType(GetValue(CountFontSizeProperty), Double)
        End Get
        Set(value As Double)
            SetValue(CountFontSizeProperty, value)
        End Set
    End Property
    ''' <summary>
    ''' Like CountFontSize, this reads 0.0 until something sets it.
    ''' </summary>
    Public Property IconSize As Double
        Get
            Return CType(GetValue(IconSizeProperty), Double)
        End Get
        Set(value As Double)
            SetValue(IconSizeProperty, value)
        End Set
    End Property
End Class
End Namespace
