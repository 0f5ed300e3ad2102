' Stand-in for the workflows of the PDM vault (EPDM.Interop.epdm IEdmWorkflowMgr6, IEdmWorkflow5/6,
' IEdmState5/6, IEdmTransition5): what the vault's administrator sets up in "<view>.vault/Admin.txt",
' one entry a line; IDs are numbered in the order of the lines:
'   Workflow;<name>;<state>,<state>,...
'   Transition;<name>;<workflow>;<from state>;<to state>[;<workflow of the to state>]
Imports System.IO

Namespace EPDM.Interop.epdm

    Partial Public Interface IEdmWorkflowMgr6
        Function GetFirstWorkflowPosition() As IEdmPos5
        Function GetNextWorkflow(pos As IEdmPos5) As IEdmWorkflow5
    End Interface
    Partial Public Interface IEdmWorkflow5 : Inherits IEdmObject5
        Function GetFirstStatePosition() As IEdmPos5
        Function GetNextState(pos As IEdmPos5) As IEdmState5
    End Interface
    Partial Public Interface IEdmWorkflow6 : Inherits IEdmWorkflow5 : End Interface
    Partial Public Interface IEdmState5 : Inherits IEdmObject5
        Function GetFirstTransitionPosition(Optional onlyIfPermitted As Boolean = False) As IEdmPos5
        Function GetNextTransition(pos As IEdmPos5) As IEdmTransition5
    End Interface
    Partial Public Interface IEdmState6 : Inherits IEdmState5
        ReadOnly Property WorkflowID As Integer
    End Interface
    Partial Public Interface IEdmTransition5
        ReadOnly Property ToState As IEdmState5
    End Interface

    Friend Class WorkflowRec
        Public ID As Integer, Name As String
        Public ReadOnly States As New List(Of StateRec)
        Public Obj As VaultWorkflow
    End Class

    Friend Class StateRec
        Public ID As Integer, Name As String, Workflow As WorkflowRec
        Public ReadOnly Transitions As New List(Of TransitionRec)
        Public Obj As VaultState
    End Class

    Friend Class TransitionRec
        Public ID As Integer, Name As String, ToState As StateRec
    End Class

    Partial Friend Class VaultStore
        Private _workflows As List(Of WorkflowRec)

        ''' <summary>The workflows of Admin.txt, read once.</summary>
        Public Function Workflows() As List(Of WorkflowRec)
            If _workflows IsNot Nothing Then Return _workflows
            _workflows = New List(Of WorkflowRec)
            Dim admin As String = Path.Combine(Server, "Admin.txt")
            Dim lines = If(File.Exists(admin), File.ReadAllLines(admin), New String() {}).Select(Function(l) l.Split(";"c).Select(Function(x) x.Trim).ToArray).ToList
            Dim stateId As Integer = 0, transitionId As Integer = 0
            For Each f In lines.Where(Function(x) x.Length >= 3 AndAlso x(0) = "Workflow")
                Dim wf As New WorkflowRec With {.ID = _workflows.Count + 1, .Name = f(1)}
                For Each s In f(2).Split(","c)
                    stateId += 1
                    wf.States.Add(New StateRec With {.ID = stateId, .Name = s.Trim, .Workflow = wf})
                Next
                _workflows.Add(wf)
            Next
            For Each f In lines.Where(Function(x) x.Length >= 5 AndAlso x(0) = "Transition")
                Dim source = FindState(f(2), f(3)), target = FindState(If(f.Length > 5, f(5), f(2)), f(4))
                If source Is Nothing OrElse target Is Nothing Then Continue For
                transitionId += 1
                source.Transitions.Add(New TransitionRec With {.ID = transitionId, .Name = f(1), .ToState = target})
            Next
            Return _workflows
        End Function

        Private Function FindState(workflow As String, state As String) As StateRec
            Return _workflows.Where(Function(w) w.Name.Equals(workflow, StringComparison.OrdinalIgnoreCase)).SelectMany(Function(w) w.States).FirstOrDefault(Function(s) s.Name.Equals(state, StringComparison.OrdinalIgnoreCase))
        End Function
    End Class

    Partial Public Class EdmVault5
        ''' <summary>A workflow or state by ID, for GetObject; Nothing where there is none.</summary>
        Friend Function WorkflowObject(type As EdmObjectType, id As Integer) As IEdmObject5
            Dim wfs = Session.Workflows
            If type = EdmObjectType.EdmObject_Workflow Then
                Dim w = wfs.FirstOrDefault(Function(x) x.ID = id)
                Return If(w Is Nothing, Nothing, VaultWorkflow.Of(w))
            End If
            Dim s = wfs.SelectMany(Function(x) x.States).FirstOrDefault(Function(x) x.ID = id)
            Return If(s Is Nothing, Nothing, VaultState.Of(s))
        End Function
    End Class

    Friend Class VaultWorkflowMgr
        Implements IEdmWorkflowMgr6
        Private ReadOnly _vault As EdmVault5

        Public Sub New(vault As EdmVault5)
            _vault = vault
        End Sub

        Public Function GetFirstWorkflowPosition() As IEdmPos5 Implements IEdmWorkflowMgr6.GetFirstWorkflowPosition
            Return New VaultPos(_vault.Session.Workflows)
        End Function

        Public Function GetNextWorkflow(pos As IEdmPos5) As IEdmWorkflow5 Implements IEdmWorkflowMgr6.GetNextWorkflow
            Return VaultWorkflow.Of(CType(VaultPos.Next(pos), WorkflowRec))
        End Function
    End Class

    ''' <summary>One object a workflow, so that lists find again what they were given.</summary>
    Friend Class VaultWorkflow
        Implements IEdmWorkflow6
        Private ReadOnly _rec As WorkflowRec

        Private Sub New(rec As WorkflowRec)
            _rec = rec
        End Sub

        Public Shared Function [Of](rec As WorkflowRec) As VaultWorkflow
            If rec.Obj Is Nothing Then rec.Obj = New VaultWorkflow(rec)
            Return rec.Obj
        End Function

        Public ReadOnly Property ID As Integer Implements IEdmObject5.ID
            Get
                Return _rec.ID
            End Get
        End Property

        Public ReadOnly Property Name As String Implements IEdmObject5.Name
            Get
                Return _rec.Name
            End Get
        End Property

        Public ReadOnly Property ObjectType As EdmObjectType Implements IEdmObject5.ObjectType
            Get
                Return EdmObjectType.EdmObject_Workflow
            End Get
        End Property

        Public Function GetFirstStatePosition() As IEdmPos5 Implements IEdmWorkflow5.GetFirstStatePosition
            Return New VaultPos(_rec.States)
        End Function

        Public Function GetNextState(pos As IEdmPos5) As IEdmState5 Implements IEdmWorkflow5.GetNextState
            Return VaultState.Of(CType(VaultPos.Next(pos), StateRec))
        End Function
    End Class

    ''' <summary>A state of a workflow; a state known by its name only (a file's current state) has ID 0 and no transitions.</summary>
    Partial Friend Class VaultState
        Implements IEdmState6
        Private _rec As StateRec

        Public Shared Function [Of](rec As StateRec) As VaultState
            If rec.Obj Is Nothing Then rec.Obj = New VaultState(rec.Name) With {._rec = rec}
            Return rec.Obj
        End Function

        Public ReadOnly Property ID As Integer Implements IEdmObject5.ID
            Get
                Return If(_rec Is Nothing, 0, _rec.ID)
            End Get
        End Property

        Private ReadOnly Property ObjectName As String Implements IEdmObject5.Name
            Get
                Return _name
            End Get
        End Property

        Public ReadOnly Property ObjectType As EdmObjectType Implements IEdmObject5.ObjectType
            Get
                Return EdmObjectType.EdmObject_State
            End Get
        End Property

        Public ReadOnly Property WorkflowID As Integer Implements IEdmState6.WorkflowID
            Get
                Return If(_rec Is Nothing, 0, _rec.Workflow.ID)
            End Get
        End Property

        Public Function GetFirstTransitionPosition(Optional onlyIfPermitted As Boolean = False) As IEdmPos5 Implements IEdmState5.GetFirstTransitionPosition
            Return New VaultPos(If(_rec Is Nothing, New List(Of TransitionRec), _rec.Transitions))
        End Function

        Public Function GetNextTransition(pos As IEdmPos5) As IEdmTransition5 Implements IEdmState5.GetNextTransition
            Return New VaultTransition(CType(VaultPos.Next(pos), TransitionRec))
        End Function
    End Class

    Friend Class VaultTransition
        Implements IEdmTransition5
        Private ReadOnly _rec As TransitionRec

        Public Sub New(rec As TransitionRec)
            _rec = rec
        End Sub

        Public ReadOnly Property ToState As IEdmState5 Implements IEdmTransition5.ToState
            Get
                Return VaultState.Of(_rec.ToState)
            End Get
        End Property
    End Class

End Namespace
