' Looks up a vault file by a resolved path and writes its numeric ID into a workflow variable. Run
' reads the vault object from the variable named by EPDM, resolves Path, and asks the vault for
' the file. It then stores File.ID under the variable named by ID. Any failure leaves Run as an
' ApplicationException carrying only the original message.
Imports System.ComponentModel
Imports EPDM.Interop.epdm
Imports QuateTor.Interfaces

<Action("{79B595EF-4599-4F07-9302-3E22A445ACFB}",
        Name:="EPDM_GetFileIDFromPath",
        Title:="TOOL_GET_ID_FROM_FILEPATH_TITLE",
        Description:="TOOL_GET_ID_FROM_FILEPATH_DESCRIPTION",
        Category:="Global_Category_Tools",
        Position:=1,
        AllowSubAction:=False,
        UseTimeout:=True)>
<Obsolete()>
Public Class clsEPDM_Get_FIleID_From_Path
    Implements IAction
    ''' <summary>
    ''' Holds the name of the context variable that carries the vault object, not the vault itself.
    ''' The default matches the DefaultValue attribute on EPDM.
    ''' </summary>
    Private msEPDM As String = "PDMP"
    Private msPath As String = String.Empty
    ''' <summary>
    ''' Name of the output variable that receives the file ID. Run writes to that variable but never
    ''' reads this field's value.
    ''' </summary>
    Private msID As String = String.Empty

    Public Sub Run(context As IRunContext, options As IRunOptions) Implements IAction.Run
        Try
            If msEPDM Is Nothing OrElse msEPDM.Length = 0 Then Throw New ApplicationException(My.Resources.Language.Global_Msg_EPDMMissing)
            ' The stored object is used directly as EdmVault5. If the variable yields Nothing, the
            ' next check reports it.
            Dim vault As EdmVault5 = context.Variable.Get(msEPDM)
            If vault Is Nothing Then Throw New ApplicationException(My.Resources.Language.Global_Msg_EPDMObjectError)
            Dim File As IEdmFile5
            Dim Path As String = context.Variable.Resolve(msPath)
            ' Folder is only the out argument of GetFileFromPath, and nothing reads it afterwards.
            Dim Folder As IEdmFolder5 = Nothing
            File = vault.GetFileFromPath(Path, Folder)
            ' A Nothing result means the resolved path did not give a vault file, and Run reports
            ' it with the non-vault-folder message.
            If File Is Nothing Then
                Throw New ApplicationException(My.Resources.Language.TOOL_GET_ID_FROM_FILEPATH_MESSAGE_NON_EPDM_FOLDER)
            Else
                context.Variable.Set(msID, File.ID)
            End If
        Catch ex As Exception
            ' Rewrapping keeps only the message, so callers see an ApplicationException whatever
            ' the inner type was, including the ones thrown above.
            Throw New ApplicationException(ex.Message)
        End Try
    End Sub

    <Category("Global_Category_Input")>
    <DisplayName("Global_EPDM_DefaultValue")>
    <Description("Global_EPDM_Description")>
    <DefaultValue("PDMP")>
    <Required()>
    <Variable(True)>
    Public Property EPDM As String
        Get
            Return msEPDM
        End Get
        Set(value As String)
            msEPDM = value
        End Set
    End Property

    <Category("Global_Category_Input")>
    <DisplayName("TOOL_GET_ID_FROM_FILEPATH_PATH_TITLE")>
    <Description("TOOL_GET_ID_FROM_FILEPATH_DESCRIPTION_TITLE")>
    <DefaultValue("")>
    <Required>
    <Variable(False)>
    Public Property Path As String
        Get
            Return msPath
        End Get
        Set(value As String)
            msPath = value
        End Set
    End Property

    <Category("Global_Category_Output")>
    <DisplayName("TOOL_GET_ID_FROM_FILEPATH_ID_TITLE")>
    <Description("TOOL_GET_ID_FROM_FILEPATH_ID_DESCRIPTION")>
    <Variable(True)>
    Public Property ID As String
        Get
            Return msID
        End Get
        Set(value As String)
            msID = value
        End Set
    End Property

End Class
