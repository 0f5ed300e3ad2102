' Runs a script file in a DraftSight instance stored in a run-context variable. The script path is
' resolved and completed through the run context, and an Escape character is sent afterwards as a
' command.
Imports System.ComponentModel
Imports QuateTor.Interfaces

<Action("{591A6914-CF6A-4233-B329-ACF8DF59708E}",
        Name:="Run Draftsight Script",
        Title:="DraftSight_RunScript_Title",
        Description:="DraftSight_RunScript_Description",
        Category:="Global_Category_DraftSight", Position:=1,
        UseTimeout:=True)>
Public Class RunDraftSightScript
    Implements IAction

    ''' <inheritdoc cref="CDraftSight" />
    <CategoryOrder("Global_Category_Input", 1)>
    <DisplayName("Global_DraftSight_DisplayName")>
    <Description("Global_DraftSight_Description")>
    <DefaultValue("DraftSight")>
    <PropertyOrder(1)>
    <Variable(True)>
    <Required>
    Public Property DraftSight As String = "DraftSight"

    ''' <inheritdoc cref="CScriptPath" />
    <CategoryOrder("Global_Category_Input", 1)>
    <DisplayName("DraftSight_RunScript_ScriptPath_DisplayName")>
    <Description("DraftSight_RunScript_ScriptPath_Description")>
    <PropertyOrder(2)>
    <Variable>
    <Required>
    Public Property ScriptPath As String

    Public Sub Run(context As IRunContext, options As IRunOptions) Implements IAction.Run
        ' DraftSight names a variable, so an empty name is rejected before the lookup.
        If (Me.DraftSight Is Nothing OrElse Me.DraftSight.Length = 0) Then
            Throw New System.ApplicationException(String.Format(My.Resources.Language.Global_Msg_NoRunningDraftSightInVariable, Me.DraftSight))
        End If

        Dim refDraftSight As Global.DraftSight.Interop.dsAutomation.Application = context.Variable.Get(Me.DraftSight)

        If (refDraftSight Is Nothing) Then
            Throw New System.ApplicationException(My.Resources.Language.Global_Msg_NoRunningDraftSightInVariable)
        End If
        ' Variables in ScriptPath are resolved first; the result is then passed through
        ' PathCompletion before DraftSight sees it.
        Dim resolveDSPath As String = context.PathCompletion(context.Variable.Resolve(Me.ScriptPath))

        refDraftSight.RunScript(resolveDSPath)

        ' ChrW(27) is the Escape character, sent as a command right after the script call.
        refDraftSight.RunCommand(ChrW(27), False)
        'Issue wenn etwas schiefläuft und Antwort an Console übergeben 
    End Sub
End Class
