' Stand-in for Microsoft.WindowsAPICodePack.Shell.ShellFile (Windows API Code Pack): a file's
' thumbnail. There is no Windows shell here: an image file is its own thumbnail, scaled; other files
' have none (Nothing).
Imports System.Drawing

Namespace Microsoft.WindowsAPICodePack.Shell

    Public Class ShellFile

        Public ReadOnly Property Path As String
        Public ReadOnly Property Thumbnail As ShellThumbnail

        Private Sub New(path As String)
            Me.Path = path
            Thumbnail = New ShellThumbnail(path)
        End Sub

        Public Shared Function FromFilePath(path As String) As ShellFile
            If Not IO.File.Exists(path) Then Throw New IO.FileNotFoundException(path)
            Return New ShellFile(path)
        End Function

    End Class

    Public Class ShellThumbnail

        Private ReadOnly _path As String

        Friend Sub New(path As String)
            _path = path
        End Sub

        ''' <summary>The thumbnail at most 256 pixels wide or high.</summary>
        Public ReadOnly Property ExtraLargeBitmap As Bitmap
            Get
                Try
                    Using img = Image.FromFile(_path)
                        Dim f = Math.Min(1.0, 256.0 / Math.Max(img.Width, img.Height))
                        Return New Bitmap(img, Math.Max(1, CInt(img.Width * f)), Math.Max(1, CInt(img.Height * f)))
                    End Using
                Catch ex As OutOfMemoryException
                    Return Nothing
                Catch ex As ArgumentException
                    Return Nothing
                End Try
            End Get
        End Property

    End Class

End Namespace
