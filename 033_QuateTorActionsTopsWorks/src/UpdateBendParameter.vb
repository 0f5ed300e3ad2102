' Defines a workflow action that has the TopsWorks add-in update bend parameters in the running
' SolidWorks. It uses the TopsWorks helper for loading and the version check, in the same order as
' the bend table actions. Unlike those, the add-in call also returns a warning value through a
' ByRef argument, which is printed before the error code is judged.
Imports System.ComponentModel
Imports QuateTor.Interfaces
Imports SolidWorks.Interop.sldworks

<Action("{3F1F7797-A67D-4F4F-B9AB-59C9ACF2B937}",
        Name:="UpdateBendParameter",
        Title:="UpdateBendParameter_Title",
        Description:="UpdateBendParameter_Description",
        Category:="SolidWorksTopsWorks_Category",
       Position:=1, UseTimeout:=True)>
Public Class UpdateBendParameter
	Implements IAction
	
	Private _solidworks As String = "SOLIDWORKS"
	<Category("Global_Category_Input")>
	<DisplayName("PropertyActions_SolidWorks_DisplayName")>
	<Description("Global_Str_VariableForSolidWorks")>
	<DefaultValue("SOLIDWORKS")>
	<Variable(True), Required()>
	Public Property SolidWorks() As String
		Get
			Return Me._solidworks
		End Get
		Set
			Me._solidworks = value
		End Set
	End Property
	
	Private _Version As TopsWorks.Version2 = TopsWorks.Version2.TopsWorks2016
	<Category("Global_Category_Input")>
	<DisplayName("PropertyActions_TopsWorksVersion_DisplayName")>
	<Description("PropertyActions_TopsWorksVersion_Description")>
	<DefaultValue(TopsWorks.Version2.TopsWorks2016)>
	<Required()>
	Public Property Version() As TopsWorks.Version2
		Get
			Return Me._Version
		End Get
		Set
			Me._Version = value
		End Set
	End Property
	
	Public Sub Run(context As IRunContext, options As IRunOptions) Implements IAction.Run
		Dim solidWorksApplication As SldWorks
		Dim topsWorksHelper As TopsWorks = New TopsWorks()
		
		If Me.SolidWorks Is Nothing OrElse Me.SolidWorks.Length = 0 Then
			Throw New ApplicationException(My.Resources.Language.Global_Msg_NoVariableForSolidWorks)
		End If
		
		' Tested for Nothing first; the Try below then only has to catch a value that can't be
		' converted to SldWorks.
		If context.Variable.Get(Me.SolidWorks) Is Nothing Then
			Throw New ApplicationException(String.Format(My.Resources.Language.Global_Msg_NoRunningSolidWorksInVariable, Me.SolidWorks))
		End If
		
		Try
			solidWorksApplication = context.Variable.Get(Me.SolidWorks)
		Catch ex As Exception
			Throw New ApplicationException(String.Format(My.Resources.Language.Global_Msg_NoSolidWorksInVariable, Me.SolidWorks))
		End Try
		
		' The cast keeps the number, e.g. Version2.TopsWorks2019 (12) becomes
		' Version.TopsWorks2019 and selects TwConstVersion12.
		Dim twObj = topsWorksHelper.GetTopsWorks(solidWorksApplication, CType(Version, TopsWorks.Version))
		
		' Must follow GetTopsWorks, which stores the version that GetVersion returns.
		If topsWorksHelper.GetVersion() < TopsWorks.Version.TopsWorks2016 Then
			Throw New ApplicationException(String.Format(My.Resources.Language.Global_Msg_NotInThisVersion, My.Resources.Language.UpdateBendParameter_Title))
		End If
		
		' Starts at 0 and is filled through the late-bound call's ByRef argument; 0 means nothing
		' to report.
		Dim Warnings As Integer
		Dim exportResult As Enumerations.TopsWorksErrors = twObj.UpdateBendParameter(Warnings)
		' Warnings are printed even when the call also returned an error, because the throw below
		' comes afterwards.
		If Warnings <> 0 Then
			Enumerations.PrintTopsWorksWarnings(context, Warnings)
		End If
		Dim enums As Enumerations.TopsWorksErrors() = CType([Enum].GetValues(GetType(Enumerations.TopsWorksErrors)), Enumerations.TopsWorksErrors())
		' Zero is success; a nonzero code equal to a TopsWorksErrors member throws with its
		' description, otherwise the generic message at the end is used.
		If exportResult Then
			For Each item In enums
				If item = exportResult Then
					Throw New ApplicationException(String.Format(Enumerations.GetEnumDescription(item)))
				End If
			Next item
			Throw New ApplicationException(String.Format(My.Resources.Language.UpdateBendParameter_Msg_ExportError))
		End If
	End Sub
End Class
