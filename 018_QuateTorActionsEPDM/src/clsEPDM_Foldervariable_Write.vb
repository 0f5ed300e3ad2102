' Writes a value into a data card variable of a vault folder. Run looks up the vault object stored
' in the context under the name held in EPDM. It normalizes the resolved Path to end in a
' backslash, gets the folder ID from GetIDsFromPath and loads the folder. The resolved Variable
' and Value strings are then set on the folder's variable enumerator and flushed. Unlike the read
' action, Value here is an input resolved from the context, and nothing is written back to the
' context.
Imports System.ComponentModel
Imports QuateTor.Interfaces
Imports EPDM.Interop.epdm

<Interfaces.Action("{557AECDA-EFDD-43C6-A915-B2E358F2C26F}", _
                   Name:="EPDM_FolderSetVariableValue", _
                   Title:="VARIABLE_FOLDER_WRITE_VALUE_TITLE", _
                   Description:="VARIABLE_FOLDER_WRITE_VALUE_DESCRIPTION", _
                   Category:="Global_Category_Variables", Position:=1, AllowSubAction:=False, UseTimeout:=True)>
Public Class clsEPDM_Foldervariable_Write
    Implements IAction

#Region " Properties "

    ''' <summary>
    ''' Holds the name of the context variable that stores the vault object. An empty value makes
    ''' Run throw before the context is queried.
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
       DisplayName("VARIABLE_FOLDER_WRITE_VALUE_VARIABLENAME_TITLE"), _
       Description("VARIABLE_FOLDER_WRITE_VALUE_VARIABLENAME_DESCRIPTION"), _
       PropertyOrder(1), _
       Required(), _
       Variable(False) _
    > Public Property Variable As String = String.Empty

    ''' <summary>
    ''' Passed through Resolve, and the resolved text goes to SetVar unchanged. No emptiness check
    ''' is made on it.
    ''' </summary>
    <CategoryOrder("Global_Category_Input", CategoryOrderAttribute.CategoryPosition.Input), _
      DisplayName("VARIABLE_FOLDER_WRITE_VALUE_VALUE_TITLE"), _
      Description("VARIABLE_FOLDER_WRITE_VALUE_VALUE_DESCRIPTION"), _
      PropertyOrder(2), _
      Required(), _
      Variable(False) _
   > Public Property Value As String = String.Empty

    <CategoryOrder("Global_Category_Input", CategoryOrderAttribute.CategoryPosition.Input), _
       DisplayName("VARIABLE_FOLDER_WRITE_VALUE_FILEPATH_TITLE"), _
       Description("VARIABLE_FOLDER_WRITE_VALUE_FILEPATH_DESCRIPTION"), _
       PropertyOrder(3), _
       Required(), _
       Variable(False)> Public Property Path As String = String.Empty


#End Region

#Region " IAction Implementations "


    Public Sub Run(context As IRunContext, options As IRunOptions) Implements IAction.Run

        Try

            If EPDM Is Nothing OrElse EPDM.Length = 0 Then
                Throw New ApplicationException(My.Resources.Language.Global_Msg_EPDMMissing)
            End If

            Dim vault As EdmVault5 = context.Variable.Get(EPDM)

            If vault Is Nothing Then
                Throw New ApplicationException(My.Resources.Language.Global_Msg_EPDMObjectError)
            End If

            ' Trimming plus the appended backslash gives " C:\Vault\Data" and "C:\Vault\Data\" the
            ' same form, "C:\Vault\Data\".
            Dim FolderPath As String = context.Variable.Resolve(Path).Trim
            If Not FolderPath.EndsWith("\") Then FolderPath += "\"

            Dim FolderID As Long
            ' Only the folder ID slot is requested. FolderID stays zero unless the call fills it.
            GetIDsFromPath(FolderPath, vault, Nothing, FolderID)

            ' A Nothing result is turned into an invalid-path error here, so the DirectCast below
            ' always receives a folder.
            Dim folder As IEdmFolder5 = vault.GetObject(EdmObjectType.EdmObject_Folder, FolderID)
            If folder Is Nothing Then
                Throw New ApplicationException(My.Resources.Language.Global_Msg_InvalidFolderPath)
            End If

            Dim variablename As String = context.Variable.Resolve(Variable)
            Dim var_value As String = context.Variable.Resolve(Value)

            Dim IVariable = DirectCast(folder, IEdmEnumeratorVariable5)
            ' The configuration name is empty because the value is set on the folder itself.
            IVariable.SetVar(variablename, "", var_value, True)
            ' Flush follows SetVar so the value set on the enumerator is sent to the vault. Moving
            ' it before SetVar would leave the new value unsent.
            IVariable.Flush()


        Catch ex As Exception
            ' Every exception, including the ones raised by the checks above, is rethrown as an
            ' ApplicationException holding only its message.
            Throw New ApplicationException(ex.Message)
        End Try

    End Sub

#End Region

End Class
