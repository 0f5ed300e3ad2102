' Stand-in for Telerik UI for WPF's theming (Telerik.Windows.Controls): a theme set on an element
' is kept in an attached property; the stand-in draws no theme of its own.
Imports System.Windows

<Assembly: Markup.XmlnsDefinition("http://schemas.telerik.com/2008/xaml/presentation", "Telerik.Windows.Controls")>

Namespace Telerik.Windows.Controls

    Public Class Theme
    End Class

    Public Class Office2019Theme
        Inherits Theme
    End Class

    Public NotInheritable Class StyleManager
        Public Shared ReadOnly ThemeProperty As DependencyProperty = DependencyProperty.RegisterAttached("Theme", GetType(Theme), GetType(StyleManager))

        Public Shared Sub SetTheme(element As DependencyObject, value As Theme)
            element.SetValue(ThemeProperty, value)
        End Sub
    End Class

End Namespace
