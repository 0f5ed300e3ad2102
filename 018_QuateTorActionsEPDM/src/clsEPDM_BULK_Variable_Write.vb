' Writes a set of card variable values to one vault file in a single batch. Run looks up the vault
' under the EPDM variable name, reads the file path from the variable named by FilePath, and
' converts it into file and folder IDs. It then reads a DataTable from the variable named by
' Variable, and each row queues one value on the batch update utility. CommitUpdate writes the
' queued values, and if any value fails the action throws.
Imports System.ComponentModel
Imports EPDM.Interop
Imports EPDM.Interop.epdm
Imports QuateTor.Interfaces
Imports System.Data

<Action("{DCC9571B-1892-437E-9539-47CAE06CF0DC}",
        Name:="EPDM_SetVariableValue",
        Title:="VARIABLE_BULK_WRITE_VALUE_TITLE",
        Description:="VARIABLE_BULK_WRITE_VALUE_DESCRIPTION",
        Category:="Global_Category_Variables",
        Position:=1,
        AllowSubAction:=False,
        UseTimeout:=True)>
Public Class clsEPDM_BULK_Variable_Write
    Implements QuateTor.Interfaces.IAction


    ''' <summary>
    ''' msVariableTable holds the name of a context variable that carries the value table, not the
    ''' table itself.
    ''' </summary>
    Private msEPDM As String = "PDMP"
    Private msPath As String = String.Empty
    Private msVariableTable As String = String.Empty
    Private mfAllConfigurations As Boolean = False


    Public Sub Run(context As IRunContext, options As IRunOptions) Implements IAction.Run
        Try

            'parameter check
            If (msEPDM Is Nothing) OrElse (msEPDM.Length = 0) Then
                Throw New System.ApplicationException(My.Resources.Language.Global_Msg_EPDMMissing)
            End If

            'Mit der EPDM arbeiten
            Dim X_vault As EdmVault5 = context.Variable.Get(msEPDM)
            If X_vault Is Nothing Then Throw New System.ApplicationException(My.Resources.Language.Global_Msg_EPDMObjectError)

            '' user code
            Dim lFileID As Long
            ' SetVar calls only queue values on X_Batch; nothing reaches the file until
            ' CommitUpdate runs.
            Dim X_Batch As IEdmBatchUpdate2 = X_vault.CreateUtility(EdmUtility.EdmUtil_BatchUpdate)
            Dim X_VarMgr As IEdmVariableMgr5 = X_vault.CreateUtility(EdmUtility.EdmUtil_VariableMgr)
            ' The path is fetched with Variable.Get, so FilePath names a context variable whose
            ' content is the path.
            Dim sFilePath_resolved As String = context.Variable.Get(Me.FilePath)
            Dim X_Vault11 As IEdmVault11 = CType(X_vault, IEdmVault11)
            Dim lFolderID As Long = 0
            ' The returned flag is ignored here; only lFileID is used later, and the folder ID
            ' plays no part in writing.
            GetIDsFromPath(sFilePath_resolved, X_Vault11, lFileID, lFolderID)

            ' get the file-object
            Dim X_Doc As IEdmFile5 = X_vault.GetObject(EdmObjectType.EdmObject_File, lFileID)

            'start batch job
            'pick the EdmVar by its name
            Dim X_table As DataTable = context.Variable.Get(msVariableTable)
            ' Each row needs at least three columns: column 0 is the variable name, column 1 the
            ' configuration, and column 2 the value, the last two converted with ToString. For
            ' example, the row (Description, Default, Bracket) queues the value Bracket for
            ' variable Description in configuration Default.
            For Each X_Row As DataRow In X_table.Rows
                Dim X_Var As IEdmVariable5 = X_VarMgr.GetVariable(X_Row.Item(0))
                ' An unknown variable name stops the run before CommitUpdate, so values queued
                ' from earlier rows are never written.
                If X_Var Is Nothing Then Throw New System.ApplicationException("Variable not found: " & X_Row.Item(0).ToString)
                ' With AllConfigurations set, the EdmBatch_AllConfigs flag is passed; otherwise
                ' the flags are 0 and the configuration from column 1 applies.
                X_Batch.SetVar(lFileID, X_Var.ID, X_Row.Item(2).ToString, X_Row.Item(1).ToString, If(AllConfigurations, CInt(EdmBatchFlags.EdmBatch_AllConfigs), 0))
            Next

            'End batch job
            Dim X_Errors As EdmBatchError2() = Nothing
            ' CommitUpdate returns the number of failed values and fills X_Errors with the
            ' details; only the count goes into the message, so it says how many values failed but
            ' not which ones.
            Dim lErrCount As Integer = X_Batch.CommitUpdate(X_Errors, Nothing)
            If lErrCount > 0 Then Throw New System.ApplicationException("Writing the variables failed: " & lErrCount.ToString & " value(s) were not written.")

            '' End Action-Code
        Catch ex As System.Exception
            Throw New System.ApplicationException(ex.Message)
        End Try
    End Sub

#Region "Properties"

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
        Set(ByVal value As String)
            msEPDM = value
        End Set
    End Property

    <Category("Global_Category_Input")>
    <DisplayName("VARIABLE_READ_VALUE_FILEPATH_TITLE")>
    <Description("")>
    <Required()>
    <Variable(False)>
    Public Property FilePath As String
        Get
            Return msPath
        End Get
        Set(ByVal value As String)
            msPath = value
        End Set
    End Property

    <Category("Global_Category_Input")>
    <DisplayName("VARIABLE_BULK_WRITE_VALUE_TABLE_TITLE")>
    <Description("VARIABLE_BULK_WRITE_VALUE_TABLE_DESCRIPTION")>
    <DefaultValue("")>
    <Required()>
    <Variable(False)>
    Public Property Variable As String
        Get
            Return msVariableTable
        End Get
        Set(ByVal value As String)
            msVariableTable = value
        End Set
    End Property

    ''' <summary>
    ''' Read directly in Run to choose the batch flag; unlike the other properties, it is not a
    ''' variable name.
    ''' </summary>
    <Category("Global_Category_Options")>
    <DisplayName("VARIABLE_BULK_WRITE_ALLCONFIGS_TITLE")>
    <Description("VARIABLE_BULK_WRITE_ALLCONFIGS_DESCRIPTION")>
    <DefaultValue(False)>
    Public Property AllConfigurations As Boolean
        Get
            Return mfAllConfigurations
        End Get
        Set(ByVal value As Boolean)
            mfAllConfigurations = value
        End Set
    End Property

#End Region

End Class
