Imports System.ComponentModel
Imports QuateTor.Interfaces
''' <summary>
''' Attaches to an already running DraftSight and stores its Application object in the named
''' variable for the later steps.
''' </summary>
<Action("{5E3E8CC0-A82C-4A31-9505-E64D12BB8569}",
        Name:="Get Open DraftSight",
        Title:="DraftSight_GetOpenDS_Title",
        Description:="DraftSight_GetOpenDS_Description",
        Category:="Global_Category_DraftSightApplication", Position:=2,
        UseTimeout:=True)>
Public Class GetOpenDraftSight
    Implements IAction

    Private Const CClassName As String = "DraftSight.Application"

    ''' <inheritdoc cref="CDraftSight" />
    <CategoryOrder("Global_Category_Input", 1)>
    <DisplayName("Global_DraftSight_DisplayName")>
    <Description("Global_DraftSight_Description")>
    <DefaultValue("DraftSight")>
    <PropertyOrder(1)>
    <Variable(True)>
    <Required>
    Public Property DraftSight As String = "DraftSight"

    Public Sub Run(context As IRunContext, options As IRunOptions) Implements IAction.Run
        Dim refDraftSight As Global.DraftSight.Interop.dsAutomation.Application
        Try

            'Ablauf:
            '•	Test, ob eine DraftSight-Instanz offen ist (System.Diagnostic.Process)
            '•	Wenn ja, Referenz auf offene Instanz in Variable ablegen
            '•	Exception wenn keine DraftSight Version auf dem System vorhanden ist

            If (Process.GetProcessesByName("DraftSight").Count = 0) Then
                ' The check is by process name only, so any process called DraftSight counts
                ' as running.
                Throw New System.ApplicationException(My.Resources.Language.DraftSight_OpenDS_Msg_NoOpenDSFound)
            Else
                ' GetObject with an empty path attaches to a running instance registered under
                ' the class name. TryCast yields Nothing instead of throwing if the object has
                ' another type, which is caught after the Try.
                refDraftSight = TryCast(GetObject("", CClassName), Global.DraftSight.Interop.dsAutomation.Application)
                context.Variable.Set(Me.DraftSight, refDraftSight)
            End If
        Catch ex As Exception When Not TypeOf ex Is ApplicationException
            ' The exception thrown above for no running process passes unchanged; of the others,
            ' this one HRESULT maps to the DSPro message and everything else maps to the
            ' no-DraftSight-on-system message.
            If (Runtime.InteropServices.Marshal.GetHRForException(ex) = -2146959355) Then
                Throw New System.ApplicationException(My.Resources.Language.DraftSight_OpenDS_Msg_DSProNotAvailable)
            Else
                Throw New System.ApplicationException(My.Resources.Language.DraftSight_OpenDS_Msg_NoDSOnSystem)
            End If


        End Try

        If (refDraftSight Is Nothing) Then
            Throw New System.ApplicationException(My.Resources.Language.DraftSight_OpenDS_Msg_NoOpenDSFound)
        End If

    End Sub

End Class
