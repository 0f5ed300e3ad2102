' Adds a custom reference from one vault file to another, so the child becomes a referenced item
' of the parent. Run fetches the vault from the context variable named by EPDM, converts both
' resolved paths with GetFullPathFromRelativeVaultPath and looks up both files. The parent must be
' locked by the logged-in user on this computer: if it is unlocked, the action locks it itself,
' and if it is locked elsewhere, it fails. The child then goes as a one-element EdmSelItem array
' to the AddCustomRefs utility, which builds the tree and writes the reference.
Imports QuateTor.Interfaces
Imports EPDM.Interop.epdm
Imports System.ComponentModel
<Action("{2581E52B-EA82-4AA3-AF44-D7CB188A1C15}", Name:="EPDM_AddFileReference", Title:="FILE_ADDREFERENCE_TITLE", Description:="FILE_ADDREFERENCE_DESCRIPTION", Category:="Global_Category_File", Position:=1, AllowSubAction:=False, UseTimeout:=True)>
Public Class clsEPDM_AddReference
    Implements IAction

    Private ReadOnly mlQuantity As Long = 1

#Region "Input parameters"

    <CategoryOrder("Global_Category_Input", 1)>
    <DisplayName("Global_EPDM_DefaultValue")>
    <Description("Global_EPDM_Description")>
    <DefaultValue("PDMP")>
    <PropertyOrder(0)>
    <Required>
    <Variable(True)>
    Public Property EPDM As String = "PDMP"

    <CategoryOrder("Global_Category_Input", 1)>
    <DisplayName("FILE_ADDREFERENCE_PARENT_PATH_TITLE")>
    <Description("FILE_ADDREFERENCE_PARENT_PATH_DESCRIPTION")>
    <PropertyOrder(1)>
    <Required>
    <Variable(False)>
    Public Property ParentPath As String = String.Empty

    <CategoryOrder("Global_Category_Input", 1)>
    <DisplayName("FILE_ADDREFERENCE_CHILD_PATH_TITLE")>
    <Description("FILE_ADDREFERENCE_CHILD_PATH_DESCRIPTION")>
    <PropertyOrder(2)>
    <Required>
    <Variable(False)>
    Public Property ChildPath As String = String.Empty

#End Region

    Public Sub Run(context As IRunContext, options As IRunOptions) Implements IAction.Run
        Dim ParentFile As IEdmFile5
        Dim ParentFolder As IEdmFolder5
        Dim tc As EdmSelItem
        ' Sized for exactly one entry, index 0, because each run adds a single child reference.
        Dim tcArray(0) As EdmSelItem
        Dim objDMDocument As EdmVault5
        Dim objDMUser As IEdmUserMgr5
        Dim ChildFolder As IEdmFolder5
        Dim ChildFile As IEdmFile5
        Dim ilVarCfgList(0) As Long

        Dim newParentPath, newChildPath As String


        Try
            If EPDM Is Nothing OrElse EPDM.Length = 0 Then
                Throw New ApplicationException(My.Resources.Language.Global_Msg_EPDMMissing)
            End If

            objDMDocument = context.Variable.Get(Me.EPDM)

            If objDMDocument Is Nothing Then
                Throw New ApplicationException(My.Resources.Language.Global_Msg_EPDMObjectError)
            End If


            newParentPath = GetFullPathFromRelativeVaultPath(context.Variable.Resolve(ParentPath), objDMDocument)
            newChildPath = GetFullPathFromRelativeVaultPath(context.Variable.Resolve(ChildPath), objDMDocument)

            ilVarCfgList(0) = context.Variable.Resolve(mlQuantity)


            ' Nothing here means no file exists at that path; the following checks turn it into a
            ' localized error.
            ParentFile = objDMDocument.GetFileFromPath(newParentPath, Nothing)

            If ParentFile Is Nothing Then
                Throw New ApplicationException(My.Resources.Language.FILE_ADDREFERENCE_PARENT_MISSING)
            End If

            ChildFile = objDMDocument.GetFileFromPath(newChildPath, Nothing)

            If ChildFile Is Nothing Then
                Throw New ApplicationException(My.Resources.Language.FILE_ADDREFERENCE_CHILD_MISSING)
            End If

            objDMUser = objDMDocument.CreateUtility(EdmUtility.EdmUtil_UserMgr)

            ' Both the user ID and the machine name must match, so a lock by the same user on
            ' another computer also counts as wrong.
            If ParentFile.IsLocked Then
                If ParentFile.LockedByUser.ID <> objDMUser.GetLoggedInUser.ID Or ParentFile.LockedOnComputer <> My.Computer.Name Then
                    Throw New ApplicationException(My.Resources.Language.FILE_ADDREFERENCE_PARENT_LOGGEDOUT_WRONG_USER)
                End If
            Else
                ' LockFile needs the ID of the parent's folder, found from the directory part of
                ' its full path; nothing here unlocks the file afterwards.
                ParentFolder = objDMDocument.GetFolderFromPath(IO.Path.GetDirectoryName(newParentPath))
                ParentFile.LockFile(ParentFolder.ID, 0, 0)
            End If

            ChildFolder = objDMDocument.GetFolderFromPath(IO.Path.GetDirectoryName(newChildPath))

            ' The selection item names the child by its file ID together with the ID of the folder
            ' that holds it.
            tc.mlDocID = ChildFile.ID
            tc.mlProjID = ChildFolder.ID

            tcArray(0) = tc


            'Add references...
            Dim AddReferencesUtil As IEdmAddCustomRefs
            AddReferencesUtil = objDMDocument.CreateUtility(EdmUtility.EdmUtil_AddCustomRefs)

            AddReferencesUtil.AddReferencesID(ParentFile.ID, tcArray)

            'Create Hierarchy Tree
            AddReferencesUtil.CreateTree(0)
            AddReferencesUtil.CreateReferences()
        Catch ex As Exception
            ' Every error, including the localized ones above, is rethrown with only its message
            ' kept, so callers lose the original type and stack trace.
            Throw New ApplicationException(ex.Message)
        End Try

    End Sub
End Class
