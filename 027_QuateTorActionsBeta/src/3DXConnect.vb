' Defines a workflow action that opens a 3DEXPERIENCE web session and publishes it for later
' steps. Run resolves the passport URL, 3DSPACE URL, tenant, user and password through the run
' context's variable resolver. It builds a cls3DxWebApp from the URLs and tenant, logs in with the
' credentials, then logs in to 3DSPACE. It stores the resulting object in a context variable. A
' small holder class for security context strings sits alongside the action.
Imports System.ComponentModel
Imports System.Xml.Serialization
Imports QuateTor.Interfaces

Imports QuateTor.Actions.SWOOD
Imports EFICAD.SWOOD.SWOODCenter.UITools.Web
Imports EFICAD.SWOOD.SWOODCenter.SharedInterfaces
Imports EFICAD.SWOOD.SWOODCenter.Core

<QuateTor.Interfaces.ActionAttribute("{9B9992A5-DE8D-4DA3-AAE0-64C2343A927E}", Name:="3DXConnect", Title:="3DXConnect_Title", Description:="3DXConnect_Description", Category:="Beta\3DEXPERIENCE", Position:=1, AllowSubAction:=False, UseTimeout:=True)>
Public Class _3DXConnect
	Implements IAction

	Public Sub Run(context As IRunContext, options As IRunOptions) Implements IAction.Run

		Dim l3DxWebApp As cls3DxWebApp

		' Each property's text goes through the resolver, so the values used are the resolved
		' results rather than the raw strings set on the action.
		Dim l3DpassportUrl As String = context.Variable.Resolve(URL3DPASSPORT)
		Dim l3dSPACEUrl As String = context.Variable.Resolve(URL3DSPACE)
		Dim TENANTvalue As String = context.Variable.Resolve(TENANT)
		Dim Uservalue As String = context.Variable.Resolve(User)
		Dim Passwordvalue As String = context.Variable.Resolve(Password)


		l3DxWebApp = New cls3DxWebApp(l3DpassportUrl, l3dSPACEUrl, TENANTvalue)

		' Runs on the instance built above, before the 3DSPACE login that follows.
		l3DxWebApp.Login(Uservalue, Passwordvalue)

		l3DxWebApp.Login3DSpace(False)

		' The connected object itself, not a string, is stored under the variable name held in
		' _3DEXPERIENCE (default "3DEXPERIENCE").
		context.Variable.Set(Me._3DEXPERIENCE, l3DxWebApp)  'cls3DxWebApp



	End Sub

	<CategoryOrder("Global_Category_Input", CategoryOrderAttribute.CategoryPosition.First), DisplayName("3DXConnect_URL3DPASSPORT_DisplayName"), Description("3DXConnect_URL3DPASSPORT_Description"), PropertyOrderAttribute(1), Required, Variable(False)>
	Public Property URL3DPASSPORT As String = ""

	<CategoryOrder("Global_Category_Input", CategoryOrderAttribute.CategoryPosition.First), DisplayName("3DXConnect_URL3DSPACE_DisplayName"), Description("3DXConnect_URL3DSPACE_Description"), PropertyOrderAttribute(2), Required, Variable(False)>
	Public Property URL3DSPACE As String = ""

	<CategoryOrder("Global_Category_Input", CategoryOrderAttribute.CategoryPosition.First), DisplayName("3DXConnect_TENANT_DisplayName"), Description("3DXConnect_TENANT_Description"), PropertyOrderAttribute(3), Required, Variable(False)>
	Public Property TENANT As String = ""

	<CategoryOrder("Global_Category_Input", CategoryOrderAttribute.CategoryPosition.First), DisplayName("3DXConnect_User_DisplayName"), Description("3DXConnect_User_Description"), PropertyOrderAttribute(4), Required, Variable(False)>
	Public Property User As String = ""

	''' <summary>
	''' PasswordPropertyText(True) makes property grids mask the value as it is typed.
	''' </summary>
	<CategoryOrder("Global_Category_Input", CategoryOrderAttribute.CategoryPosition.First), DisplayName("3DXConnect_Password_DisplayName"), Description("3DXConnect_Password_Description"), PropertyOrderAttribute(5), Required, PasswordPropertyText(True), Variable(False)>
	Public Property Password As String = ""

	''' <summary>
	''' Holds a variable name, not data; Run writes the session object under this name.
	''' </summary>
	<CategoryOrder("Global_Category_Output", CategoryOrderAttribute.CategoryPosition.Second), DisplayName("Global_3DEXPERIENCE_DisplayName"), Description("Global_3DEXPERIENCE_Description"), DefaultValue("3DEXPERIENCE"), PropertyOrderAttribute(1), Variable(True), Required>
	Public Property _3DEXPERIENCE As String = "3DEXPERIENCE"

	<CategoryOrder("Global_Category_Output", CategoryOrderAttribute.CategoryPosition.Third), DisplayName("Global_WebServiceConnection_DisplayName"), Description("Global_WebServiceConnection_Description"), DefaultValue("D3DXWebServiceConnection"), PropertyOrderAttribute(1), Variable(True), Required>
	Public Property WebServiceConnection As String = "D3DXWebServiceConnection"

End Class

''' <summary>
''' Holds a list of security context strings and one preferred entry.
''' </summary>
Public Class cls3DxSecurityContext
	Public Property SecurityContexts As List(Of String)
	Public Property PreferedContext As String

	Public Sub New()
		MyBase.New
		' Creating the list here means SecurityContexts is not Nothing on a new instance, so
		' callers can add to it at once; PreferedContext starts as Nothing.
		SecurityContexts = New System.Collections.Generic.List(Of String)()

	End Sub

End Class
