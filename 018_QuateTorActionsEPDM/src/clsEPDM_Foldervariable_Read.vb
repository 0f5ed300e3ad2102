' Reads the value of a data card variable on a vault folder and stores it in a context variable.
' Run takes the vault object from the context under the name held in EPDM. It turns the resolved
' Path into a folder ID through GetIDsFromPath and loads the folder. It then queries the folder's
' variable enumerator for the resolved Variable name and writes the result to the context under
' the name held in Value. Every failure, including the checks inside Run, reaches the caller as an
' ApplicationException carrying only the original message.
Imports System.ComponentModel
Imports QuateTor.Interfaces
Imports EPDM.Interop.epdm

<Interfaces.Action("{C15C125D-59F9-42C1-B3CE-41EF8FCBEE69}", _
                   Name:="EPDM_FolderGetVariableValue", _
                   Title:="VARIABLE_FOLDER_READ_VALUE_TITLE", _
                   Description:="VARIABLE_FOLDER_READ_VALUE_DESCRIPTION", _
                   Category:="Global_Category_Variables", Position:=1, AllowSubAction:=False, UseTimeout:=True)>
Public Class clsEPDM_Foldervariable_Read
    Implements IAction

#Region " Properties "

    ''' <summary>
    ''' Holds the name of the context variable that stores the vault object, not the vault itself.
    ''' An empty value stops Run before any vault access.
    ''' </summary>
    <CategoryOrder("Global_Category_Input", CategoryOrderAttribute.CategoryPosition.Input), _
    DisplayName("Global_EPDM_DefaultValue"), _
    Description("Global_EPDM_Description"), _
    DefaultValue("PDMP"), _
    PropertyOrder(0), _
    Required(), _
    Variable(True) _
    >
    Public Property EPDM As String = "PDMP"

    <CategoryOrder("Global_Category_Input", CategoryOrderAttribute.CategoryPosition.Input), _
       DisplayName("VARIABLE_FOLDER_READ_VALUE_VARIABLENAME_TITLE"), _
       Description("VARIABLE_FOLDER_READ_VALUE_VARIABLENAME_DESCRIPTION"), _
       PropertyOrder(1), _
       Required(), _
       Variable(False) _
    > Public Property Variable As String = String.Empty

    <CategoryOrder("Global_Category_Input", CategoryOrderAttribute.CategoryPosition.Input), _
       DisplayName("VARIABLE_FOLDER_READ_VALUE_FILEPATH_TITLE"), _
       Description("VARIABLE_FOLDER_READ_VALUE_FILEPATH_DESCRIPTION"), _
       PropertyOrder(2), _
       Required(), _
       Variable(False)> Public Property Path As String = String.Empty

    ''' <summary>
    ''' Holds the name of the context variable that receives the read text, not the text itself. Run
    ''' passes it to Set as its last step.
    ''' </summary>
    <CategoryOrder("Global_Category_Output", CategoryOrderAttribute.CategoryPosition.Output), _
       DisplayName("VARIABLE_FOLDER_READ_VALUE_VALUE_TITLE"), _
       Description("VARIABLE_FOLDER_READ_VALUE_VALUE_DESCRIPTION"), _
       PropertyOrder(0), _
       Variable(True)> Public Property Value As String = String.Empty

#End Region

#Region " IAction Implementations "


    Public Sub Run(context As IRunContext, options As IRunOptions) Implements IAction.Run

        Try

            If EPDM Is Nothing OrElse EPDM.Length = 0 Then
                Throw New ApplicationException(My.Resources.Language.Global_Msg_EPDMMissing)
            End If

            ' Get returns whatever object is stored under that name. A missing entry comes back as
            ' Nothing, and the next check turns that into a readable error.
            Dim vault As EdmVault5 = context.Variable.Get(EPDM)

            If vault Is Nothing Then
                Throw New ApplicationException(My.Resources.Language.Global_Msg_EPDMObjectError)
            End If

            ' Trimming and the appended backslash give one form for both " C:\Vault\Projects " and
            ' "C:\Vault\Projects", which both become "C:\Vault\Projects\".
            Dim FolderPath As String = context.Variable.Resolve(Path).Trim
            If Not FolderPath.EndsWith("\") Then FolderPath += "\"
            Dim FolderID As Long
            ' Only the folder slot is asked for, and the file slot gets Nothing. FolderID starts
            ' at zero and keeps that value unless the call fills it.
            GetIDsFromPath(FolderPath, vault, Nothing, FolderID)

            ' GetObject is reached even if FolderID is still zero. A Nothing result is reported as
            ' an invalid folder path rather than failing later on the cast.
            Dim folder As IEdmFolder5 = vault.GetObject(EdmObjectType.EdmObject_Folder, FolderID)
            If folder Is Nothing Then
                Throw New ApplicationException(My.Resources.Language.Global_Msg_InvalidFolderPath)
            End If

            Dim variablename As String = context.Variable.Resolve(Variable)
            Dim VarValue As String = String.Empty
            Dim IVariable = DirectCast(folder, IEdmEnumeratorVariable5)

            ' An empty string is passed as the configuration name, because the folder is the only
            ' object whose variable is read.
            IVariable.GetVar(variablename, "", VarValue)
            IVariable.Flush()

            context.Variable.Set(Value, VarValue)



        Catch ex As Exception
            Throw New ApplicationException(ex.Message)
        End Try

    End Sub

#End Region

End Class
