' Deletes one vault file given by its path. Run fetches the vault from the context variable named
' by EPDM, resolves the ID property, which holds a path, and maps it to a document ID and folder
' ID with GetIDsFromPath. Those IDs go into a batch-delete utility, which computes permissions and
' then commits. The AllowDoubleFilenames option is passed as the destroy flag of the permission
' step.
Imports QuateTor.Interfaces
Imports EPDM.Interop.epdm
Imports System.ComponentModel
<Action("{B390E3EB-B3F1-4E67-A72D-0A68264211EB}", Name:="EPDM_DeleteFile", Title:="FILE_DELETE_TITLE", Description:="FILE_DELETE_DESCRIPTION", Category:="Global_Category_File", Position:=1, AllowSubAction:=False, UseTimeout:=True)>
Public Class clsEPDM_DeleteFile
    Implements QuateTor.Interfaces.IAction
#Region "Eingäbe Parameter"
    <CategoryOrder("Global_Category_Input", 1)>
    <DisplayName("Global_EPDM_DefaultValue")>
    <Description("Global_EPDM_Description")>
    <DefaultValue("PDMP")>
    <PropertyOrder(0)>
    <Required>
    <Variable(True)>
    Public Property EPDM As String = "PDMP"

    <CategoryOrder("Global_Category_Input", 1)>
    <DisplayName("FILE_DELETE_SOURCEPATH_TITLE")>
    <Description("FILE_DELETEFILE_SOURCEPATH_DESCRIPTION")>
    <PropertyOrder(1)>
    <Required>
    <Variable(False)>
    Public Property ID As String = String.Empty

#End Region

#Region "Eingäbe Optionen"
    <CategoryOrder("Global_Category_Options", 2)>
    <DisplayName("FILE_DELETEFILE_DESTROY_TITLE")>
    <Description("FILE_DELETEFILE_DESTROY_DESCRIPTION")>
    <DefaultValue(False)>
    <PropertyOrder(0)>
    Public Property AllowDoubleFilenames As Boolean = False

#End Region

    Public Sub Run(context As QuateTor.Interfaces.IRunContext, options As QuateTor.Interfaces.IRunOptions) Implements QuateTor.Interfaces.IAction.Run
        Dim objDMDocument As EdmVault5
        Dim lDocID As Long = 0
        Dim iFolderid As Long = 0

        Try
            If EPDM Is Nothing OrElse EPDM.Length = 0 Then
                Throw New ApplicationException(My.Resources.Language.Global_Msg_EPDMMissing)
            End If

            objDMDocument = context.Variable.Get(Me.EPDM)

            ' The resolved Boolean becomes the destroy flag handed to ComputePermissions below.
            Dim destroy As Boolean = context.Variable.Resolve(AllowDoubleFilenames)


            If objDMDocument Is Nothing Then
                Throw New ApplicationException(My.Resources.Language.Global_Msg_EPDMObjectError)
            End If

            Dim sId As String = context.Variable.Resolve(ID)
            If Not GetIDsFromPath(sId, objDMDocument, lDocID, iFolderid) Then
                ' The resolved path is appended in parentheses, so the message shows which input
                ' had no match.
                Throw New ApplicationException($"{My.Resources.Language.FILE_ADD_MESSAGE_SOURCEFILE_MISSING} ({sId})")
            End If

            Dim objDMBatchDelete As IEdmBatchDelete = objDMDocument.CreateUtility(EdmUtility.EdmUtil_BatchDelete)


            ' A file in the batch is addressed by its ID together with the ID of the folder it
            ' sits in.
            Call objDMBatchDelete.AddFileByID(lDocID, iFolderid)


            ' ComputePermissions runs before CommitDelete; its first argument decides whether the
            ' file is destroyed rather than deleted normally.
            objDMBatchDelete.ComputePermissions(destroy, Nothing)

            objDMBatchDelete.CommitDelete(0, Nothing)

        Catch ex As Exception
            Throw New ApplicationException(ex.Message)
        End Try
    End Sub
End Class
