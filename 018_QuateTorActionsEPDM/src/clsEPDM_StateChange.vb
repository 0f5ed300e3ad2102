' Moves one vault file into a named workflow state unless it is already there. Run takes the vault
' from the variable named by EPDM and resolves Path into file and folder IDs. It also resolves the
' target state name and fetches the file. It compares the current state name with the target,
' ignoring case, and calls ChangeState only when they differ, passing the folder ID and the
' resolved comment. Any error is rewrapped as an ApplicationException that carries only the
' message.
Imports QuateTor.Interfaces
Imports EPDM.Interop.epdm
Imports System.ComponentModel

<ActionAttribute("{F117D2D8-9581-4901-8C69-6C0E4E82699B}", Name:="EPDM_StateChange", Title:="FILE_STATECHANGE_TITLE", Description:="FILE_STATECHANGE_DESCRIPTION", Category:="Global_Category_File", Position:=1, AllowSubAction:=False, UseTimeout:=True)>
Public Class clsEPDM_StateChange
    Implements IAction

    Private _EPDM As String = "PDMP"
    <CategoryOrderAttribute("Global_Category_Input", CategoryOrderAttribute.CategoryPosition.First)>
    <PropertyOrderAttribute(0)>
    <DisplayName("Global_EPDM_DefaultValue")>
    <Description("Global_EPDM_Description")>
    <Required>
    <DefaultValue("PDMP")>
    <VariableAttribute(True)>
    Public Property EPDM() As String
        Get
            Return _EPDM
        End Get
        Set(value As String)
            _EPDM = value
        End Set
    End Property

    Private _Path As String = String.Empty
    <CategoryOrderAttribute("Global_Category_Input", CategoryOrderAttribute.CategoryPosition.First)>
    <PropertyOrderAttribute(1)>
    <DisplayName("FILE_STATECHANGE_FILEPATH_TITLE")>
    <Description("FILE_STATECHANGE_FILEPATH_DESCRIPTION")>
    <Required>
    <VariableAttribute(False)>
    Public Property Path() As String
        Get
            Return _Path
        End Get
        Set(value As String)
            _Path = value
        End Set
    End Property

    ''' <summary>
    ''' Resolved at run time and passed to ChangeState only when a change actually happens.
    ''' </summary>
    Private _Comment As String = String.Empty
    <CategoryOrderAttribute("Global_Category_Input", CategoryOrderAttribute.CategoryPosition.First)>
    <PropertyOrderAttribute(2)>
    <DisplayName("FILE_STATECHANGE_COMMENT_TITLE")>
    <Description("FILE_STATECHANGE_COMMENT_DESCRIPTION")>
    <VariableAttribute(False)>
    Public Property Comment() As String
        Get
            Return _Comment
        End Get
        Set(value As String)
            _Comment = value
        End Set
    End Property

    ''' <summary>
    ''' Matched against the current state by name, ignoring case, and passed on by name to
    ''' ChangeState.
    ''' </summary>
    Private _TargetState As String = String.Empty
    <CategoryOrderAttribute("Global_Category_Input", CategoryOrderAttribute.CategoryPosition.First)>
    <PropertyOrderAttribute(3)>
    <DisplayName("FILE_STATECHANGE_TARGETSTATE_TITLE")>
    <Description("FILE_STATECHANGE_TARGETSTATE_DESCRIPTION")>
    <Required>
    <VariableAttribute(False)>
    Public Property TargetState() As String
        Get
            Return _TargetState
        End Get
        Set(value As String)
            _TargetState = value
        End Set
    End Property

    Public Sub Run(context As IRunContext, options As IRunOptions) Implements IAction.Run
        Try
            If EPDM Is Nothing OrElse EPDM.Length = 0 Then
                Throw New ApplicationException(My.Resources.Language.Global_Msg_EPDMMissing)
            End If
            Dim oVault As EdmVault5 = CType(context.Variable.Get(EPDM), EdmVault5)
            If oVault Is Nothing Then
                Throw New ApplicationException(My.Resources.Language.Global_Msg_EPDMObjectError)
            End If

            Dim lFileID As Long = 0
            Dim lFolderID As Long = 0
            ' Both IDs are used: the file ID to fetch the file, and the folder ID to tell
            ' ChangeState which folder the file is in.
            basFunction.GetIDsFromPath(context.Variable.Resolve(Path), oVault, lFileID, lFolderID)
            Dim sTargetState As String = context.Variable.Resolve(TargetState)
            Dim oFile As IEdmFile5

            ' Any failure while fetching the file becomes the localized invalid-path message, and
            ' the original error text is dropped.
            Try
                oFile = CType(CType(oVault, IEdmVault7).GetObject(EdmObjectType.EdmObject_File, CInt(lFileID)), IEdmFile5)
            Catch ex As Exception
                Throw New ApplicationException(My.Resources.Language.FILE_STATECHANGE_MESSAGE_FILEPATH_INVALID)
            End Try

            ' The ignore-case compare makes "Approved" and "approved" equal (result 0), so no
            ' change is requested and running the action again on a file already in that state
            ' does nothing.
            If String.Compare(oFile.CurrentState.Name, sTargetState, True) <> 0 Then
                ' A state that no transition from the current state can reach makes ChangeState
                ' fail, and the outer Catch turns that into an ApplicationException.
                oFile.ChangeState(sTargetState, lFolderID, context.Variable.Resolve(Comment), 0, 0)
            End If
        Catch ex As Exception
            ' Callers see only the message text; the type and stack trace of the original
            ' exception are lost.
            Throw New ApplicationException(ex.Message)
        End Try
    End Sub
End Class
