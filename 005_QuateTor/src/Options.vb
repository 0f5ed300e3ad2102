' Holds application-wide option values and database setup helpers. DbCheckOrCreate reads the
' configured action list to build the database tool flags, then either creates or checks the
' database. It reports each failure result in a message box and returns True only when the result
' is OK. IsTempDbActions reads the same action list to detect certain action assemblies.
' Environment gives shared access to one OptionsGeneral instance with default values.
Imports SOLROTIA.FrameWork.Common
Imports SOLROTIA.FrameWork.Common.DPSTools.Database
Imports SOLROTIA.FrameWork.Common.DPSTools.Standard
Imports System.ComponentModel

Public Class Options

    ''' <summary>
    ''' One shared instance for the whole program; the reference cannot be replaced, but its nested
    ''' settings can be changed.
    ''' </summary>
    Public Shared ReadOnly Property Environment() As New OptionsEnvironment

    Public Shared Function DbCheckOrCreate(ByVal create As Boolean, ByVal server As String, ByVal database As String, ByVal integratedSecurity As Boolean, ByVal user As String, ByVal password As String) As Boolean
        Dim ret As Boolean = False
        Dim dbres As DPSTools.Database.Result = Result.OK
        Dim dbex As Exception = Nothing
        Dim tools As DPSTools.Database.DpsTool = DPSTools.Database.DpsTool.Base

        ' Adds the Swood flag to Base when any configured action's assembly name equals
        ' QuateTor.Actions.SWOOD, ignoring case, so both the create and check paths include it.
        If QuateTorConfiguration.ActionList.Actions.Where(Function(a As Action) a.AssemblyName.Name.Equals("QuateTor.Actions.SWOOD", StringComparison.OrdinalIgnoreCase)).FirstOrDefault IsNot Nothing Then
            tools = tools Or DPSTools.Database.DpsTool.Swood
        End If

        If create Then
            dbres = DPSTools.Database.Create(server, database, integratedSecurity, user, password, tools, dbex)
        Else
            Dim dbcmsg As Message = Message.None
            ' The Start message is passed only when both server and database exactly match the
            ' LocalDb values (case-sensitive); any other target is checked with Message.None.
            If server.Equals(LocalDb.Server) AndAlso database.Equals(LocalDb.Database) Then
                dbcmsg = Message.Start
            End If
            dbres = DPSTools.Database.Check(server, database, integratedSecurity, user, password, tools, dbcmsg, dbex)
        End If

        ' Each error case shows the exception text from the create or check call; results not
        ' listed here show nothing and leave the return value False.
        Select Case dbres
            Case Result.ErrorDatabase
                MsgBox(My.Resources.Language.FormOptionen_Msg_ErrorConnectingDatabase & System.Environment.NewLine & dbex.Message, vbCritical, My.Resources.Language.Global_Title)
            Case Result.ErrorDatabaseCreating
                MsgBox(My.Resources.Language.FormOptionen_Msg_ErrorCreatingDatabase & System.Environment.NewLine & dbex.Message, MsgBoxStyle.Critical, My.Resources.Language.Global_Title)
            Case Result.ErrorDatabaseTables
                MsgBox(My.Resources.Language.FormOptionen_Msg_ErrorCreatingTables & System.Environment.NewLine & dbex.Message, MsgBoxStyle.Critical, My.Resources.Language.Global_Title)
            Case Result.DatabaseNotExists
                MsgBox(String.Format(My.Resources.Language.FormOptionen_Msg_ErrorDatabaseNotExists, database), MsgBoxStyle.Critical, My.Resources.Language.Global_Title)
            Case Result.OK
                ret = True
                ' A success message appears only after creating; a plain check that succeeds stays
                ' silent.
                If create Then
                    MsgBox(String.Format(My.Resources.Language.FormOptionen_Msg_DatabaseSuccessfullyCreated, database), vbInformation, My.Resources.Language.Global_Title)
                End If
        End Select

        Return ret
    End Function

    Public Shared Function IsTempDbActions() As Boolean
        ' True when at least one configured action's assembly name matches a listed entry,
        ' ignoring case.
        If QuateTorConfiguration.ActionList.Actions.Where(Function(ai As Action) {
                                                               "QuateTor.Actions.Import_Export",
                                                               ""
                                                           }.ToList.Contains(ai.AssemblyName.Name, StringComparer.OrdinalIgnoreCase)).Count > 0 Then
            Return True
        Else
            Return False
        End If
    End Function

    <EditorBrowsable(EditorBrowsableState.Never)>
    Public Class OptionsEnvironment
        Public Property General() As New OptionsGeneral
    End Class

    <EditorBrowsable(EditorBrowsableState.Never)>
    Public Class OptionsGeneral
        Public Property TopMost() As Boolean = False
        Public Property JobRunTracking() As Boolean = False
        Public Property GlobalTimeout() As Integer = 600
        Public Property Language() As String = ""
        Public Property LastJobPath() As String = ""
    End Class
End Class
