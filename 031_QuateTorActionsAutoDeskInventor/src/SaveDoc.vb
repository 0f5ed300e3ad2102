' Saves the active document of an Inventor application that is held in a run-context variable,
' either in place or under a resolved target path. The properties name that variable, give the
' optional path and set notification suppression. Run checks the variable, switches the
' application's silent mode for the save, and restores the previous mode even when saving fails.
Imports System.ComponentModel
Imports QuateTor.Interfaces
Imports Inventor

<[Action]("{f013d636-6fc3-4629-9d64-c9c982c4051a}", Title:="SaveDoc_Title", Description:="SaveDoc_Description",
	Category:="OpenDoc_Category", Position:=11, UseTimeout:=True)>
Public Class SaveDoc
Implements IAction

#Region "Properties"

	''' <summary>
	''' An empty value saves the document under its current name. Any other value is resolved
	''' against context variables before use.
	''' </summary>
	Private _filePath As String = ""
	<DisplayName("Dateipfad")>
	<Description("Vollständiger Dateipfad  unter welchen das Dokument gespeichert werden soll. Diese Eingabe ist optional. Wenn dieses Feld leer ist, wird das Dokument unter gleichem Namen gespeichert.")>
	<DefaultValue("")>
	<FileAttribute(FileAttribute.FileDialog.Save, "SolidWorks Dokument speichern",
		"SolidWorks Dokument (*.sld*)|*.sld*|SolidWorks Teil (*.sldprt)|*.sldprt|SolidWorks Baugruppe (*.sldasm)|*.sldasm|SolidWorks Zeichnung (*.slddrw)|*.slddrw")>
	<Category("Global_Category_Input")>
	Public Property FilePath As String
		Get
			Return Me._filePath
		End Get
		Set(value As String)
			Me._filePath = value
		End Set
	End Property

	''' <summary>
	''' This holds the name of the context variable, not the application object itself.
	''' </summary>
	Private _inventorApp As String = "INVENTOR"
	<Category("Global_Category_Input")>
	<DisplayName("PropertyActions_SolidWorks_DisplayName")>
	<Description("Global_Str_VariableForSolidWorks")>
	<DefaultValue("SOLIDWORKS")>
	<Interfaces.Variable(True)>
	<Required>
	Public Property InventorApp As String
		Get
			Return _inventorApp
		End Get
		Set(ByVal value As String)
			_inventorApp = value
		End Set
	End Property

	''' <summary>
	''' Applies to the application's SilentOperation only while the save runs.
	''' </summary>
	Private _Silent As Boolean
	<DisplayName("OpenDoc_IgnoreNotifications_DisplayName")>
	<Description("OpenDoc_IgnoreNotifications_Description")>
	<DefaultValue(True)>
	<Category("Global_Category_ExtendedOptions")>
	Public Property Silent As Boolean
		Get
			Return Me._Silent
		End Get
		Set(value As Boolean)
			Me._Silent = value
		End Set
	End Property

#End Region


#Region "Methods"

	Public Sub Run(context As IRunContext, options As IRunOptions) Implements IAction.Run

		If InventorApp Is Nothing OrElse InventorApp.Length = 0 Then Throw New ApplicationException(My.Resources.Language.Global_Msg_NoVariableForSolidWorks)

		If context.Variable.Get(InventorApp) Is Nothing Then Throw New ApplicationException(String.Format(String.Format(My.Resources.Language.Global_Msg_NoRunningSolidWorksInVariable, InventorApp)))

		Dim iApplication As Inventor.Application
		Try
			' The cast has its own Try, so a variable holding another kind of object gives a
			' specific message.
			iApplication = CType(context.Variable.Get(InventorApp), Inventor.Application)
		Catch ex As Exception
			Throw New ApplicationException(String.Format(My.Resources.Language.Global_Msg_NoSolidWorksInVariable, InventorApp))
		End Try

		' Captured before the Try so that Finally can restore it.
		Dim blnPrevSilent As Boolean = iApplication.SilentOperation
		Try
			Dim varFilePath As String = context.Variable.Resolve(Me.FilePath)
			Dim iDoc As Inventor.Document = iApplication.ActiveDocument
			If iDoc Is Nothing Then Throw New ApplicationException(My.Resources.Language.Global_Msg_NoDocumentOpenToEdit)

			iApplication.SilentOperation = Me.Silent
			If varFilePath.Length > 0 Then
				' The comparison ignores case. A target of c:\a.ipt for a document at C:\A.ipt
				' gives False, so SaveAs does not make a copy.
				Dim blnIsCopy As Boolean = Not (String.Compare(iDoc.FullFileName, varFilePath, True) = 0)
				iDoc.SaveAs(varFilePath, blnIsCopy)
			Else
				iDoc.Save2(True)
			End If

		Catch ex As Exception
			' Every failure, including the missing-document check, is rethrown with its full text
			' and stack trace.
			Throw New ApplicationException(ex.ToString)
		Finally
			iApplication.SilentOperation = blnPrevSilent
		End Try

	End Sub

#End Region

End Class
