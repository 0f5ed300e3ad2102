Imports QuateTor.Interop
Imports SolidWorks.Interop.sldworks

Namespace Jobs
	''' <summary>
	''' Extension that marks a job as triggered by SOLIDWORKS, assigns a new log file id, and stores
	''' the application as a user variable.
	''' </summary>
	Module JobExtension

		<System.Runtime.CompilerServices.Extension()>
		Friend Sub SetTrigger(job As Job, swApp As ISldWorks)
			job.Trigger = "SOLIDWORKS"
			job.LogFileId = job.GetNewLogFileId("")
			job.VariablesUser.Add("SolidWorks", swApp)
		End Sub

	End Module
End Namespace
