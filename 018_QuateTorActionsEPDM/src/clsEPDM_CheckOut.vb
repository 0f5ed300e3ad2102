' Checks out (locks) a vault file as a workflow action. Run gets the vault from the context
' variable named by EPDM, maps the resolved path in ID to file and folder IDs, fetches the file
' and locks it against a folder. When the lookup leaves the folder ID at zero, the first folder
' the file belongs to is used. A file that is already locked is refused with a message, while a
' file object that comes back as Nothing leaves the action doing nothing.
Imports QuateTor.Interfaces
Imports System.ComponentModel
Imports EPDM.Interop.epdm
Imports System

<Action("{8E4C4624-C430-475A-8524-E7F4E85999C2}", Name:="EPDM_CheckOut", Title:="FILE_CHECKOUT_TITLE", Description:="FILE_CHECKOUT_DESCRIPTION", Category:="Global_Category_File", Position:=1, AllowSubAction:=False, UseTimeout:=True)>
Public Class clsEPDM_CheckOut
    Implements IAction

    ' --------------------------------------------------------------------------
    ' Enumerations
    ' --------------------------------------------------------------------------


    ' --------------------------------------------------------------------------
    ' Member variables
    ' --------------------------------------------------------------------------

    ' --------------------------------------------------------------------------
    ' Constructor
    ' --------------------------------------------------------------------------
    Public Sub New()
        ' EPDM names the context variable that holds the vault; ID starts empty and must be set
        ' before Run.
        EPDM = "PDMP"
        ID = String.Empty
    End Sub

    ' --------------------------------------------------------------------------
    ' Class properties
    ' --------------------------------------------------------------------------

    <CategoryOrder("Global_Category_Input", 1)>
    <DisplayName("Global_EPDM_DefaultValue")>
    <Description("Global_EPDM_Description")>
    <DefaultValue("PDMP")>
    <PropertyOrder(0)>
    <Required>
    <Variable(True)>
    Public Property EPDM As String

    <CategoryOrder("Global_Category_Input", 1)>
    <DisplayName("FILE_CHECKOUT_FILEPATH_TITLE")>
    <Description("FILE_CHECKOUT_FILEPATH_DESCRIPTION")>
    <PropertyOrder(1)>
    <Required>
    <Variable(False)>
    Public Property ID As String

    ' --------------------------------------------------------------------------
    ' Run() method
    ' --------------------------------------------------------------------------
    Public Sub Run(ByVal context As IRunContext, ByVal options As IRunOptions) Implements IAction.Run
        Try
            '-------------------------
            ' Check EPDM configuration
            '-------------------------
            If EPDM Is Nothing OrElse EPDM.Length = 0 Then
                Throw New ApplicationException(My.Resources.Language.Global_Msg_EPDMMissing)
            End If
            Dim EdmVault As EdmVault5 = context.Variable.Get(EPDM)
            If EdmVault Is Nothing Then
                Throw New ApplicationException(My.Resources.Language.Global_Msg_EPDMObjectError)
            End If

            '-------------------------
            ' Get requested items
            '-------------------------
            Dim fileObjID As Long = 0
            Dim folderObjID As Long = 0
            ' The lookup's Boolean result is not checked, so a zero file ID can reach GetObject
            ' below.
            GetIDsFromPath(context.Variable.Resolve(ID), EdmVault, fileObjID, folderObjID)

            ' Errors from GetObject are not remapped here, so the outer handler passes their raw
            ' message on.
            Dim EdmFile As IEdmFile5 = EdmVault.GetObject(EdmObjectType.EdmObject_File, fileObjID)
            '-------------------------
            ' Check EdmFile
            '-------------------------
            If EdmFile IsNot Nothing Then
                ' A lock is attempted only on an unlocked file; any existing lock, by any user, is
                ' reported as already checked out.
                If Not EdmFile.IsLocked Then
                    '-------------------------
                    ' Check requested Folder
                    '-------------------------
                    If folderObjID = 0 Then
                        Dim pos As IEdmPos5
                        pos = EdmFile.GetFirstFolderPosition
                        ' If the file is in more than one folder, only the first one returned by
                        ' the iteration is taken.
                        folderObjID = EdmFile.GetNextFolder(pos).ID
                    End If

                    ' LockFile receives the chosen folder ID; the remaining two arguments are
                    ' passed as zero.
                    EdmFile.LockFile(folderObjID, 0, 0)
                Else
                    Throw New ApplicationException(My.Resources.Language.FILE_CHECKOUT_MESSAGE_ALLREADY_CHECKED)
                End If
            End If

        Catch ex As Exception
            ' Only the message of the original error reaches the caller.
            Throw New ApplicationException(ex.Message)
        End Try
    End Sub

End Class
