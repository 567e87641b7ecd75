Imports System.ComponentModel
Imports System.Globalization
Imports System.Windows
Imports System.Windows.Data
Imports System.Windows.Markup

Imports EvvaLin.Interfaces.Localization

Namespace Localization
    ''' <summary>
    ''' Call <see cref="IDisposable.Dispose" /> to remove event handler. If you want to support multiple cultures in your program do not call Dispose.
    ''' </summary>

    Public Class LocalizationExtension
        Inherits MarkupExtension
        Implements IDisposable

        Private _Key As String
        Private _Category As String
        ''' <summary>
        ''' The Category to use in form of [assembly]:[Namespace]:[localization category] like Framework:abc:Form1.
        ''' </summary>
        <ConstructorArgument("category")>
        Public Property Category As String
            Get
                Return Me._Category
            End Get
            Set(value As String)
                Me._Category = value
            End Set
        End Property

        Private _format As String
        ''' <summary>
        ''' If the value is IFormattable, Format it with <see cref="IFormattable.ToString" />
        ''' </summary>
        Public Property format As String
            Get
                Return Me._format
            End Get
            Set(value As String)
                Me._format = value
            End Set
        End Property

        ''' <summary>
        ''' Optionally Convert the value, when a string was retrieved.
        ''' </summary>
        Private _Converter As IValueConverter

        Public Property Converter As IValueConverter
            Get
                Return Me._Converter
            End Get
            Set(value As IValueConverter)
                Me._Converter = value
            End Set
        End Property

        ''' <summary>
        ''' The default constructor.
        ''' </summary>
        Public Sub New()
        End Sub

        ''' <summary>
        ''' Constructor with Key. <see cref="Key" />
        ''' </summary>
        ''' <param name="category">The Category of the Localization.</param>
        ''' <param name="key">The Key to look for.</param>
        Public Sub New(category As String, key As String)
            Me.Key = key
            Me.Category = category
        End Sub

        ''' <summary>
        ''' Constructor with Key. <see cref="Key" />
        ''' </summary>
        ''' <param name="key">The Key to look for.</param>
        Public Sub New(key As String)
            Me.Key = key
        End Sub

        ''' <summary>
        ''' The Key to search for in the Localization system.
        ''' </summary>
        <ConstructorArgument("key")>
        Public Property Key As String
            Get
                Return Me._Key
            End Get
            Set(value As String)
                Me._Key = value
            End Set
        End Property

        ''' <summary>
        ''' The extension is not a DependencyObject itself, so this instance exists only to query
        ''' design mode.
        ''' </summary>
        Private _designModeProbe As New DependencyObject()

        ''' <summary>
        ''' Shared by all instances and fetched on the first read. Each instance that captures a
        ''' target subscribes itself to CultureChanged in ProvideValue.
        ''' </summary>
        Private Shared _localizationService As ILocalizationService

        Public Overridable ReadOnly Property LocalizationService As ILocalizationService
            Get
                If _localizationService Is Nothing Then
                    _localizationService = FormLocalizer.LocalizationService
                End If
                Return _localizationService
            End Get
        End Property

        Private Function IsInDesignMode() As Boolean
            Return DesignerProperties.GetIsInDesignMode(_designModeProbe)
        End Function

        Protected targetObject As DependencyObject
        Protected targetProperty As DependencyProperty
        Protected typeConverter As TypeConverter

        ''' <summary>
        ''' Connect this object to the LocalizationService.
        ''' </summary>
        ''' <param name="serviceProvider"></param>
        ''' <returns></returns>
        Public Overrides Function ProvideValue(serviceProvider As IServiceProvider) As Object

            ' In the designer the raw key is shown. No target is captured and the service is not
            ' touched.
            If IsInDesignMode() Then Return Me.Key

            ' The target is captured only on the first call and reused afterwards. If it is not a
            ' dependency object and property, no type converter or category is set, and culture
            ' changes never update it.
            If Me.targetObject Is Nothing Then
                Dim provider = DirectCast(serviceProvider.GetService(GetType(IProvideValueTarget)), IProvideValueTarget)
                Me.targetObject = TryCast(provider.TargetObject, DependencyObject)
                Me.targetProperty = TryCast(provider.TargetProperty, DependencyProperty)

                If Me.targetObject IsNot Nothing AndAlso Me.targetProperty IsNot Nothing Then
                    Me.typeConverter = TypeDescriptor.GetConverter(Me.targetProperty.PropertyType)

                    ' An explicit Category wins. Otherwise the nearest logical ancestor's
                    ' LocalizationCategory is used, and the literal "CategoryNotFound" is used
                    ' when none is found.
                    If Me.Category Is Nothing Then Me.Category = If(Me.FindCategory(Me.targetObject), "CategoryNotFound")
                    AddHandler Me.LocalizationService.CultureChanged, AddressOf CultureChangedHandler
                End If
            End If

            Return Me.ProvideValueInternal()
        End Function

        ''' <summary>
        ''' Steps run in this order: lookup, conversion to the target property type, placeholder for
        ''' a missing entry, Converter, then format. For example, Key "Title" with no entry yields
        ''' "?Title?", which still passes through Converter and format.
        ''' </summary>
        Protected Function ProvideValueInternal() As Object
            ' get OBJECT value
            Dim value As Object = Me.LocalizationService.GetString(Me.Category, Me.Key, True)
            ' convert to XAML...
            If value IsNot Nothing AndAlso Me.typeConverter IsNot Nothing AndAlso Me.typeConverter.CanConvertFrom(value.GetType()) Then
                value = Me.typeConverter.ConvertFrom(value)
            End If

            If value Is Nothing Then
                value = String.Format("?{0}?", Me.Key)
            End If
            ' convert to Value
            If Me.Converter IsNot Nothing Then
                ' The Converter receives the target property type (Object when the target is not a
                ' dependency property) and the current culture, with no parameter.
                value = Me.Converter.Convert(value, If(Me.targetProperty?.PropertyType, GetType(Object)), Nothing, CultureInfo.CurrentCulture)
            End If

            ' String is not IFormattable, so format only affects values that the type converter or
            ' Converter turned into numbers, dates and similar types. For example, format "N2"
            ' turns 3.5 into "3.50" under en-US.
            If TypeOf value Is IFormattable AndAlso Me.format IsNot Nothing Then
                value = DirectCast(value, IFormattable).ToString(Me.format, CultureInfo.CurrentCulture)
            End If

            Return value
        End Function

        Private Sub CultureChangedHandler(sender As Object, e As CultureEventArgs)
            Me.UpdateTarget()
        End Sub

        ''' <summary>
        ''' Writes the target property directly with SetValue. Without a captured target nothing is
        ''' updated.
        ''' </summary>
        Protected Overridable Sub UpdateTarget()
            If Me.targetObject IsNot Nothing AndAlso Me.targetProperty IsNot Nothing Then
                Me.targetObject.SetValue(targetProperty, Me.ProvideValueInternal())
            End If
        End Sub

        ''' <summary>
        ''' Walks logical parents upward from the target and returns the first category that is set.
        ''' It returns Nothing if none is set before the root.
        ''' </summary>
        Protected Overridable Function FindCategory(targetObject As DependencyObject) As String
            Dim cat As String = Nothing

            Dim f = targetObject
            While cat Is Nothing AndAlso f IsNot Nothing
                cat = LocalizationHelper.GetLocalizationCategory(f)
                f = LogicalTreeHelper.GetParent(f)
            End While

            Return cat
        End Function

        Private disposedValue As Boolean

        ''' <summary>
        ''' After the handler is removed, culture changes no longer refresh this target.
        ''' </summary>
        Protected Overridable Sub Dispose(disposing As Boolean)
            If Not Me.disposedValue Then
                If disposing Then
                    If Me.LocalizationService IsNot Nothing Then RemoveHandler Me.LocalizationService.CultureChanged, AddressOf Me.CultureChangedHandler
                End If
            End If
            Me.disposedValue = True
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
    End Class

End Namespace
