' Records in the run context's RunInfo which construct should stop: the whole job, the job run, or
' an enclosing loop. Run first clears the "ExitStatement" entry and then writes it according to
' ExitType. Job and JobRun are stored as plain strings. For is stored as a list holding the
' ActionAttribute GUIDs of ForLoop and ForEachList, so the entry can be matched against the ids of
' those loop actions.
Imports System.ComponentModel
Imports QuateTor.Interfaces
<ActionAttribute("{237F5781-6067-4910-A611-C90C455D3888}", Name:="ExitStatement", Title:=NameOf(My.Resources.Language.ExitStatement_Title), Description:=NameOf(My.Resources.Language.ExitStatement_Description), Category:=NameOf(My.Resources.Language.Global_Category_Commands), Position:=13, AllowSubAction:=False)>
Public Class ExitStatement
    Implements IAction

    ''' <summary>
    '''  Welche Funktion soll ausgeführt werden?
    ''' </summary>
    <CategoryOrder(NameOf(My.Resources.Language.Global_Category_Input), 1)>
    <DisplayName(NameOf(My.Resources.Language.ExitStatement_ExitType_DisplayName))>
    <Description(NameOf(My.Resources.Language.ExitStatement_ExitType_Description))>
    <PropertyOrder(1)>
    Public Property ExitType As ExitTypeEnum = ExitTypeEnum.For

    Public Sub Run(context As IRunContext, options As IRunOptions) Implements IAction.Run

        ' Pre Run RunInfo zurücksetzen.
        context.RunInfo("ExitStatement") = Nothing

        ' Je nach Typ ausführen
        Select Case ExitType
            Case ExitTypeEnum.Job
                context.RunInfo("ExitStatement") = "Job"

            Case ExitTypeEnum.JobRun
                context.RunInfo("ExitStatement") = "JobRun"

            Case ExitTypeEnum.For
                ' The loop GUIDs are read by reflection from each class's ActionAttribute rather
                ' than copied as literals. First throws if a class carries no such attribute.
                Dim forLoopAttribute As ActionAttribute = TryCast(GetType(ForLoop).GetCustomAttributes(GetType(ActionAttribute), True).First(), ActionAttribute)
                Dim forEachListAttribute As ActionAttribute = TryCast(GetType(ForEachList).GetCustomAttributes(GetType(ActionAttribute), True).First(), ActionAttribute)

                context.RunInfo("ExitStatement") = New List(Of String) From {forLoopAttribute.Guid, forEachListAttribute.Guid}

        End Select

    End Sub

    ''' <summary>
    ''' The numbers are explicit, giving For 10, Job 20 and JobRun 21. An ExitType outside these
    ''' values matches no case and leaves the entry at Nothing after the reset.
    ''' </summary>
    Public Enum ExitTypeEnum
        <Description(NameOf(My.Resources.Language.ExitStatement_ExitTypeEnum_For))> [For] = 10
        <Description(NameOf(My.Resources.Language.ExitStatement_ExitTypeEnum_Job))> Job = 20
        <Description(NameOf(My.Resources.Language.ExitStatement_ExitTypeEnum_JobRun))> JobRun = 21
    End Enum

End Class
