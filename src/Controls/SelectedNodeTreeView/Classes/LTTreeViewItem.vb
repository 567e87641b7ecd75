' A view-model node for a tree, holding identity, hierarchy and compliance data. Visibility,
' IsExpanded and IsSelected are written through the inherited SetProperty with their property
' names, while all other properties are plain and raise nothing when set.
Imports System.Collections.Generic
Imports System.Windows

Namespace Controls.SelectedNodeTreeView.Classes
Public Class LTTreeViewItem
	Inherits ViewModelBase
	Public Property Id() As Integer
	Public Property Type() As Integer
	Public Property GroupType() As Integer
	Public Property Name() As String
	Public Property FullName() As String
	Public Property ParentId() As Integer
	Public Property Depth() As Integer
	Public Property CompliancePercentNumber() As Double
	''' <summary>
	''' Recomputed on each read, so 87.5 yields "87.5%".
	''' </summary>
	Public ReadOnly Property CompliancePercentage() As String
		Get
			Return CompliancePercentNumber & "%"
		End Get
	End Property

	''' <summary>
	''' Each instance starts with its own empty list, so Children is not Nothing unless it is
	''' reassigned.
	''' </summary>
	Public Property Children() As New List(Of LTTreeViewItem)
	Public Property ChildIds() As String = ""

    Private _visibility As Visibility
    Public Property Visibility() As Visibility
        Get
            Return _visibility
        End Get
        Set(ByVal value As Visibility)
            SetProperty(_visibility, value, "Visibility")
        End Set
    End Property

    Private _isExpanded As Boolean
    Public Property IsExpanded As Boolean
        Get
            Return _isExpanded
        End Get
        Set
            SetProperty(_isExpanded, Value, "IsExpanded")
        End Set
    End Property

    Private _isSelected As Boolean
    Public Property IsSelected As Boolean
        Get
            Return _isSelected
        End Get
        Set(ByVal value As Boolean)
            SetProperty(_isSelected, value, "IsSelected")
        End Set
    End Property

    ''' <summary>
    ''' Returns Name, so an unnamed node gives Nothing.
    ''' </summary>
    Public Overrides Function ToString() As String
		Return Name
	End Function
End Class
End Namespace
