' Edits the schedule of a QuateTorTimer job in one of two modes: a time slot (start time,
' interval, repeat kind, machine and parameter) or a weekly plan of appointments in a Telerik
' ScheduleView. ShowMyJob fills the controls from a job and picks the mode by whether its DayList
' is empty. QuateTorTimerSave writes the controls back and clears DayList in time-slot mode, so
' the same test picks the right mode on reload. Weekly slots are stored as a weekday plus start
' and end, and are placed on the current Monday-to-Sunday week when shown. Two checkboxes act as
' the mode switch through their paired Checked and Unchecked handlers.
Imports QuateTor.JobTimer
Imports Telerik.Windows.Controls
Imports Telerik.Windows.Controls.ScheduleView
Imports System.ComponentModel


Partial Public Class JobTimeplaner
    ''' <summary>
    ''' Holds the job last passed to ShowMyJob.
    ''' </summary>
    Private _Jobtimer As QuateTorTimer
    Public Sub New()
        InitializeComponent()

    End Sub

    Private Sub UserControl_Initialized(sender As Object, e As EventArgs)
        'Language

        CheckBoxTimeSlot.Content = My.Resources.Language.JobTimer_CheckboxTimeSlot
        CheckBoxTimeplanner.Content = My.Resources.Language.JobTimer_CheckBoxTimplanner
        labelStartam.Content = My.Resources.Language.JobTimer_labelStartam
        labelWiederholen.Content = My.Resources.Language.JobTimer_labelWiederholen
        LabelMaschine.Content = My.Resources.Language.JobTimer_labelMaschine
        LabelParamtter.Content = My.Resources.Language.JobTimer_LabelParameter
        cbiNever.Content = My.Resources.Language.JobTimer_cbiNever
        cbiDaily.Content = My.Resources.Language.JobTimer_cbiDaily
        cbiHourly.Content = My.Resources.Language.JobTimer_cbiHourly
        cbiMinutely.Content = My.Resources.Language.JobTimer_cbiMinutely

        btnNewAppointment.ToolTip = My.Resources.Language.JobTimer_btnNewAppointmentToolTip

        'Initialize

        CheckBoxTimeSlot.IsChecked = True
        CheckBoxTimeplanner.IsChecked = False

        ' Manager is a static property, so this override applies to every Telerik ScheduleView in
        ' the process, not just this control.
        LocalizationManager.Manager = New CustomLocalizationManager()

    End Sub
    Public Class CustomLocalizationManager
        Inherits ScheduleView.ScheduleViewLocalizationManager

        ''' <summary>
        ''' Replaces only the title and question of the delete-appointment confirmation; every other
        ''' key falls back to the base strings.
        ''' </summary>
        Public Overrides Function GetStringOverride(key As String) As String
            Select Case key
                Case "DeleteItem"
                    Return My.Resources.Language.JobTimer_Msg_DeleteTimeSpanTitle
                Case "DeleteItemQuestion"
                    Return My.Resources.Language.JobTimer_Msg_DeleteTimeSpanQuestion
                Case Else
                    Return MyBase.GetStringOverride(key)
            End Select
        End Function
    End Class

    Public Sub ShowMyJob(myJob As QuateTorTimer)
        _Jobtimer = myJob
        ' Zeitspanne oder Zeitplanung
        If myJob.DayList.Count = 0 Then
            'Zeitspanne
            CheckBoxTimeSlot.IsChecked = True
            'Startzeit
            radDateTimePicker.SelectedValue = myJob.Starttime
            txtEvery.Text = myJob.Every
            cbxRepeat.SelectedIndex = myJob.Repeat

            txtmachine.Text = myJob.Machine
            txtparameter.Text = myJob.Parameter


        Else
            'Zeitplannung
            CheckBoxTimeplanner.IsChecked = True

            ' ToList copies the appointments first, because removing items from the source while
            ' enumerating it directly would break the loop.
            For Each item As ScheduleView.Appointment In myscheduleview.AppointmentsSource.Cast(Of ScheduleView.Appointment)().ToList()

                myscheduleview.Remove(item)

            Next
            For Each timeframe As StartEnd In myJob.DayList

                Call ConvertStartEndToDateAndSetAppointment(timeframe)

            Next
        End If

    End Sub

    Private Sub ConvertStartEndToDateAndSetAppointment(myStartEnd As StartEnd)


        Dim Act As Date = Date.Now
        Dim DateTimeStart As New Date(1, 1, 1, 0, 0, 0)
        Dim DateTimeEnd As New Date(1, 1, 1, 0, 0, 0)
        ' Weekday with Monday first returns 1 for Monday through 7 for Sunday, so stepping back
        ' i-1 days reaches this week's Monday. On a Thursday i is 4, and d is three days earlier.
        ' Each case adds its day offset and keeps only the time of day from the stored start and
        ' end. A weekday that matches no case leaves both values at midnight on 1 Jan 0001.
        Dim i As Integer = Weekday(Act, FirstDayOfWeek.Monday)
        Dim d As Date = Act.AddDays(-i + 1) ' Monday
        Select Case myStartEnd.Weekday
            Case QuateTor.JobTimer.StartEnd.DayEnum.Mo
                DateTimeStart = d.Date + myStartEnd.StartTime.TimeOfDay
                DateTimeEnd = d.Date + myStartEnd.EndTime.TimeOfDay
            Case QuateTor.JobTimer.StartEnd.DayEnum.Tu
                d = d.AddDays(1)
                DateTimeStart = d.Date + myStartEnd.StartTime.TimeOfDay
                DateTimeEnd = d.Date + myStartEnd.EndTime.TimeOfDay
            Case QuateTor.JobTimer.StartEnd.DayEnum.We
                d = d.AddDays(2)
                DateTimeStart = d.Date + myStartEnd.StartTime.TimeOfDay
                DateTimeEnd = d.Date + myStartEnd.EndTime.TimeOfDay
            Case QuateTor.JobTimer.StartEnd.DayEnum.Th
                d = d.AddDays(3)
                DateTimeStart = d.Date + myStartEnd.StartTime.TimeOfDay
                DateTimeEnd = d.Date + myStartEnd.EndTime.TimeOfDay
            Case QuateTor.JobTimer.StartEnd.DayEnum.Fr
                d = d.AddDays(4)
                DateTimeStart = d.Date + myStartEnd.StartTime.TimeOfDay
                DateTimeEnd = d.Date + myStartEnd.EndTime.TimeOfDay
            Case QuateTor.JobTimer.StartEnd.DayEnum.Sa
                d = d.AddDays(5)
                DateTimeStart = d.Date + myStartEnd.StartTime.TimeOfDay
                DateTimeEnd = d.Date + myStartEnd.EndTime.TimeOfDay
            Case QuateTor.JobTimer.StartEnd.DayEnum.So
                d = d.AddDays(6)
                DateTimeStart = d.Date + myStartEnd.StartTime.TimeOfDay
                DateTimeEnd = d.Date + myStartEnd.EndTime.TimeOfDay
        End Select

        ' CreateNew begins a new appointment that Commit adds to the view, so Start and End must
        ' be set between these two calls.
        Dim appointment As IAppointment = Me.myscheduleview.CreateNew()
        appointment.Start = DateTimeStart
        appointment.End = DateTimeEnd
        Me.myscheduleview.Commit()

    End Sub

    Private Function ConvertAppointmentToDateandStartEnd(DateTimeStart As Date, DateTimeEnd As Date) As StartEnd

        Dim myStartEnd As StartEnd = Nothing

        Dim Act As Date = Date.Now
        ' Only the weekday of the start becomes the day. The full start and end dates are stored
        ' unchanged, and ShowMyJob later reads only their time of day.
        Dim i As Integer = Weekday(DateTimeStart, FirstDayOfWeek.Monday)
        Select Case i
            Case 1
                myStartEnd = New StartEnd(QuateTor.JobTimer.StartEnd.DayEnum.Mo, DateTimeStart, DateTimeEnd)
            Case 2
                myStartEnd = New StartEnd(QuateTor.JobTimer.StartEnd.DayEnum.Tu, DateTimeStart, DateTimeEnd)
            Case 3
                myStartEnd = New StartEnd(QuateTor.JobTimer.StartEnd.DayEnum.We, DateTimeStart, DateTimeEnd)
            Case 4
                myStartEnd = New StartEnd(QuateTor.JobTimer.StartEnd.DayEnum.Th, DateTimeStart, DateTimeEnd)
            Case 5
                myStartEnd = New StartEnd(QuateTor.JobTimer.StartEnd.DayEnum.Fr, DateTimeStart, DateTimeEnd)
            Case 6
                myStartEnd = New StartEnd(QuateTor.JobTimer.StartEnd.DayEnum.Sa, DateTimeStart, DateTimeEnd)
            Case 7
                myStartEnd = New StartEnd(QuateTor.JobTimer.StartEnd.DayEnum.So, DateTimeStart, DateTimeEnd)
        End Select

        Return myStartEnd
    End Function
    Public Function QuateTorTimerSave(myJob As QuateTorTimer) As QuateTorTimer
        Dim counterStartEnd As Integer = 0
        ' IsChecked is a nullable Boolean, so an unchecked or indeterminate box falls through to
        ' the planner branch.
        If CheckBoxTimeSlot.IsChecked = True Then
            myJob.DayList.Clear()
            'Startzeit
            If radDateTimePicker.SelectedValue Is Nothing Then radDateTimePicker.SelectedValue = Date.Now
            myJob.Starttime = radDateTimePicker.SelectedValue
            ' An empty interval is saved as 0.
            If txtEvery.Text = "" Then txtEvery.Text = 0
            myJob.Every = txtEvery.Text
            ' The raw index is stored, and ShowMyJob restores it by index, so the order of
            ' cbxRepeat's items defines what each stored value means.
            myJob.Repeat = cbxRepeat.SelectedIndex
            myJob.Machine = txtmachine.Text
            myJob.Parameter = txtparameter.Text

        Else
            myJob.DayList.Clear()
            'Zeitplannung
            For Each appointment As Appointment In Me.myscheduleview.AppointmentsSource

                counterStartEnd += 1
                myJob.DayList.Add(ConvertAppointmentToDateandStartEnd(appointment.Start, appointment.End))

            Next
            ' A plan with no slots gets a slot from now of up to one hour, ending the same day. This keeps DayList non-empty, so
            ' the job reopens in planner mode rather than falling back to time-span mode.
            If counterStartEnd = 0 Then
                Dim nowTime As Date = Date.Now
                Dim endTime As Date = nowTime + (New TimeSpan(1, 0, 0))
                ' At 23:30, one hour later is 00:30 on the next day. The end is then clamped to
                ' the last tick of today, giving a slot from 23:30 to just before midnight.
                If endTime.Date <> nowTime.Date Then endTime = nowTime.Date.AddDays(1).AddTicks(-1)
                myJob.DayList.Add(ConvertAppointmentToDateandStartEnd(nowTime, endTime))
            End If

        End If

        Return myJob

    End Function
    Private Sub CheckBoxTimeSlot_Checked(sender As Object, e As RoutedEventArgs) Handles CheckBoxTimeSlot.Checked
        ' Unchecking the planner box runs its Unchecked handler, which hides the new-appointment
        ' button. Setting a box to the value it already has raises no event, so the two handlers
        ' never loop.
        CheckBoxTimeplanner.IsChecked = False
        tbControl.SelectedItem = TabItemZeitSlot
    End Sub

    Private Sub CheckBoxTimeSlot_Unchecked(sender As Object, e As RoutedEventArgs) Handles CheckBoxTimeSlot.Unchecked
        ' The planner box's Checked handler then selects the planner tab and shows the button.
        CheckBoxTimeplanner.IsChecked = True
    End Sub

    Private Sub CheckBoxTimeplanner_Unchecked(sender As Object, e As RoutedEventArgs) Handles CheckBoxTimeplanner.Unchecked
        ' Re-checking the time-slot box lets its Checked handler select the time-slot tab.
        CheckBoxTimeSlot.IsChecked = True
        btnNewAppointment.Visibility = Visibility.Hidden
    End Sub

    Private Sub CheckBoxTimeplanner_Checked(sender As Object, e As RoutedEventArgs) Handles CheckBoxTimeplanner.Checked
        CheckBoxTimeSlot.IsChecked = False
        tbControl.SelectedItem = TabItemZeitplannung
        btnNewAppointment.Visibility = Visibility.Visible
    End Sub

    ''' <summary>
    ''' An appointment is created only when the selected slot starts and ends on the same calendar
    ''' date. A slot that ends exactly at the next midnight has a later End date, so it is ignored.
    ''' </summary>
    Private Sub btnNewAppointment_Click(sender As Object, e As RoutedEventArgs) Handles btnNewAppointment.Click
        Dim selSlot As Slot = myscheduleview.SelectedSlot
        If Not selSlot Is Nothing Then
            Dim day As Long = DateDiff(DateInterval.Day, selSlot.Start.Date, selSlot.[End].Date)
            If day = 0 Then
                Dim appointment As IAppointment = Me.myscheduleview.CreateNew()
                appointment.Start = selSlot.Start
                appointment.[End] = selSlot.[End]
                ' Clearing the selection after creation means a second click does not add a
                ' duplicate of the same slot.
                Me.myscheduleview.SelectedSlot = Nothing
                Me.myscheduleview.Commit()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Suppresses the appointment dialog when it would open read-only, and lets every other dialog
    ''' show.
    ''' </summary>
    Private Sub myscheduleview_ShowDialog(ByVal sender As Object, ByVal e As ShowDialogEventArgs) Handles myscheduleview.ShowDialog
        If TypeOf e.DialogViewModel Is AppointmentDialogViewModel Then
            Dim dialogViewModel As AppointmentDialogViewModel = CType(e.DialogViewModel, AppointmentDialogViewModel)
            If dialogViewModel.ViewMode = AppointmentViewMode.[ReadOnly] Then
                e.Cancel = True
                Return
            End If
        End If
    End Sub

    Private Sub myscheduleview_AppointmentCreated(ByVal sender As Object, ByVal e As AppointmentCreatedEventArgs)
        ' Labels the appointment with its own time range, for example "08:00-12:30".
        e.CreatedAppointment.Subject = [String].Format("{0:HH:mm}-{1:HH:mm}", e.CreatedAppointment.Start, e.CreatedAppointment.[End])
    End Sub

    Private Sub myscheduleview_AppointmentEdited(ByVal sender As Object, ByVal e As AppointmentEditedEventArgs)
        ' Keeps the label in step with the times after a move or resize.
        e.Appointment.Subject = [String].Format("{0:HH:mm}-{1:HH:mm}", e.Appointment.Start, e.Appointment.[End])
    End Sub
End Class
