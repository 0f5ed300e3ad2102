Imports SOLROTIA.FrameWork.MVVM.ViewModelBase
Imports QuateTor.JobWorks.AppSettings

Namespace ViewModels

    ''' <summary>The general settings page: password and shared settings folder, written back by ApplyChanges.</summary>
    Friend Class SettingsViewModel
        Inherits ViewModel

        ''' <summary>
        ''' The fields are set directly rather than through the setters, so no PropertyChanged is
        ''' raised while the page is being built.
        ''' </summary>
        Public Sub New()
            _Password = CStr(MainSettings.Password)
            _SettingsPath = MainSettings.SettingsPath
            ' This value keeps the folder as it was at opening, while SettingsPath follows edits,
            ' so the two can be compared.
            SettingsPathOriginal = _SettingsPath
        End Sub

        ''' <summary>The shared folder when the page opened.</summary>
        Public ReadOnly Property SettingsPathOriginal As String

        Private _Password As String
        Public Property Password As String
            Get
                Return _Password
            End Get
            Set(value As String)
                ' Raising PropertyChanged lets bound controls show the new value; MainSettings is
                ' not touched until ApplyChanges.
                _Password = value
                OnPropertyChanged(NameOf(Password))
            End Set
        End Property

        Private _SettingsPath As String
        Public Property SettingsPath As String
            Get
                Return _SettingsPath
            End Get
            Set(value As String)
                _SettingsPath = value
                OnPropertyChanged(NameOf(SettingsPath))
            End Set
        End Property

        ''' <summary>
        ''' Both values are copied into MainSettings and then saved together. Edits made on the page
        ''' are lost if this is never called.
        ''' </summary>
        Public Sub ApplyChanges()
            MainSettings.Password = Password
            MainSettings.SettingsPath = SettingsPath
            MainSettings.Save()
        End Sub

    End Class

    ''' <summary>The jobs an event of one kind runs, as shown on the events page.</summary>
    Friend MustInherit Class EventJobsViewModel
        Inherits ViewModel

        Protected ReadOnly Property Subscriber As Events.EventSubscriber

        ''' <summary>
        ''' The subscriber is stored for the derived pages to use.
        ''' </summary>
        Friend Sub New(subscriber As Events.EventSubscriber)
            Me.Subscriber = subscriber
        End Sub

        ''' <summary>
        ''' Each derived page supplies the name of its event and the jobs that event runs.
        ''' </summary>
        Friend MustOverride ReadOnly Property EventName As String
        Friend MustOverride ReadOnly Property JobsToExecute As ObjectModel.ObservableCollection(Of Jobs.JobItem)

    End Class

End Namespace
