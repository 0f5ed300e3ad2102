''' <summary>
''' Holds one workflow transition of a trigger setting: source and target state IDs, a workflow ID
''' and a target workflow ID, plus display names for the workflow and both states.
''' GetSettingsForTransition matches only on SourceStateID and TargetStateID, so the other members
''' do not affect which settings it returns. Each property reads and writes its own field directly,
''' with Long IDs starting at 0 and names at Nothing. When settings are stored through
''' XmlSerializer, the public read/write properties are written, while private fields that have no
''' property are not.
''' </summary>
Public Class clsTransition
    Private mlWorkflowID As Long
    Private mlTargetStateID As Long
    Private mlSourceStateID As Long
    Private mlTargetWorkflowID As Long
    Private mlstWorkflowMapping As List(Of clsComboBoxMapping)
    Private mlstStateMapping As List(Of clsComboBoxMapping)
    Private msWorkflowName As String
    Private msSourceStateName As String
    Private msTargetStateName As String

    Public Property WorkflowID() As Long
        Get
            Return mlWorkflowID
        End Get
        Set
            mlWorkflowID = Value
        End Set
    End Property

    Public Property TargetWorkflowID() As Long
        Get
            Return mlTargetWorkflowID
        End Get
        Set
            mlTargetWorkflowID = Value
        End Set
    End Property
    Public Property TargetStateID() As Long
        Get
            Return mlTargetStateID
        End Get
        Set
            mlTargetStateID = Value
        End Set
    End Property

    Public Property SourceStateID() As Long
        Get
            Return mlSourceStateID
        End Get
        Set
            mlSourceStateID = Value
        End Set
    End Property

    Public Property WorkflowName() As String
        Get
            Return msWorkflowName
        End Get
        Set
            msWorkflowName = Value
        End Set
    End Property


    Public Property SourceStateName() As String
        Get
            Return msSourceStateName
        End Get
        Set
            msSourceStateName = Value
        End Set
    End Property


    Public Property TargetStateName() As String
        Get
            Return msTargetStateName
        End Get
        Set
            msTargetStateName = Value
        End Set
    End Property
End Class
