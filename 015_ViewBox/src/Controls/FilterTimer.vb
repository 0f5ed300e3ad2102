' Extends System.Timers.Timer with a text box, a FilterValue and its FilterValueChangedEventArgs,
' so whoever handles the timer's Elapsed event can read them from the timer itself.
Namespace Controls
    Friend Class FilterTimer
        Inherits System.Timers.Timer

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(interval As Double)
            MyBase.New(interval)
        End Sub

        Public Property TextBox As System.Windows.Controls.TextBox
        Public Property FilterValue As FilterValue
        Public Property FilterValueChangedEventArgs As FilterValueChangedEventArgs
    End Class
End Namespace
