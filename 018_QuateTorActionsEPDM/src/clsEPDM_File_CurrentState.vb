' Reads the workflow state name of one vault file and stores it in a run variable. Run takes the
' vault object from the variable named by EPDM and resolves Path to a file ID. It fetches the file
' and writes its CurrentState.Name into the variable named by CurrentStateName. Any failure
' surfaces as an ApplicationException that carries only the original message.
Imports QuateTor.Interfaces
Imports EPDM.Interop.epdm
Imports System.ComponentModel

<ActionAttribute("{E870BBD3-FDD3-49F5-B7E4-B820D2872B2C}", Name:="clsEPDM_File_CurrentState", Title:="FILE_CURRENTSTATE_TITLE", Description:="FILE_CURRENTSTATE_DESCRIPTION", Category:="Global_Category_File", Position:=1, AllowSubAction:=False, UseTimeout:=True)>
Public Class clsEPDM_File_CurrentState
    Implements IAction

    ''' <summary>
    ''' Holds the name of the run variable that contains the vault connection, not the vault itself;
    ''' Run passes it to context.Variable.Get.
    ''' </summary>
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
    <DisplayName("FILE_CURRENTSTATE_FILEPATH_TITLE")>
    <Description("FILE_CURRENTSTATE_FILEPATH_DESCRIPTION")>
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
    ''' Holds the name of the output variable, not the state; Run calls context.Variable.Set with
    ''' this name, so an empty name is passed on as is.
    ''' </summary>
    Private _CurrentStateName As String = String.Empty
    <CategoryOrderAttribute("Global_Category_Output", CategoryOrderAttribute.CategoryPosition.Second)>
    <PropertyOrderAttribute(0)>
    <DisplayName("FILE_CURRENTSTATE_STATENAME_TITLE")>
    <Description("FILE_CURRENTSTATE_STATENAME_DESCRIPTION")>
    <VariableAttribute(True)>
    Public Property CurrentStateName() As String
        Get
            Return _CurrentStateName
        End Get
        Set(value As String)
            _CurrentStateName = value
        End Set
    End Property

    Public Sub Run(context As IRunContext, options As IRunOptions) Implements IAction.Run
        Try
            If EPDM Is Nothing OrElse EPDM.Length = 0 Then
                Throw New ApplicationException(My.Resources.Language.Global_Msg_EPDMMissing)
            End If
            ' The cast throws if the variable holds an object of another type, while Nothing
            ' passes the cast and is caught by the check below.
            Dim oVault As EdmVault5 = CType(context.Variable.Get(EPDM), EdmVault5)
            If oVault Is Nothing Then
                Throw New ApplicationException(My.Resources.Language.Global_Msg_EPDMObjectError)
            End If

            Dim lFileID As Long = 0
            ' Only the file ID is needed here, so a literal 0 stands in the folder-ID slot;
            ' lFileID stays 0 unless the call sets it.
            basFunction.GetIDsFromPath(context.Variable.Resolve(Path), oVault, lFileID, 0)
            Dim oFile As IEdmFile5 = Nothing
            ' CInt narrows the Long ID to Integer, so an ID outside the Int32 range throws an
            ' OverflowException before the vault is queried.
            oFile = CType(CType(oVault, IEdmVault7).GetObject(EdmObjectType.EdmObject_File, CInt(lFileID)), IEdmFile5)
            If oFile Is Nothing Then
                Throw New ApplicationException(My.Resources.Language.FILE_CURRENTSTATE_MESSAGE_INVALID_FILEID)
            End If

            context.Variable.Set(CurrentStateName, oFile.CurrentState.Name)
        Catch ex As Exception
            ' Rewrapping keeps only the message, so callers see ApplicationException whatever the
            ' original type, without its stack trace.
            Throw New ApplicationException(ex.Message)
        End Try
    End Sub
End Class
