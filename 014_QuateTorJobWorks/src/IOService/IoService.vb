' Supplies file dialogs and message boxes behind the framework's IMessageService and IFileService.
' When built from a SolidWorks application, it wraps the main frame's window handle in a
' NativeWindow and passes it as owner to every message box; the parameterless constructor leaves
' that owner Nothing. OpenFile and SaveFile return the chosen path, or an empty string on cancel.
' When the open filter equals the localized image filter, a FileOk handler shows a bitmap quality
' warning that can cancel the choice. The SendMessage overloads rely on VB converting the
' framework enums to and from the Windows Forms enums by numeric value.
Imports System.ComponentModel
Imports System.IO
Imports System.Runtime.InteropServices.WindowsRuntime
Imports System.Windows
Imports SOLROTIA.FrameWork.MVVM.IOService
Imports Microsoft.Win32
Imports SolidWorks.Interop.sldworks

Namespace IOService
''' <inheritdoc />
''' <summary>
''' Provides several methods to open and save files as well as message boxes.
''' </summary>
Public Class IoService
    Implements IMessageService, IFileService

    ''' <summary>
    ''' Stays Nothing when the parameterless constructor is used.
    ''' </summary>
    Private _OwnerWin As Forms.NativeWindow = Nothing
    Private ReadOnly Property OwnerWin As Forms.NativeWindow
        Get
            Return _OwnerWin
        End Get
    End Property

    Public Sub New(swApp As ISldWorks)
        Dim pFrame As IFrame = swApp.Frame
        _OwnerWin = New Forms.NativeWindow
        ' GetHWnd gives the frame handle as an integer. AssignHandle attaches the NativeWindow to
        ' that existing window without creating a new one, so it can act as the IWin32Window
        ' owner.
        OwnerWin.AssignHandle(New IntPtr(pFrame.GetHWnd))
    End Sub

    Public Sub New()

    End Sub
    Public Function OpenFile(title As String, defaultDirectory As String, Optional filter As String = "All files (*.*)|*.*") As String Implements IFileService.OpenFile

        Dim openFileDialog = New OpenFileDialog With {
            .Multiselect = False,
            .CheckFileExists = True,
            .CheckPathExists = True,
            .Title = title,
            .Filter = filter
            }
        ' In VB, Nothing compares equal to "", so both a Nothing and an empty directory fall back
        ' to My Documents.
        If defaultDirectory <> "" Then
            openFileDialog.InitialDirectory = defaultDirectory
        Else
            openFileDialog.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
        End If
        ' The warning is hooked only when the caller passed the localized image filter itself,
        ' compared case-insensitively.
        If filter.Equals(My.Resources.Language.JobWorks_FileFilterImages, StringComparison.InvariantCultureIgnoreCase) Then
            AddHandler openFileDialog.FileOk, AddressOf FileDialog_FileOk
        End If
        Dim RetVal = ""
        ' ShowDialog returns a nullable Boolean; cancel or close gives False, which leaves the
        ' empty result.
        If openFileDialog.ShowDialog Then
            RetVal = openFileDialog.FileName
        End If
        ' Uses the same test as the hook above, so AddHandler and RemoveHandler stay paired.
        If filter.Equals(My.Resources.Language.JobWorks_FileFilterImages, StringComparison.InvariantCultureIgnoreCase) Then
            RemoveHandler openFileDialog.FileOk, AddressOf FileDialog_FileOk
        End If
        Return RetVal
    End Function

    ''' <summary>
    ''' Runs when the user confirms a file; setting e.Cancel keeps the dialog open so another file
    ''' can be picked.
    ''' </summary>
    Private Sub FileDialog_FileOk(sender As Object, e As CancelEventArgs)
        Dim dlg = DirectCast(sender, FileDialog)
        Dim fullFilename = New FileInfo(dlg.FileName)
        ' Files ending in .svg, in any letter case, pass without the warning.
        If (fullFilename.Extension.Equals(".svg", StringComparison.InvariantCultureIgnoreCase)) Then
            Return
        End If

        ' Cancel is the default button, so only an explicit OK accepts the file. The box is owned
        ' by OwnerWin like every other message.
        If SendMessage(My.Resources.Language.JobWorks_BitmapQualityWarning, dlg.Title, MessageReaction.OKCancel, MessageType.Exclamation, MessageResult.Cancel) = MessageResult.Cancel Then
            e.Cancel = True
        End If
    End Sub

    Public Function SaveFile(title As String, filename As String, extension As String, Optional filter As String = "All files (*.*)|*.*") As String Implements IFileService.SaveFile
        ' AddExtension appends DefaultExt when the typed name has none. Unlike OpenFile, this
        ' dialog always starts in My Documents.
        Dim saveFileDialog = New SaveFileDialog With {
            .AddExtension = True,
            .DefaultExt = extension,
            .FileName = filename,
            .Title = title,
            .Filter = filter,
            .InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments),
            .ValidateNames = True
            }
        Dim RetVal = ""
        If saveFileDialog.ShowDialog Then
            RetVal = saveFileDialog.FileName
        End If
        Return RetVal
    End Function


    Public Function SendMessage(message As String) As MessageResult Implements IMessageService.SendMessage
        Return Forms.MessageBox.Show(OwnerWin, message)
    End Function

    Public Function SendMessage(message As String, title As String) As MessageResult Implements IMessageService.SendMessage
        Return Forms.MessageBox.Show(OwnerWin, message, title)
    End Function

    Public Function SendMessage(message As String, title As String, possibleReactions As MessageReaction) As MessageResult Implements IMessageService.SendMessage
        Return Forms.MessageBox.Show(OwnerWin, message, title, possibleReactions)
    End Function

    Public Function SendMessage(message As String, title As String, possibleReactions As MessageReaction, messageType As MessageType) As MessageResult Implements IMessageService.SendMessage
        Return Forms.MessageBox.Show(OwnerWin, message, title, possibleReactions, messageType)
    End Function

    Public Function SendMessage(message As String, title As String, possibleReactions As MessageReaction, messageType As MessageType, defaultResult As MessageResult) As MessageResult Implements IMessageService.SendMessage
        Return Forms.MessageBox.Show(OwnerWin, message, title, possibleReactions, messageType, ToDefaultButton(possibleReactions, defaultResult))
    End Function

    ''' <summary>
    ''' Finds where defaultResult sits among the buttons that possibleReactions shows and returns
    ''' that position as the default button. For example, YesNoCancel with No gives index 1, so
    ''' Button2.
    ''' </summary>
    Private Shared Function ToDefaultButton(possibleReactions As MessageReaction, defaultResult As MessageResult) As Forms.MessageBoxDefaultButton
        Dim results As Forms.DialogResult()
        Select Case CType(possibleReactions, Forms.MessageBoxButtons)
            Case Forms.MessageBoxButtons.OKCancel
                results = {Forms.DialogResult.OK, Forms.DialogResult.Cancel}
            Case Forms.MessageBoxButtons.AbortRetryIgnore
                results = {Forms.DialogResult.Abort, Forms.DialogResult.Retry, Forms.DialogResult.Ignore}
            Case Forms.MessageBoxButtons.YesNoCancel
                results = {Forms.DialogResult.Yes, Forms.DialogResult.No, Forms.DialogResult.Cancel}
            Case Forms.MessageBoxButtons.YesNo
                results = {Forms.DialogResult.Yes, Forms.DialogResult.No}
            Case Forms.MessageBoxButtons.RetryCancel
                results = {Forms.DialogResult.Retry, Forms.DialogResult.Cancel}
            ' OK alone, and any button set not listed above, always defaults to the first button.
            Case Else
                Return Forms.MessageBoxDefaultButton.Button1
        End Select
        ' IndexOf returns -1 when defaultResult is not among the shown buttons, for example Retry
        ' with YesNo; that case falls through to Button1.
        Dim index = Array.IndexOf(results, CType(defaultResult, Forms.DialogResult))
        If index = 2 Then Return Forms.MessageBoxDefaultButton.Button3
        If index = 1 Then Return Forms.MessageBoxDefaultButton.Button2
        Return Forms.MessageBoxDefaultButton.Button1
    End Function

    ''' <summary>
    ''' Same as the previous overload, with messageOption also passed through as MessageBoxOptions.
    ''' </summary>
    Public Function SendMessage(message As String, title As String, possibleReactions As MessageReaction, messageType As MessageType, defaultResult As MessageResult, messageOption As MessageOption) As MessageResult Implements IMessageService.SendMessage
        Return Forms.MessageBox.Show(OwnerWin, message, title, possibleReactions, messageType, ToDefaultButton(possibleReactions, defaultResult), messageOption)
    End Function
End Class
End Namespace
