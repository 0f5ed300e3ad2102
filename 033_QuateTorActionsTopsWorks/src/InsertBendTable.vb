' Defines a workflow action that has the TopsWorks add-in inside a running SolidWorks insert a
' bend table. It also defines the TopsWorks helper that finds and loads that add-in. Run reads the
' SolidWorks application from the run-context variable named by SolidWorks. It casts the chosen
' Version2 to Version, keeping the number, and calls GetTopsWorks. GetTopsWorks picks a class
' GUID, finds the add-in DLL through the registry, loads it and returns its COM object. GetVersion
' reports only what the last GetTopsWorks call stored, and the add-in's TopsWorksErrors result of
' zero passes while any other value becomes an ApplicationException.
Imports System.ComponentModel
Imports QuateTor.Interfaces
Imports SolidWorks.Interop
Imports SolidWorks.Interop.sldworks

''' <summary>
''' The GUID identifies the action, and Title matches the resource name that Run also uses in its
''' version message.
''' </summary>
<Action("{02F06190-64D6-4DCF-AD07-C5C9B789DFB4}",
        Name:="InsertBendtTable",
        Title:="InsertBendTable_Title",
        Description:="InsertBendTable_Description",
        Category:="SolidWorksTopsWorks_Category",
       Position:=4, UseTimeout:=True)>
Public Class InsertBendTable
	Implements IAction
	
	''' <summary>
	''' Name of the run-context variable holding the SolidWorks application object; Run rejects
	''' Nothing or an empty string before any lookup.
	''' </summary>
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
	
	''' <summary>
	''' Version2 starts at TopsWorks2016 = 9, so this property only offers 2016 and later, and its
	''' numbers line up with Version for the cast in Run.
	''' </summary>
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
		
		' The variable is read once to test for Nothing, then again inside Try so that a value
		' that is not a SldWorks gets its own message instead of a bare cast error.
		If context.Variable.Get(Me.SolidWorks) Is Nothing Then
			Throw New ApplicationException(String.Format(My.Resources.Language.Global_Msg_NoRunningSolidWorksInVariable, Me.SolidWorks))
		End If
		
		Try
			solidWorksApplication = context.Variable.Get(Me.SolidWorks)
		Catch ex As Exception
			Throw New ApplicationException(String.Format(My.Resources.Language.Global_Msg_NoSolidWorksInVariable, Me.SolidWorks))
		End Try
		
		' Example: Version2.TopsWorks2018 is 11, the cast gives Version.TopsWorks2018 (also 11),
		' and GetTopsWorks picks TwConstVersion11; it throws if the add-in can't be loaded.
		Dim twObj = topsWorksHelper.GetTopsWorks(solidWorksApplication, CType(Version, TopsWorks.Version))
		
		' GetVersion only returns what GetTopsWorks just stored, so this check must stay after
		' that call.
		If topsWorksHelper.GetVersion() < TopsWorks.Version.TopsWorks2016 Then
			Throw New ApplicationException(String.Format(My.Resources.Language.Global_Msg_NotInThisVersion, My.Resources.Language.InsertBendTable_Title))
		End If
		
		' twObj is typed Object, so InsertBendTable is resolved at run time on the add-in's COM
		' object; a result of 0 counts as success.
		Dim exportResult As Enumerations.TopsWorksErrors = twObj.InsertBendTable()
		Dim enums As Enumerations.TopsWorksErrors() = CType([Enum].GetValues(GetType(Enumerations.TopsWorksErrors)), Enumerations.TopsWorksErrors())
		' Any nonzero code is treated as True here; a code equal to an enum member throws with
		' that member's description, and one matching no member falls through to the generic
		' export error.
		If exportResult Then
			For Each item In enums
				If item = exportResult Then
					Throw New ApplicationException(String.Format(Enumerations.GetEnumDescription(item)))
				End If
			Next item
			Throw New ApplicationException(String.Format(My.Resources.Language.InsertBendTable_Msg_ExportError))
		End If
	End Sub
End Class

