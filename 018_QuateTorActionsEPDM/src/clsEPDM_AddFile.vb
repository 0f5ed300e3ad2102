' Adds a local file to a vault folder as a workflow action. Run reads the vault object from the
' context variable named by EPDM, resolves the source file path and the target folder path, and
' checks that the file exists, that the folder can be found in the vault and that the logged-in
' user passes the HasRightsEx check on it. It then rejects a duplicate name before calling
' AddFile. With AllowDoubleFilenames off, the duplicate check searches the whole vault by file
' name; with it on, only the target folder is checked. The new file's ID is written to the
' variable named by NewFileID, and every failure reaches the caller as an ApplicationException
' carrying only the message.
Imports QuateTor.Interfaces
Imports System.ComponentModel
Imports EPDM.Interop.epdm
Imports System.IO

<Action("{FE9CAAA9-ABB1-4B90-80DB-A9E7A797E4FF}", Name:="EPDM_AddFile", Title:="FILE_ADD_TITLE", Description:="FILE_ADD_DESCRIPTION", Category:="Global_Category_File", Position:=1, AllowSubAction:=False, UseTimeout:=True)>
Public Class clsEPDM_AddFile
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
        ' EPDM holds the name of the context variable that carries the vault object, not the vault
        ' itself; the other text inputs start empty and are resolved at run time.
        EPDM = "PDMP"
        ID = String.Empty
        TargetPath = String.Empty
        NewFileID = String.Empty
        ' Off by default, so a file with the same name anywhere in the vault blocks the add.
        AllowDoubleFilenames = False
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

    ''' <summary>
    ''' Local source path, resolved through the context before use; Run fails if no file exists
    ''' there.
    ''' </summary>
    <CategoryOrder("Global_Category_Input", 1)>
    <DisplayName("FILE_ADD_SOURCEPATH_TITLE")>
    <Description("FILE_ADD_SOURCEPATH_DESCRIPTION")>
    <PropertyOrder(1)>
    <Required>
    <Variable(False)>
    Public Property ID As String

    ''' <summary>
    ''' This is the vault folder that receives the file; it is not marked required, but Run fails
    ''' when it cannot be mapped to a folder.
    ''' </summary>
    <CategoryOrder("Global_Category_Input", 1)>
    <DisplayName("FILE_ADD_FOLDER_PATH_TITLE")>
    <Description("FILE_ADD_FOLDER_PATH_DESCRIPTION")>
    <PropertyOrder(2)>
    <Variable(False)>
    Public Property TargetPath As String

    ''' <summary>
    ''' Names the context variable that receives the new file's ID after AddFile succeeds.
    ''' </summary>
    <CategoryOrder("Global_Category_Output", 2)>
    <DisplayName("FILE_ADD_NEW_FILE_ID_TITLE")>
    <Description("FILE_ADD_NEW_FILE_ID_DESCRIPTION")>
    <PropertyOrder(0)>
    <Variable(True)>
    Public Property NewFileID As String

    <CategoryOrder("Global_Category_Options", 3)>
    <DisplayName("FILE_ADD_DOUBLE_FILENAME_TITLE")>
    <Description("FILE_ADD_DOUBLE_FILENAME_DESCRIPTION")>
    <DefaultValue(False)>
    <PropertyOrder(0)>
    Public Property AllowDoubleFilenames As Boolean

    ' --------------------------------------------------------------------------
    ' Run() method
    ' --------------------------------------------------------------------------
    Public Sub Run(ByVal context As IRunContext, ByVal options As IRunOptions) Implements IAction.Run

        Dim EdmVault As EdmVault5

        ' After the lookup only FolderID is used; FileID is later reused to hold the ID that
        ' AddFile returns.
        Dim FileID As Long = 0
        Dim FolderID As Long = 0
        Dim EdmFolder As IEdmFolder5
        Dim DoubleFilename As Boolean = False


        Try
            '-------------------------
            ' Check EPDM configuration
            '-------------------------
            If EPDM Is Nothing OrElse EPDM.Length = 0 Then
                Throw New ApplicationException(My.Resources.Language.Global_Msg_EPDMMissing)
            End If
            EdmVault = context.Variable.Get(EPDM)

            '-------------------------
            ' Validate Input
            '-------------------------
            If EdmVault Is Nothing Then Throw New ApplicationException(My.Resources.Language.Global_Msg_EPDMObjectError)

            Dim SrcPath As String = context.Variable.Resolve(ID)

            ' File.Exists also returns False for a directory or an unreadable path, so those cases
            ' end here too, with the resolved path added to the message.
            If Not File.Exists(SrcPath) Then Throw New ApplicationException(My.Resources.Language.FILE_ADD_MESSAGE_SOURCEFILE_MISSING & " (" & SrcPath & ")")

            Dim sTargetPath As String = context.Variable.Resolve(TargetPath)

            ' For example, C:\Vault\Parts becomes C:\Vault\Parts\ so the lookup receives the text
            ' as a folder path; a path that already ends in a backslash is left as it is.
            If Not sTargetPath.EndsWith("\") Then sTargetPath &= "\"

            ' The target must map to a vault folder; a False result stops the action before any
            ' folder object is fetched.
            If Not GetIDsFromPath(sTargetPath, EdmVault, FileID, FolderID) Then Throw New ApplicationException(My.Resources.Language.FILE_ADD_MESSAGE_TARGETFOLDER_MISSING)

            ' might not be neccessary, if GetIDsFromPath is successful
            EdmFolder = EdmVault.GetObject(EdmObjectType.EdmObject_Folder, FolderID)

            If EdmFolder Is Nothing Then Throw New ApplicationException(My.Resources.Language.FILE_ADD_MESSAGE_TARGETFOLDER_MISSING)

            ' The right value is passed as given; a False result refuses the add for the logged-in
            ' user on this folder.
            If EdmFolder.HasRightsEx(8, 0) = False Then Throw New ApplicationException(My.Resources.Language.FILE_ADD_MESSAGE_TARGETFOLDER_PERMISSIONS)

            If Not AllowDoubleFilenames Then
                Dim EdmSearch As IEdmSearch5
                EdmSearch = EdmVault.CreateUtility(EdmUtility.EdmUtil_Search)
                Dim filename As String = Path.GetFileName(SrcPath)
                ' Underscore and percent are wrapped in brackets so the search matches them as
                ' literal characters; for example, a_b%.txt becomes a[_]b[%].txt.
                If filename.Contains("_") Or filename.Contains("%") Then filename = filename.Replace("_", "[_]").Replace("%", "[%]")

                EdmSearch.FileName = filename

                ' Any hit counts as a duplicate, whichever folder holds it.
                If Not EdmSearch.GetFirstResult Is Nothing Then Throw New ApplicationException(My.Resources.Language.FILE_ADD_MESSAGE_DOUBLE_FILENAME)
            Else
                'Retrieve File within current folder
                Dim EdmFile As IEdmFile5

                ' An exception from GetFile is swallowed, so a failed lookup counts as no
                ' duplicate and the add goes ahead.
                Try
                    '-------------------------
                    ' Check requested file
                    '-------------------------
                    EdmFile = EdmFolder.GetFile(Path.GetFileName(SrcPath))

                    If Not EdmFile Is Nothing Then DoubleFilename = True

                Catch ex As Exception
                End Try

                If DoubleFilename Then Throw New ApplicationException(My.Resources.Language.FILE_ADD_MESSAGE_FILE_WITHIN_FOLDER)
            End If

            ' Add the file to the vault
            FileID = EdmFolder.AddFile(0, SrcPath, "", 0)
            ' The ID is stored only after AddFile returns; if AddFile throws, the output variable
            ' is not set.
            context.Variable.Set(NewFileID, FileID)

        Catch ex As Exception
            ' Callers receive only the message text; the original exception type and stack trace
            ' are not passed on.
            Throw New ApplicationException(ex.Message)
        End Try
    End Sub

End Class
