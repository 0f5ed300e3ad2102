' Shuts down SolidWorks, either every instance through Application.StopAllSwx or the one stored in
' a context variable. For a single instance, the variable is cleared first. SldWorks.ExitApp is
' then called on a separate thread while the matching SLDWORKS process is asked to close its main
' window. WaitForKill sets how many seconds to wait before the process is killed. Errors during
' shutdown are rethrown as one ApplicationException, and a one-second pause ends the run.
Imports System.Runtime.InteropServices
Imports QuateTor.Interfaces
Imports SOLROTIA.FrameWork.SolidWorks
Imports System.ComponentModel
Imports SolidWorks.Interop.sldworks

<Action("{1D6C065C-4B63-4E67-8BC8-2765BFA4E090}", Name:="CloseSolidWorks", Title:="CloseSolidWorks_Title",
    Description:="CloseSolidWorks_Description", Category:="Global_Category_SolidWorksApplication", Position:=3, UseTimeout:=True)>
Public Class CloseSWX
    Implements Interfaces.IAction

    <CategoryOrder("Global_Category_Input", 1)>
    <DisplayName("Global_SolidWorks_DisplayName"),
     Description("Global_SolidWorks_Description"), DefaultValue("SOLIDWORKS"),
     PropertyOrder(1), Variable(), Required()>
    Public Property SolidWorks As String = "SOLIDWORKS"

    <CategoryOrder("Global_Category_Options", CategoryOrderAttribute.CategoryPosition.Last)>
    <DisplayName("CloseSolidWorks_All_DisplayName"),
     Description("CloseSolidWorks_All_Description"),
     PropertyOrder(1)>
    Public Property StopAllSolidWorks As Boolean = False

    <CategoryOrder("Global_Category_Options", CategoryOrderAttribute.CategoryPosition.Last)>
    <DisplayName("CloseSolidWorks_WaitTime_DisplayName"),
     Description("CloseSolidWorks_WaitTime_Description"),
     PropertyOrder(2)>
    Public Property WaitForKill As Long = 30

    Public Sub Run(context As IRunContext, options As IRunOptions) Implements IAction.Run
        If Me.SolidWorks Is Nothing OrElse Me.SolidWorks.Length = 0 Then
            Throw New ApplicationException(My.Resources.Language.Global_Msg_NoVariableForSolidWorks)
        End If

        ' This path returns before any variable is read, so the SolidWorks variable only needs a
        ' non-empty name.
        If Me.StopAllSolidWorks Then
            Application.StopAllSwx(Waitforkill, False)
            Exit Sub
        End If

        If context.Variable.Get([SolidWorks]) Is Nothing Then
            Throw New ApplicationException(String.Format(My.Resources.Language.Global_Msg_NoRunningSolidWorksInVariable, Me.SolidWorks))
        End If
        Dim swApplication As SldWorks
        Try
            swApplication = DirectCast(context.Variable.Get([SolidWorks]), SldWorks)
        Catch ex As Exception
            Throw New ApplicationException(String.Format(My.Resources.Language.Global_Msg_NoSolidWorksInVariable, Me.SolidWorks))
        End Try
        ' The variable is cleared before shutdown begins, so later actions see no reference to the
        ' closing instance even if shutdown fails.
        context.Variable.Set([SolidWorks], Nothing)
        Try
            Dim swProcID As Integer = swApplication.GetProcessID
            ' The LINQ query is deferred. It only enumerates processes at the For Each, after
            ' ExitApp has been started, and matches at most one process because it filters on the
            ' instance's own ID.
            Dim Prozesse = From t In Process.GetProcesses() Where (t.ProcessName = "SLDWORKS" And t.Id = swProcID)
            ' ExitApp runs on its own thread, so a blocked COM call cannot stall the process wait
            ' below. Any exception it throws is swallowed.
            Dim exitAppThread As New Threading.Thread(Sub(swAppl As SldWorks)
                                                     Try
                                                         swAppl.ExitApp()
                                                     Catch

                                                     End Try
                                                 End Sub)

            Try
                exitAppThread.Start(swApplication)
            Catch ex As Exception
                context.Log(IRunContext.LogLevel.Warning, $"SldWorks.ExitApp Prozess hat einen Fehler: {ex.Message}")
            End Try
            For Each Prozess In Prozesse
                Prozess.CloseMainWindow()
                ' A negative WaitForKill waits with no limit; zero or more allows that many
                ' one-second waits.
                If WaitForKill >= 0 Then
                    Dim Counter As Integer
                    While Not Prozess.HasExited
                        Counter += 1
                        ' With WaitForKill = 30, the loop sleeps on counts 1 through 30. On count
                        ' 31 it kills the process.
                        If Counter <= WaitForKill Then
                            Threading.Thread.Sleep(1000)
                        Else
                            context.Log(IRunContext.LogLevel.Warning, "SOLIDWORKS Prozess zwangsweise beendet")
                            Prozess.Kill()
                            ' After Kill, the loop allows 10 more seconds for exit before raising
                            ' CloseSolidWorks_Msg_CouldntCloseSwx.
                            If Prozess.WaitForExit(10000) = True Then
                                Exit While
                            Else
                                Throw New ApplicationException(My.Resources.Language.CloseSolidWorks_Msg_CouldntCloseSwx)
                            End If
                        End If
                    End While
                Else
                    If Prozess.HasExited = False Then
                        Prozess.WaitForExit()
                    End If
                End If
            Next
            ' An ExitApp call still running after the process is gone is aborted so the thread is
            ' not left behind.
            If exitAppThread.ThreadState = Threading.ThreadState.Running Then
                context.Log(IRunContext.LogLevel.Warning, "SldWorks.ExitApp Prozess wird zwangsweise beendet.")
                exitAppThread.Abort()
            End If

        Catch ex As Exception
            ' Every failure in the block, including the could-not-close error, is rethrown here
            ' with its message embedded.
            Throw New ApplicationException($"Fehler bei der Beendung von SOLIDWORKS: {ex.Message}")

        End Try
        ' A fixed one-second pause follows every single-instance shutdown before Run returns.
        System.Threading.Thread.Sleep(1000)

    End Sub
End Class
