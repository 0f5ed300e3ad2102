<Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "16.8.1.0"), _
 Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
Friend NotInheritable Class Settings
	Inherits Global.System.Configuration.ApplicationSettingsBase

	Private Shared defaultInstance As Settings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New Settings()), Settings)
	Public Shared ReadOnly Property [Default]() As Settings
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
