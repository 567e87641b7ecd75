' Holds an immutable description of a target, made up of an identifier, a ManagedType and optional
' extra data. The constructor validates it once, and read-only properties expose it afterwards.
Imports EvvaLin.Interfaces

Namespace Classes
    ''' <summary>
    ''' Class to hold appropriate values for requested object to target
    ''' </summary>
    Public NotInheritable Class TargetedObject
        ''' <summary>
        ''' Set only in the constructor; no member changes these fields later.
        ''' </summary>
        Private _targetId As Object
        Private _targetType As EvvaLin.Interfaces.ManagedType
        Private _additionalInfo As Object
        Public Sub New(targetId As Object, targetType As ManagedType, Optional additionalInfo As Object = Nothing)

            ' Only the listed types are accepted, and each needs a boxed Integer id. For example,
            ' 42 with Ticket passes and the string "42" raises ArgumentException. Any unlisted
            ' type raises NotImplementedException before any field is assigned.
            Select Case targetType
                Case EvvaLin.Interfaces.ManagedType.EmailTemplate, EvvaLin.Interfaces.ManagedType.File, EvvaLin.Interfaces.ManagedType.Computer, EvvaLin.Interfaces.ManagedType.Client, EvvaLin.Interfaces.ManagedType.WorkItem, EvvaLin.Interfaces.ManagedType.Ticket, _
                    EvvaLin.Interfaces.ManagedType.Script, EvvaLin.Interfaces.ManagedType.EmailTemplate, EvvaLin.Interfaces.ManagedType.EmailEvent, EvvaLin.Interfaces.ManagedType.Project, EvvaLin.Interfaces.ManagedType.ProductAdd, EvvaLin.Interfaces.ManagedType.ProductEdit, _
                    EvvaLin.Interfaces.ManagedType.ServiceTicket, EvvaLin.Interfaces.ManagedType.Security
                    If Not (TypeOf targetId Is Integer) Then Throw New ArgumentException("Invalid targetId type. Expecting Int32.")
                Case Else
                    Throw New NotImplementedException("Not implemented for given argument targetType.")
            End Select

            _targetId = targetId
            _targetType = targetType
            ' Extra data is not validated and may be Nothing.
            _additionalInfo = additionalInfo
        End Sub

        Public ReadOnly Property TargetId As Object
            Get
                Return _targetId
            End Get
        End Property

        Public ReadOnly Property TargetType As EvvaLin.Interfaces.ManagedType
            Get
                Return _targetType
            End Get
        End Property

        Public ReadOnly Property AdditionalInfo As Object
            Get
                Return _additionalInfo
            End Get
        End Property
    End Class
End Namespace
