' Holds the data for one tab: a header, a content object that receives updates, and flags for
' selected, enabled and visible. Header, content, enabled and visible are fixed at construction.
' Only IsSelected has a setter, which writes through the base class SetProperty.
Imports IxbeDor.Interfaces

Namespace Controls.TabControl.Classes
    Public Class TabItem : Inherits ViewModelBase
        Implements Interfaces.ITabItem

#Region "Constructor"

        ''' <summary>
        ''' isEnabled and isVisible default to True. content may be Nothing, because Update checks
        ''' for it.
        ''' </summary>
        Public Sub New(header As String, content As IUpdateReceiver, Optional isEnabled As Boolean = True, Optional isVisible As Boolean = True)
            _header = header
            _content = content
            _isEnabled = isEnabled
            _isVisible = isVisible
        End Sub

#End Region

        Private _header As String
        Private _content As IUpdateReceiver
        Private _isSelected As Boolean
        Private _isEnabled As Boolean
        Private _isVisible As Boolean

        ''' <summary>
        ''' Because this is Overridable, a subclass may return a header other than the one passed to
        ''' the constructor.
        ''' </summary>
        Public Overridable ReadOnly Property Header As String Implements Interfaces.ITabItem.Header
            Get
                Return _header
            End Get
        End Property

        Public ReadOnly Property Content As IUpdateReceiver Implements Interfaces.ITabItem.Content
            Get
                Return _content
            End Get
        End Property

        Public Property IsSelected As Boolean Implements Interfaces.ITabItem.IsSelected
            Get
                Return _isSelected
            End Get
            Set(value As Boolean)
                SetProperty(_isSelected, value, "IsSelected")
            End Set
        End Property

        Public ReadOnly Property IsEnabled As Boolean Implements Interfaces.ITabItem.IsEnabled
            Get
                Return _isEnabled
            End Get
        End Property

        Public ReadOnly Property IsVisible As Boolean Implements Interfaces.ITabItem.IsVisible
            Get
                Return _isVisible
            End Get
        End Property

        ''' <summary>
        ''' Data goes to Content only when both are non-Nothing, so Update(Nothing) does nothing
        ''' here. TabControl calls Update(Nothing) on each selection change, so only an override
        ''' reacts to that call.
        ''' </summary>
        Public Overridable Sub Update(data As Object) Implements Interfaces.ITabItem.Update
            If data IsNot Nothing AndAlso Content IsNot Nothing Then
                Content.Update(data)
            End If
        End Sub
    End Class
End Namespace
