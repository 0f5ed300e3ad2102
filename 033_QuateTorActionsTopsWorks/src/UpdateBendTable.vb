' Defines a workflow action that has the TopsWorks add-in update the bend table in the running
' SolidWorks. Run takes the SolidWorks application from the context variable and loads the add-in
' through TopsWorks.GetTopsWorks for the selected Version2. It then checks the recorded version
' and turns a nonzero TopsWorksErrors result into an ApplicationException.
Imports System.ComponentModel
Imports QuateTor.Interfaces
Imports SolidWorks.Interop.sldworks

<Action("{C41876EF-E213-4A6B-A667-F933F52D35F3}",
        Name:="UpdateBendTable",
        Title:="UpdateBendTable_Title",
        Description:="UpdateBendTable_Description",
        Category:="SolidWorksTopsWorks_Category",
       Position:=3, UseTimeout:=True)>
Public Class UpdateBendTable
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
		
		' Tested for Nothing before the Try, which then only catches a value that can't be
		' converted to SldWorks.
		If context.Variable.Get(Me.SolidWorks) Is Nothing Then
			Throw New ApplicationException(String.Format(My.Resources.Language.Global_Msg_NoRunningSolidWorksInVariable, Me.SolidWorks))
		End If
		
		Try
			solidWorksApplication = context.Variable.Get(Me.SolidWorks)
		Catch ex As Exception
			Throw New ApplicationException(String.Format(My.Resources.Language.Global_Msg_NoSolidWorksInVariable, Me.SolidWorks))
		End Try
		
		' The cast keeps the number, e.g. Version2.TopsWorks2020 (13) becomes
		' Version.TopsWorks2020 and selects TwConstVersion13; it throws if the add-in can't be
		' loaded.
		Dim twObj = topsWorksHelper.GetTopsWorks(solidWorksApplication, CType(Version, TopsWorks.Version))
		
		' Must stay after GetTopsWorks, since GetVersion returns only what that call recorded.
		If topsWorksHelper.GetVersion() < TopsWorks.Version.TopsWorks2016 Then
			Throw New ApplicationException(String.Format(My.Resources.Language.Global_Msg_NotInThisVersion, My.Resources.Language.UpdateBendTable_Title))
		End If
		
		Dim exportResult As Enumerations.TopsWorksErrors = twObj.UpdateBendTable()
		Dim enums As Enumerations.TopsWorksErrors() = CType([Enum].GetValues(GetType(Enumerations.TopsWorksErrors)), Enumerations.TopsWorksErrors())
		' Nonzero means failure; a code matching no TopsWorksErrors member still throws, with the
		' UpdateBendTable export message.
		If exportResult Then
			For Each item In enums
				If item = exportResult Then
					Throw New ApplicationException(String.Format(Enumerations.GetEnumDescription(item)))
				End If
			Next item
			Throw New ApplicationException(String.Format(My.Resources.Language.UpdateBendTable_Msg_ExportError))
		End If
	End Sub
End Class
