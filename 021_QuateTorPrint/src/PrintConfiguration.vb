''' <summary>
''' Serves as the root of the print setup, holding the formats, output groups, groups and users that
''' OutputGroup and User instances reference directly. Load and Save delegate to XmlUtils and set
''' File only when the call succeeds, so File keeps the last path that worked. The GUID lookups
''' compare case-insensitively and return Nothing for a null, empty or unknown GUID.
''' </summary>
Public Class PrintConfiguration
    Public File As String = ""
    Public ReadOnly InputFormats As New List(Of InputFormat)
    Public ReadOnly OutputFormats As New List(Of OutputFormat)
    Public ReadOnly OutputGroups As New List(Of OutputGroup)
    Public ReadOnly Groups As New List(Of Group)
    Public ReadOnly Users As New List(Of User)

    Public Function Load(filepath As String) As Boolean
        If XmlUtils.LoadXml(filepath, Me) Then
            File = filepath
            Return True
        End If
        Return False
    End Function
    Public Function Save(filepath As String) As Boolean
        If XmlUtils.SaveXml(filepath, Me) Then
            File = filepath
            Return True
        End If
        Return False
    End Function
    Friend Function GetInputFormatByGuid(guid As String) As InputFormat
        If Not String.IsNullOrEmpty(guid) Then
            ' When several formats share a GUID, the first one in list order is returned.
            Dim myInputFormats = From t In InputFormats Where t.Guid.Equals(guid, StringComparison.OrdinalIgnoreCase)
            If myInputFormats.Count > 0 Then
                Return myInputFormats(0)
            End If
        End If
        Return Nothing
    End Function
    Friend Function GetOutputFormatByGuid(guid As String) As OutputFormat
        If Not String.IsNullOrEmpty(guid) Then
            Dim myOutputFormats = From t In OutputFormats Where t.Guid.Equals(guid, StringComparison.OrdinalIgnoreCase)
            If myOutputFormats.Count > 0 Then
                Return myOutputFormats(0)
            End If
        End If
        Return Nothing
    End Function
End Class
