Namespace UI

    Partial Public Class JobworksTaskPaneViewWpf

        ''' <summary>The task pane of the add-in: runs the chosen job over the documents it lists.</summary>
        Public Sub New(swAddin As SwAddin, jobs As Jobs.Jobs)
            _swAddin = swAddin
            _swApp = swAddin.SwApp
            _jobHandler = swAddin.JobHandler
            _jobs = jobs
            _selection = New List(Of SolidWorks.Interop.sldworks.ModelDoc2)
        End Sub

    End Class

End Namespace
