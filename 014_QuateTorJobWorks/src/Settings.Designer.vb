Namespace My

<Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "16.8.1.0"), _
 Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
Friend NotInheritable Class MySettings
	Inherits Global.System.Configuration.ApplicationSettingsBase

	Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()), MySettings)
	Public Shared ReadOnly Property [Default]() As MySettings
		Get
			Return defaultInstance
		End Get
	End Property

	<Global.System.Configuration.UserScopedSettingAttribute()> _
	<Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
	<Global.System.Configuration.DefaultSettingValueAttribute("")> _
	Public Property Dev() As String
		Get
			Return CType(Me("Dev"), String)
		End Get
		Set(ByVal value As String)
			Me("Dev") = value
		End Set
	End Property
End Class

<Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
Friend Module MySettingsProperty
	Friend ReadOnly Property Settings() As Global.QuateTor.JobWorks.My.MySettings
		Get
			Return Global.QuateTor.JobWorks.My.MySettings.Default
		End Get
	End Property
End Module

End Namespace
