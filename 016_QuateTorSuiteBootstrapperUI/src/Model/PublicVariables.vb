' Holds the state shared by the bootstrapper application: Run and the detection handlers fill it
' in, and the view model reads it. This covers the launch settings, the upgrade flag, the bundle
' data, the version and the UI dispatcher. DisplayName, Packages and Configurations have private
' setters, so only this class assigns them.
Imports Microsoft.Tools.WindowsInstallerXml.Bootstrapper
Imports System.Windows.Threading
Imports System.Xml.Linq

Namespace Model
Partial Public Class CustomBootstrapperApplication
    Inherits BootstrapperApplication

    Public Property LaunchDisplay As Display
    Public Property LaunchAction As LaunchAction
    Public Property UpgradeDetected As Boolean

    Private _displayName As String
    Public Property DisplayName As String
        Get
            Return _displayName
        End Get
        Private Set(value As String)
            _displayName = value
        End Set
    End Property

    Private _packages As List(Of IBundleElement)
    Public Property Packages As List(Of IBundleElement)
        Get
            Return _packages
        End Get
        Private Set(value As List(Of IBundleElement))
            _packages = value
        End Set
    End Property

    Private _configurations As Configurations
    Public Property Configurations As Configurations
        Get
            Return _configurations
        End Get
        Private Set(value As Configurations)
            _configurations = value
        End Set
    End Property

    ''' <summary>
    ''' GetInstallFolder sets this to False when the path comes from the engine variable.
    ''' </summary>
    Private _folderWasStored As Boolean
    Public ReadOnly Property FolderWasStored As Boolean
        Get
            Return _folderWasStored
        End Get
    End Property
    Public Property Version As Version
    ''' <summary>
    ''' Run captures this dispatcher, and calling InvokeShutdown on it ends the message loop.
    ''' </summary>
    Public Property BootstrapperDispatcher As Dispatcher
    Private Property ApplicationData As BootstrapperApplicationData

End Class

Partial Public Class MbaPrereqPackage
    Inherits Package

    ''' <summary>
    ''' If the PackageId attribute is missing, Attribute returns Nothing and reading Value throws a
    ''' NullReferenceException.
    ''' </summary>
    Public Sub New(xElement As XElement)
        Id = xElement.Attribute("PackageId").Value
    End Sub

End Class
End Namespace
