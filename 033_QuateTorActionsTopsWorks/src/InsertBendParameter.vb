' Runs the TopsWorks bend-parameter insertion as a workflow action. Run validates and casts the
' SolidWorks instance from the variable named by SolidWorks and obtains the TopsWorks object for
' Version. It rejects versions older than TopsWorks2016, then calls InsertBendParameter and turns
' a nonzero result code into an ApplicationException. Unlike GeoExport, it has no outputs and
' reports no warnings.
Imports System.ComponentModel
Imports QuateTor.Interfaces
Imports QuateTor.Actions.TopsWorks.My.Resources
Imports SW = SolidWorks.Interop.sldworks

' Da noch nicht ganz klar war wie zukünftig die Projekte verwaltet werden sollen habe ich mal alle Actions in ein Projekt gepackt
<Action(
  "{8348CAAE-73EF-41F9-B1C1-BB134B4096D8}",
  Name:="InsertBendParameter",
  Title:="InsertBendParameter_Title",
  Description:="InsertBendParameter_Description",
  Category:="SolidWorksTopsWorks_Category",
  Position:=2,
  UseTimeout:=True
  )>
Public Class InsertBendParameter
	Implements IAction

	<Category("Global_Category_Input")>
	<DisplayName("PropertyActions_SolidWorks_DisplayName")>
	<Description("Global_Str_VariableForSolidWorks")>
	<DefaultValue("SOLIDWORKS")>
	<Variable(True)>
	<Required()>
	Public Property SolidWorks As String = "SOLIDWORKS"

	''' <summary>
	''' Uses the Version2 enum for selection; Run converts it by underlying value to
	''' TopsWorks.Version for GetTopsWorks.
	''' </summary>
	<Category("Global_Category_Input")>
	<DisplayName("PropertyActions_TopsWorksVersion_DisplayName")>
	<Description("PropertyActions_TopsWorksVersion_Description")>
	<DefaultValue(TopsWorks.Version2.TopsWorks2016)>
	<Required()>
	Public Property Version As TopsWorks.Version2 = TopsWorks.Version2.TopsWorks2016

	Public Sub Run(context As IRunContext, options As IRunOptions) Implements IAction.Run
		Dim toTopsWorks As New TopsWorks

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

		'Aufruf der InsertBendParameter Funktion
		Dim twObj = toTopsWorks.GetTopsWorks(swApp, CType(Version, TopsWorks.Version))
		' Checked after GetTopsWorks and before the insert, so an older version stops the run with
		' a not-available message naming this action instead of reaching InsertBendParameter.
		If toTopsWorks.GetVersion() < TopsWorks.Version.TopsWorks2016 Then
			Throw New ApplicationException(String.Format(Language.Global_Msg_NotInThisVersion, Language.InsertBendParameter_Title))
		End If
		Dim errResult As TopsWorksErrors = twObj.InsertBendParameter()

		'' Handle Errors
		Dim errarray As TopsWorksErrors() = DirectCast([Enum].GetValues(GetType(TopsWorksErrors)), TopsWorksErrors())

		' Same mapping as in GeoExport: a defined code throws its localized description, and an
		' undefined nonzero code throws this action's own fallback message.
		If errResult <> 0 Then
			For Each err As TopsWorksErrors In errarray
				If err = errResult Then
					Throw New ApplicationException(String.Format(GetEnumDescription(err)))
				End If
			Next

			Throw New ApplicationException(String.Format(Language.InsertBendParameter_Msg_ExportError))
		End If
	End Sub
End Class
