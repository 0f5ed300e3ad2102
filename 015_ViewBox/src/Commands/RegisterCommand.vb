Imports System.Windows.Input
Imports ViewBox.IOService

Namespace Commands
''' <summary>
''' Registers the full or the test licence of this computer; an accepted key is saved and the
''' program restarts.
''' </summary>
Public Class RegisterCommand
  Implements ICommand

  Private ReadOnly _ioService As IIoService
  Private ReadOnly _isTest As Boolean

  Public Sub New(ioService As IIoService, isTest As Boolean)
    _ioService = ioService
    _isTest = isTest
  End Sub

  Public Sub Execute(parameter As Object) Implements ICommand.Execute
    ' The application id and the test flag both follow _isTest; the key is derived from this
    ' computer and the licence stored so far is passed in.
    Dim license As New SOLROTIA.FrameWork.Common.License(If(_isTest, ViewBoxSettings.ApplicationIdTest, ViewBoxSettings.ApplicationIdFull),
                                                         SOLROTIA.FrameWork.Common.License.GetKey1ForComputer(True), ViewBoxSettings.License, _isTest)
    ' When Register returns False nothing is stored and the program keeps running.
    If _ioService.Register(license) Then
      ' The serial is saved before the restart so the new process finds it in the settings.
      ViewBoxSettings.License = license.Sn
      ViewBoxSettings.Save()
      MsgBox(My.Resources.Language.Msg_Restart, MsgBoxStyle.Information, My.Resources.Language.Global_Title)
      ' The new process starts from the main assembly's location after the message box is closed;
      ' only then is this one shut down.
      Process.Start(System.Windows.Application.ResourceAssembly.Location)
      System.Windows.Application.Current.Shutdown()
    End If
  End Sub

  Public Event CanExecuteChanged As EventHandler Implements ICommand.CanExecuteChanged

  Public Function CanExecute(parameter As Object) As Boolean Implements ICommand.CanExecute
    ' Always enabled; CanExecuteChanged is never raised.
    Return True
  End Function
End Class
End Namespace
