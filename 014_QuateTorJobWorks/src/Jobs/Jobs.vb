' Holds the configured job items as an observable collection and persists them as Jobs.xml in
' Path. Any load or save error goes to the message service instead of being thrown.
Imports System.Runtime.InteropServices
Imports QuateTor.JobWorks.AppSettings
Imports SOLROTIA.FrameWork.MVVM.IOService

Namespace Jobs
	<ClassInterface(ClassInterfaceType.None)>
	Public Class Jobs
		Inherits ObjectModel.ObservableCollection(Of JobItem)


		Friend ReadOnly Property MessageService() As IMessageService
		Public Shared ReadOnly Property JobsDirectory() As String
			Get
				Return IO.Path.Combine(MainSettings.ActiveSettingsPath, "Jobs")
			End Get
		End Property

		Public Event JobsChanged(ByVal sender As Object, ByVal e As EventArgs)

		Public Sub OnJobsChanged()
			RaiseEvent JobsChanged(Me, New EventArgs())
		End Sub

		''' <summary>
		''' Path is taken from ActiveSettingsPath when the collection is constructed; later settings
		''' changes don't move the file unless Path is reassigned.
		''' </summary>
		Public Property Path() As String = MainSettings.ActiveSettingsPath
		Private ReadOnly Property File() As String
			Get
				Return IO.Path.Combine(Path, FileName)
			End Get
		End Property

		Public Sub New(ByVal messageService As IMessageService)
			_MessageService = messageService
		End Sub

		Public Sub Load()
			Try
				If IO.File.Exists(File) Then
					XmlUtils.LoadXml(File, Me)
				End If
			Catch ex As Exception
				MessageService.SendMessage(ex.Message, "JobWorks", MessageReaction.MessageBoxOnly, MessageType.Error)
			End Try
		End Sub
		''' <summary>
		''' JobsChanged is raised only after a successful write.
		''' </summary>
		Public Sub Save()
			Try
				XmlUtils.SaveXml(File, Me)
				OnJobsChanged()
			Catch ex As Exception
				MessageService.SendMessage(ex.Message, "JobWorks", MessageReaction.MessageBoxOnly, MessageType.Error)
			End Try
		End Sub
		Private Const FileName As String = "Jobs.xml"
	End Class
End Namespace
