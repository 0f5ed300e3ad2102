' Stand-in for Telerik.WinControls.Localization.LocalizationProvider(Of T) (Telerik.WinControls): the
' provider of a control's UI strings, exchangeable for another language.
Namespace Telerik.WinControls.Localization

    Public Class LocalizationProvider(Of T As {LocalizationProvider(Of T), New})

        Private Shared _current As T

        ''' <summary>The provider every control of this kind reads its strings from.</summary>
        Public Shared Property CurrentProvider As T
            Get
                If _current Is Nothing Then _current = New T()
                Return _current
            End Get
            Set(value As T)
                _current = value
            End Set
        End Property

        ''' <summary>The string of that id; the id itself when there is none.</summary>
        Public Overridable Function GetLocalizedString(id As String) As String
            Return id
        End Function

    End Class

End Namespace
