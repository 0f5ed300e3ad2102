Option Strict On
Option Explicit On

Namespace My

    ''' <summary>
    ''' The user settings the MDI window reads and writes (044's MySettings part holds the rest).
    ''' </summary>
    Partial Friend NotInheritable Class MySettings

        ''' <summary>
        ''' The Me("...") indexer reads and writes ApplicationSettingsBase's value for that name,
        ''' and user scope keeps a separate value for each user. Until another value is stored, the
        ''' getter returns the attribute's default, here an empty string. A value given to the
        ''' setter is kept only after Save is called on the settings object.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property Position() As String
            Get
                ' With Option Strict On, the indexer's Object result must be cast explicitly to
                ' the property's type.
                Return CType(Me("Position"), String)
            End Get
            Set
                Me("Position") = Value
            End Set
        End Property

        ''' <summary>
        ''' Empty string by default, like Position.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property License() As String
            Get
                Return CType(Me("License"), String)
            End Get
            Set
                Me("License") = Value
            End Set
        End Property

        ''' <summary>
        ''' The default is the XML of an empty string array, so a user without a stored value still
        ''' gets an empty StringCollection rather than Nothing, and callers can Add to it at once.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("<?xml version=""1.0"" encoding=""utf-16""?>" & vbCrLf & "<ArrayOfString xmlns:xsi=""http://www.w3.org/2001/XMLSchema-instance"" xmlns:xsd=""http://www.w3.org/2001/XMLSchema"" />")>
        Public Property LastFiles() As Global.System.Collections.Specialized.StringCollection
            Get
                ' If the stored value is not a StringCollection, this cast throws.
                Return CType(Me("LastFiles"), Global.System.Collections.Specialized.StringCollection)
            End Get
            Set
                Me("LastFiles") = Value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property LastJobPath() As String
            Get
                Return CType(Me("LastJobPath"), String)
            End Get
            Set
                Me("LastJobPath") = Value
            End Set
        End Property

        ''' <summary>
        ''' The settings provider converts the default text "True" to the Boolean True.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("True")>
        Public Property UpdateRequired() As Boolean
            Get
                Return CType(Me("UpdateRequired"), Boolean)
            End Get
            Set
                Me("UpdateRequired") = Value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("False")>
        Public Property TopMost() As Boolean
            Get
                Return CType(Me("TopMost"), Boolean)
            End Get
            Set
                Me("TopMost") = Value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("False")>
        Public Property JobLaufVerfolgung() As Boolean
            Get
                Return CType(Me("JobLaufVerfolgung"), Boolean)
            End Get
            Set
                Me("JobLaufVerfolgung") = Value
            End Set
        End Property

        ''' <summary>
        ''' The default text "600" becomes the Integer 600 when the user has no stored value.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("600")>
        Public Property GlobalTimeout() As Integer
            Get
                Return CType(Me("GlobalTimeout"), Integer)
            End Get
            Set
                Me("GlobalTimeout") = Value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property Language() As String
            Get
                Return CType(Me("Language"), String)
            End Get
            Set
                Me("Language") = Value
            End Set
        End Property

        ''' <summary>
        ''' Unlike LastFiles, this has no DefaultSettingValueAttribute, so before anything is
        ''' assigned the getter returns Nothing; check for Nothing before adding items.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute()>
        Public Property Variablen() As Global.System.Collections.Specialized.StringCollection
            Get
                Return CType(Me("Variablen"), Global.System.Collections.Specialized.StringCollection)
            End Get
            Set
                Me("Variablen") = Value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' HideModuleName lets callers write My.Settings.X without naming this module.
    ''' </summary>
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute(),
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()>
    Friend Module MySettingsProperty

        <Global.System.ComponentModel.Design.HelpKeywordAttribute("My.Settings")>
        Friend ReadOnly Property Settings() As Global.QuateTor.My.MySettings
            Get
                ' Every My.Settings access goes through this one shared Default instance, so all
                ' readers and writers share the same values.
                Return Global.QuateTor.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
