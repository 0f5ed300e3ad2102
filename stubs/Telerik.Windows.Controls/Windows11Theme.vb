' Stand-in for Telerik UI for WPF's application theme and localization (Telerik.Windows.Controls): the
' theme and the localization manager set by the job server are kept; the stand-in draws no theme.
Namespace Telerik.Windows.Controls

    Public Class Windows11Theme
        Inherits Theme
    End Class

    Public Class Windows11ThemeSizeHelper
        Public Shared ReadOnly Property Helper As New Windows11ThemeSizeHelper
        Public Property IsInCompactMode As Boolean
    End Class

    Partial Public NotInheritable Class StyleManager
        Public Shared Property ApplicationTheme As Theme
    End Class

    ''' <summary>Gives each UI text by key; a key without text of its own gives the key.</summary>
    Public Class LocalizationManager
        Public Shared Property Manager As New LocalizationManager

        Public Overridable Function GetStringOverride(key As String) As String
            Return key
        End Function
    End Class

End Namespace
