' Supplies a schedule view with an appointment collection and tracks the slot the user picks.
' Setting SelectedSlot recomputes AddEnabled, which raises a change notification only when its
' value flips.
Imports Telerik.Windows
Imports DPS.FrameWork
Imports DPS.FrameWork.MVVM
Imports Telerik.Windows.Controls.ScheduleView

Namespace JobTimer
    Public Class MyViewModelJobTimer
        Inherits ViewModelBase.ViewModel

        Dim m_appointments As ObjectModel.ObservableCollection(Of Appointment)

        Private Function CreateAppointments() As ObjectModel.ObservableCollection(Of Appointment)
            Dim appointments = New ObjectModel.ObservableCollection(Of Appointment)()

            Return appointments
        End Function

        Public ReadOnly Property Appointments As ObjectModel.ObservableCollection(Of Appointment)
            Get
                ' The collection is built empty on first read, and that same instance is returned
                ' on every later read.
                If m_appointments Is Nothing Then
                    m_appointments = CreateAppointments()
                End If

                Return m_appointments
            End Get
        End Property

        Private _selectedSlot As Slot = Nothing
        Public Property SelectedSlot As Slot
            Get
                Return Me._selectedSlot
            End Get
            Set(ByVal value As Slot)
                Me._selectedSlot = value
                ' Adding is allowed only for a slot that starts and ends on the same calendar
                ' date. A slot from 10:00 to 11:00 gives a day difference of 0 and enables it. A
                ' slot from 22:00 to 02:00, or one ending exactly at the next midnight, gives 1
                ' and disables it. A Nothing slot also disables it.
                Me.AddEnabled = (value IsNot Nothing AndAlso DateDiff(DateInterval.Day, value.Start.Date, value.End.Date) = 0)
            End Set
        End Property

        Private _addEnabled As Boolean = False
        Public Property AddEnabled As Boolean
            Get
                Return Me._addEnabled
            End Get
            Set(ByVal value As Boolean)
                If value <> Me._addEnabled Then
                    Me._addEnabled = value
                    Me.OnPropertyChanged("AddEnabled")
                End If
            End Set
        End Property


    End Class
End Namespace
