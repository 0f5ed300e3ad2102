' Holds the settings shared by all actions, currently the icon picture size, and stores them as
' XML in ViewBoxSettings.ActionsSettings. Initialize loads that XML into the instance, or writes
' the current defaults when nothing is stored yet. Guid, Name and Description satisfy IViewBox
' with fixed values and ignore assignments.
Imports System.ComponentModel

Public Class ActionsSettings
    Implements IViewBox

    Friend Function Initialize() As Boolean

        Dim actions_settings As String = ViewBoxSettings.ActionsSettings
        ' An empty stored value means first use, so the defaults of 20 by 20 are written back
        ' instead of parsed.
        If Not String.IsNullOrEmpty(actions_settings) Then
            XmlUtils.XmlToActionsSettings(actions_settings, Me)
        Else
            Me.SaveToDb()
        End If

        Return True

    End Function

    Private _pictureWidth As Integer = 20

    Public Property PictureWidth As Integer
        Get
            Return _pictureWidth
        End Get
        Set(value As Integer)
            ' Clamps to 8..64, so 4 becomes 8 and 100 becomes 64; PictureSize goes through the
            ' same limits.
            If value < 8 Then value = 8
            If value > 64 Then value = 64
            _pictureWidth = value
        End Set
    End Property

    Private _pictureHeight As Integer = 20

    Public Property PictureHeight As Integer
        Get
            Return _pictureHeight
        End Get
        Set(value As Integer)
            If value < 8 Then value = 8
            If value > 64 Then value = 64
            _pictureHeight = value
        End Set
    End Property

    ''' <summary>
    ''' Marked IgnoreSave because it only combines PictureWidth and PictureHeight, which hold the
    ''' values.
    ''' </summary>
    <IgnoreSave()>
    Public Property PictureSize As Size
        Get
            Return New Size(PictureWidth, PictureHeight)
        End Get
        Set(value As Size)
            PictureWidth = value.Width
            PictureHeight = value.Height
        End Set
    End Property

    Public Property Guid As String Implements IViewBox.Guid
        Get
            Return String.Empty
        End Get
        Set(Value As String)

        End Set
    End Property

    Public Property Name As String Implements IViewBox.Name
        Get
            Return "Funktionen Konfiguration"
        End Get
        Set(Value As String)

        End Set
    End Property

    Public Property Description As String Implements IViewBox.Description
        Get
            Return "Einstellungen für alle Funktionen"
        End Get
        Set(Value As String)

        End Set
    End Property

    <EditorBrowsable(EditorBrowsableState.Never), Browsable(False)>
    Public Function Clone() As IViewBox Implements IViewBox.Clone
        ' Returns Nothing, so callers that clone through IViewBox get no copy of the settings.
        Return Nothing
    End Function

    Public Function SaveToDb() As Boolean

        Dim actions_settings As String = XmlUtils.ActionsSettingsToXml(Me)
        If String.IsNullOrEmpty(actions_settings) Then Return False

        ' Any exception from storing the setting is reported only as False.
        Try
            ViewBoxSettings.ActionsSettings = actions_settings
            Return True
        Catch ex As Exception
            Return False
        End Try

    End Function

End Class
