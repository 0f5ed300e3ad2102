' Stand-in for Telerik UI for WPF's busy indicator (Telerik.Windows.Controls.RadBusyIndicator), so that
' the ViewBox viewer compiles: shows its content; IsBusy and BusyContent are kept as given.
Namespace Telerik.Windows.Controls

    Public Class RadBusyIndicator
        Inherits System.Windows.Controls.ContentControl
        Public Property IsBusy As Boolean
        Public Property BusyContent As Object
    End Class

End Namespace
