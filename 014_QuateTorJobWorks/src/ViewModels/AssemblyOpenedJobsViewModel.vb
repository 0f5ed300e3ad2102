' Assembly-opened entry among the event-jobs view models, supplying a fixed event name and passing
' the event subscriber to the base class constructor.
Imports QuateTor.JobWorks.Events
Imports JobDat = QuateTor.JobWorks.Jobs

Namespace ViewModels
	Friend Class AssemblyOpenedJobsViewModel
		Inherits EventJobsViewModel

		Friend Overrides ReadOnly Property EventName As String
			Get

				Return "Baugruppe geöffnet"
			End Get
		End Property

		Friend Overrides ReadOnly Property JobsToExecute As ObjectModel.ObservableCollection(Of JobDat.JobItem)
			Get
				Dim returnList As ObjectModel.ObservableCollection(Of JobDat.JobItem) = Nothing


				Return returnList
			End Get
		End Property

		Friend Sub New(subscriber As EventSubscriber)
			MyBase.New(subscriber)
		End Sub
	End Class
End Namespace