Public Class TopsWorks
	''' <summary>
	''' Numbers start at 6 and rise by one, so TopsWorks2016 is 9 and TopsWorks2024 is 17, matching
	''' the suffixes of the TwConstVersion constants.
	''' </summary>
	Enum Version
		<Description("TopsWorks 6")>
		TopsWorks6 = 6
		<Description("TopsWorks 2014")>
		TopsWorks2014
		<Description("TopsWorks 2015")>
		TopsWorks2015
		<Description("TopsWorks 2016")>
		TopsWorks2016
		<Description("TopsWorks 2017")>
		TopsWorks2017
		<Description("TopsWorks 2018")>
		TopsWorks2018
		<Description("TopsWorks 2019")>
		TopsWorks2019
		<Description("TopsWorks 2020")>
		TopsWorks2020
		<Description("TopsWorks 2021")>
		TopsWorks2021
		<Description("TopsWorks 2022")>
		TopsWorks2022
		<Description("TopsWorks 2023")>
		TopsWorks2023
		<Description("TopsWorks 2024")>
		TopsWorks2024 
	End Enum
	
	''' <summary>
	''' Same names and numbers as Version from 2016 on, which keeps the CType in the actions
	''' value-preserving.
	''' </summary>
	Enum Version2
		<Description("TopsWorks 2016")>
		TopsWorks2016 = 9
		<Description("TopsWorks 2017")>
		TopsWorks2017
		<Description("TopsWorks 2018")>
		TopsWorks2018
		<Description("TopsWorks 2019")>
		TopsWorks2019
		<Description("TopsWorks 2020")>
		TopsWorks2020
		<Description("TopsWorks 2021")>
		TopsWorks2021
		<Description("TopsWorks 2022")>
		TopsWorks2022
		<Description("TopsWorks 2023")>
		TopsWorks2023
		<Description("TopsWorks 2024")>
		TopsWorks2024 
	End Enum
	
	''' <summary>
	''' Set only by GetTopsWorks and stays at its default of 0 until that runs.
	''' </summary>
	Private _thistopsWorksVersion As TopsWorks.Version
	''' <summary>
	''' Add-in class GUIDs, one per release, numbered like the Version values they are selected for.
	''' </summary>
	Private Const TwConstVersion6 As String = "{2574B595-AE2C-4c3f-9420-7CEF2AE4267A}"
	Private Const TwConstVersion7 As String = "{323CA643-0B83-43b6-9EBA-1FCEDFF2DC6E}"
	Private Const TwConstVersion8 As String = "{E57336C6-DC48-4C38-885E-3274F0794EAC}"
	Private Const TwConstVersion9 As String = "{1DA9C45A-2B9D-4945-AC8C-441585437BF9}"
       Private Const TwConstVersion10 As String = "{83726ACE-62E9-4C5E-8BCB-487E12BDD7F3}"
       Private Const TwConstVersion11 As String = "{6A5E0280-4CE1-493A-9B1D-7B576F63AF5A}"
       Private Const TwConstVersion12 As String = "{56A1623E-A277-455E-9E53-F70BFF1062C3}"
       Private Const TwConstVersion13 As String = "{F99466B6-4590-4796-870F-CB6A0B76FA89}"
       Private Const TwConstVersion14 As String = "{D364B284-E3F1-4DFE-A6F9-C0148D835735}"
       Private Const TwConstVersion15 As String = "{BCC34A7D-76E0-4EA5-A971-0711ABF1D8F9}"
       Private Const TwConstVersion16 As String = "{3F6A6DF1-AE15-4A7B-8769-AAFF129719BB}"
       Private Const TwConstVersion17 As String = "{5A9D1D67-E100-490E-AEE0-13FF4E1C59FD}"
	''' <summary>
	''' Selects the GUID for topsWorksVersion, records that version, and returns the loaded add-in
	''' object or throws. A value outside the cases leaves the GUID empty and the recorded version
	''' unchanged, and the add-in is then looked up with that empty GUID.
	''' </summary>
	Public Function GetTopsWorks(solidWorksApplication As SldWorks, topsWorksVersion As TopsWorks.Version) As Object
		Dim swApp As SldWorks = solidWorksApplication
		Dim versionGuid As String = String.Empty
		Dim addin As Object
		Select Case topsWorksVersion
			Case TopsWorks.Version.TopsWorks6
				versionGuid = TwConstVersion6
				Me._thistopsWorksVersion = TopsWorks.Version.TopsWorks6
			Case TopsWorks.Version.TopsWorks2014
				versionGuid = TwConstVersion7
				Me._thistopsWorksVersion = TopsWorks.Version.TopsWorks2014
			Case TopsWorks.Version.TopsWorks2015
				versionGuid = TwConstVersion8
				Me._thistopsWorksVersion = TopsWorks.Version.TopsWorks2015
			Case TopsWorks.Version.TopsWorks2016
				versionGuid = TwConstVersion9
				Me._thistopsWorksVersion = TopsWorks.Version.TopsWorks2016
			Case TopsWorks.Version.TopsWorks2017
				versionGuid = TwConstVersion10
				Me._thistopsWorksVersion = TopsWorks.Version.TopsWorks2017
               Case TopsWorks.Version.TopsWorks2018
				versionGuid = TwConstVersion11
				Me._thistopsWorksVersion = TopsWorks.Version.TopsWorks2018
			Case TopsWorks.Version.TopsWorks2019
				versionGuid = TwConstVersion12
				Me._thistopsWorksVersion = TopsWorks.Version.TopsWorks2019
			Case TopsWorks.Version.TopsWorks2020
				versionGuid = TwConstVersion13
				Me._thistopsWorksVersion = TopsWorks.Version.TopsWorks2020
               Case TopsWorks.Version.TopsWorks2021
				versionGuid = TwConstVersion14
				Me._thistopsWorksVersion = TopsWorks.Version.TopsWorks2021
               Case TopsWorks.Version.TopsWorks2022
                   versionGuid = TwConstVersion15
                   Me._thistopsWorksVersion = TopsWorks.Version.TopsWorks2022
               Case TopsWorks.Version.TopsWorks2023
                   versionGuid = TwConstVersion16
                   Me._thistopsWorksVersion = TopsWorks.Version.TopsWorks2023
               Case TopsWorks.Version.TopsWorks2024
                   versionGuid = TwConstVersion17
                   Me._thistopsWorksVersion = TopsWorks.Version.TopsWorks2024
           End Select
		' GetAddin returns Nothing both for a missing DLL file and for a failed load, and both are
		' reported by the one message below.
		addin = GetAddin(versionGuid, swApp)
		If addin Is Nothing Then
			Throw New ApplicationException(String.Format(My.Resources.Language.Global_Msg_TopsWorksVersionNotExist))
		End If
		Return addin
	End Function
	
	Public Function GetVersion() As TopsWorks.Version
		Return Me._thistopsWorksVersion
	End Function
	
	''' <summary>
	''' addinLoaded is optional and ByRef so a caller may read the load status; it stays 0 when the
	''' DLL file is missing.
	''' </summary>
	Private Function GetAddin(addinGuid As String, swApp As SldWorks, Optional ByRef addinLoaded As swconst.swLoadAddinError_e = 0) As Object
		Dim AddinFile As String = GetPathToAddinDll(addinGuid) ' Get The Path to the AddinDll
		Dim ReturnObject As Object = Nothing
		If System.IO.File.Exists(AddinFile) Then
			addinLoaded = swApp.LoadAddIn(AddinFile)	'LoadAddIn tries to load the specified Addin if it is not loaded
			' Both an already loaded add-in and a fresh successful load count as usable; any other
			' status leaves the result Nothing.
			If addinLoaded = swconst.swLoadAddinError_e.swAddinAlreadyLoaded Or addinLoaded = swconst.swLoadAddinError_e.swSuccess Then
				ReturnObject = swApp.GetAddInObject(addinGuid)	'Returns the Com Object from the loaded Addin
			End If
		End If
		Return ReturnObject
	End Function
	
	''' <summary>
	''' Returns the add-in DLL path registered for the class GUID, or an empty string on any
	''' failure.
	''' </summary>
	Private Function GetPathToAddinDll(addinGuid As String) As String
		Dim ReturnValue As String
		Dim Key As String = "CLSID\" & addinGuid & "\InprocServer32"
		Try
			' The 64-bit view of HKEY_CLASSES_ROOT is opened explicitly, so the 64-bit COM
			' registration is read whatever the bitness of this process.
			Using Reg As Microsoft.Win32.RegistryKey = Microsoft.Win32.RegistryKey.OpenBaseKey(Microsoft.Win32.RegistryHive.ClassesRoot, Microsoft.Win32.RegistryView.Registry64)
			Using GuidsReg As Microsoft.Win32.RegistryKey = Reg.OpenSubKey(Key)
			Dim Subs As String() = GuidsReg.GetSubKeyNames()
			Array.Sort(Subs)
			Using GuidReg As Microsoft.Win32.RegistryKey = Reg.OpenSubKey(Key & "\" & Subs(Subs.Length - 1), False)
			Dim CodeBase As String = CType(GuidReg.GetValue("CodeBase"), String)
			GuidsReg.Close()
			GuidReg.Close()
			ReturnValue = CodeBase.Replace("file:///", "")
			End Using
			End Using
			End Using
		Catch ex As Exception
			ReturnValue = ""
		End Try
		Return ReturnValue
	End Function
End Class
