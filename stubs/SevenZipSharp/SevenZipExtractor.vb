' Stand-in for SevenZip.SevenZipExtractor: unpacks Zip archives (optionally with a password) and
' GZip archives through SharpZipLib, told apart by their first bytes. Other formats fail.
Imports System.IO
Imports ICSharpCode.SharpZipLib.GZip
Imports ICSharpCode.SharpZipLib.Zip

Namespace SevenZip

    Public Class SevenZipExtractor
        Inherits SevenZipBase
        Implements IDisposable

        Private ReadOnly _archiveFullName As String
        Private ReadOnly _password As String

        Public Sub New(archiveFullName As String)
            Me.New(archiveFullName, "")
        End Sub

        Public Sub New(archiveFullName As String, password As String)
            If Not File.Exists(archiveFullName) Then Throw New ArgumentException($"The archive '{archiveFullName}' does not exist.")
            _archiveFullName = archiveFullName
            _password = password
        End Sub

        Public Sub ExtractArchive(directory As String)
            Dim head(1) As Byte
            Using fs = File.OpenRead(_archiveFullName)
                fs.Read(head, 0, 2)
            End Using
            IO.Directory.CreateDirectory(directory)
            If head(0) = AscW("P"c) AndAlso head(1) = AscW("K"c) Then
                Dim zip As New FastZip With {.Password = If(String.IsNullOrEmpty(_password), Nothing, _password)}
                zip.ExtractZip(_archiveFullName, directory, Nothing)
            ElseIf head(0) = &H1F AndAlso head(1) = &H8B Then
                Using gz As New GZipInputStream(File.OpenRead(_archiveFullName)), target = File.Create(Path.Combine(directory, Path.GetFileNameWithoutExtension(_archiveFullName)))
                    gz.CopyTo(target)
                End Using
            Else
                Throw New NotSupportedException($"The archive '{_archiveFullName}' is no Zip or GZip archive.")
            End If
        End Sub

        ''' <summary>The real one releases the archive and the native library; the stand-in holds neither open.</summary>
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub

    End Class

End Namespace
