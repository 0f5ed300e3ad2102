Imports System.IO

Namespace Utilities
    ''' <summary>
    ''' Checks a folder the user chose for the installation.
    ''' </summary>
    Public NotInheritable Class PathValidator
        Public Enum PathCheckResult
            CustomInstallPathValid
            PathInvalid
            DriveNotFound
        End Enum

        ''' <summary>
        ''' Valid is a full local path (drive and folder) of legal characters on an existing drive.
        ''' </summary>
        Public Shared Function ValidatePath(path As String) As PathCheckResult
            If path.IndexOfAny(IO.Path.GetInvalidPathChars()) >= 0 OrElse Not IO.Path.IsPathRooted(path) Then Return PathCheckResult.PathInvalid
            Dim root = IO.Path.GetPathRoot(path)
            If String.IsNullOrEmpty(root) OrElse Not Directory.Exists(root) Then Return PathCheckResult.DriveNotFound
            Return PathCheckResult.CustomInstallPathValid
        End Function
    End Class

    Public NotInheritable Class SystemUtilities
        ''' <summary>
        ''' The path itself when it exists, else its nearest existing parent folder ("" when none).
        ''' </summary>
        Public Shared Function GetExistingDirectoryfromPath(path As String) As String
            Dim folder = path
            Do While Not String.IsNullOrEmpty(folder) AndAlso Not Directory.Exists(folder)
                folder = IO.Path.GetDirectoryName(folder)
            Loop
            Return If(folder, "")
        End Function
    End Class
End Namespace
