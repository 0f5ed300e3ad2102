' Shares an existing vault file into a second vault folder. Run reads the vault object stored
' under the variable named by EPDM, resolves FolderPath and FilePath through the run context's
' variables, and turns each path into IDs with GetIDsFromPath. Only the folder ID from the first
' lookup and the file ID from the second are used. The target folder is then fetched by ID, and
' AddFileShared links the file into it, so any failed step stops the action with a localized
' ApplicationException.
Imports QuateTor.Interfaces
Imports EPDM.Interop.epdm
Imports System.ComponentModel
<Action("{B34EBEAB-D0A6-41DA-8424-E94FAE6B19CA}", Name:="AddShare", Title:="AddShare_Title", Description:="AddShare_Description", Category:="Global_Category_File", Position:=22, AllowSubAction:=False, UseTimeout:=True)>
Public Class AddShare
    Implements IAction

#Region "Input Parameter"
    <CategoryOrder("Global_Category_Input", 1)>
    <DisplayName("Global_EPDM_Title")>
    <Description("Global_EPDM_Description")>
    <DefaultValue("PDMP")>
    <PropertyOrder(1)>
    <Required>
    <Variable(True)>
    Public Property EPDM As String = My.Resources.Language.Global_EPDM_DefaultValue

    <CategoryOrder("Global_Category_Input", 1)>
    <DisplayName("AddShare_FilePath_Title")>
    <Description("AddShare_FilePath_Description")>
    <PropertyOrder(2)>
    <Required>
    <Variable(False)>
    Public Property FilePath As String = String.Empty

    <CategoryOrder("Global_Category_Input", 1)>
    <DisplayName("AddShare_FolderPath_Title")>
    <Description("AddShare_FolderPath_Description")>
    <PropertyOrder(3)>
    <Required>
    <Variable(False)>
    Public Property FolderPath As String = String.Empty


#End Region


    Public Sub Run(ByVal context As QuateTor.Interfaces.IRunContext, ByVal options As QuateTor.Interfaces.IRunOptions) Implements QuateTor.Interfaces.IAction.Run


        If String.IsNullOrEmpty(EPDM) Then
            Throw New ApplicationException(My.Resources.Language.Global_Msg_EPDMMissing)
        End If
        ' EPDM holds a variable name, not a vault; a vault must have been stored under that name
        ' earlier in the run, otherwise Get yields Nothing and the next check throws.
        Dim objDMDocument As EdmVault5 = context.Variable.Get(Me.EPDM)


        If objDMDocument Is Nothing Then
            Throw New ApplicationException(My.Resources.Language.Global_Msg_EPDMObjectError)
        End If

        Dim lDocID As Long = 0
        Dim iFolderid As Long = 0


        ' A False result means the path gave no vault IDs, so iFolderid is used only after a True
        ' return.
        If Not GetIDsFromPath(context.Variable.Resolve(Me.FolderPath), objDMDocument, lDocID, iFolderid) = True Then
            Throw New ApplicationException(My.Resources.Language.Global_Msg_InvalidFolderPath)
        End If

        Dim objDMFolder As IEdmFolder5 = objDMDocument.GetObject(EdmObjectType.EdmObject_Folder, iFolderid)
        Dim fullPath = context.Variable.Resolve(Me.FilePath)

        Dim lTempFile As Long
        Dim lTempFolder As Long = 0
        If Not GetIDsFromPath(fullPath, objDMDocument, lTempFile, lTempFolder) = True Then
            Throw New ApplicationException(My.Resources.Language.Global_Msg_InvalidFilePath)
        End If
        ' The file ID comes from the second lookup; its folder ID is not needed, because the share
        ' goes into objDMFolder, and the 0 passes no flags.
        objDMFolder.AddFileShared(lTempFile, 0)
    End Sub
End Class
