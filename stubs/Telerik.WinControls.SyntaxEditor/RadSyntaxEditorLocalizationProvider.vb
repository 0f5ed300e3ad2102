' Stand-in for Telerik.WinControls.UI.Localization.RadSyntaxEditorLocalizationProvider
' (Telerik.WinControls.SyntaxEditor): the English strings of the syntax editor's search panel.
Imports Telerik.WinControls.Localization

Namespace Telerik.WinControls.UI.Localization

    Public Class RadSyntaxEditorLocalizationProvider
        Inherits LocalizationProvider(Of RadSyntaxEditorLocalizationProvider)

        Public Overrides Function GetLocalizedString(id As String) As String
            Select Case id
                Case "FindTextBox" : Return "Find..."
                Case "ReplaceTextBox" : Return "Replace..."
                Case "FindPrevious" : Return "Find previous (Shift + F3)"
                Case "FindNext" : Return "Find next (F3)"
                Case "FindAll" : Return "Find all"
                Case "Replace" : Return "Replace"
                Case "ReplaceAll" : Return "Replace all"
                Case Else : Return MyBase.GetLocalizedString(id)
            End Select
        End Function
    End Class

End Namespace
