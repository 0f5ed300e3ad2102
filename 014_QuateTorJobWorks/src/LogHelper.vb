' Wraps NLog behind a static Log API with its own level enum, creating one logger lazily from a
' configuration file found next to the add-in assembly. The NLog version is read once so that
' exception logging can choose an overload by version. Both Log methods swallow their own
' exceptions, so logging never fails a caller.
Imports NLog
Imports NLog.Config
Imports System.Reflection

Public Class LogHelper
	Public Enum LogLevel
		[Off] = 0
		Trace = 1
		Debug = 2
		Info = 3
		Warn = 4
		[Error] = 5
		Fatal = 6
	End Enum

	Private Shared _versionNlog As Version = Nothing
	Private Shared _log As Logger = Nothing
	Private Shared ReadOnly Property Logger() As Logger
		Get
			If _versionNlog Is Nothing Then
				Try
					' Strips build metadata after '+', e.g. "4.7.15+build" becomes "4.7.15"; any
					' failure leaves _versionNlog Nothing, so the next access tries again.
					Dim version As String = (CType(GetType(LogManager).Assembly.GetCustomAttributes(GetType(System.Reflection.AssemblyInformationalVersionAttribute), False).FirstOrDefault(), System.Reflection.AssemblyInformationalVersionAttribute)).InformationalVersion
					If version.Contains("+") Then
						version = version.Substring(0, version.IndexOf("+"))
					End If
					_versionNlog = New Version(version)
				Catch
				End Try
			End If
			If _log Is Nothing Then
				Try
					' Any failure loading this configuration falls back to the logger from the
					' default LogManager.
					Dim logFactory = New LogFactory(New Config.XmlLoggingConfiguration(GetConfigFile))
					_log = logFactory.GetCurrentClassLogger()
				Catch ex As Exception
					_log = LogManager.GetCurrentClassLogger()
				End Try
			End If
			Return _log
		End Get
	End Property

	''' <summary>
	''' Reading Logger forces the version check and logger creation now rather than on the first Log
	''' call.
	''' </summary>
	Public Shared Sub Init()
		Dim logInstance = Logger
	End Sub

	''' <summary>
	''' Search order: &lt;assembly&gt;.config only if it defines named targets, then
	''' &lt;assembly&gt;.nlog, then NLog.config and NLog.dll.nlog in the assembly folder, then
	''' &lt;assembly&gt;.config without that check. It returns an empty string when none of these
	''' exists.
	''' </summary>
	Private Shared Function GetConfigFile() As String
		Dim configFileTmp As String
		Dim assemblyFileName As String = New Uri(System.Reflection.Assembly.GetAssembly(GetType(LogHelper)).CodeBase).LocalPath
		Dim assemblyPath As String = System.IO.Path.GetDirectoryName(assemblyFileName)
		configFileTmp = assemblyFileName & ".config"

		If ((System.IO.File.Exists(configFileTmp) AndAlso (New Config.XmlLoggingConfiguration(configFileTmp)).ConfiguredNamedTargets.Count > 0)) Then
			Return configFileTmp
		ElseIf System.IO.File.Exists(assemblyFileName & ".nlog") Then
			Return assemblyFileName & ".nlog"
		ElseIf System.IO.File.Exists(System.IO.Path.Combine(assemblyPath, "NLog.config")) Then
			Return System.IO.Path.Combine(assemblyPath, "NLog.config")
		ElseIf System.IO.File.Exists(System.IO.Path.Combine(assemblyPath, "NLog.dll.nlog")) Then
			Return System.IO.Path.Combine(assemblyPath, "NLog.dll.nlog")
		ElseIf System.IO.File.Exists(configFileTmp) Then
			Return configFileTmp
		End If
		Return String.Empty
	End Function

	''' <summary>
	''' Hands the interop library the same configuration file that this class resolves.
	''' </summary>
	Public Shared Sub InitQuateTor(ByVal quiet As Boolean, ByVal path As String)
		Interop.QuateTorLib.SetLoggerConfigfile(quiet, path, GetConfigFile())
	End Sub

	Public Shared Sub Log(ByVal level As LogLevel, ByVal message As String)
		Dim nlogLevel As NLog.LogLevel = GetLogLevel(level)

		Try
			Logger.Log(nlogLevel, message)
		Catch
		End Try
	End Sub
	Public Shared Sub Log(ByVal level As LogLevel, ByVal message As String, ByVal exception As Exception)
		Dim nlogLevel As NLog.LogLevel = GetLogLevel(level)

		Try
			' An unknown version is treated like 4.3.11 or newer and uses the overload that takes
			' the exception first.
			If _versionNlog Is Nothing OrElse _versionNlog.CompareTo(New Version("4.3.11")) >= 0 Then
				Logger.Log(nlogLevel, exception, message)
			Else
				Logger.Log(nlogLevel, message, exception)
			End If
		Catch
		End Try
	End Sub
	''' <summary>
	''' Maps one-to-one onto NLog levels; an undefined value falls through to Off.
	''' </summary>
	Private Shared Function GetLogLevel(ByVal level As LogLevel) As NLog.LogLevel
		Dim nlogLevel As NLog.LogLevel = NLog.LogLevel.Off
		Select Case level
			Case LogLevel.Off
				nlogLevel = NLog.LogLevel.Off
				Exit Select
			Case LogLevel.Trace
				nlogLevel = NLog.LogLevel.Trace
				Exit Select
			Case LogLevel.Debug
				nlogLevel = NLog.LogLevel.Debug
				Exit Select
			Case LogLevel.Info
				nlogLevel = NLog.LogLevel.Info
				Exit Select
			Case LogLevel.Warn
				nlogLevel = NLog.LogLevel.Warn
				Exit Select
			Case LogLevel.Error
				nlogLevel = NLog.LogLevel.Error
				Exit Select
			Case LogLevel.Fatal
				nlogLevel = NLog.LogLevel.Fatal
				Exit Select
		End Select
		Return nlogLevel
	End Function
End Class
