' Models one editable extra field for binding, holding the stored Value beside the edited
' CurrentValue. Assigning CurrentValue marks the field dirty when its string form differs from
' Value. SaveCommand copies the edit into Value and UndoCommand copies Value back, and both clear
' the flag. The shared factories choose the field type. Combo fields translate between dictionary
' keys and the selected pair through CurrentComboText.
Imports System.Collections.Generic
Imports EvvaLinCommon.ManagedEnums
Imports System.Linq
Imports EvvaLinCommon
Imports System.Windows.Input

Namespace Classes
    Public Class ExtraFieldViewModel
        Inherits ViewModelBase

#Region "Model"
        Public Property Name As String
        Public Property Type As ExtraFieldType
        Public Property Section As String
        Public Property ToolTip As String
        Public Property Value As Object
        Public Property IsReadOnly As Boolean
        Public Property IsPassword As Boolean
        Public Property IsEncrypted As Boolean
        Public Property TitleType As ExtraFieldTitleType
        Public Property Items As Dictionary(Of String, String)
        ''' <summary>
        ''' True only for String fields; combo and check box fields return False.
        ''' </summary>
        Public ReadOnly Property IsViewableEDF As Boolean
            Get
                Return Me.Type = ExtraFieldType.String
            End Get
        End Property

#End Region

        ''' <summary>
        ''' Starts False in the constructor; nothing else in this class changes it.
        ''' </summary>
        Private _revealed As Boolean
        Public Property Revealed() As Boolean
            Get
                Return _revealed
            End Get
            Set(value As Boolean)
                SetProperty(_revealed, value, "Revealed")
            End Set
        End Property

        Private _currentValue As Object
        Public Property CurrentValue() As Object
            Get
                Return _currentValue
            End Get
            Set(value As Object)
                SetProperty(_currentValue, value, "CurrentValue")
                'Im piggybacking asssuming Im copying the database value.
                If (Convert.ToString(_currentValue) <> Convert.ToString(Me.Value)) Then
                    ' The flag is only ever raised here, so typing the original value back does
                    ' not clear it. Only undo, save or the constructor reset it.
                    Me.IsDirty = True
                End If
                If (Me.Type = ExtraFieldType.Combo) Then
                    ' A combo control bound to CurrentComboText must re-read the selected pair
                    ' whenever the key changes.
                    NotifyPropertyChanged("CurrentComboText")

                End If
            End Set
        End Property

        Public Property CurrentComboText As Object
            Get
                ' Reads Items, so combo fields need the dictionary passed at construction. When
                ' the current key is absent, the default pair with Nothing key and value is
                ' returned.
                Dim item = New KeyValuePair(Of String, String)
                If Items.ContainsKey(Convert.ToString(_currentValue)) Then
                    item = Items.FirstOrDefault(Function(i) (i.Key = Convert.ToString(_currentValue)))
                End If

                Return item
            End Get
            Set(value As Object)
                Try
                    ' A value that is not a KeyValuePair(Of String, String) raises a cast error
                    ' that is swallowed, leaving CurrentValue unchanged.
                    Dim selectedItem = DirectCast(value, KeyValuePair(Of String, String))
                    Me.CurrentValue = selectedItem.Key
                Catch ex As Exception
                End Try
            End Set
        End Property
        Public Property ExtraFieldDefinitionId As Integer
        Public Property Sort As Integer

#Region "UI Properties"
        Private _isDirty As Boolean
        Public Property IsDirty() As Boolean
            Get
                Return _isDirty
            End Get
            Set(value As Boolean)
                SetProperty(_isDirty, value, "IsDirty")
            End Set
        End Property
#End Region

