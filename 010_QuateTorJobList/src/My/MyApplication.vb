' Hands the command-line arguments of any later launch of this single-instance application to the
' already open main form, when that form is a FormJobList.
Namespace My

    Partial Friend Class MyApplication

        Private Sub MyApplication_StartupNextInstance(sender As Object, e As Global.Microsoft.VisualBasic.ApplicationServices.StartupNextInstanceEventArgs) Handles Me.StartupNextInstance
            Dim c As Form = My.Application.MainForm
            ' The exact type match means a form derived from FormJobList is skipped, and the
            ' arguments are then dropped.
            If c.GetType() Is GetType(Global.QuateTor.JobList.FormJobList) Then
                CType(c, Global.QuateTor.JobList.FormJobList).NewArgumentsReceived(e.CommandLine.ToArray())
            End If
        End Sub

    End Class

End Namespace
