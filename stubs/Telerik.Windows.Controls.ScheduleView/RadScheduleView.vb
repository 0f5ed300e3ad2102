' Stand-in for Telerik UI for WPF's schedule view (Telerik.Windows.Controls.RadScheduleView and
' Telerik.Windows.Controls.ScheduleView): a control keeping its appointments in AppointmentsSource;
' CreateNew starts an appointment, Commit adds it and raises AppointmentCreated. It draws nothing.
Imports System.Collections.ObjectModel

<Assembly: System.Windows.Markup.XmlnsDefinition("http://schemas.telerik.com/2008/xaml/presentation", "Telerik.Windows.Controls")>

Namespace Telerik.Windows.Controls

    Public Class ViewDefinitionBase
    End Class

    Public Class WeekViewDefinition
        Inherits ViewDefinitionBase
    End Class

    Public Enum AppointmentViewMode
        Edit
        [ReadOnly]
    End Enum

    Public Class AppointmentDialogViewModel
        Public Property ViewMode As AppointmentViewMode
    End Class

    Public Class ShowDialogEventArgs
        Inherits EventArgs
        Public Property DialogViewModel As Object
        Public Property Cancel As Boolean
    End Class

    Public Class AppointmentCreatedEventArgs
        Inherits EventArgs
        Public Property CreatedAppointment As ScheduleView.IAppointment
    End Class

    Public Class AppointmentEditedEventArgs
        Inherits EventArgs
        Public Property Appointment As ScheduleView.IAppointment
    End Class

    Public Class RadScheduleView
        Inherits System.Windows.Controls.Control

        Private _new As ScheduleView.IAppointment

        Public Property AppointmentsSource As IEnumerable = New ScheduleView.ObservableAppointmentCollection
        Public ReadOnly Property ViewDefinitions As New ObservableCollection(Of ViewDefinitionBase)
        Public Property SelectedSlot As ScheduleView.Slot

        Public Event AppointmentCreated As EventHandler(Of AppointmentCreatedEventArgs)
        ''' <summary>
        ''' This stub never raises AppointmentEdited or ShowDialog; Telerik's schedule view raises
        ''' them after an appointment is edited and before it opens one of its dialogs.
        ''' </summary>
        Public Event AppointmentEdited As EventHandler(Of AppointmentEditedEventArgs)
        Public Event ShowDialog As EventHandler(Of ShowDialogEventArgs)

        Public Function CreateNew() As ScheduleView.IAppointment
            _new = New ScheduleView.Appointment
            Return _new
        End Function

        Public Sub Commit()
            If _new Is Nothing Then Return
            CType(AppointmentsSource, IList).Add(_new)
            RaiseEvent AppointmentCreated(Me, New AppointmentCreatedEventArgs With {.CreatedAppointment = _new})
            _new = Nothing
        End Sub

        Public Function Remove(item As ScheduleView.IAppointment) As Boolean
            Dim list = CType(AppointmentsSource, IList)
            Dim found = list.Contains(item)
            list.Remove(item)
            Return found
        End Function
    End Class

End Namespace

Namespace Telerik.Windows.Controls.ScheduleView

    Public Interface IAppointment
        Property Start As Date
        Property [End] As Date
        Property Subject As String
    End Interface

    Public Class Appointment
        Implements IAppointment
        Public Property Start As Date Implements IAppointment.Start
        Public Property [End] As Date Implements IAppointment.End
        Public Property Subject As String Implements IAppointment.Subject
    End Class

    Public Class ObservableAppointmentCollection
        Inherits ObservableCollection(Of IAppointment)
    End Class

    Public Class Slot
        Public Property Start As Date
        Public Property [End] As Date
    End Class

    Public Class ScheduleViewLocalizationManager
        Inherits LocalizationManager
    End Class

End Namespace
