' Writes a value into a data card variable of a vault file, either for one configuration or for
' all of them. Run takes the vault object from the context under the name held in EPDM. It finds
' the file ID for the resolved Path through GetIDsFromPath, loads the file and its configuration
' list, and looks up the variable by name to get its ID. The write goes through a batch update
' utility, whose commit result and error array decide whether Run throws. The AllConfiguraions
' option and the number of configurations decide which SetVar call is made.
Imports System.ComponentModel
Imports QuateTor.Interfaces
Imports EPDM.Interop.epdm

<Interfaces.Action("{E27F59B3-FB7D-40BB-A303-C8EB12E228A3}", _
                   Name:="EPDM_SetVariableValue", _
                   Title:="VARIABLE_WRITE_VALUE_TITLE", _
                   Description:="VARIABLE_WRITE_VALUE_DESCRIPTION", _
                   Category:="Global_Category_Variables", Position:=1, AllowSubAction:=False, UseTimeout:=True)>
Public Class clsEPDM_Variable_Write
    Implements IAction

#Region " Properties "

    ''' <summary>
    ''' Holds the name of the context variable that stores the vault object. If it is empty, Run
    ''' throws before touching the context.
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
       DisplayName("VARIABLE_WRITE_VALUE_VARIABLENAME_TITLE"), _
       Description("VARIABLE_WRITE_VALUE_VARIABLENAME_DESCRIPTION"), _
       PropertyOrder(1), _
       Required(), _
       Variable(False) _
    > Public Property Variable As String = String.Empty


    <CategoryOrder("Global_Category_Input", CategoryOrderAttribute.CategoryPosition.Input), _
       DisplayName("VARIABLE_WRITE_VALUE_VALUE_TITLE"), _
       Description("VARIABLE_WRITE_VALUE_VALUE_DESCRIPTION"), _
       PropertyOrder(2), _
       Required(), _
       Variable(False) _
    > Public Property Value As String = String.Empty

    ''' <summary>
    ''' Read only in the single-configuration branch, and replaced by an empty name there when the
    ''' file has exactly one configuration.
    ''' </summary>
    <CategoryOrder("Global_Category_Input", CategoryOrderAttribute.CategoryPosition.Input), _
       DisplayName("VARIABLE_WRITE_VALUE_CONFIGURATION_TITLE"), _
       Description("VARIABLE_WRITE_VALUE_CONFIGURATION_DESCRIPTION"), _
       PropertyOrder(3), _
       Required(), _
       Variable(False) _
    > Public Property Configuration As String = String.Empty


    <CategoryOrder("Global_Category_Input", CategoryOrderAttribute.CategoryPosition.Input), _
       DisplayName("VARIABLE_WRITE_VALUE_FILEPATH_TITLE"), _
       Description("VARIABLE_WRITE_VALUE_FILEPATH_DESCRIPTION"), _
       PropertyOrder(4), _
       Required(), _
       Variable(False)> Public Property Path As String = String.Empty


    ''' <summary>
    ''' When set, a file whose configuration count is not 1 is written through the
    ''' all-configurations branch. A file with exactly one configuration always takes the other
    ''' branch.
    ''' </summary>
    <CategoryOrder("Global_Category_Options", CategoryOrderAttribute.CategoryPosition.Output), _
        DisplayName("VARIABLE_WRITE_VALUE_UPDATEALLCONFIGURATIONS_TITLE"), _
        Description("VARIABLE_WRITE_VALUE_UPDATEALLCONFIGURATIONS_DESCRIPTION"), _
        PropertyOrder(0), _
        Required()> Public Property AllConfiguraions As Boolean = False

#End Region

