' Stand-in for DevExpress WPF editors (DevExpress.Xpf.Editors and its Settings, Filtering, Helpers
' and Native namespaces), which are not served: the editor, edit settings and filter editor types the
' grid files name, kept plain.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Documents
Imports System.Windows.Media
Imports DevExpress.Data.Filtering
Imports DevExpress.Data.Filtering.Helpers

Namespace DevExpress.Xpf.Editors
    Public Class BaseEditStyleSettings
    End Class

    ''' <summary>
    ''' How highlighted text in a text editor looks; the base makes a plain run.
    ''' </summary>
    Public Class TextEditStyleSettings
        Inherits BaseEditStyleSettings

        Public Property HighlightedTextForeground As Brush
        Public Property HighlightedFontWeight As FontWeight?
        Public Property HighlightedFontFamily As FontFamily
        Public Property HighlightedFontSize As Double?
        Public Property HighlightedFontStyle As FontStyle?

        Protected Overridable Function CreateInlineForHighlighting(editor As FrameworkElement, text As String) As Inline
            Return New Run(text)
        End Function
    End Class

    Public Enum HighlightedTextCriteria
        Contains
    End Enum

    Public Interface IInplaceBaseEdit
        Property HighlightedText As String
        Property HighlightedTextCriteria As HighlightedTextCriteria
    End Interface

    Public Class InplaceBaseEdit
        Inherits Control
        Implements IInplaceBaseEdit

        Public Property HighlightedText As String Implements IInplaceBaseEdit.HighlightedText
        Public Property HighlightedTextCriteria As HighlightedTextCriteria Implements IInplaceBaseEdit.HighlightedTextCriteria
    End Class

    Public Class ComboBoxEdit
        Inherits ComboBox
    End Class

    Public Class TextHighlightingProperties
        Public Sub New(text As String, filterCondition As FilterCondition)
        End Sub
    End Class
End Namespace

Namespace DevExpress.Xpf.Editors.Settings
    Public Class BaseEditSettings
        Inherits DependencyObject

        Public Property StyleSettings As BaseEditStyleSettings
    End Class

    Public Class TextEditSettings
        Inherits BaseEditSettings
    End Class

    Public Enum EditSettingsHorizontalAlignment
        Left
        Center
        Right
        Stretch
    End Enum
End Namespace

Namespace DevExpress.Xpf.Editors.Filtering
    ''' <summary>
    ''' A field the filter editor offers; every clause is valid unless a subclass says otherwise.
    ''' </summary>
    Public Class FilterColumn
        Public Property FieldName As String

        Public Overridable Function IsValidClause(clause As ClauseType) As Boolean
            Return True
        End Function
    End Class

    Public Delegate Sub ShowValueEditorEventHandler(sender As Object, e As ShowValueEditorEventArgs)

    Public Class ShowValueEditorEventArgs
        Inherits EventArgs

        Public ReadOnly Property Editor As FrameworkElement
    End Class

    ''' <summary>
    ''' The filter editor: it edits FilterCriteria, which is also the filter it ends with.
    ''' </summary>
    Public Class FilterControl
        Inherits Control

        Public Shared ReadOnly FilterCriteriaProperty As DependencyProperty = DependencyProperty.Register("FilterCriteria", GetType(CriteriaOperator), GetType(FilterControl))
        Public Shared ReadOnly ShowOperandTypeIconProperty As DependencyProperty = DependencyProperty.Register("ShowOperandTypeIcon", GetType(Boolean), GetType(FilterControl))

        Public Property ShowBorder As Boolean = True
        Public Property SupportDomainDataSource As Boolean
        Public Property DefaultColumn As FilterColumn
        Public Property SourceControl As Object

        Public Property FilterCriteria As CriteriaOperator
            Get
                Return DirectCast(GetValue(FilterCriteriaProperty), CriteriaOperator)
            End Get
            Set(value As CriteriaOperator)
                SetValue(FilterCriteriaProperty, value)
            End Set
        End Property

        Public ReadOnly Property ActualFilterCriteria As CriteriaOperator
            Get
                Return FilterCriteria
            End Get
        End Property

        Public Event BeforeShowValueEditor As ShowValueEditorEventHandler

        Protected Overridable Function GetDefaultOperation(fieldName As String) As ClauseType
            Return ClauseType.Equals
        End Function
    End Class
End Namespace

Namespace DevExpress.Xpf.Editors.Helpers
    Public NotInheritable Class GridColumnListParser
        Private Sub New()
        End Sub

        ''' <summary>
        ''' The stand-in takes two column lists as equal only when they are the same list.
        ''' </summary>
        Public Shared Function IsColumnsListsEquals(list1 As IList, list2 As IList) As Boolean
            Return list1 Is list2
        End Function
    End Class
End Namespace

Namespace DevExpress.Xpf.Editors.Native
    Public Class FieldAndHighlightingString
        Public Sub New(field As String, highlightingString As String)
            Me.Field = field
            Me.HighlightingString = highlightingString
        End Sub

        Public ReadOnly Property Field As String
        Public ReadOnly Property HighlightingString As String
    End Class
End Namespace