#Region "Commands"
        Private _undoCommand As ICommand = New RelayCommand(AddressOf UndoAction)
        Public ReadOnly Property UndoCommand() As ICommand
            Get
                Return _undoCommand
            End Get
        End Property
        Private Sub UndoAction(sender As Object)
            If Me.IsDirty Then
                ' Going through the setter notifies bindings. The string forms now match, so the
                ' setter does not mark the field dirty again.
                Me.CurrentValue = Me.Value
                Me.IsDirty = False
            End If
        End Sub

        Private _saveCommand As ICommand = New RelayCommand(AddressOf SaveAction)
        Public ReadOnly Property SaveCommand() As ICommand
            Get
                Return _saveCommand
            End Get
        End Property
        Private Sub SaveAction(sender As Object)
            If Me.IsDirty Then
                ' Value is a plain property without change notification. Later dirty checks
                ' compare against this saved value.
                Me.Value = Me.CurrentValue
                Me.IsDirty = False
            End If
        End Sub
#End Region

        Public Shared Function CreateTextBox(ExtraFieldDefinitionId As Integer, Name As String, Value As String, Section As String, ToolTip As String, TitleType As ExtraFieldTitleType,
            IsReadOnly As Boolean, IsEncrypted As Boolean, IsPassword As Boolean) As ExtraFieldViewModel
            ' The factory lists IsEncrypted before IsPassword, but the constructor takes
            ' IsPassword first, so the arguments are swapped here to match.
            Return New ExtraFieldViewModel(ExtraFieldDefinitionId, ExtraFieldType.String, Name, Value, Section, ToolTip, TitleType, IsReadOnly, IsPassword, IsEncrypted, Nothing)
        End Function

        Public Shared Function CreateComboBox(ExtraFieldDefinitionId As Integer, Name As String, Value As String, Section As String, ToolTip As String, TitleType As ExtraFieldTitleType,
            IsReadOnly As Boolean, IsEncrypted As Boolean, Items As Dictionary(Of String, String)) As ExtraFieldViewModel
            ' Combo fields are never password fields.
            Return New ExtraFieldViewModel(ExtraFieldDefinitionId, ExtraFieldType.Combo, Name, Value, Section, ToolTip, TitleType, IsReadOnly, False, IsEncrypted, Items)
        End Function

        Public Shared Function CreateCheckBox(ExtraFieldDefinitionId As Integer, Name As String, Value As Boolean, Section As String, ToolTip As String, TitleType As ExtraFieldTitleType,
            IsReadOnly As Boolean, IsEncrypted As Boolean) As ExtraFieldViewModel
            ' Check boxes are neither password nor encrypted. The Boolean is stored boxed in
            ' Value, so the dirty check compares strings such as "True" and "False".
            Return New ExtraFieldViewModel(ExtraFieldDefinitionId, ExtraFieldType.CheckBox, Name, Value, Section, ToolTip, TitleType, IsReadOnly, False, False, Nothing)
        End Function

        Public Sub New(ExtraFieldDefinitionId As Integer, Type As ExtraFieldType, Name As String, Value As Object, Section As String, ToolTip As String, TitleType As ExtraFieldTitleType,
            IsReadOnly As Boolean, Optional IsPassword As Boolean = False, Optional IsEncrypted As Boolean = False, Optional Items As Dictionary(Of String, String) = Nothing)
            Me.ExtraFieldDefinitionId = ExtraFieldDefinitionId
            Me.Type = Type
            Me.Name = Name
            Me.Section = Section
            Me.ToolTip = ToolTip
            Me.TitleType = TitleType
            Me.IsReadOnly = IsReadOnly
            Me.IsPassword = IsPassword
            Me.Items = Items
            ' Encrypted input is decrypted once here, so Value and CurrentValue hold plain text
            ' from then on. Value must not be Nothing, or ToString fails.
            If IsEncrypted Then
                Me.Value = EvvaLinCommon.EvvaLinHash.Decrypt(Value.ToString, "", "<ENCRYPTION_KEY_PLACEHOLDER>")
                ' Value is assigned before CurrentValue, so the setter's comparison sees equal
                ' strings and does not mark the new field dirty.
                Me.CurrentValue = Me.Value
            Else
                Me.Value = Value
                Me.CurrentValue = Value
            End If
            Me.IsEncrypted = IsEncrypted
            Me.Revealed = False
            ' Resets the flag last, after the CurrentValue assignments above.
            Me.IsDirty = False
        End Sub
    End Class
End Namespace