#Region " IAction Implementations "

    Public Sub Run(context As IRunContext, options As IRunOptions) Implements IAction.Run

        Try

            If EPDM Is Nothing OrElse EPDM.Length = 0 Then
                Throw New ApplicationException(My.Resources.Language.Global_Msg_EPDMMissing)
            End If

            Dim EPDMObj As EdmVault5 = context.Variable.Get(EPDM)

            If EPDMObj Is Nothing Then
                Throw New ApplicationException(My.Resources.Language.Global_Msg_EPDMObjectError)
            End If

            ' Unlike the folder actions, the resolved path is used as it is, without trimming or
            ' adding a backslash.
            Dim FilePath As String = context.Variable.Resolve(Path)
            Dim FileID As Long
            ' Only the file slot is requested. FileID stays zero unless the call fills it, and
            ' GetObject then yields the file or Nothing.
            GetIDsFromPath(FilePath, EPDMObj, FileID, Nothing)

            Dim ThisFile As IEdmFile5 = EPDMObj.GetObject(EdmObjectType.EdmObject_File, FileID)
            If ThisFile Is Nothing Then
                Throw New ApplicationException(My.Resources.Language.Global_Msg_InvalidFilePath)
            End If

            Dim variable_name = context.Variable.Resolve(Variable)
            Dim config_name = context.Variable.Resolve(Configuration)
            Dim var_value = context.Variable.Resolve(Value)

            ' Only Count is read from this list, and it picks the branch below. The configuration
            ' names themselves are not used.
            Dim cfg As IEdmStrLst5 = ThisFile.GetConfigurations()
            ' Starts as Nothing, so the check after each commit treats an unfilled array as
            ' meaning no errors.
            Dim errors As EdmBatchError2() = Nothing
            Dim VariableMgr As IEdmVariableMgr5 = EPDMObj.CreateUtility(EdmUtility.EdmUtil_VariableMgr)
            ' The batch SetVar takes the variable ID rather than its name, so the name is looked
            ' up through the variable manager. An unknown name throws with that name in the
            ' message.
            Dim ThisVariable As IEdmVariable5 = VariableMgr.GetVariable(variable_name)
            If ThisVariable Is Nothing Then Throw New ApplicationException("Variable not found: " & variable_name)

            ' Not binds more loosely than =, so this reads AllConfiguraions And (cfg.Count <> 1).
            ' For example, 3 configurations with the option on take this branch. A single
            ' configuration, or any count with the option off, goes to Else. And evaluates both
            ' sides, so Count is read in every case.
            If AllConfiguraions And Not cfg.Count = 1 Then

                Dim updater2 As IEdmBatchUpdate2 = EPDMObj.CreateUtility(EdmUtility.EdmUtil_BatchUpdate)

                ' Written with an empty configuration name and 1 as the last argument, unlike the
                ' 0 passed in the other branch.
                updater2.SetVar(ThisFile.ID, ThisVariable.ID, var_value, "", 1)
                ' Either a positive return from CommitUpdate or any entry in errors counts as
                ' failure. The fixed message replaces the details held in errors.
                If updater2.CommitUpdate(errors, Nothing) > 0 OrElse (errors IsNot Nothing AndAlso errors.Length > 0) Then
                    Throw New ApplicationException("The variable value could not be written to the file.")
                End If

            Else
                ' A file with exactly one configuration is written with an empty configuration
                ' name, whatever Configuration resolved to. With 0 or 2 or more configurations and
                ' the option off, config_name is used as given.
                If cfg.Count = 1 Then config_name = String.Empty
                Dim updater2 As IEdmBatchUpdate2 = EPDMObj.CreateUtility(EdmUtility.EdmUtil_BatchUpdate)

                updater2.SetVar(ThisFile.ID, ThisVariable.ID, var_value, config_name, 0)
                If updater2.CommitUpdate(errors, Nothing) > 0 OrElse (errors IsNot Nothing AndAlso errors.Length > 0) Then
                    Throw New ApplicationException("The variable value could not be written to the file.")
                End If
            End If

        Catch ex As Exception
            ' Every exception, including the fixed-message ones above, leaves Run as an
            ' ApplicationException carrying only its message.
            Throw New ApplicationException(ex.Message)
        End Try

    End Sub

#End Region

End Class
