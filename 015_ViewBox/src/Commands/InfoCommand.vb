Imports System.Windows.Input
Imports ViewBox.IOService

Namespace Commands
''' <summary>
''' Shows the about dialog through the injected service, choosing the description text from the
''' license mode each time it runs.
''' </summary>
Public Class InfoCommand
  Implements ICommand
  ''' <summary>
  ''' This service displays the dialog; this class only assembles the arguments.
  ''' </summary>
  Private ReadOnly _ioService As IIoService

  Public Sub New(ioService As IIoService)
    _ioService = ioService
  End Sub

  Public Sub Execute(parameter As Object) Implements ICommand.Execute
    ' A full license shows the assembly description; any other mode replaces it with the
    ' test-license text.
    If ViewBoxSettings.LicenseMode = ViewBoxSettings.LicenseModeEnum.Full Then
      _ioService.ShowAbout(My.Application.Info.Title,
                           My.Application.Info.Description,
                           My.Application.Info.Version.ToString,
                           My.Application.Info.Copyright,
                           My.Application.Info.ProductName,
                           My.Application.Info.Trademark, Nothing)
    Else
      ' The test-class count is turned into a string and substituted into the localized format
      ' string's placeholder.
      _ioService.ShowAbout(My.Application.Info.Title,
                           String.Format(My.Resources.Language.Msg_TestlizenzDescription,
                                         ViewBoxSettings.LicenseTestClassCount.ToString()),
                           My.Application.Info.Version.ToString,
                           My.Application.Info.Copyright,
                           My.Application.Info.ProductName,
                           My.Application.Info.Trademark, Nothing)
    End If
  End Sub

  Public Event CanExecuteChanged As EventHandler Implements ICommand.CanExecuteChanged

  ''' <summary>
  ''' The license mode is checked inside Execute rather than here, so the command is always enabled.
  ''' </summary>
  Public Function CanExecute(parameter As Object) As Boolean Implements ICommand.CanExecute
    Return True
  End Function
End Class
End Namespace
