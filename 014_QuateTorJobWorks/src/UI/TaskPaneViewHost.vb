Option Strict On

Imports System.Runtime.InteropServices
Imports System.Windows.Forms.Integration
Imports QuateTor.JobWorks.Jobs

Namespace UI
<ProgId("JobWorks.SwTaskPane")>
Public Class TaskPaneViewHost

    Private ReadOnly _swAddin As SwAddin
    Private ReadOnly _jobs As Jobs.Jobs

    Public Sub New(ByVal swAddin As SwAddin, jobs As Jobs.Jobs)

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        _swAddin = swAddin
        _jobs = jobs

    End Sub

    ''' <summary>
    ''' The WPF view is built on Load, not in the constructor. The ElementHost bridges it into this
    ''' Windows Forms control and fills the task pane.
    ''' </summary>
    Private Sub JobworksTaskPaneView_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim wpfHost As New ElementHost
        wpfHost.Dock = DockStyle.Fill
        Me.Controls.Add(wpfHost)

        Dim wpf As New QuateTor.JobWorks.UI.JobworksTaskPaneViewWpf(_swAddin, _jobs)
        wpf.InitializeComponent()
        wpfHost.Child = wpf
    End Sub

End Class
End Namespace
