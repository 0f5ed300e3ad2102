' Keeps one window layout string per action type in a user-scope settings store. Each entry is
' keyed by the action's Guid, so different action types get separate entries.
Imports System.Reflection
Imports SOLROTIA.FrameWork.Common

Public Class ViewBoxUserSettings

    Private Const CConfigName = "ViewBox.User"
    Private Const CProductName = "ViewBox"
    Private Shared _config As New Settings(Settings.Destination.User, CProductName, CConfigName)

    ''' <summary>
    ''' Set ViewBox Window Layout for editor
    ''' </summary>
    ''' <param name="action">Action Type</param>
    ''' <param name="value">Window Layout String</param>
    Public Shared Property ViewBoxEditorWindow(action As Type) As String
        Get
            ' The key is "ViewBoxEditorWindow." followed by the compact Guid, and Nothing is
            ' passed as the fallback for the lookup.
            Return _config.GetValue($"ViewBoxEditorWindow.{GetActionGuid(action)}", GetType(String), Nothing)
        End Get
        Set(value As String)
            _config.SetValue($"ViewBoxEditorWindow.{GetActionGuid(action)}", value)
        End Set
    End Property

    Private Shared Function GetActionGuid(action As Type) As String
        Dim guid As String = String.Empty

        Dim attributeAction As QuateTor.Interfaces.ActionAttribute = TryCast(action.GetCustomAttributes(GetType(QuateTor.Interfaces.ActionAttribute), False).FirstOrDefault, QuateTor.Interfaces.ActionAttribute)
        If attributeAction IsNot Nothing Then
            ' Dashes and braces are removed, so "{38833703-30FC-4F76-A71B-22E995B10875}" becomes
            ' "3883370330FC4F76A71B22E995B10875". A type without ActionAttribute yields an empty
            ' Guid, so all such types share the key "ViewBoxEditorWindow.".
            guid = attributeAction.Guid.Replace("-", "").Replace("{", "").Replace("}", "")
        Else
            guid = String.Empty
        End If

        Return guid
    End Function

End Class
