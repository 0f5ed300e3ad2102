' Wraps one action item for binding. It exposes the action's name and picture, a picture size
' taken from shared action settings, and a command built once from the action and the calling
' area.
Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Input
Imports SOLROTIA.FrameWork.MVVM.ViewModelBase
Imports ViewBox.Commands
Imports ViewBox.ViewModels

Namespace ViewModels

Public Class ActionViewModel
    Inherits ViewModel(Of ActionItem)

    Private ReadOnly _actionCommand As ICommand

    Public Sub New(model As ActionItem, area As ActionInformation.CallingEnum)
        MyBase.New(model)
        ' The command is created once here, so later changes to the model's action do not replace
        ' it.
        _actionCommand = New ActionCommand(model.Action, area)
    End Sub

    Public ReadOnly Property ActionCommand As ICommand
        Get
            Return _actionCommand
        End Get
    End Property

    Public Property Name As String
        Get
            Return Model.Action.Name
        End Get
        Set(value As String)
            ' Writes through to the shared action object, then raises the notification for the
            ' bound view.
            Model.Action.Name = value
            OnPropertyChanged(NameOf(Name))
        End Set
    End Property

    Public ReadOnly Property Picture As Bitmap
        Get
            Return Model.Action.Picture
        End Get
    End Property

    Public ReadOnly Property Size As Size
        Get
            Return ActionList.ActionsSettings.PictureSize
        End Get
    End Property

End Class

End Namespace
