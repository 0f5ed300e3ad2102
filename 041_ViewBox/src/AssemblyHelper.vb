''' <summary>
''' Finds where a loaded assembly lives on disk. When its escaped code base starts with the file
''' scheme (compared after lowercasing), the local path is taken from that URI, so an escape such as
''' %20 becomes a space; otherwise Location is returned. The Type overload and GetDirectoryName both
''' go through this lookup.
''' </summary>
Friend Class AssemblyHelper

    Public Shared Function GetAssemblyPath(type As Type) As String
        Return GetAssemblyPath(type.Assembly)
    End Function

    Public Shared Function GetAssemblyPath(assembly As Reflection.Assembly) As String
        Dim assemblyPath As String
        Dim escapedCodeBase As String = assembly.EscapedCodeBase
        If IsFileUri(escapedCodeBase) Then
            assemblyPath = GetAssemblyPathFromEscapedCodeBase(escapedCodeBase)
        Else
            assemblyPath = assembly.Location
        End If
        Return assemblyPath
    End Function

    Private Shared Function GetAssemblyPathFromEscapedCodeBase(escapedCodeBase As String) As String
        Return New Uri(escapedCodeBase).LocalPath
    End Function

    Public Shared Function GetDirectoryName(assembly As Reflection.Assembly) As String
        Return System.IO.Path.GetDirectoryName(GetAssemblyPath(assembly))
    End Function

    Private Shared Function IsFileUri(uriString As String) As Boolean
        Return uriString.ToLower().StartsWith(Uri.UriSchemeFile)
    End Function

End Class
