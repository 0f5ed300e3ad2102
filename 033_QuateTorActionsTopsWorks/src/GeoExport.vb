' Runs the TopsWorks GEO export as a workflow action. Run reads the SolidWorks instance from a
' run-context variable, resolves FilePath, asks the TopsWorks wrapper for the object matching
' Version and calls ExportToGeo4. Warnings are logged before errors are examined, so a failed
' export still reports them. A nonzero error code becomes an ApplicationException; on success the
' output path is stored in the variable named by OutputPath.
Imports System.ComponentModel
Imports QuateTor.Interfaces
Imports QuateTor.Actions.TopsWorks.My.Resources
Imports SW = SolidWorks.Interop.sldworks

' Da noch nicht ganz klar war wie zukünftig die Projekte verwaltet werden sollen habe ich mal alle Actions in ein Projekt gepackt
<Action(
  "{B79BD217-424B-4E4A-97AB-B98748FCBFFD}",
  Name:="GeoExport",
  Title:="GeoExport_Title",
  Description:="GeoExport_Description",
  Category:="SolidWorksTopsWorks_Category",
  Position:=5,
  UseTimeout:=True
  )>
Public Class GeoExport
	Implements IAction

	<Category("Global_Category_Input")>
	<DisplayName("PropertyActions_SolidWorks_DisplayName")>
	<Description("Global_Str_VariableForSolidWorks")>
	<DefaultValue("SOLIDWORKS")>
	<Variable(True)>
	<Required()>
	Public Property SolidWorks As String = "SOLIDWORKS"

	Private _filepath As String = ""

	''' <summary>
	''' Run only reads this value; it is resolved against the run-context variables before being
	''' handed to ExportToGeo4.
	''' </summary>
	<Category("Global_Category_Output")>
	<DisplayName("GeoExport_FilePath_DisplayName")>
	<Description("GeoExport_FilePath_Description")>
	<DefaultValue("")>
	<Variable(False)>
	Public Property FilePath As String
		Get
			Return _filepath
		End Get
		Set(value As String)
			_filepath = value
		End Set
	End Property

	<Category("Global_Category_Input")>
	<DisplayName("PropertyActions_TopsWorksVersion_DisplayName")>
	<Description("PropertyActions_TopsWorksVersion_Description")>
	<DefaultValue(TopsWorks.Version.TopsWorks2016)>
	<Required()>
	Public Property Version As TopsWorks.Version = TopsWorks.Version.TopsWorks2016

	<Category("Global_Category_Output")>
	<DisplayName("GeoExport_OutputPath_DisplayName")>
	<Description("GeoExport_OutputPath_Description")>
	<DefaultValue("Ausgabepfad")>
	<Variable(True)>
	Public Property OutputPath As String = "Ausgabepfad"

	Public Sub Run(context As IRunContext, options As IRunOptions) Implements IAction.Run
		Dim toTopsWorks As New TopsWorks

		' The three checks give distinct messages: no variable name, variable not set, and a
		' variable holding something other than SldWorks, where the failed DirectCast is caught
		' and rethrown.
		If Me.SolidWorks Is Nothing OrElse Me.SolidWorks.Length = 0 Then
			Throw New ApplicationException(Language.Global_Msg_NoVariableForSolidWorks)
		End If

		If context.Variable.[Get](Me.SolidWorks) Is Nothing Then
			Throw New ApplicationException(String.Format(Language.Global_Msg_NoRunningSolidWorksInVariable, Me.SolidWorks))
		End If

		Dim swApp As SW.SldWorks
		Try
			swApp = DirectCast(context.Variable.[Get](Me.SolidWorks), SW.SldWorks)
		Catch ex As Exception
			Throw New ApplicationException(String.Format(Language.Global_Msg_NoSolidWorksInVariable, Me.SolidWorks))
		End Try

		Dim absoluteFilePath As String = context.Variable.Resolve(FilePath)

		'Aufruf der GeoExport Funktion
		Dim twObj = toTopsWorks.GetTopsWorks(swApp, Version)

		Dim Warnings As Long
		Dim GeoExportOutputPath As String = String.Empty
		' Warnings starts at 0 and GeoExportOutputPath starts empty; only what ExportToGeo4 leaves
		' in them is logged or stored below.
		Dim errResult As TopsWorksErrors = twObj.ExportToGeo4(GeoExportOutputPath, Warnings, absoluteFilePath)

		'' Ausgabe der Warnings dem Benutzer
		If (Warnings <> 0) Then
			PrintTopsWorksWarnings(context, Warnings)
		End If

		'' Handle Errors
		Dim errarray As TopsWorksErrors() = DirectCast([Enum].GetValues(GetType(TopsWorksErrors)), TopsWorksErrors())

		' A code with a TopsWorksErrors member throws its localized description; an undefined code
		' falls through the loop to the generic export message.
		If errResult <> 0 Then
			For Each err As TopsWorksErrors In errarray
				If err = errResult Then
					Throw New ApplicationException(String.Format(GetEnumDescription(err)))
				End If
			Next

			Throw New ApplicationException(String.Format(Language.GeoExport_Msg_ExportError))
		End If

		' With no variable name configured, the exported path is discarded without error.
		If Me.OutputPath IsNot Nothing AndAlso Me.OutputPath.Length <> 0 Then
			context.Variable.Set(Me.OutputPath, GeoExportOutputPath)
		End If
	End Sub
End Class
