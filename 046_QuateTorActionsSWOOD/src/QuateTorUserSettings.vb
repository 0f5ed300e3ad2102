' Stores one string per action type in the user's settings, keyed by "SwoodCenterEditorWindow."
' plus the action's attribute Guid, which GetActionGuid builds for both getter and setter.
Imports SOLROTIA.FrameWork.Common
Imports QuateTor.Interfaces

Public NotInheritable Class QuateTorUserSettings
    Private Const CConfigName As String = "QuateTor.User"
    Private Const CProductName As String = "QuateTor"

    Private Shared _config As Settings = New Settings(Settings.Destination.User, CProductName, CConfigName)

    Shared Sub New()
    End Sub


    Public Shared Property SwoodCenterEditorWindow(ByVal action As Type) As String
        Get
            Return CStr(_config.GetValue(String.Format("SwoodCenterEditorWindow.{0}", GetActionGuid(action)), GetType(String), Nothing))
        End Get
        Set(ByVal value As String)
            _config.SetValue(String.Format("SwoodCenterEditorWindow.{0}", GetActionGuid(action)), value)
        End Set
    End Property

    ''' <summary>
    ''' Liefert die aktuelle Guid einer Aktion.
    ''' </summary>
    ''' <param name="action">Aktion, von der die Guid angefragt werden soll.</param>
    ''' <returns>Ermittelte Guid.</returns>
    Private Shared Function GetActionGuid(ByVal action As Type) As String
        Const emptyGuid As String = ""
        ' Passing False ignores ActionAttribute on base types; only the first one declared on the
        ' type itself counts.
        Dim actionAttribute As ActionAttribute = TryCast(action.GetCustomAttributes(GetType(ActionAttribute), False).FirstOrDefault, ActionAttribute)
        ' Stripping dashes and braces turns "{A1-B2}" into "A1B2", so braced and plain forms of
        ' one Guid share a key.
        If actionAttribute IsNot Nothing Then Return actionAttribute.Guid.Replace("-", "").Replace("{", "").Replace("}", "")
        ' Every action type without ActionAttribute gets this same suffix, so they share one
        ' stored value.
        Return emptyGuid
    End Function

End Class
