Option Strict On

Imports System.Runtime.InteropServices
Imports System.Windows.Forms.Integration
Imports QuateTor.JobWorks.Jobs

Namespace UI
<ProgId("JobWorks.SwTaskPane")>
Public Class TaskPaneViewHost

    Private _swAddin As SwAddin
    Private _jobs As Jobs.Jobs

    ''' <summary>
    ''' The host creates the control by its ProgId (ITaskpaneView.AddControl); the add-in then hands
    ''' over itself and its jobs with SetAddin.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    Public Sub New(ByVal swAddin As SwAddin, jobs As Jobs.Jobs)

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        _swAddin = swAddin
        _jobs = jobs

    End Sub

    Friend Sub SetAddin(swAddin As SwAddin, jobs As Jobs.Jobs)
        _swAddin = swAddin
        _jobs = jobs
    End Sub

    ''' <summary>
    ''' The WPF view is built on Load, not in the constructor. The ElementHost bridges it into this
    ''' Windows Forms control and fills the task pane. Where WPF cannot run (Mono has neither WPF
    ''' nor WindowsFormsIntegration) the pane only says so; the WPF types are named only in AddWpfView.
    ''' </summary>
    Private Sub JobworksTaskPaneView_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            AddWpfView()
        Catch ex As Exception When TypeOf ex Is IO.FileNotFoundException OrElse TypeOf ex Is TypeLoadException
            Me.Controls.Add(New Label With {.Dock = DockStyle.Fill, .ForeColor = SystemColors.ControlText, .Text = ex.Message})
        End Try
    End Sub

    Private Sub AddWpfView()
        Dim wpfHost As New ElementHost
        wpfHost.Dock = DockStyle.Fill
        Me.Controls.Add(wpfHost)

        Dim wpf As New QuateTor.JobWorks.UI.JobworksTaskPaneViewWpf(_swAddin, _jobs)
        wpf.InitializeComponent()
        wpfHost.Child = wpf
    End Sub

End Class
End Namespace
