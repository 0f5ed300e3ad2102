Imports System.Management
Imports System.ServiceProcess

''' <summary>
''' Changes an installed service's start mode and account through the service manager (WMI class
''' Win32_Service).
''' </summary>
Public Class ServiceHelper

    Public Shared Sub ChangeStartMode(svc As ServiceController, mode As ServiceStartMode)
        ' Win32_Service names Automatic "Auto".
        Dim modeName As String = If(mode = ServiceStartMode.Automatic, "Auto", mode.ToString())
        Invoke(svc.ServiceName, "ChangeStartMode", modeName)
    End Sub

    Public Shared Sub ChangeUserCredentials(serviceName As String, user As String, password As String)
        ' Change(DisplayName, PathName, ServiceType, ErrorControl, StartMode, DesktopInteract,
        ' StartName, StartPassword, ...): Nothing leaves a value as it is.
        Invoke(serviceName, "Change", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, user, password)
    End Sub

    Private Shared Sub Invoke(serviceName As String, method As String, ParamArray args As Object())
        Using service As New ManagementObject("\\.\root\cimv2:Win32_Service.Name='" & serviceName & "'")
            Dim result = service.InvokeMethod(method, args)
            If Convert.ToInt32(result) <> 0 Then Throw New InvalidOperationException(String.Format("{0} of service '{1}' returned {2}.", method, serviceName, result))
        End Using
    End Sub

End Class
