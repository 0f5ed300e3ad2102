' Wraps one Action descriptor as a configurable step of a job. The constructor creates a fresh
' instance of the descriptor's ActionType and copies its title, sub-action flag and timeout flag.
' The remaining properties hold per-step settings and results (enabled, ignore-error, halt,
' success, message, errors) that other code sets and reads. Run passes its RunContext and
' RunOptions straight to that instance, so each step has its own IAction object while the
' descriptor itself can be shared. The Browsable, Category and ReadOnly attributes control how
' properties appear in a property grid, and ID is generated on first read.
Imports QuateTor.Interfaces
Imports System.ComponentModel

Namespace QuateTor
    Public Class ActionItem
        Implements ICloneable
        Private ReadOnly _action As Action
        ''' <summary>
        ''' Run needs this to be non-Nothing, so ActionType must implement IAction and have a public
        ''' parameterless constructor; ActionList registers only types that meet both conditions.
        ''' </summary>
        Private ReadOnly _actionInstance As IAction
        Private _id As String
        Private _ActionTitle As String
        Private _RowNr As Integer
        Private _AllowSubAction As Boolean
        ''' <summary>
        ''' Starts as String.Empty rather than Nothing, so a new step compares equal to an empty
        ''' parent.
        ''' </summary>
        Private _Parent As String = String.Empty
        Private _Title As String
        Private _Enabled As Boolean = True
        Private _UseTimeout As Boolean = False
        Private _Succeed As Boolean
        Private _Message As String
        Private _IgnoreError As Boolean = False
        Private _ReadOnlyForUser As Boolean = False
        Private _Expanded As Boolean = True
        Private _Halt As Boolean = False
        Private _HasErrors As Boolean = False
        Private _Description As String = ""

        ''' <summary>
        ''' Activator.CreateInstance calls ActionType's public parameterless constructor, and any
        ''' exception it throws reaches the caller. Title and ActionTitle both start as
        ''' action.Title, but only Title is shown in a property grid.
        ''' </summary>
        Public Sub New(action As Action)
            _action = action
            _actionInstance = TryCast(Activator.CreateInstance(_action.ActionType), IAction)
            Title = action.Title
            ActionTitle = action.Title
            AllowSubAction = action.AllowSubAction
            UseTimeout = action.UseTimeout
        End Sub

        ''' <summary>
        ''' Shallow copy: the clone shares the Action descriptor and the same IAction instance, and
        ''' _id is copied as it is. If ID was already read, both items carry the same GUID; if it
        ''' was never read, each copy creates its own GUID later.
        ''' </summary>
        Public Function Clone() As Object Implements ICloneable.Clone
            Return Me.MemberwiseClone
        End Function


        <Browsable(False)>
        Public ReadOnly Property ActionInstance As IAction
            Get
                Return _actionInstance
            End Get
        End Property

        <Browsable(False)>
        Public ReadOnly Property Action As Action
            Get
                Return _action
            End Get
        End Property

        <Browsable(False)>
        Public Property ActionTitle As String
            Get
                Return _ActionTitle
            End Get
            Set(value As String)
                _ActionTitle = value
            End Set
        End Property

        Public Property RowNr As Integer
            Get
                Return _RowNr
            End Get
            Set(value As Integer)
                _RowNr = value
            End Set
        End Property

        <Browsable(False)>
        Public Property AllowSubAction As Boolean
            Get
                Return _AllowSubAction
            End Get
            Set(value As Boolean)
                _AllowSubAction = value
            End Set
        End Property

        ''' <summary>
        ''' Shown read-only in a property grid under the QuateTor category, but code can still set
        ''' it.
        ''' </summary>
        <Category("QuateTor")>
        <[ReadOnly](True)>
        Public Property Parent As String
            Get
                Return _Parent
            End Get
            Set(value As String)
                _Parent = value
            End Set
        End Property

        Public Property Title As String
            Get
                Return _Title
            End Get
            Set(value As String)
                _Title = value
            End Set
        End Property

        Public Property Enabled As Boolean
            Get
                Return _Enabled
            End Get
            Set(value As Boolean)
                _Enabled = value
            End Set
        End Property

        Public Property UseTimeout As Boolean
            Get
                Return _UseTimeout
            End Get
            Set(value As Boolean)
                _UseTimeout = value
            End Set
        End Property

        Public Property Succeed As Boolean
            Get
                Return _Succeed
            End Get
            Set(value As Boolean)
                _Succeed = value
            End Set
        End Property

        Public Property Message As String
            Get
                Return _Message
            End Get
            Set(value As String)
                _Message = value
            End Set
        End Property

        Public Property IgnoreError As Boolean
            Get
                Return _IgnoreError
            End Get
            Set(value As Boolean)
                _IgnoreError = value
            End Set
        End Property

        Public Property ReadOnlyForUser As Boolean
            Get
                Return _ReadOnlyForUser
            End Get
            Set(value As Boolean)
                _ReadOnlyForUser = value
            End Set
        End Property

        Public Property Expanded As Boolean
            Get
                Return _Expanded
            End Get
            Set(value As Boolean)
                _Expanded = value
            End Set
        End Property

        Public Property Halt As Boolean
            Get
                Return _Halt
            End Get
            Set(value As Boolean)
                _Halt = value
            End Set
        End Property

        Public Property HasErrors As Boolean
            Get
                Return _HasErrors
            End Get
            Set(value As Boolean)
                _HasErrors = value
            End Set
        End Property

        Public Property Description As String
            Get
                Return _Description
            End Get
            Set(value As String)
                _Description = value
            End Set
        End Property

        <Category("QuateTor")>
        <[ReadOnly](True)>
        Public Property ID As String
            Get
                ' In VB a Nothing string compares equal to String.Empty, so an ID that was never
                ' set, or was set to blank, is replaced by a new GUID on first read and kept after
                ' that.
                If _id = String.Empty Then _id = System.Guid.NewGuid.ToString
                Return _id
            End Get
            Set(value As String)
                _id = value
            End Set
        End Property

        ''' <summary>
        ''' Only forwards the call; Run itself never touches Succeed, Message or HasErrors.
        ''' </summary>
        Public Sub Run(context As RunContext, options As RunOptions)
            _actionInstance.Run(context, options)
        End Sub
    End Class
End Namespace
