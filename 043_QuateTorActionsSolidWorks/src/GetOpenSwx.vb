' Attaches to an already running SOLIDWORKS through the COM class name "SldWorks.Application" and
' stores the SldWorks object in the context variable named by SolidWorks. The other actions fetch
' it from there.
Imports System.ComponentModel
Imports QuateTor.Interfaces
Imports SolidWorks.Interop.sldworks

<Action("{CF20340E-8A04-477F-9164-F35BE63073C8}",
		Name:="GetOpenSolidWorks",
		Title:="GetOpenSolidWorks_Title",
		Description:="GetOpenSolidWorks_Description",
		Category:="Global_Category_SolidWorksApplication",
		Position:=2, UseTimeout:=True)>
Public Class GetOpenSwx
	Implements IAction

	Sub New()
	  Me.SolidWorks = "SOLIDWORKS"
	End Sub

  <CategoryOrder("Global_Category_Output", 1)>
	<DisplayName("Global_SolidWorks_DisplayName")>
	<Description("Global_SolidWorks_Description")>
	<DefaultValue("SOLIDWORKS")>
	<PropertyOrder(1)>
	<Variable(True)>
	<Required>
	Public Property SolidWorks As String

	Public Sub Run(context As IRunContext, options As IRunOptions) Implements IAction.Run
		If String.IsNullOrEmpty(Me.SolidWorks) Then Throw New ApplicationException(String.Format(My.Resources.Language.Global_Msg_NoSolidWorksInVariable, Me.SolidWorks))
		Dim _swApp As SldWorks
		Try
			' GetObject with no path attaches to a running instance and throws when none exists.
			' TryCast yields Nothing for an object of another type.
			_swApp = TryCast(GetObject(Nothing, "SldWorks.Application"), SldWorks)
			' The variable is written before the Nothing check below, so it holds the result even
			' when Run then throws.
			context.Variable.[Set](Me.SolidWorks, _swApp)
		Catch ex As Exception
			Throw New ApplicationException(My.Resources.Language.GetOpenSolidWorks_Msg_NoOpenSwxFound)
		End Try
		If _swApp Is Nothing Then Throw New ApplicationException(My.Resources.Language.GetOpenSolidWorks_Msg_NoOpenSwxFound)
	End Sub
End Class
