' Gives a view a labelled connection kind (parents, child or equal) with two counters. Setting
' either counter re-raises the display name, so the label tracks the counts.
Imports System.ComponentModel
Imports SOLROTIA.FrameWork.MVVM.ViewModelBase

Namespace ViewModels
Public Class ConnectionViewModel
    Inherits ViewModel

    Private ReadOnly _name As String
    Private _count As Integer = 0
    Private _countAbsolute As Integer = 0
    Private _Connection As ConnectionEnum

    ''' <summary>
    ''' A value outside the three handled cases leaves _name as Nothing.
    ''' </summary>
    Public Sub New(connection As ConnectionEnum)
        Select Case connection

            Case ConnectionEnum.Parents
                _name = "Eltern"

            Case ConnectionEnum.Child
                _name = "Kind"

            Case ConnectionEnum.Equal
                _name = "Gleich"
        End Select
        _Connection = connection
        OnPropertyChanged(NameOf(Name))
    End Sub

    Public ReadOnly Property Name As String
        Get
            ' The counts are shown only when an absolute count exists. With the child label, Count
            ' 3 and CountAbsolute 5 give "Kind (3/5)", Count 5 and CountAbsolute 5 give "Kind
            ' (5)", and CountAbsolute 0 gives the bare label.
            If CountAbsolute > 0 Then
                If Count = CountAbsolute Then
                    Return $"{_name} ({Count.ToString})"
                Else
                    Return $"{_name} ({Count.ToString}/{CountAbsolute.ToString})"
                End If
            Else
                Return _name
            End If
        End Get
    End Property

    Public ReadOnly Property Connection As ConnectionEnum
        Get
            Return _Connection
        End Get
    End Property

    Public Property Count As Integer
        Get
            Return _count
        End Get
        Set(value As Integer)
            ' Both counter setters raise the same notifications, because the label depends on both
            ' values.
            _count = value
            OnPropertyChanged("Visible")
            OnPropertyChanged(NameOf(Name))
        End Set
    End Property

    Public Property CountAbsolute As Integer
        Get
            Return _countAbsolute
        End Get
        Set(value As Integer)
            _countAbsolute = value
            OnPropertyChanged("Visible")
            OnPropertyChanged(NameOf(Name))
        End Set
    End Property
End Class
End Namespace
