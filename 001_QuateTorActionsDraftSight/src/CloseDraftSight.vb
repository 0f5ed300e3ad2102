' Two automation actions for DraftSight. CloseDraftSight either ends every process with the fixed
' DraftSight name or asks the single instance stored in a run variable to exit.
' CloseDraftSightDocument takes that same variable's Application object and closes documents
' chosen by name, skipping unsaved ones unless allowed. The run context's variable store is the
' only state the two share: the close action clears the variable before exiting, so later actions
' find no instance. StopProcess is shared and can be called on its own with any process name.
Imports System.ComponentModel
Imports QuateTor.Interfaces
Imports System.Threading
Imports System.Runtime.InteropServices
Imports DraftSight.Interop.dsAutomation
Imports System.Diagnostics
Imports System.Management

<[Action]("{12E336A2-3AB7-4179-A22D-3D4E6F168726}",  Name:= "Close Draftsight", Title:= "DraftSight_CloseDS_Title", Description:="DraftSight_CloseDS_Description", Category:="Global_Category_DraftSightApplication", Position:=3, UseTimeout:=True)>
Public Class CloseDraftSight
Implements IAction

    ''' <summary>
    ''' The close-all path matches processes by this fixed name, not by the DraftSight property.
    ''' </summary>
    Private Const CProcessName As String= "DraftSight"

    #Region " Properties "
    <Required, PropertyOrder(1), CategoryOrder("Global_Category_Input", 1), Variable( true), DisplayName("Global_DraftSight_DisplayName"), Description("Global_DraftSight_Description"),  DefaultValue("DraftSight")> Public Property DraftSight As String= CProcessName
    <PropertyOrder(1), CategoryOrder("Global_Category_Options", 2), DisplayName("DraftSight_CloseDS_All_DisplayName"), Description("DraftSight_CloseDS_All_Description"),  DefaultValue(false)> Public Property CloseAllDraftSightApps As Boolean= false

    ''' <summary>
    ''' Seconds to poll for a graceful exit before the process is killed; a negative value makes
    ''' StopProcess wait with no limit.
    ''' </summary>
    <PropertyOrder(2), CategoryOrder("Global_Category_Options", 2), DisplayName("DraftSight_CloseDS_WaitTime_DisplayName"), Description("DraftSight_CloseDS_WaitTime_Description"),  DefaultValue(30)> Public Property WaitForKill As Long= 30
    #End Region

    Public Sub Run(ByVal context As QuateTor.Interfaces.IRunContext, ByVal options As QuateTor.Interfaces.IRunOptions) _
        Implements QuateTor.Interfaces.IAction.Run

        If DraftSight Is Nothing OrElse DraftSight.Length= 0 Then
            Throw New ApplicationException(My.Resources.Language.Global_Msg_NoVariableForDraftSight)
        End If

        ' The close-all path returns without reading or clearing the variable.
        If CloseAllDraftSightApps Then
            If Not StopProcess(CProcessName, WaitForKill, True) Then
                Throw New ApplicationException(My.Resources.Language.DraftSight_OpenDS_Msg_CouldntStopDraftSight)
            End If
            Exit Sub
        End If

        ' An empty variable and a variable holding something other than an Application give
        ' different messages.
        If context.Variable.Get(DraftSight) Is Nothing Then
            Throw New ApplicationException(String.Format(My.Resources.Language.Global_Msg_NoRunningDraftSightInVariable, DraftSight))
        End If
        Dim dsApp As Application
        Try
            dsApp = context.Variable.Get(DraftSight)
        Catch ex As Exception
            Throw New ApplicationException(String.Format(My.Resources.Language.Global_Msg_NoDraftSightInVariable, DraftSight))
        End Try

        ' Cleared before the exit request, so the variable is already empty if ExitApplication
        ' throws.
        context.Variable.Set(DraftSight, Nothing)
        If Not StopSingleDraftSight(dsApp) Then
            Throw New ApplicationException(My.Resources.Language.DraftSight_OpenDS_Msg_CouldntStopDraftSight)
        End If


        ' Run returns only after a one-second pause that follows the exit request.
        Thread.Sleep(1000) 'Pause for 1 second
    End Sub

    ''' <summary>
    ''' Returns False only when a killed process has not exited within ten seconds; the remaining
    ''' matching processes are still handled.
    ''' </summary>
    Public Shared Function StopProcess(processName As String, Optional secondsToWaitForExit As Long= 30, Optional withSubprocesses As Boolean= False) As Boolean
        Dim result As Boolean= True
        Try
            ' Compared exactly and case-sensitively with Process.ProcessName, which has no ".exe"
            ' extension.
            Dim processes As IEnumerable(Of Process)= Process.GetProcesses().Where(Function(t) t.ProcessName= processName)
            For Each proc In processes
                Dim subProcesses As New List(Of UInteger)
                If withSubprocesses Then
                    ' This is IMPORTANT, otherwise when kill process, sub processes may be still working
                    Using searcher As New ManagementObjectSearcher(New SelectQuery("Win32_Process", "ParentProcessId=" & proc.Id.ToString))
                        Using results As ManagementObjectCollection = searcher.Get()
                            For Each mo As ManagementBaseObject In results
                                subProcesses.Add(mo("ProcessId"))
                            Next
                        End Using
                    End Using
                End If
                ' Asks for a normal close first; a process with no main window gets no close
                ' request and can only end through the kill below.
                proc.CloseMainWindow()
                ' With 30, each pass sleeps one second while the process runs; on the 31st pass it
                ' is killed and given up to ten seconds. With 0, the first pass kills at once.
                If secondsToWaitForExit >= 0 Then
                    Dim waitCount As Integer = 0
                    While Not proc.HasExited
                        waitCount+= 1
                        If waitCount <= secondsToWaitForExit Then
                            Thread.Sleep(1000) 'Pause for 1 second
                        Else
                            proc.Kill()
                            If proc.WaitForExit(10000) Then
                                Exit While
                            Else
                                result= False
                                Exit While
                            End If
                        End If
                    End While
                ElseIf Not proc.HasExited Then
                    proc.WaitForExit()
                End If

                If withSubprocesses AndAlso subProcesses.Count > 0 Then
                    Dim allProcesses As Process()= Process.GetProcesses()
                    ' Joins a fresh snapshot with the saved child ids as UInteger, so children
                    ' that already exited are not in the list.
                    Dim subProcesses2Kill As IEnumerable(Of Process)= allProcesses.Join(subProcesses, Function(p) CUInt(p.Id), Function(pid) pid, Function(p, pid) p)
                    For Each proc2Kill In subProcesses2Kill
                        proc2Kill.Kill()
                    Next
                End If
            Next
        Catch e As Exception
            Throw e
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Requests exit through automation; the result is True whenever that call returns without
    ''' throwing.
    ''' </summary>
    Public Shared Function StopSingleDraftSight(dsApp As Global.DraftSight.Interop.dsAutomation.Application) As Boolean
        dsApp.ExitApplication()
        Return True
    End Function
End Class


''' <summary>
''' Picks documents by File: an empty value means the active document, "*" means every open
''' document, and any other value is a full path or a bare file name.
''' </summary>
<[Action]("{AA5390B3-A342-49AB-90D9-F1A37568066F}",  Name:= "Close Draftsight Document", Title:= "DraftSight_CloseDSDoc_Title", Description:="DraftSight_CloseDSDoc_Description", Category:="Global_Category_DraftSightDocument", Position:=3, UseTimeout:=True)>
Public Class CloseDraftSightDocument
Implements IAction

    #Region " Properties "
    <Required, PropertyOrder(1), CategoryOrder("Global_Category_Input", 1), Variable( true), DisplayName("Global_DraftSight_DisplayName"), Description("Global_DraftSight_Description"),  DefaultValue("DraftSight")> Public Property DraftSight As String= "DraftSight"
    <PropertyOrder(2), CategoryOrder("Global_Category_Input", 1), DisplayName("DraftSight_CloseDSDoc_File_DisplayName"), Description("DraftSight_CloseDSDoc_File_Description"),  List(true, true, "*","")> Public Property File As String= "*"

    ''' <summary>
    ''' When False, documents with unsaved changes stay open.
    ''' </summary>
    <PropertyOrder(1), CategoryOrder("Global_Category_Options", 2), DisplayName("DraftSight_CloseDSDoc_Unsaved_DisplayName"), Description("DraftSight_CloseDSDoc_Unsaved_Description") > Public Property IncludeUnsaved As Boolean= True
    #End Region

    Public Sub Run(ByVal context As QuateTor.Interfaces.IRunContext, ByVal options As QuateTor.Interfaces.IRunOptions) _
        Implements QuateTor.Interfaces.IAction.Run

        If DraftSight Is Nothing OrElse DraftSight.Length= 0 Then
            Throw New ApplicationException(String.Format(My.Resources.Language.Global_Msg_NoRunningDraftSightInVariable, DraftSight))
        End If

        Dim dsApp As Application= context.Variable.Get(DraftSight)

        If dsApp Is Nothing Then
            Throw New ApplicationException(My.Resources.Language.Global_Msg_NoRunningDraftSightInVariable)
        End If

        ' The resolved text, not the raw property, decides the case below.
        Dim oFileName As String= context.Variable.Resolve(File)
        Select Case oFileName
            Case ""
                Dim oDocument As Document= dsApp.GetActiveDocument()
                ' A dirty document is closed only when IncludeUnsaved is set; a clean one is
                ' always closed.
                If oDocument Is Nothing Then
                    ' No document is active, so there is nothing to close.
                ElseIf oDocument.IsDirty() And IncludeUnsaved Then
                    dsApp.CloseDocument(oDocument.GetPathName, False)
                ElseIf Not oDocument.IsDirty() Then
                    dsApp.CloseDocument(oDocument.GetPathName, False)
                End If
            Case "*"
                Dim oDocuments As Object = dsApp.GetDocuments()
                ' oDocuments is late-bound, so UBound and indexing are resolved at run time on
                ' whatever GetDocuments returns.
                For i As Integer = 0 To UBound(oDocuments)
                    Dim oDocument As Document = oDocuments(i)
                    ' And binds tighter than Or, so this reads (dirty And IncludeUnsaved) Or
                    ' clean, the same rule as the active-document case. Neither operator
                    ' short-circuits, so IsDirty can be called twice.
                    If oDocument.IsDirty() And IncludeUnsaved Or Not oDocument.IsDirty() Then dsApp.CloseDocument(oDocument.GetPathName, False)
                Next
            Case Else
                Dim oDocuments As Object = dsApp.GetDocuments()
                Dim skipClose As Boolean = False
                For i As Integer = 0 To UBound(oDocuments)
                    Dim oDocument As Document = oDocuments(i)
                    Dim oPath As String = oDocument.GetPathName
                    ' Matches either the full path or only its file name, ignoring case. If any
                    ' matching document is dirty and unsaved documents are excluded, the close is
                    ' skipped.
                    If (String.Equals(oPath, oFileName, StringComparison.OrdinalIgnoreCase) OrElse String.Equals(IO.Path.GetFileName(oPath), oFileName, StringComparison.OrdinalIgnoreCase)) AndAlso oDocument.IsDirty() AndAlso Not IncludeUnsaved Then skipClose = True
                Next
                ' The resolved name is passed as given. For File "plan.dwg" with a dirty open
                ' "C:\x\plan.dwg": IncludeUnsaved False closes nothing, and True calls
                ' CloseDocument("plan.dwg", False). The call is also made when no document
                ' matched.
                If Not skipClose Then dsApp.CloseDocument(oFileName, False)
        End Select

    End Sub

End Class
