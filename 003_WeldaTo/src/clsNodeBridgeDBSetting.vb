' Wraps a clsSetting_Database as an Aga.Controls tree node, passing its Name, Server and Database
' through as read-only text and always showing the database icon. Setting can be replaced after
' construction, and the getters then read from the new object.
Imports Aga.Controls
Imports EPDM.Interop.epdm

Public Class clsNodeBridgeDBSetting
    Inherits Aga.Controls.Tree.Node


    Private moDBSetting As clsSetting_Database

    Public Sub New(ByVal oDBSetting As clsSetting_Database)
        Try
            moDBSetting = oDBSetting
        Catch ex As Exception

        End Try
    End Sub

    Public ReadOnly Property Name As String
        Get
            Return moDBSetting.Name
        End Get
    End Property

    Public ReadOnly Property Server As String
        Get
            Return moDBSetting.Server
        End Get
    End Property

    Public ReadOnly Property Database As String
        Get
            Return moDBSetting.Database
        End Get
    End Property

    Public Property Setting() As clsSetting_Database
        Get
            Return moDBSetting
        End Get
        Set(value As clsSetting_Database)
            moDBSetting = value
        End Set
    End Property

    Public ReadOnly Property Icon As Image
        Get
            Return My.Resources.resIcon.Database
        End Get
    End Property

End Class
