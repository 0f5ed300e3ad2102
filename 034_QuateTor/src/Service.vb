' Windows service host whose OnStart creates a QuateTorServerLib (empty name, flag True) and
' starts its server once, but only if the license is valid. OnStop does nothing.
Imports System.ServiceProcess

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Public Class Service
    Inherits ServiceBase

    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Kept in a field so the library object stays referenced for the life of the service.
    ''' </summary>
    Public jsLib As QuateTorServerLib

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container()
        Me.ServiceName = "SOLROTIA_QuateTor_Server_Service"
    End Sub

    Protected Overrides Sub OnStart(ByVal args() As String)
        ' Dienst starten
        Utils.Log(Interfaces.IRunContext.LogLevel.Info, "Dienst wird gestartet", Nothing)
        ' The license failure is thrown into this same Catch, so it is logged twice and OnStart
        ' still returns normally. The service controller therefore never sees a failed start.
        Try
            jsLib = New QuateTorServerLib(String.Empty, True)
            If jsLib.IsLicenseValid Then
                jsLib.StartServerOnce()
            Else
                Utils.Log(Interfaces.IRunContext.LogLevel.Err, "Invalid license", Nothing)
                Throw New Exception("Invalid license")
            End If
        Catch ex As Exception
            Utils.Log(Interfaces.IRunContext.LogLevel.Err, ex.ToString, Nothing)
        End Try
    End Sub

    Protected Overrides Sub OnStop()
        ' Dienst beenden
    End Sub

End Class
