' Checks whether the SolidWorks instance stored in a context variable still responds. Run reads
' the instance and starts SwTest on a background thread, which makes a few harmless API calls. Run
' then polls that thread for about ten seconds. The shared _okState field carries SwTest's outcome
' back to Run, and the combined Boolean is written to the variable named by OK.
Imports QuateTor.Interfaces
Imports SOLROTIA.FrameWork.SolidWorks
Imports System.ComponentModel
Imports SolidWorks.Interop.sldworks

<Action("{60E33511-2DCF-49AA-8467-9D18C61EE79C}", Name:="CheckSolidWorks", Title:="CheckSolidWorks_Title",
    Description:="CheckSolidWorks_Description", Category:="Global_Category_SolidWorksApplication", Position:=4,
    AllowSubAction:=False)>
Public Class CheckSWX
    Implements Interfaces.IAction
    ''' <summary>
    ''' Written by the SwTest thread and read by Run only after polling stops. It is True unless an
    ''' API call inside SwTest threw.
    ''' </summary>
    Private _okState As Boolean = False

    <Category("Global_Category_Input")>
    <DisplayName("Global_SolidWorks_DisplayName"),
     Description("PropertyActions_SolidWorks_Description"), DefaultValue("SOLIDWORKS"),
     PropertyOrder(1), Variable(), Required()>
    Public Property SolidWorks As String = "SOLIDWORKS"

    <Category("Global_Category_Output")>
    <DisplayName("CheckSolidWorks_Ok_DisplayName"),
     Description("CheckSolidWorks_Ok_Description"), DefaultValue("OK"),
     PropertyOrder(1), Variable(), Required()>
    Public Property OK As String = "OK"

    ''' <summary>
    ''' Both variable names must be non-empty and the stored object must cast to SldWorks, or an
    ''' ApplicationException is raised. Otherwise the result is always stored rather than thrown.
    ''' </summary>
    Public Sub Run(context As IRunContext, options As IRunOptions) Implements IAction.Run
        Dim result As Boolean = True
        If SolidWorks Is Nothing OrElse SolidWorks.Length = 0 Then
            Throw New ApplicationException(String.Format(My.Resources.Language.Global_Msg_NoRunningSolidWorksInVariable, Me.SolidWorks))
        End If
        If OK Is Nothing OrElse OK.Length = 0 Then
            Throw New ApplicationException(My.Resources.Language.CheckSolidWorks_Msg_NoVariableForOK)
        End If
        Dim swApplication As SldWorks
        Try
            swApplication = DirectCast(context.Variable.Get([SolidWorks]), SldWorks)
        Catch ex As Exception
            Throw New ApplicationException(String.Format(My.Resources.Language.Global_Msg_NoSolidWorksInVariable, Me.SolidWorks))
        End Try

        If result Then
            Try
                Dim i As Integer = 0
                ' The probe runs on its own thread, so a hung COM call cannot block Run. The
                ' thread copies the caller's cultures so any localized text stays consistent.
                Dim t As New System.Threading.Thread(AddressOf Me.SwTest) With {.Name = "Test SolidWorks", .IsBackground = True, .CurrentCulture = Threading.Thread.CurrentThread.CurrentCulture, .CurrentUICulture = Threading.Thread.CurrentThread.CurrentUICulture}
                t.Start(swApplication)
                ' The poll sleeps 100 ms while i runs from 0 to 100, then exits when i reaches
                ' 101. That makes at most 101 sleeps, roughly 10.1 seconds.
                While t.IsAlive
                    If i > 100 Then Exit While
                    System.Threading.Thread.Sleep(100)
                    i += 1
                End While
                ' A thread still alive after the poll counts as a hang, so the result is False
                ' even if no call has failed yet.
                If t.IsAlive Then
                    t.Abort()
                    result = False
                End If
                If Not _okState Then
                    result = False
                End If
            Catch ex As Exception
                result = False
            End Try
        End If
        context.Variable.Set(Me.OK, result)
    End Sub

    ''' <summary>
    ''' These calls read state without changing any document. Their return values are ignored; only
    ''' whether they throw matters.
    ''' </summary>
    Private Sub SwTest(ByVal swApp As SldWorks)
        ' The flag is set before the calls so that only an exception turns it back to False.
        _okState = True
        Try
            Dim swDOc As ModelDoc2 = Nothing
            swDOc = swApp.ActiveDoc
            If swDOc IsNot Nothing Then
                swDOc.GetPathName()
            End If
            swApp.GetDocumentCount()
            swApp.GetDocuments()

        Catch ex As Exception
            _okState = False
        End Try

    End Sub
End Class
