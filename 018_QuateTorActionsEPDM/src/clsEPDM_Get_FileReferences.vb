' Lists the references of a vault file in a one-column table, as a workflow action. Run gets the
' vault from the context variable named by EPDM, resolves the file path and the version number,
' maps the path to file and folder IDs, and builds the reference tree for that file version.
' Depending on Direction, it walks either the parents or the children of the tree's root and adds
' each reference's found path as a row. The table is stored in the context variable named by
' ResultTable, and any error is rethrown as an ApplicationException that holds only its message.
Imports System.ComponentModel
Imports System.Linq.Enumerable
Imports EPDM.Interop.epdm
Imports QuateTor.Interfaces

<Action("{60DD2A54-A8F0-459E-ACC5-C4E034980D47}", Name:="EPDM ReadRef", Title:="FILE_GET_REFERENCES_TITLE", Description:="FILE_GET_REFERENCES_DESCRIPTION", Category:="Global_Category_File", Position:=1, AllowSubAction:=False, UseTimeout:=True)>
Public Class clsEPDM_Get_FileReferences
    Implements IAction

    ' --------------------------------------------------------------------------
    ' Enumerations
    ' --------------------------------------------------------------------------
    Public Enum eReferenceDirection
        ''' <summary>
        ''' Chooses which side of the reference tree Run enumerates; the numeric values are only
        ''' compared inside Run.
        ''' </summary>
        <Description("FILE_GET_REFERENCES_DIRECTION_PARENT")>
        Parent = 10
        <Description("FILE_GET_REFERENCES_DIRECTION_CHILD")>
        Child = 20
    End Enum

    ' --------------------------------------------------------------------------
    ' Member variables
    ' --------------------------------------------------------------------------

    ' --------------------------------------------------------------------------
    ' Constructor
    ' --------------------------------------------------------------------------
    Public Sub New()
        EPDM = "PDMP"
        ID = String.Empty
        Direction = eReferenceDirection.Child
    End Sub

    ' --------------------------------------------------------------------------
    ' Class properties
    ' --------------------------------------------------------------------------
    <Category("Global_Category_Input")>
    <DisplayName("Global_EPDM_DefaultValue")>
    <Description("Global_EPDM_Description")>
    <DefaultValue("PDMP")>
    <Required>
    <Variable(True)>
    Public Property EPDM As String

    <Category("Global_Category_Input")>
    <DisplayName("FILE_GET_REFERENCES_PATH_TITLE")>
    <Description("FILE_GET_REFERENCES_PATH_DESCRIPTION")>
    <DefaultValue("")>
    <Required>
    <Variable(False)>
    Public Property ID As String

    ''' <summary>
    ''' Not resolved through the context, so the value set on the action is used as it is.
    ''' </summary>
    <Category("Global_Category_Input")>
    <DisplayName("FILE_GET_REFERENCES_DIRECTION_TITLE")>
    <Description("FILE_GET_REFERENCES_DIRECTION_DESCRIPTION")>
    <DefaultValue(eReferenceDirection.Child)>
    Public Property Direction As eReferenceDirection

    ''' <summary>
    ''' This text is resolved and converted with CLng, and the resulting number, 0 by default, is
    ''' passed to every tree call.
    ''' </summary>
    <Category("Global_Category_Input")>
    <DisplayName("FILE_GET_REFERENCES_VERSION_TITLE")>
    <Description("FILE_GET_REFERENCES_VERSION_DESCRIPTION")>
    <DefaultValue("0")>
    <Required>
    <Variable(False)>
    Public Property Version As String

    ''' <summary>
    ''' Names the context variable that receives the finished DataTable.
    ''' </summary>
    <Category("Global_Category_Output")>
    <DisplayName("FILE_GET_BOM_RESULT_TITLE")>
    <Description("FILE_GET_BOM_RESULT_DESCRIPTION")>
    <DefaultValue("")>
    <Variable(True)>
    Public Property ResultTable As String

    ' --------------------------------------------------------------------------
    ' Run() method
    ' --------------------------------------------------------------------------
    Public Sub Run(ByVal context As IRunContext, ByVal options As IRunOptions) Implements IAction.Run

        Dim EdmVault As IEdmVault8
        Dim EdmFile As IEdmFile5
        Dim EdmFolder As IEdmFolder5
        Dim FileID As Long
        Dim FolderID As Long
        ' ref5 holds the root of the reference tree, and ref52 holds each node visited while
        ' walking it.
        Dim ref5 As IEdmReference5,
             ref52 As IEdmReference5
        Dim pos5 As IEdmPos5

        ' Created up front, so a file with no references in the chosen direction still yields a
        ' table with only its header column.
        Dim targetTable As New DataTable

        Try
            '-------------------------
            ' Check EPDM configuration
            '-------------------------
            If EPDM Is Nothing OrElse EPDM.Length = 0 Then
                Throw New ApplicationException(My.Resources.Language.Global_Msg_EPDMMissing)
            End If
            EdmVault = context.Variable.Get(EPDM)


            '-------------------------------------------------------
            ' Variable prefill
            '-------------------------------------------------------
            Dim filePath As String = context.Variable.Resolve(ID)
            ' CLng throws on text that is not a number, and the outer handler turns that into an
            ' ApplicationException carrying the conversion message.
            Dim lVersion As Long = CLng(context.Variable.Resolve(Version))
            '-------------------------------------------------------
            ' Validate Input
            '-------------------------------------------------------
            If EdmVault Is Nothing Then Throw New ApplicationException(My.Resources.Language.Global_Msg_EPDMObjectError)

            '-------------------------
            ' Get requested items
            '-------------------------
            GetIDsFromPath(context.Variable.Resolve(filePath), EdmVault, FileID, FolderID)

            ' A failure to fetch either object is reported as an invalid path, and the underlying
            ' message is dropped.
            Try
                EdmFile = EdmVault.GetObject(EdmObjectType.EdmObject_File, FileID)
                EdmFolder = EdmVault.GetObject(EdmObjectType.EdmObject_Folder, FolderID)
            Catch ex As Exception
                Throw New ApplicationException(My.Resources.Language.Global_Msg_InvalidFilePath)
            End Try

            '-------------------------------------------------------
            ' Get references
            '-------------------------------------------------------

            ref5 = EdmFile.GetReferenceTree(FolderID, lVersion)

            ' This is the only column; each row added below holds one found path.
            targetTable.Columns.Add("Referencepath")

            Select Case Direction
                Case eReferenceDirection.Parent
                    ' Parents are walked from the root's first parent position until the position
                    ' reports IsNull, with the same version number passed in.
                    pos5 = ref5.GetFirstParentPosition(lVersion, False)
                    While Not pos5.IsNull
                        ref52 = ref5.GetNextParent(pos5)
                        targetTable.Rows.Add(ref52.FoundPath)
                    End While

                Case eReferenceDirection.Child
                    ' Children are walked the same way; the target folder's name is passed as the
                    ' first argument, along with the same version number.
                    pos5 = ref5.GetFirstChildPosition(EdmFolder.Name, True, False, lVersion)
                    While Not pos5.IsNull
                        ref52 = ref5.GetNextChild(pos5)
                        ' Each child's FoundPath becomes a row; with no children the loop never
                        ' runs and the table stays empty.
                        targetTable.Rows.Add(ref52.FoundPath)
                    End While

            End Select

            ' The table is stored only after the whole walk succeeds; on any error the output
            ' variable is not set.
            context.Variable.Set(ResultTable, targetTable)

        Catch ex As Exception
            Throw New ApplicationException(ex.Message)
        End Try
    End Sub

End Class
