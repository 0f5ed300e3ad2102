' Stand-in for the maker framework's add-in lookup (SOLROTIA.FrameWork.SolidWorks.Addin.GetPathToAddinDll,
' IsAddinActive), called by the SWOOD actions: the add-in's file comes from its COM registration
' (ProgId -> CLSID -> InprocServer32 CodeBase), its state from the running host.
Imports Microsoft.Win32
Imports SolidWorks.Interop.sldworks

Namespace SOLROTIA.FrameWork.SolidWorks

    Partial Public Class Addin

        ''' <summary>The add-in's registered file, or Nothing when the ProgId is not registered.</summary>
        Public Shared Function GetPathToAddinDll(progId As String) As String
            Using clsidKey = Registry.ClassesRoot.OpenSubKey(progId & "\CLSID")
                Dim clsid = CStr(clsidKey?.GetValue(""))
                If String.IsNullOrEmpty(clsid) Then Return Nothing
                Return GetPathToClassDll(clsid)
            End Using
        End Function

        ''' <summary>The file registered for a class id ("{...}"), or Nothing.</summary>
        Friend Shared Function GetPathToClassDll(clsid As String) As String
            Using server = Registry.ClassesRoot.OpenSubKey("CLSID\" & clsid & "\InprocServer32")
                Dim codeBase = CStr(server?.GetValue("CodeBase"))
                If String.IsNullOrEmpty(codeBase) Then Return Nothing
                Return New Uri(codeBase).LocalPath
            End Using
        End Function

        ''' <summary>True when the host has the add-in loaded.</summary>
        Public Shared Function IsAddinActive(progId As String, swApp As SldWorks) As Boolean
            Return swApp IsNot Nothing AndAlso swApp.GetAddInObject(progId) IsNot Nothing
        End Function

    End Class

End Namespace
