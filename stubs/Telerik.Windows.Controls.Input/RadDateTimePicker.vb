' Stand-in for Telerik UI for WPF's date and time picker (Telerik.Windows.Controls.RadDateTimePicker):
' a control holding the chosen date and time.
<Assembly: System.Windows.Markup.XmlnsDefinition("http://schemas.telerik.com/2008/xaml/presentation", "Telerik.Windows.Controls")>

Namespace Telerik.Windows.Controls

    Public Class RadDateTimePicker
        Inherits System.Windows.Controls.Control

        Public Property SelectedValue As Date?
    End Class

End Namespace
